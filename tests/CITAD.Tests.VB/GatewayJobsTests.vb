Imports System.Data.OracleClient
Imports System.IO
Imports Xunit
Imports IBPSCommunication

''' <summary>
''' The gateway's own jobs (clsGWCITAD) as the main window sets them up when USE_GATEWAY is on
''' (gateway database, clsGWCITAD, subInitGW) and as its timer's background worker runs them, with
''' the seeded gateway settings (file-based import and export, folders under the program's working
''' folder: GatewayWorkingFolder) against the database stand-in.
''' </summary>
Public Class GatewayJobsTests
    Inherits GatewayWorkingFolder

    <Fact>
    Public Sub CoreOrderFileReachesCitadThroughTheGatewayTable()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sRel As String = "GW" & Now.ToString("HHmmssfff")
        Dim sName As String = "CIOCS" & sDate & Now.ToString("mmss")
        ' A high-value credit order of the bank's core system, one line of the 01CIOCS layout.
        Dim sOut As String = Path.Combine(m_sDir, "GTW", "OUTGOING")
        DropCoreFile(sName, sDate, sRel)
        Try
            m_frm.subCore2CI()
            ' The file went to the backup folder of the day, its order through the gateway table
            ' (passed on: 02) into CITAD's orders, waiting there for the first step.
            Assert.True(File.Exists(Path.Combine(sOut, "BACKUP", sDate, sName)))
            Assert.False(File.Exists(Path.Combine(sOut, sName)))
            Assert.Equal("02", Sql(m_dbGW, "SELECT CHECK_CODE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = :p0", sRel))
            Assert.Equal("03", Sql(m_dbGW, "SELECT FILE_STATUS FROM TBLFILES_GTW WHERE FILE_NAME = :p0", sName))
            Assert.Equal("1202001/1301001/150000/Tran Van B/1/0", Sql(m_db, "SELECT O_CI_ID || '/' || R_CI_ID || '/' || AMOUNT || '/' || RV_NAME || '/' || PROCESS || '/' || GTW_FLAG FROM TBLTRANSACTIONMSG_ORG WHERE RELATION_NO = :p0", sRel))
        Finally
            DeleteCoreOrder(sName, sRel)
        End Try
    End Sub

    <Fact>
    Public Sub CoreFileWithAnUnreadableAmountIsSetAsideAndItsResultLogged()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sRel As String = "GW" & Now.ToString("HHmmssfff")
        Dim sName As String = "CIOCS" & sDate & Now.ToString("mmss")
        Dim sOut As String = Path.Combine(m_sDir, "GTW", "OUTGOING")
        ' The core order of DropCoreFile, with a decimal amount.
        DropCoreFile(sName, sDate, sRel)
        File.WriteAllText(Path.Combine(sOut, sName), File.ReadAllText(Path.Combine(sOut, sName)).Replace("|027150000|", "|0271500.50|"))
        Try
            m_frm.subCore2CI()
            ' The file leaves the folder for the error folder of the day, so later runs read on.
            Assert.False(File.Exists(Path.Combine(sOut, sName)))
            Assert.True(File.Exists(Path.Combine(sOut, "ERROR", sDate, sName)))
            Assert.Equal("01", Sql(m_dbGW, "SELECT FILE_STATUS FROM TBLFILES_GTW WHERE FILE_NAME = :p0", sName))
        Finally
            DeleteCoreOrder(sName, sRel)
        End Try
    End Sub

    <Fact>
    Public Sub CoreFileOfTheAutomaticImportGoesToTheBackupFolder()
        ' A bank whose core system also drops its files in GTW/OUTGOING_APP, read by the automatic
        ' import that the same job runs after the plain one.
        Dim sCode As Object = Field("gBANK_CODE")
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sRel As String = "GA" & Now.ToString("HHmmssfff")
        Dim sName As String = "CIOCS" & sDate & Now.ToString("mmss")
        Dim sApp As String = Path.Combine(m_sDir, "GTW", "OUTGOING_APP")
        DropCoreFile(sName, sDate, sRel)
        File.Move(Path.Combine(m_sDir, "GTW", "OUTGOING", sName), Path.Combine(sApp, sName))
        tModule.GetField("gBANK_CODE", ANY).SetValue(Nothing, "79614001")
        Try
            m_frm.subCore2CI()
            ' Read once, the file leaves the folder for the backup folder of the day, and its
            ' result is logged under its name.
            Assert.False(File.Exists(Path.Combine(sApp, sName)))
            Assert.True(File.Exists(Path.Combine(sApp, "BACKUP", sDate, sName)))
            Assert.Equal("03", Sql(m_dbGW, "SELECT FILE_STATUS FROM TBLFILES_GTW WHERE FILE_NAME = :p0", sName))
        Finally
            tModule.GetField("gBANK_CODE", ANY).SetValue(Nothing, sCode)
            DeleteCoreOrder(sName, sRel)
        End Try
    End Sub

    <Fact>
    Public Sub OrderCitadAlreadyHoldsIsRejectedWithItsCodeInTheErrorDetail()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sRel As String = "GW" & Now.ToString("HHmmssfff")
        Dim sName As String = "CIOCS" & sDate & Now.ToString("mmss")
        ' CITAD already holds an order of the bank under this relation number for the day.
        Sql(m_db, "INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, TRX_DATE, RELATION_NO, O_CI_ID) VALUES (:p0, :p1, :p2, '1202001')", sRel, sDate, sRel)
        DropCoreFile(sName, sDate, sRel)
        Try
            m_frm.subCore2CI()
            ' The error detail holds the code as the monitoring pages join it to the code list.
            Assert.Equal("1514", Sql(m_dbGW, "SELECT ERRORMSG FROM FILEERRORDETAIL WHERE FILE_NAME = :p0", sName))
        Finally
            Sql(m_dbGW, "DELETE FROM FILEERRORDETAIL WHERE FILE_NAME = :p0", sName)
            DeleteCoreOrder(sName, sRel)
        End Try
    End Sub

    <Fact>
    Public Sub ReplyThatCannotBeSealedForTheGatewayStaysInCitad()
        ' An approved reply to the bank that names no date of the letter it answers: the gateway
        ' row can't be made, so none is written and the reply waits, not flagged as passed on.
        Dim sKey As String = "LX" & Now.ToString("HHmmssfff")
        Sql(m_db, "INSERT INTO TBLLETTER_MSGX (MSG_KEY, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID, RESPONSE_CODE, TRX_STATUS, PROCESS, GTW_FLAG, MAC, LET_O_CI_ID, LET_SERIAL_NO, LET_TRX_TYPE) " &
            "VALUES (:p0, '106002', :p1, :p2, 1301001, 1202001, '1000', '110001000000100', 7, '0', 'M', 1202001, '00000001', '106001')", sKey, Field("gTRX_DATE"), sKey.Substring(3))
        Try
            m_frm.subLetterCI2Core()
            Assert.Equal(0, CInt(Sql(m_dbGW, "SELECT COUNT(*) FROM TBLLETTERMSGX_GTW WHERE SERIAL_NO = :p0", sKey.Substring(3))))
            Assert.Equal("0", Sql(m_db, "SELECT GTW_FLAG FROM TBLLETTER_MSGX WHERE MSG_KEY = :p0", sKey))
        Finally
            Sql(m_db, "DELETE FROM TBLLETTER_MSGX WHERE MSG_KEY = :p0", sKey)
            Sql(m_dbGW, "DELETE FROM TBLLETTERMSGX_GTW WHERE SERIAL_NO = :p0", sKey.Substring(3))
        End Try
    End Sub

    <Fact>
    Public Sub CoreFileJobIsFreeAgainAfterAFailedRun()
        ' A bank code too short for the branch test makes the run throw; the next tick must still
        ' find the job free.
        Dim sCode As Object = Field("gBANK_CODE")
        tModule.GetField("gBANK_CODE", ANY).SetValue(Nothing, "0120")
        Try
            Assert.ThrowsAny(Of Exception)(Sub() m_frm.subCore2CI())
            Assert.True(CBool(GetType(frmCommunication).GetField("isCore2CI", ANY).GetValue(m_frm)))
        Finally
            tModule.GetField("gBANK_CODE", ANY).SetValue(Nothing, sCode)
        End Try
    End Sub

    <Fact>
    Public Sub ExportedFileIsLoggedWithItsAfternoonTime()
        ' The core system's files kept in one folder both ways (the gateway settings dialog), an
        ' order for the bank waiting in the gateway table, and the clock in the afternoon.
        Dim gw As clsGWCITAD = CType(Field("objGWCITAD"), clsGWCITAD)
        gw._PATH_FILE_OUTGOING = gw._PATH_FILE_INCOMING
        Dim sZone As String = Environment.GetEnvironmentVariable("TZ")
        Dim iHours As Integer = 15 - DateTime.UtcNow.Hour
        If iHours > 14 Then iHours -= 24
        Environment.SetEnvironmentVariable("TZ", "Etc/GMT" & If(iHours > 0, "-", "+") & Math.Abs(iHours))
        System.TimeZoneInfo.ClearCachedData()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sRel As String = "GW" & Now.ToString("HHmmssfff")
        Sql(m_dbGW, "INSERT INTO TBLTRANSACTIONMSG_GTW (TRX_DATE, TRX_TYPE, SERIAL_NO, RELATION_NO, O_CI_CODE, R_CI_CODE, O_INDIRECT_CODE, R_INDIRECT_CODE, CURRENCY, AMOUNT, CHECK_CODE, TYPE_FLAG) " &
            "VALUES (:p0, '201001', :p1, :p2, '01301001', :p3, '01301001', :p3, 'VND', '150000', '05', '0')", sDate, sRel.Substring(3), sRel, Field("gBANK_CODE"))
        Try
            m_frm.subExportGW2Core()
            Dim sName As String = CStr(Sql(m_dbGW, "SELECT FILE_NAME FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = :p0", sRel))
            Dim sFile As String = Path.Combine(gw._PATH_FILE_INCOMING, sDate, sName)
            Assert.True(File.Exists(sFile))
            Assert.Equal(File.GetCreationTime(sFile).ToString("yyyyMMddHHmmss"), Sql(m_dbGW, "SELECT CREATE_TIME FROM TBLFILES_GTW WHERE FILE_NAME = :p0", sName))
        Finally
            Environment.SetEnvironmentVariable("TZ", sZone)
            System.TimeZoneInfo.ClearCachedData()
            Sql(m_dbGW, "DELETE FROM TBLFILES_GTW WHERE FILE_NAME = (SELECT FILE_NAME FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = :p0)", sRel)
            Sql(m_dbGW, "DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = :p0", sRel)
        End Try
    End Sub
End Class
