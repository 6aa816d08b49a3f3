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
End Class
