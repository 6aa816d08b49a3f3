Imports System.Data.OracleClient
Imports System.IO
Imports System.Reflection
Imports Xunit
Imports IBPSCommunication

''' <summary>
''' What the tests of the gateway program (006) share: the database stand-in (scripts/db.sh), the
''' settings files the program reads from its working folder, and the members of its module
''' mdlCommon, which the tests reach as the program's own code does.
''' </summary>
Friend Module GatewayProgramHelpers
    Friend Const ANY As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance
    Friend ReadOnly tModule As Type = GetType(objCom).Assembly.GetType("IBPSCommunication.mdlCommon")

    ''' <summary>Starts the database stand-in and opens a connection to one of its schemas.</summary>
    Friend Function OpenDatabase(ByVal sSchema As String) As OracleConnection
        Dim root As String = Path.GetDirectoryName(GetType(GatewayProgramHelpers).Assembly.Location)
        Do Until File.Exists(Path.Combine(root, "scripts", "db.sh"))
            root = Path.GetDirectoryName(root)
        Loop
        Using p As Process = Process.Start(New ProcessStartInfo("bash", "scripts/db.sh start") With {.WorkingDirectory = root, .UseShellExecute = False})
            p.WaitForExit()
        End Using
        Dim db As New OracleConnection("Data Source=127.0.0.1:3307/" & sSchema & ";User Id=citad;Password=citad")
        db.Open()
        Return db
    End Function

    ''' <summary>Writes a database settings file (DBConfig.ini, DBConfigGW.ini) as scripts/start-ibps.sh does.</summary>
    Friend Sub WriteDBConfig(ByVal sFile As String, ByVal sSchema As String)
        File.WriteAllText(sFile, "[DATABASE]" & vbLf & "DBType=ORA" & vbLf & "Server=127.0.0.1" & vbLf &
                          "Database=127.0.0.1:3307/" & sSchema & vbLf & "User=citad" & vbLf & "Password=citad" & vbLf)
    End Sub

    Friend Function Run(ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Return tModule.GetMethod(sName, ANY).Invoke(Nothing, args)
    End Function

    Friend Function Field(ByVal sName As String) As Object
        Return tModule.GetField(sName, ANY).GetValue(Nothing)
    End Function

    ''' <summary>Runs SQL with :p0, :p1 ... bound to the values; returns the first value read.</summary>
    Friend Function Sql(ByVal db As OracleConnection, ByVal sText As String, ByVal ParamArray values() As Object) As Object
        Using cmd As New OracleCommand(sText, db)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.Add(New OracleParameter(":p" & i, values(i)))
            Next
            If sText.StartsWith("SELECT") Then Return cmd.ExecuteScalar()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function
End Module

''' <summary>
''' The gateway program (006) in its working folder as scripts/start-ibps.sh makes it
''' (scripts/gateway-ini.sh, here over a temporary folder that holds the site root CITAD and the
''' program's folder COMMUNICATION of a version run), with its main window and its gateway jobs
''' (clsGWCITAD) set up as the program does when USE_GATEWAY is on.
''' </summary>
Public MustInherit Class GatewayWorkingFolder
    Implements IClassFixture(Of DisplayFixture), IDisposable

    Protected ReadOnly m_sDir As String = Path.Combine(Path.GetTempPath(), "citad_gw_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_sCwd As String = Environment.CurrentDirectory
    Private ReadOnly m_sRoot As String = Path.GetDirectoryName(GetType(GatewayWorkingFolder).Assembly.Location)
    Protected ReadOnly m_frm As frmCommunication
    Protected ReadOnly m_db As OracleConnection
    Protected ReadOnly m_dbGW As OracleConnection

    Protected Sub New()
        m_db = OpenDatabase("CITAD")
        m_dbGW = OpenDatabase("CITADGW")
        Do Until File.Exists(Path.Combine(m_sRoot, "scripts", "gateway-ini.sh"))
            m_sRoot = Path.GetDirectoryName(m_sRoot)
        Loop
        Directory.CreateDirectory(Path.Combine(m_sDir, "CITAD"))
        Directory.CreateDirectory(Path.Combine(m_sDir, "COMMUNICATION"))
        Assert.Equal(0, Script("scripts/gateway-ini.sh"))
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

    ''' <summary>
    ''' Drops a core-system file in GTW/OUTGOING: one high-value credit order of the 01CIOCS layout.
    ''' </summary>
    Protected Sub DropCoreFile(ByVal sName As String, ByVal sDate As String, ByVal sRel As String)
        File.WriteAllText(Path.Combine(m_sDir, "GTW", "OUTGOING", sName), "|003201001|012" & sDate & "|110" & sRel & "|02101202001|02201301001|00701202001|01901301001" &
                          "|026VND|027150000|028Nguyen Van A|0301234567|031Tran Van B|0337654321|034Thanh toan hang|03630|037100|" & vbCrLf)
    End Sub

    ''' <summary>Deletes what the import of such a file wrote to both databases.</summary>
    Protected Sub DeleteCoreOrder(ByVal sName As String, ByVal sRel As String)
        Sql(m_db, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE RELATION_NO = :p0", sRel)
        Sql(m_dbGW, "DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = :p0", sRel)
        Sql(m_dbGW, "DELETE FROM TBLFILES_GTW WHERE FILE_NAME = :p0", sName)
    End Sub

    ''' <summary>Runs a script of the checkout on this working folder; returns its exit code.</summary>
    Protected Function Script(ByVal sArgs As String) As Integer
        Dim psi As New ProcessStartInfo("bash", sArgs) With {.WorkingDirectory = m_sRoot, .UseShellExecute = False}
        psi.EnvironmentVariables("CITAD_GATEWAY_RUN") = m_sDir
        Using p As Process = Process.Start(psi)
            Assert.True(p.WaitForExit(180000))
            Return p.ExitCode
        End Using
    End Function
End Class
