Imports System.Data.OracleClient
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Xunit
Imports Common
Imports IBPSCommunication

''' <summary>
''' The gateway program's jobs as its main window runs them, against the database stand-in
''' (scripts/db.sh) and the central-server stand-in (stubs/CentralServer, served here on a thread
''' over a temporary folder): log-in, sending a queued message, receiving a file into its table.
''' </summary>
Public Class GatewayProgramTests
    Implements IClassFixture(Of DisplayFixture), IDisposable

    ''' <summary>
    ''' Each test gets a fresh folder under the temp path. The server folders, the settings file and
    ''' the redirected work folders all live in it, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_sDir As String = Path.Combine(Path.GetTempPath(), "citad_ibps_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_server As CentralServer.Server
    Private ReadOnly m_stop As New ManualResetEvent(False)
    Private ReadOnly m_serving As Thread
    Private ReadOnly m_frm As frmCommunication
    Private ReadOnly m_db As OracleConnection

    Public Sub New()
        m_db = OpenDatabase("CITAD")
        ' The server keeps its folders under central. CITAD_CENTRAL_DIR carries that path in this
        ' process's environment.
        m_server = New CentralServer.Server(Path.Combine(m_sDir, "central"))
        Environment.SetEnvironmentVariable("CITAD_CENTRAL_DIR", m_server.Dir)
        ' The server serves on its own thread until m_stop is set in Dispose.
        m_serving = New Thread(Sub() m_server.Run(m_stop))
        m_serving.Start()
        ' The program reads DBConfig.ini (as scripts/start-ibps.sh writes it) from its working folder.
        WriteDBConfig(Path.Combine(m_sDir, "DBConfig.ini"), "CITAD")
        Dim sCwd As String = Environment.CurrentDirectory
        ' The working folder is switched only while the form is made and connects, since
        ' DBConfig.ini is read from there. Finally puts the old folder back.
        Environment.CurrentDirectory = m_sDir
        Try
            m_frm = New frmCommunication()
            Assert.True(m_frm.fcnConnectDB())
        Finally
            Environment.CurrentDirectory = sCwd
        End Try
        ' Loads the settings into mdlCommon. Only after that are the three work folders pointed
        ' into the test folder, so downloaded and processed files stay inside it.
        Run("subReadConfigInfo")
        For Each sDir As String In New String() {"gFileDownloadDir", "gFileProcessDir", "gFileErrorProcessDir"}
            tModule.GetField(sDir, ANY).SetValue(Nothing, Path.Combine(m_sDir, sDir))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' End the session first. Then stop the server and wait for its thread before the folder it
        ' serves from is deleted.
        mdlIBPS_Tux.ibps_term()
        m_stop.Set()
        m_serving.Join()
        Environment.SetEnvironmentVariable("CITAD_CENTRAL_DIR", Nothing)
        m_frm.Dispose()
        m_db.Dispose()
        Directory.Delete(m_sDir, True)
    End Sub

    ''' <summary>Runs SQL on the CITAD schema (GatewayProgramHelpers.Sql).</summary>
    Private Function Sql(ByVal sText As String, ByVal ParamArray values() As Object) As Object
        Return GatewayProgramHelpers.Sql(m_db, sText, values)
    End Function

    ''' <summary>Opens the session as the Connect button does (subConnectRPC), clock apart.</summary>
    Private Sub Connect()
        ' Builds the connection message in clsMess_Con. The same object becomes
        ' CommonUsing.gMess_Con and goes to ibps_init, which must return 0.
        Run("subSetConnectInfo")
        Dim msg As objMESSAGE = CType(Field("clsMess_Con"), objMESSAGE)
        CommonUsing.gMess_Con = msg
        Assert.Equal(0, mdlIBPS_Tux.ibps_init(msg))
        ' The file transfer client gets both server addresses and the FTP user and password.
        CType(Field("gFTP_FCE"), ftpFCE).SetConnParam(mdlIBPS_Tux.IP_SERVER, mdlIBPS_Tux.IP2_SERVER, CommonUsing.gUser_FTP, CommonUsing.gPass_FTP)
    End Sub

    <Fact>
    Public Sub SeededUserLogsIn()
        ' Set to -1 first, so the 0 checked below can only come from subLogin.
        CommonUsing.gIsLoginSucceed = -1
        Using frm As New FrmDangNhap
            ' The user name and password go into the form's text boxes through reflection, then
            ' subLogin runs as the button would.
            For Each p As String() In New String()() {New String() {"txtUserName", "admin"}, New String() {"txtPassword", "citad123"}}
                CType(GetType(FrmDangNhap).GetProperty(p(0), ANY).GetValue(frm), System.Windows.Forms.TextBox).Text = p(1)
            Next
            frm.subLogin()
        End Using
        ' 0 means the log-in succeeded. The name typed as admin is then held in upper case.
        Assert.Equal(0, CommonUsing.gIsLoginSucceed)
        ' The main window gives the settings button to "ADMIN" only.
        Assert.Equal("ADMIN", CommonUsing.gUserName)
    End Sub

    <Fact>
    Public Sub QueuedMessageIsSentAndItsResultWrittenBack()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sSerial As String = Now.ToString("HHmmssff")
        ' The key is HF, the date without its first two digits, and the serial.
        Dim sKey As String = "HF" & sDate.Substring(2) & sSerial
        ' A high-value transfer as the site queues it: type at 9, date at 19, sender at 53,
        ' response code at 66, serial number at 84.
        Dim sMsg As String = ("IBPS1001201001" & "0000" & sDate & "000000" & Space(20) & "01202001" & Space(5) & "????" & Space(14) & sSerial).PadRight(200, "X"c)
        ' Before sending, the row and the queued text both carry ???? as the response code.
        Sql("INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID, TRX_STATUS, PROCESS, RESPONSE_CODE) VALUES (:p0, '201001', :p1, :p2, 1202001, 1101014, '000000000000000', '8', '????')", sKey, sDate, sSerial)
        ' The message is queued with PROCESS F and priority 1. SQ is the date followed by six
        ' zeros.
        Sql("INSERT INTO TBLMESSAGE_QUEUE (MSG_KEY, TRX_TYPE, SERIAL_NO, TRX_DATE, MSG_CONTENT, PROCESS, PRIORITY, SQ, R_CI_ID) VALUES (:p0, '201001', :p1, :p2, :p3, 'F', 1, :p4, 1101014)", sKey, sSerial, sDate, sMsg, sDate & "000000")
        Try
            Connect()
            m_frm.subViewMsgInQueue()
            m_frm.subSendMultiMsg()
            ' High-value calls land in files ending in _HF.call. Their texts are joined so the
            ' search covers all of them.
            Dim sSent As String = String.Join("", Directory.GetFiles(Path.Combine(m_server.Dir, "received"), "*_HF.call").Select(Function(f) File.ReadAllText(f)))
            ' Columns 53 to 91 reach the server unchanged: the sender, five blanks, the ???? code,
            ' fourteen blanks and the eight-digit serial.
            Assert.Contains("01202001     ????              " & sSerial, sSent)
            ' After the reply, the queue row holds response 0000 and process P.
            Assert.Equal("0000", Sql("SELECT RESPONSE_CODE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = :p0", sKey))
            Assert.Equal("P", Sql("SELECT PROCESS FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = :p0", sKey))
        Finally
            Sql("DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = :p0", sKey)
            Sql("DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = :p0", sKey)
        End Try
    End Sub

    <Fact>
    Public Sub ReceivedFileIsLoadedIntoItsTable()
        ' A province-list file (catalogue type 08): its file kind, service and record layout.
        Dim added As New List(Of String())
        ' Each seed row is inserted only when no row matches its condition. The inserted ones are
        ' kept in added, so cleanup removes them and leaves rows that were there before.
        For Each r As String() In New String()() {
                New String() {"TBLFILE_INFO", "FILE_NAME = 'RPRO12'", "INSERT INTO TBLFILE_INFO (FILE_NAME, TRX_TYPE, FILE_TYPE, TABLE_NAME, DESCRIPTION_V, DESCRIPTION_E) VALUES ('RPRO12', '809001', '08', 'TBLPROVINCE_LIST', 'Danh muc tinh', 'Province list')"},
                New String() {"TBLSERVICE_LIST", "TRX_TYPE = '809001'", "INSERT INTO TBLSERVICE_LIST (TRX_TYPE, SERV_CODE, NAME_E, NAME_V, CAT_ID, TABLE_NAME) VALUES ('809001', 'SY', 'Catalogue', 'Danh muc', '3', 'TBLPROVINCE_LIST')"},
                New String() {"TBLTRANSACTIONMESSAGEFORMAT", "FIELD_CODE = 'PROVINCE_ID'", "INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, SY, TBLPROVINCE_LIST) VALUES ('PROVINCE_ID', 'AN', 4, 'F', 1, 1)"},
                New String() {"TBLTRANSACTIONMESSAGEFORMAT", "FIELD_CODE = 'PROVINCE_NAME'", "INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, SY, TBLPROVINCE_LIST) VALUES ('PROVINCE_NAME', 'AN', 50, 'F', 2, 2)"}}
            If CInt(Sql("SELECT COUNT(*) FROM " & r(0) & " WHERE " & r(1))) = 0 Then
                Sql(r(2))
                added.Add(r)
            End If
        Next
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        ' The name is the file kind RPRO12, the trade date, the time to seconds and .dat.
        Dim sName As String = "RPRO12" & sDate & Now.ToString("HHmmss") & ".dat"
        ' T and three digits of milliseconds make four characters, the width of PROVINCE_ID in the
        ' layout.
        Dim sId As String = "T" & Now.ToString("fff")
        Try
            Run("subReadConfigInfo")
            ' The header has a record count of 00000001. The trailer is the header with type 09.
            Dim sHead As String = "01" & "00000001" & Space(12) & "01202001" & sName.PadRight(25) & sDate & "00000001"
            ' The one record is the id in four columns and the name padded to 50, matching the
            ' layout's positions 1 and 2.
            m_server.PutFile(sName, sHead, New String() {sId & "Tinh thu nghiem".PadRight(50)}, "09" & sHead.Substring(2), "KEY" & sId)
            Connect()
            ' List, select, download and process, in the order the Receive tab uses.
            m_frm.subShowFileCanRecvFromRPC()
            m_frm.subSelectAllFile()
            m_frm.subDownloadFile()
            m_frm.subProcessFile()
            ' The server heard that the file arrived (status 03), and its record is in the table.
            Assert.True(File.Exists(Path.Combine(m_server.Dir, "delivered", sName)))
            ' The name is read back without the padding it had in the file.
            Assert.Equal("Tinh thu nghiem", Sql("SELECT PROVINCE_NAME FROM TBLPROVINCE_LIST WHERE PROVINCE_ID = :p0", sId))
            Assert.Equal("01", Sql("SELECT FILE_STATUS FROM TBLFILE_LIST WHERE TRX_FILE_NAME = :p0", sName))
        Finally
            ' Cleanup removes the loaded record, the file's rows, and only the seed rows this test
            ' added.
            Sql("DELETE FROM TBLPROVINCE_LIST WHERE PROVINCE_ID = :p0", sId)
            For Each t As String In New String() {"TBLFILE_LIST", "TBLHEADERFILE", "TBLTRAILERFILE"}
                Sql("DELETE FROM " & t & " WHERE TRX_FILE_NAME = :p0", sName)
            Next
            For Each r As String() In added
                Sql("DELETE FROM " & r(0) & " WHERE " & r(1))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub FileWithoutRecordsIsNotGivenTheCountOfTheFileBefore()
        ' Two province-list files in one pass (subProcessFile): the one it meets first has a
        ' record, the other only its header and trailer.
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        ' The files are placed straight into the download folder, so no download step runs.
        Dim sDir As String = CStr(Field("gFileDownloadDir"))
        Directory.CreateDirectory(sDir)
        ' The two names differ only by A or B. Empty files are made first so the listing order can
        ' be read before the contents exist.
        Dim names() As String = {"A", "B"}.Select(Function(s) "RPRO12" & sDate & Now.ToString("HHmmss") & s & ".dat").ToArray()
        For Each sName As String In names
            File.WriteAllText(Path.Combine(sDir, sName), "")
        Next
        ' The order in which the pass lists them; the contents are written into them afterwards.
        names = New DirectoryInfo(sDir).GetFiles().Select(Function(f) f.Name).ToArray()
        Dim sId As String = "T" & Now.ToString("fff")
        Try
            For i As Integer = 0 To 1
                ' The header count is 0000000 followed by 1 - i, giving 1 for the first file and 0
                ' for the second.
                Dim sHead As String = "01" & "00000001" & Space(12) & "01202001" & names(i).PadRight(25) & sDate & "0000000" & (1 - i)
                ' The first file holds one record and the second none. Both carry the same key.
                m_server.PutFile(names(i), sHead, If(i = 0, New String() {sId & "Tinh thu nghiem".PadRight(50)}, New String() {}), "09" & sHead.Substring(2), "KEY" & sId)
                ' The server writes the file into its ftp folder. Its text is copied over the
                ' empty file of the same name.
                File.WriteAllText(Path.Combine(sDir, names(i)), File.ReadAllText(Path.Combine(m_server.Dir, "ftp", names(i))))
                ' Each file is listed with status 00 and RECORD_COUNT N.
                Sql("INSERT INTO TBLFILE_LIST (TRX_FILE_NAME, FILE_STATUS, RECORD_COUNT, FILE_KEY) VALUES (:p0, '00', 'N', :p1)", names(i), "KEY" & sId)
            Next
            ' One processing pass covers both files.
            m_frm.subProcessFile()
            ' The first file gets its own count of 1. The second keeps N instead of taking the 1
            ' counted for the file before it.
            Assert.Equal("1", Sql("SELECT RECORD_COUNT FROM TBLFILE_LIST WHERE TRX_FILE_NAME = :p0", names(0)))
            Assert.Equal("N", Sql("SELECT RECORD_COUNT FROM TBLFILE_LIST WHERE TRX_FILE_NAME = :p0", names(1)))
        Finally
            Sql("DELETE FROM TBLPROVINCE_LIST WHERE PROVINCE_ID = :p0", sId)
            For Each t As String In New String() {"TBLFILE_LIST", "TBLHEADERFILE", "TBLTRAILERFILE"}
                Sql("DELETE FROM " & t & " WHERE TRX_FILE_NAME IN (:p0, :p1)", names(0), names(1))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub UserBackupWithDeleteKeepsTheUsers()
        ' The user-administration backup with "delete after backup" saves TBLUSER but leaves it in
        ' place, as the older backup path does.
        Dim sDir As String = CommonUsing.gBACKUP_DIR
        ' The backup goes into the test folder. The previous folder is kept in sDir and put back
        ' in Finally.
        CommonUsing.gBACKUP_DIR = Path.Combine(m_sDir, "BACKUP")
        Dim req As New DataTable
        req.Columns.Add("IS_DEL")
        ' IS_DEL 1 asks for the rows to be deleted after the backup.
        req.Rows.Add("1")
        Dim iUsers As Integer = CInt(Sql("SELECT COUNT(*) FROM TBLUSER"))
        ' This is a separate connection built from the settings held in CommonUsing. The first
        ' argument is passed as it stands.
        Dim dal As New DBTools.DAL("SQL") With {.DBType = CommonUsing.DBType, .ServerName = CommonUsing.DBServerName,
            .DatabaseName = CommonUsing.DBDatabaseName, .UserName = CommonUsing.DBUserName, .Password = CommonUsing.DBPassword}
        dal.Connect()
        Try
            Using frm As New frmBackup
                ' The list of written files, which createFile starts before each backup.
                GetType(frmBackup).GetField("listFILE_NAME", ANY).SetValue(frm, New List(Of String))
                frm.createFileByType("4User", req, CStr(Field("gTRX_DATE")), dal)
            End Using
        Finally
            dal.Disconnect()
            CommonUsing.gBACKUP_DIR = sDir
        End Try
        ' The count is unchanged, and the next check shows it is not zero, so an empty table
        ' cannot satisfy the equality.
        Assert.Equal(iUsers, CInt(Sql("SELECT COUNT(*) FROM TBLUSER")))
        Assert.NotEqual(0, iUsers)
    End Sub
End Class
