Imports System.Data.OracleClient
Imports System.IO
Imports Xunit
Imports IBPSCommunication

''' <summary>
''' The gateway's own jobs (clsGWCITAD) as the main window sets them up when USE_GATEWAY is on
''' (gateway database, clsGWCITAD, subInitGW) and as its timer's background worker runs them, with
''' the seeded gateway settings (file-based import and export, folders under the program's working
''' folder) against the database stand-in.
''' </summary>
Public Class GatewayJobsTests
    Implements IClassFixture(Of DisplayFixture), IDisposable

    Private ReadOnly m_sDir As String = Path.Combine(Path.GetTempPath(), "citad_gw_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_sCwd As String = Environment.CurrentDirectory
    Private ReadOnly m_frm As frmCommunication
    Private ReadOnly m_db As OracleConnection
    Private ReadOnly m_dbGW As OracleConnection

    Public Sub New()
        m_db = OpenDatabase("CITAD")
        m_dbGW = OpenDatabase("CITADGW")
        Directory.CreateDirectory(m_sDir)
        WriteDBConfig(Path.Combine(m_sDir, "DBConfig.ini"), "CITAD")
        WriteDBConfig(Path.Combine(m_sDir, "DBConfigGW.ini"), "CITADGW")
        ' The program's working folder: its settings files and the gateway folders (GTW/...).
        Environment.CurrentDirectory = m_sDir
        m_frm = New frmCommunication()
        Assert.True(m_frm.fcnConnectDB())
        Run("subReadConfigInfo")
        Assert.Equal("1", Field("gUseGateway"))
        Assert.True(m_frm.fcnConnectGatewayDB())
        Dim gw As New clsGWCITAD("", "")
        Assert.True(gw.subInitGW())
        gw.subSetGWParam()
        tModule.GetField("objGWCITAD", ANY).SetValue(Nothing, gw)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tModule.GetField("objGWCITAD", ANY).SetValue(Nothing, Nothing)
        Environment.CurrentDirectory = m_sCwd
        m_frm.Dispose()
        m_db.Dispose()
        m_dbGW.Dispose()
        Directory.Delete(m_sDir, True)
    End Sub

    <Fact>
    Public Sub CoreOrderFileReachesCitadThroughTheGatewayTable()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sRel As String = "GW" & Now.ToString("HHmmssfff")
        Dim sName As String = "CIOCS" & sDate & Now.ToString("mmss")
        ' A high-value credit order of the bank's core system, one line of the 01CIOCS layout.
        Dim sOut As String = Path.Combine(m_sDir, "GTW", "OUTGOING")
        Directory.CreateDirectory(sOut)
        File.WriteAllText(Path.Combine(sOut, sName), "|003201001|012" & sDate & "|110" & sRel & "|02101202001|02201301001|00701202001|01901301001" &
                          "|026VND|027150000|028Nguyen Van A|0301234567|031Tran Van B|0337654321|034Thanh toan hang|03630|037100|" & vbCrLf)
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
            Sql(m_db, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE RELATION_NO = :p0", sRel)
            Sql(m_dbGW, "DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = :p0", sRel)
            Sql(m_dbGW, "DELETE FROM TBLFILES_GTW WHERE FILE_NAME = :p0", sName)
        End Try
    End Sub
End Class
