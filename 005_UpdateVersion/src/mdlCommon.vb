Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Common
Imports Common.CommonUsing
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
''' <summary>
''' Runs a one-shot updater. Main connects to the main database, and to a gateway database when the
''' stored flag asks for it, then reads paths and version values from tblENV_CONTROL into shared
''' globals. Up to four update steps then run: web files, COM files, CI SQL scripts and gateway SQL
''' scripts. Their progress lives in one '#'-separated status string, and only steps still marked
''' "0" are tried. File steps go through clsVersion. Script steps run statements loaded from folders
''' under the new-version directory inside a single transaction. subReadConfigInfo must run before
''' subUpdateVersion, because every later method reads the fields it sets.
''' </summary>
Module mdlCommon
    ''' <summary>
    ''' Connection to the main database, built and opened by subConnectDB and reused by every query
    ''' in this module.
    ''' </summary>
    Public clsDAL As DBTools.DAL
    ''' <summary>
    ''' Gateway connection, created only in subConnectGatewayDB, which subConnectDB calls only when
    ''' isUseGateWay is True.
    ''' </summary>
    Public clsDALGW As DBTools.DAL

    Private Const cThongBaoThanhCong As String = "Cập nhật phiên bản thành công"
    Private Const cThongBaoKhongThanhCong As String = "Cập nhật phiên bản không thành công"

    Private Const cThongBaoThanhCong_EN As String = "Update version SUCCEED"
    Private Const cThongBaoKhongThanhCong_EN As String = "Update version FAIL"

    ''' <summary>
    ''' Raw status string from the VERSION_UPDATE_INFO row, reread after the new states are written
    ''' so the success check uses the stored value.
    ''' </summary>
    Private sVERSION_UPDATE_INFO As String
    ''' <summary>
    ''' Parts of the status string. Index 0 is written back unchanged. Indexes 1 to 4 are web files,
    ''' COM files, CI script and gateway script, where "0" is pending, "1" is done and "2" is
    ''' failed.
    ''' </summary>
    Private arrVer() As String
    ''' <summary>
    ''' Set only from the USE_GATEWAY row. It decides both whether the gateway is connected and
    ''' whether step 4 runs.
    ''' </summary>
    Dim isUseGateWay As Boolean = False
    Private Const sPrefix_WEB As String = "CIWEB"
    Private Const sPrefix_COM As String = "COM"

    ''' <summary>
    ''' Sends seven queries in one ExecQueries call and reads Rows(0) of each result, so a missing
    ''' TYPE row throws. The Catch only logs, so globals after the failing read keep their previous
    ''' values and isUseGateWay stays False.
    ''' </summary>
    Public Sub subReadConfigInfo()
        Dim ds As DataSet
        Dim sSQL(6) As String
        Try

            sSQL(0) = "SELECT VALUE,DESCRIPTION FROM tblENV_CONTROL WHERE TYPE='CITAD_DIR'"
            sSQL(1) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE='COMMUNICATION_DIR'"
            sSQL(2) = "SELECT VALUE,DESCRIPTION FROM tblENV_CONTROL WHERE TYPE='CI_VERSION'"
            sSQL(3) = "SELECT VALUE,DESCRIPTION FROM tblENV_CONTROL WHERE TYPE='NEW_VERSION'"
            sSQL(4) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE='VERSION_DIR'"
            sSQL(5) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE='VERSION_UPDATE_INFO'"
            sSQL(6) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE='USE_GATEWAY'"

            If Not clsDAL.isConnected Then
                clsDAL.Connect()
            End If
            ' The reads below assume result table i answers sSQL(i); moving a query in the array
            ' means moving its read too.
            ds = clsDAL.ExecQueries(sSQL)
            gCITAD_DIR = ds.Tables(0).Rows(0)("VALUE").ToString
            gDATE_CI_VERSION = ds.Tables(2).Rows(0)("DESCRIPTION").ToString
            gIBPSCommunication_DIR = ds.Tables(1).Rows(0)(0).ToString
            gCI_VERSION = ds.Tables(2).Rows(0)(0).ToString
            gNEW_VERSION = ds.Tables(3).Rows(0)("VALUE").ToString
            gDATE_NEW_VERSION = ds.Tables(3).Rows(0)("DESCRIPTION").ToString
            gVERSION_DIR = ds.Tables(4).Rows(0)(0).ToString
            sVERSION_UPDATE_INFO = ds.Tables(5).Rows(0)(0).ToString

            ' Example: "v#0#1#0#0" splits into five parts, with web files, CI script and gateway
            ' script pending and COM files done.
            arrVer = sVERSION_UPDATE_INFO.Split("#"c)

            ' The backup folder is named from the current version, so the live files are saved
            ' under the version being replaced. With VERSION_DIR "V", date "D" and version "N",
            ' the path is V\ + sPrefix + "DN" + \CIWEB. It is created here so the later backup
            ' copy has a target.
            gCITAD_BK_DIR = (gVERSION_DIR & "\" & sPrefix & gDATE_CI_VERSION & gCI_VERSION & "\CIWEB").Replace("\"c, Path.DirectorySeparatorChar)
            If Not Directory.Exists(gCITAD_BK_DIR) Then
                Directory.CreateDirectory(gCITAD_BK_DIR)
            End If

            gIBPSCommunication_BK_DIR = (gVERSION_DIR & "\" & sPrefix & gDATE_CI_VERSION & gCI_VERSION & "\COM").Replace("\"c, Path.DirectorySeparatorChar)
            If Not Directory.Exists(gIBPSCommunication_BK_DIR) Then
                Directory.CreateDirectory(gIBPSCommunication_BK_DIR)
            End If

            ' Only the exact text "1" turns on the gateway; any other value, including "1 " or
            ' "true", leaves it off.
            isUseGateWay = ds.Tables(6).Rows(0)(0).ToString() = "1"

        Catch ex As Exception
            Call subWriteLog("UPDATER.subReadConfigInfo", ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Shows the message modally and disposes the form only after the user closes it, so the caller
    ''' blocks until then.
    ''' </summary>
    Public Sub subShowFormMessage(ByVal sMessage As String)
        ' Gọi form thông báo
        Dim frm As New FormCommon.FrmMessage
        With frm
            'Thông báo
            Call subSetText(.lblMessage, sMessage)
            .ShowDialog()
            .Dispose()
        End With

    End Sub

    ''' <summary>
    ''' Does nothing unless at least one of steps 1 to 4 is "0". It stops the processes that hold
    ''' the live folders, runs each pending step and writes all states back. The final version
    ''' script runs only when the stored string holds no "2", and a message is shown only on this
    ''' path.
    ''' </summary>
    Public Sub subUpdateVersion()
        Dim arrNewInfo() As String
        Dim oVer As clsVersion
        Dim sTruyVan As String
        Dim sNewVersionInfo As String = ""
        Dim sMessage As String = ""
        oVer = New clsVersion
        Try
            ' The stored string needs at least five parts; with fewer, the index throws, the outer
            ' Catch logs it, and no step runs.
            If arrVer(1) = "0" Or arrVer(2) = "0" Or arrVer(3) = "0" Or arrVer(4) = "0" Then
                ' Running instances are killed so files in their folders can be replaced;
                ' IBPSCommunication is started again at the end of Main.
                Dim proces() As Process = Process.GetProcessesByName("IEXPLORE")
                For Each p As Process In proces
                    p.Kill()
                Next

                Dim proces1() As Process = Process.GetProcessesByName("IBPSCommunication")
                For Each p As Process In proces1
                    p.Kill()
                Next

                ' Update CIWEB
                If arrVer(1) = "0" Then

                    ' PATH is the live folder, PATH_BACKUP is where its current files go, and
                    ' PATH_UPDATE is the new-version source. If the backup copy returns False, the
                    ' state stays "0" and the step is tried again on the next run. Only a failed
                    ' copy of the new files marks it "2".
                    oVer.PATH = gCITAD_DIR
                    oVer.PATH_BACKUP = gCITAD_BK_DIR
                    oVer.PATH_UPDATE = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\CIWEB"

                    ' Backup thư mục, file Web
                    arrNewInfo = oVer.getFileVersion_CIWEB()
                    ' Backup
                    If oVer.fcnCopyBackupFile(arrNewInfo) Then
                        ' Copy file
                        If oVer.fcnCopyNewFile() Then
                            arrVer(1) = "1"
                        Else
                            arrVer(1) = "2"
                            Call subWriteLog("Khong copy duoc file " & sPrefix_WEB)
                        End If
                    End If

                End If


                ' Update COM
                If arrVer(2) = "0" Then

                    oVer.PATH = gIBPSCommunication_DIR
                    oVer.PATH_BACKUP = gIBPSCommunication_BK_DIR
                    oVer.PATH_UPDATE = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\COM"

                    ' The same oVer is reused with all three paths overwritten. COM files are
                    ' chosen by fcnGetFile_COM instead of the web listing, and the same
                    ' backup-then-copy order and state rules apply.
                    arrNewInfo = oVer.fcnGetFile_COM()
                    ' Backup
                    If oVer.fcnCopyBackupFile(arrNewInfo) Then
                        ' Copy file
                        If oVer.fcnCopyNewFile() Then
                            arrVer(2) = "1"
                        Else
                            arrVer(2) = "2"
                            Call subWriteLog("Khong copy duoc file " & sPrefix_COM)
                        End If
                    End If

                End If

                ' Update cau lenh SQL
                If arrVer(3) = "0" Then
                    ' A False result marks the step "2". An exception here, for example from a
                    ' missing script folder, skips the state write entirely.
                    If Exec_Script_CITAD() Then
                        arrVer(3) = "1"
                    Else
                        arrVer(3) = "2"
                        Call subWriteLog("Khong thuc thi duoc SCRIPT_CI ")
                    End If
                End If


                ' Update Script for GateWay
                If isUseGateWay = True Then
                    If arrVer(4) = "0" Then
                        If Exec_Script_Gateway() Then
                            arrVer(4) = "1"
                        Else
                            arrVer(4) = "2"
                            Call subWriteLog("Khong thuc thi duoc SCRIPT_GATEWAY ")
                        End If
                    End If
                Else
                    arrVer(4) = "1"
                End If


                ' Kept for the failure log line; it matches the value written by the UPDATE below.
                sNewVersionInfo = arrVer(0) & "#" & arrVer(1) & "#" & arrVer(2) & "#" & arrVer(3) & "#" & arrVer(4)

                ' States are saved before the final version script runs, so finished steps are not
                ' repeated on the next run even if that script fails.
                sTruyVan = "UPDATE tblENV_CONTROL SET VALUE='" & arrVer(0) & "#" & arrVer(1) & "#" & arrVer(2) & "#" & arrVer(3) & "#" & arrVer(4) & "' WHERE TYPE='VERSION_UPDATE_INFO'"

                If Not clsDAL.isConnected Then
                    clsDAL.Connect()
                End If
                clsDAL.ExecNonQuery(sTruyVan, True)

                sTruyVan = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE='VERSION_UPDATE_INFO'"
                If Not clsDAL.isConnected Then
                    clsDAL.Connect()
                End If
                ' The success test reads the stored value back rather than using arrVer directly.
                Dim tbl As DataTable = clsDAL.ExecQuery(sTruyVan, "tbl")
                sVERSION_UPDATE_INFO = tbl.Rows(0)("VALUE").ToString
                ' Any "2" anywhere in the string, including inside part 0, counts as failure. For
                ' example, "v#1#2#1#1" logs the failure and skips Exec_Script_VERSION.
                If sVERSION_UPDATE_INFO.Contains("2") Then
                    If gLang = "VN" Then
                        sMessage = cThongBaoKhongThanhCong
                    Else
                        sMessage = cThongBaoKhongThanhCong_EN
                    End If

                    Call subWriteLog(sMessage & ": " & sNewVersionInfo)
                Else
                    ' Update version
                    If Exec_Script_VERSION() Then
                        ' Reached only when no step failed; the success message then depends
                        ' solely on the version script, since step states are already stored.
                        If gLang = "VN" Then
                            sMessage = cThongBaoThanhCong
                        Else
                            sMessage = cThongBaoThanhCong_EN
                        End If
                    Else
                        If gLang = "VN" Then
                            sMessage = cThongBaoKhongThanhCong
                        Else
                            sMessage = cThongBaoKhongThanhCong_EN
                        End If
                    End If

                End If
                'Thong bao
                Call subShowFormMessage(sMessage)


            End If

        Catch ex As Exception
            ' An exception ends the run before the states are written, so steps completed earlier
            ' in this run stay "0" in the database and run again next time.
            Call subWriteLog("UPDATER.Updateversion", ex.Message)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Loads every statement from SCRIPT\GW_SCRIPT\&lt;gateway DBType&gt; under the new version
    ''' folder and runs them in transaction "T1" on the gateway connection. Only statements whose
    ''' text contains "insert" or "update" in any case have their result checked; others go through
    ''' ExecNonQueryRecord and their outcome is ignored. Any False rolls back, otherwise it commits.
    ''' With no checked statements the list is empty, so it commits and returns True.
    ''' </summary>
    Public Function Exec_Script_Gateway() As Boolean
        Dim result As Boolean = False
        Dim arr As New ArrayList()
        Dim arrSQL() As String
        Dim dirSQL As String
        dirSQL = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\SCRIPT\GW_SCRIPT\" & clsDALGW.DBType

        ' Get file script
        arrSQL = fcnGetScript(dirSQL)

        If Not clsDALGW.isConnected Then
            clsDALGW.Connect()
        End If

        Dim i As Integer
        Dim bolFlag As Boolean

        clsDALGW.StartTransaction("T1")
        For i = 0 To arrSQL.Length - 1
            bolFlag = False
            ' The match is a plain substring test, so a statement that merely mentions "update" in
            ' a name is also checked.
            bolFlag = (arrSQL(i).ToLower.Contains("insert") Or arrSQL(i).ToLower.Contains("update"))
            If bolFlag Then
                result = clsDALGW.ExecNonQuery(arrSQL(i), False)
                arr.Add(result)
            Else
                clsDALGW.ExecNonQueryRecord(arrSQL(i), False)
            End If

        Next

        ' A failed checked statement does not stop the loop; all later statements still run before
        ' the rollback.
        If arr.Contains(False) Then
            clsDALGW.RollbackTransaction("T1")
            result = False
        Else
            clsDALGW.CommitTransaction()
            result = True
        End If
        arr = Nothing
        Return result
    End Function

    ''' <summary>
    ''' Same pattern as Exec_Script_Gateway on the main connection, with scripts taken from
    ''' SCRIPT\CI_SCRIPT\&lt;main DBType&gt;.
    ''' </summary>
    Public Function Exec_Script_CITAD() As Boolean

        Dim arr As New ArrayList()
        Dim arrSQL() As String
        Dim dirSQL As String
        Dim bolFlag As Boolean
        Dim result As Boolean = False
        ' Get file script
        dirSQL = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\SCRIPT\CI_SCRIPT\" & clsDAL.DBType
        arrSQL = fcnGetScript(dirSQL)

        If Not clsDAL.isConnected Then
            clsDAL.Connect()
        End If

        Dim i As Integer
        clsDAL.StartTransaction("T1")
        For i = 0 To arrSQL.Length - 1
            bolFlag = False
            bolFlag = (arrSQL(i).ToLower.Contains("insert") Or arrSQL(i).ToLower.Contains("update"))

            If bolFlag Then
                result = clsDAL.ExecNonQuery(arrSQL(i), False)
                arr.Add(result)
            Else
                clsDAL.ExecNonQueryRecord(arrSQL(i), False)
            End If

        Next

        If arr.Contains(False) Then
            clsDAL.RollbackTransaction("T1")
            result = False
        Else
            clsDAL.CommitTransaction()
            result = True
        End If

        arr = Nothing
        Return result
    End Function


    ''' <summary>
    ''' Reads scripts from the CI_SCRIPT folder itself rather than its DBType subfolder.
    ''' fcnGetScript does not descend into subfolders, so the per-type scripts used by
    ''' Exec_Script_CITAD are not run again here.
    ''' </summary>
    Public Function Exec_Script_VERSION() As Boolean
        Dim arr As New ArrayList()
        Dim arrSQL() As String
        Dim dirSQL As String
        ' Get file script
        dirSQL = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\SCRIPT\CI_SCRIPT\"
        arrSQL = fcnGetScript(dirSQL)
        Dim bolFlag As Boolean
        Dim i As Integer
        Dim result As Boolean = False

        If Not clsDAL.isConnected Then
            clsDAL.Connect()
        End If
        clsDAL.StartTransaction("T1")
        For i = 0 To arrSQL.Length - 1
            bolFlag = False
            bolFlag = (arrSQL(i).ToLower.Contains("insert") Or arrSQL(i).ToLower.Contains("update"))

            If bolFlag Then
                result = clsDAL.ExecNonQuery(arrSQL(i), False)
                arr.Add(result)
            Else
                clsDAL.ExecNonQueryRecord(arrSQL(i), False)
            End If

        Next

        If arr.Contains(False) Then
            clsDAL.RollbackTransaction("T1")
            result = False
        Else
            clsDAL.CommitTransaction()
            result = True
        End If
        arr = Nothing
        Return result
    End Function


    ''' <summary>
    ''' Reads every file directly in the folder, in the order GetFiles returns them, and splits the
    ''' contents into statements. A missing folder throws out of this function to the caller.
    ''' </summary>
    Public Function fcnGetScript(ByVal dirSource As String) As String()
        Dim arr As New ArrayList()
        Dim i As Integer
        Dim diSource As New DirectoryInfo(dirSource)
        Dim fiSource As FileInfo
        Dim objRead As StreamReader
        Dim strReadFile As String

        For Each fiSource In diSource.GetFiles()

            objRead = New StreamReader(fiSource.FullName)
            ' Removes CR+LF pairs without adding a space, so a statement spread over lines needs
            ' its own spacing. A lone LF is kept.
            strReadFile = objRead.ReadToEnd.Replace(ControlChars.NewLine, "")
            ' Splits on every ';', dropping empty pieces. Example: "UPDATE a SET x=1;" + CRLF +
            ' "INSERT INTO b VALUES(2);" gives two statements. A ';' inside a quoted value also
            ' splits.
            arr.AddRange(strReadFile.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries))
            objRead.Dispose()
            objRead.Close()

        Next
        ' With no statements the upper bound is -1, which yields an empty array, so the callers
        ' run nothing and commit.
        Dim arrSQL(arr.Count - 1) As String
        For i = 0 To arr.Count - 1
            arrSQL(i) = arr(i).ToString
        Next

        Return arrSQL
    End Function

    ''' <summary>
    ''' Loads DBConfig.ini into the connection globals and connects. On failure it shows the config
    ''' form, which writes the same file, then rereads the file and retries once. It then loads the
    ''' environment values, which need the open connection, and connects the gateway only if the
    ''' USE_GATEWAY value enables it.
    ''' </summary>
    Public Sub subConnectDB()

        subReadConfigDB("DBConfig.ini", DBType, DBServerName, DBDatabaseName, DBUserName, DBPassword)
        clsDAL = New DBTools.DAL("SQL")
        clsDAL.DBType = DBType
        clsDAL.ServerName = DBServerName
        clsDAL.DatabaseName = DBDatabaseName
        clsDAL.UserName = DBUserName
        clsDAL.Password = DBPassword

        Try
            If Not clsDAL.isConnected Then
                clsDAL.Connect()
            End If

        Catch exp As Exception

            If gLang = "EN" Then
                MsgBox("Can't connect Database", MsgBoxStyle.Exclamation, "Update version")
            Else
                MsgBox("Không kết nối được với Cơ sở dữ liệu", MsgBoxStyle.Exclamation, "Update version")
            End If

            ' The form opens prefilled with the values that just failed, so the user only edits
            ' what is wrong.
            Dim frm As New FormCommon.FrmDBConfig
            frm.DatabaseType = DBType
            frm.DBServer = DBServerName
            frm.DBName = DBDatabaseName
            frm.DBUser = DBUserName
            frm.DBPass = DBPassword
            frm.FileName = "DBConfig.ini"

            frm.Text = "CITAD " & frm.Text
            frm.ShowDialog()

            Try

                ' The same clsDAL object is reused, with only its properties replaced from the
                ' file the form saved.
                subReadConfigDB("DBConfig.ini", DBType, DBServerName, DBDatabaseName, DBUserName, DBPassword)
                clsDAL.DBType = DBType
                clsDAL.ServerName = DBServerName
                clsDAL.DatabaseName = DBDatabaseName
                clsDAL.UserName = DBUserName
                clsDAL.Password = DBPassword

                If Not clsDAL.isConnected Then
                    clsDAL.Connect()

                End If
            Catch ex As Exception

                ' A second failure ends the whole process with End, so no update is attempted.
                If gLang = "EN" Then
                    MsgBox("Can't connect Database", MsgBoxStyle.Exclamation, "Update version")
                Else
                    MsgBox("Không kết nối được với Cơ sở dữ liệu", MsgBoxStyle.Exclamation, "Update version")
                End If
                End

            End Try


        End Try

        ' Must follow the connection step because it queries clsDAL, and it sets the isUseGateWay
        ' value tested on the next line.
        subReadConfigInfo()

        If isUseGateWay = True Then
            subConnectGatewayDB()
        End If

    End Sub

    ''' <summary>
    ''' Mirrors subConnectDB for DBConfigGW.ini. A second failure only leaves this method, so the
    ''' run goes on with clsDALGW unconnected, and Exec_Script_Gateway tries Connect again before
    ''' its scripts.
    ''' </summary>
    Public Sub subConnectGatewayDB()
        subReadConfigDB("DBConfigGW.ini", DBTypeGW, DBServerNameGW, DBDatabaseNameGW, DBUserNameGW, DBPasswordGW)
        clsDALGW = New DBTools.DAL("SQL")
        clsDALGW.DBType = DBTypeGW
        clsDALGW.ServerName = DBServerNameGW
        clsDALGW.DatabaseName = DBDatabaseNameGW
        clsDALGW.UserName = DBUserNameGW
        clsDALGW.Password = DBPasswordGW

        Try
            If Not clsDALGW.isConnected Then
                clsDALGW.Connect()
            End If

        Catch exp As Exception
            If gLang = "EN" Then
                MsgBox("Can't connect Database Gateway", MsgBoxStyle.Exclamation)
            Else
                MsgBox("Không kết nối được với Cơ sở dữ liệu Gateway", MsgBoxStyle.Exclamation)
            End If

            Dim frm As New FormCommon.FrmDBConfig
            frm.DatabaseType = DBTypeGW
            frm.DBServer = DBServerNameGW
            frm.DBName = DBDatabaseNameGW
            frm.DBUser = DBUserNameGW
            frm.DBPass = DBPasswordGW
            frm.FileName = "DBConfigGW.ini"

            frm.Text = "Gateway " & frm.Text
            frm.ShowDialog()
            Try
                subReadConfigDB("DBConfigGW.ini", DBTypeGW, DBServerNameGW, DBDatabaseNameGW, DBUserNameGW, DBPasswordGW)
                clsDALGW.DBType = DBTypeGW
                clsDALGW.ServerName = DBServerNameGW
                clsDALGW.DatabaseName = DBDatabaseNameGW
                clsDALGW.UserName = DBUserNameGW
                clsDALGW.Password = DBPasswordGW

                If Not clsDALGW.isConnected Then
                    clsDALGW.Connect()
                End If

            Catch ex As Exception
                If gLang = "EN" Then
                    MsgBox("Can't connect Database Gateway", MsgBoxStyle.Exclamation)
                Else
                    MsgBox("Không kết nối được với Cơ sở dữ liệu Gateway", MsgBoxStyle.Exclamation)
                End If

                Exit Sub
            End Try

        End Try

    End Sub


    ''' <summary>
    ''' Only "EN" selects en-US; every other value, including empty, selects vi-VN. Only the UI
    ''' culture changes; message texts elsewhere are picked directly from gLang.
    ''' </summary>
    Public Sub subSetLang()
        If gLang = "EN" Then
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
        Else
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("vi-VN")
        End If
    End Sub

    ''' <summary>
    ''' Runs connect, language, update, then relaunch, in that order. Application.Exit is called
    ''' before Shell, and Shell still runs because Exit does not stop this thread.
    ''' </summary>
    <STAThread()>
    Sub Main()
        'main func,
        Application.EnableVisualStyles()

        subConnectDB()
        subSetLang()

        ' Update version
        subUpdateVersion()

        Application.Exit()

        ' Starts IBPSCommunication from the COMMUNICATION_DIR path minimized and without waiting.
        ' This happens on every run, whether or not anything was updated or killed.
        Shell(Path.GetFullPath((gIBPSCommunication_DIR & "\IBPSCommunication.exe").Replace("\"c, Path.DirectorySeparatorChar)), AppWinStyle.MinimizedFocus, False)


    End Sub

    ''' <summary>
    ''' Returns False when the folder is missing or genFileInfo yields nothing. Otherwise it builds
    ''' one UPDATE or INSERT per file line and runs them all through objDAL.ExecNonQueries. The
    ''' existence check always uses clsDAL, whichever connection objDAL is.
    ''' </summary>
    Function subUpdateFileInfo(ByVal sVERSION_TYPE As String, ByVal sPath As String, ByVal objDAL As DBTools.DAL) As Boolean
        Dim oVer As New clsVersion
        Dim dtb As DataTable
        Dim arrFi() As String
        Dim arrSQL() As String
        Dim arrT() As String
        Try
            If Not Directory.Exists(sPath) Then
                Call subWriteLog("UPDATER.subUpdateFileInfo", "Không ton tai thu muc: '" & sPath & "'")

                Return False
            Else

                arrSQL = Nothing
                arrFi = oVer.genFileInfo(sPath)
                If arrFi Is Nothing OrElse arrFi.Length <= 0 Then
                    Return False
                End If
                ReDim arrSQL(arrFi.Length - 1)
                For i As Integer = 0 To arrFi.Length - 1
                    dtb = New DataTable
                    ' Each line is read as name, version, size, created and modified. Fields are
                    ' pasted into the SQL as they are, so name and version must already carry any
                    ' quotes they need. Empty fields are dropped, which shifts later fields left.
                    arrT = arrFi(i).Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                    dtb = clsDAL.ExecQuery("SELECT * FROM TBLCI_VERSION WHERE VERSION_TYPE='" & sVERSION_TYPE & "' AND FILE_NAME=" & arrT(0).Trim & " AND FILE_VERSION=" & arrT(1).Trim, "tbl")
                    If dtb.Rows.Count > 0 Then
                        arrSQL(i) = "UPDATE TBLCI_VERSION SET FILE_SIZE=" & arrT(2).Trim & ", FILE_CREATED=" & arrT(3).Trim & ", FILE_MODIFIED=" & arrT(4).Trim & " WHERE VERSION_TYPE='" & sVERSION_TYPE & "' AND FILE_NAME=" & arrT(0).Trim & " AND FILE_VERSION=" & arrT(1).Trim
                    Else
                        ' The whole line is used as the value list, so it must hold exactly five
                        ' comma-separated values matching the columns after VERSION_TYPE.
                        arrSQL(i) = "INSERT INTO TBLCI_VERSION(VERSION_TYPE, FILE_NAME, FILE_VERSION, FILE_SIZE, FILE_CREATED, FILE_MODIFIED) VALUES ('" & sVERSION_TYPE & "'," & arrFi(i) & ")"
                    End If

                    If Not dtb Is Nothing Then
                        dtb = Nothing
                    End If
                Next

                If Not objDAL.isConnected Then
                    objDAL.Connect()
                End If
                ' Connects objDAL only here, after all lookups, so the lookups above depend on
                ' clsDAL already being open.
                Return objDAL.ExecNonQueries(arrSQL, True)

            End If
        Catch ex As Exception
            Call subWriteLog("UPDATER.subUpdateFileInfo", ex.Message)
            Return False
        Finally

        End Try
    End Function


End Module
