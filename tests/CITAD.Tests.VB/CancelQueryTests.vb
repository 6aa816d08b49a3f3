Imports System.IO
Imports System.Web
Imports Xunit
Imports CITAD.Core.Domain
Imports CITAD.Data
Imports CITAD.WEB.VB

''' <summary>
''' The shared helpers of 014 that need no page host, against the database stand-in (scripts/db.sh):
''' the no-response list query (clsNoResponse.fcnCreateSql) and the cancel-order look-ups of
''' KiemSoatLenhHuyGiaoDich and TaoLenhHuyGiaoDich. 009 reads its settings from the program's config
''' file, so each test runs in an application domain of its own with such a file.
''' </summary>
Public Class CancelQueryTests
    Private Const CI_ID As Long = 1202001
    Private Const CI_DATE As String = "20261214"
    Private Const ORG_KEY As String = "LF99T0001"
    Private Const CANCEL_KEY As String = "LC99T0001"
    Private Const OLD_CANCEL_KEY As String = "LC99T0002"
    Private Const RESPONSE As String = "9123"

    <Fact>
    Public Sub NoResponseListOffersResendOnlyForType0()
        Assert.Equal("0:1|1:0|2:0", Run(AddressOf NoResponseLists))
    End Sub

    <Fact>
    Public Sub ApproveCancelFindsTheOrderBySerialNoOrg()
        Assert.Equal("1:S9001:101001", Run(AddressOf ApproveCancelInfo))
    End Sub

    <Fact>
    Public Sub CreateCancelFindsTheOrderByEitherKey()
        Assert.Equal("S9001|S9001|0", Run(AddressOf CreateCancelInfo))
    End Sub

    Private Shared Sub NoResponseLists()
        Dim result As String = ""
        WithOrder(Sub(page)
                      For t As Byte = 0 To 2
                          Dim ds As DataSet = New clsDAL().fcnExecQuery(page.fcnCreateSql(t))
                          result &= If(t = 0, "", "|") & t & ":" & ds.Tables(0).Select("MSG_KEY = '" & ORG_KEY & "'").Length
                      Next
                  End Sub)
        AppDomain.CurrentDomain.SetData("result", result)
    End Sub

    Private Shared Sub ApproveCancelInfo()
        Dim result As String = ""
        WithOrder(Sub(page)
                      Dim dt As DataTable = KiemSoatLenhHuyGiaoDich.fcnGet_Info_From_TBLTRANSACTIONMSG_ORG_TBLCANCEL_TRX(CANCEL_KEY)
                      result = dt.Rows.Count & ":" & dt.Rows(0)("SERIAL_NO").ToString() & ":" & dt.Rows(0)("TRX_TYPE").ToString()
                  End Sub)
        AppDomain.CurrentDomain.SetData("result", result)
    End Sub

    Private Shared Sub CreateCancelInfo()
        Dim result As String = ""
        WithOrder(Sub(page)
                      result = TaoLenhHuyGiaoDich.fcnGet_Info_From_TBLTRANSACTIONMSG_ORG_TBLCANCEL_TRX(ORG_KEY).Rows(0)("SERIAL_NO").ToString() _
                          & "|" & TaoLenhHuyGiaoDich.fcnGet_Info_From_TBLTRANSACTIONMSG_ORG_TBLCANCEL_TRX(OLD_CANCEL_KEY, False).Rows(0)("SERIAL_NO").ToString() _
                          & "|" & TaoLenhHuyGiaoDich.fcnGet_Info_From_TBLTRANSACTIONMSG_ORG_TBLCANCEL_TRX(ORG_KEY, False).Rows.Count
                  End Sub)
        AppDomain.CurrentDomain.SetData("result", result)
    End Sub

    ''' <summary>
    ''' Runs the action on a no-response page with a web context of this bank's business day and, in the database, one
    ''' outgoing order left without response (resendable code, queue row 'P'), a cancel request for it
    ''' as DetailCancel makes it (own serial, SERIAL_NO_ORG = the order's) and one of the older form
    ''' (SERIAL_NO = the order's); the rows are removed afterwards. 009's session factory is built
    ''' first, from this domain's config file, then the page, then the context: under Mono a page or a
    ''' web context turns the config reads to the web application's own.
    ''' </summary>
    Private Shared Sub WithOrder(ByVal action As Action(Of clsNoResponse))
        Dim dal As New clsDAL()
        Dim page As New clsNoResponse()
        HttpContext.Current = New HttpContext(New HttpRequest("", "http://127.0.0.1/", ""), New HttpResponse(New StringWriter()))
        HttpContext.Current.Application("gstrCI_ID") = CI_ID.ToString()
        HttpContext.Current.Application("gstrCI_Date") = CI_DATE
        RemoveRows()
        Dim orgs As New TBLTRANSACTIONMSG_ORGModule()
        orgs.BeginTransaction()
        Dim org As New TBLTRANSACTIONMSG_ORG(ORG_KEY)
        org.TRX_TYPE = "101001" : org.O_CI_ID = CI_ID : org.R_CI_ID = 1101014 : org.SERIAL_NO = "S9001"
        org.TRX_DATE = CI_DATE : org.PROCESS = 9 : org.TRX_STATUS = "110100010000000" : org.RESPONSE_CODE = RESPONSE
        orgs.Save(org)
        Dim code As New TBLLISTRESPONSECODE(RESPONSE)
        code.RESEND = "T"
        Call New TBLLISTRESPONSECODEModule().Save(code)
        Dim queue As New TBLMESSAGE_QUEUE(New TBLMESSAGE_QUEUE.DomainObjectID(ORG_KEY, "101001"))
        queue.PROCESS = "P"
        Call New TBLMESSAGE_QUEUEModule().Save(queue)
        Call New TBLCANCEL_TRXModule().Save(NewCancel(CANCEL_KEY, "C9001"))
        Call New TBLCANCEL_TRXModule().Save(NewCancel(OLD_CANCEL_KEY, "S9001"))
        orgs.Commit()
        Try
            action(page)
        Finally
            RemoveRows()
        End Try
    End Sub

    Private Shared Function NewCancel(ByVal key As String, ByVal serial As String) As TBLCANCEL_TRX
        Dim c As New TBLCANCEL_TRX(key)
        c.SERIAL_NO = serial : c.SERIAL_NO_ORG = "S9001" : c.TRX_DATE = CI_DATE
        Return c
    End Function

    Private Shared Sub RemoveRows()
        Dim orgs As New TBLTRANSACTIONMSG_ORGModule()
        orgs.Clear()
        orgs.BeginTransaction()
        orgs.Delete(ORG_KEY)
        Call New TBLLISTRESPONSECODEModule().Delete(RESPONSE)
        Call New TBLMESSAGE_QUEUEModule().Delete(New TBLMESSAGE_QUEUE.DomainObjectID(ORG_KEY, "101001"))
        Call New TBLCANCEL_TRXModule().Delete(CANCEL_KEY)
        Call New TBLCANCEL_TRXModule().Delete(OLD_CANCEL_KEY)
        orgs.Commit()
        orgs.Clear()
    End Sub

    ''' <summary>Starts the database and runs the step with a config file that points 009 at it.</summary>
    Private Shared Function Run(ByVal [step] As CrossAppDomainDelegate) As String
        Dim dir As String = Path.GetDirectoryName(GetType(CancelQueryTests).Assembly.Location)
        Dim root As String = dir
        While Not File.Exists(Path.Combine(root, "scripts", "db.sh"))
            root = Path.GetDirectoryName(root)
        End While
        Dim psi As New Diagnostics.ProcessStartInfo("bash", "scripts/db.sh start") With {.WorkingDirectory = root, .UseShellExecute = False}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
        Dim config As String = Path.Combine(dir, "CancelQueryTests.config")
        File.WriteAllText(config, "<configuration><appSettings>" _
            & "<add key='dialect' value='ORACLE'/><add key='server' value=''/>" _
            & "<add key='initial_catalog' value='127.0.0.1:3307/CITAD'/><add key='user_id' value='citad'/>" _
            & "<add key='password' value='" & Global.CITAD.MaHoa.clsMaHoa.Encrypt("citad", True) & "'/>" _
            & "<add key='isolation' value='ReadCommitted'/><add key='default_schema' value='CITAD'/>" _
            & "</appSettings></configuration>")
        Dim domain As AppDomain = AppDomain.CreateDomain("CancelQueryTests", Nothing, New AppDomainSetup With {.ApplicationBase = dir, .ConfigurationFile = config})
        Try
            domain.DoCallBack([step])
            Return CStr(domain.GetData("result"))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function
End Class
