Imports System.Collections
Imports System.Data
Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports Xunit

''' <summary>003 clsBaoCao: builds the report that 013's XemBaoCao page shows, from the request's BAOCAO folder.</summary>
Public Class BaoCaoTests
    ''' <summary>A request for the report page, as the web host hands it: paths map under a temp site root.</summary>
    Private Class ReportPageRequest
        Inherits SimpleWorkerRequest
        ''' <summary>
        ''' The site root sits under the temp folder. MapPath below simply appends the virtual path
        ''' to it, so "/Modules/ViewReport/BAOCAO/x.rpt" becomes Root &amp;
        ''' "/Modules/ViewReport/BAOCAO/x.rpt", which is the exact path the first test asserts.
        ''' </summary>
        Public Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "citad-site")
        Public Sub New()
            MyBase.New("/", Root, "XemBaoCao.aspx", "", New StringWriter())
        End Sub
        ''' <summary>
        ''' The request claims to come from the report page, so anything resolved relative to the
        ''' current page falls under /Modules/ViewReport.
        ''' </summary>
        Public Overrides Function GetUriPath() As String
            Return "/Modules/ViewReport/XemBaoCao.aspx"
        End Function
        Public Overrides Function GetFilePath() As String
            Return GetUriPath()
        End Function
        Public Overrides Function MapPath(ByVal virtualPath As String) As String
            Return Root & virtualPath
        End Function
    End Class

    Public Class LogRow
        Public Property USERID As String
        Public Property LOGINAT As String
    End Class

    Private Shared Function Build(ByVal make As Func(Of BAOCAO_20.clsBaoCao, ReportDocument)) As ReportDocument
        Dim report As New BAOCAO_20.clsBaoCao()
        ' These AppDomain data keys give the hosting runtime "/" as the application's virtual
        ' root, mapped to the temp site root. Without them, a worker request outside a real host
        ' has no application path to map against.
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        AppDomain.CurrentDomain.SetData(".appPath", ReportPageRequest.Root & "/")
        ' The current context exists only while make runs and is cleared in Finally. A build that
        ' throws therefore still leaves no request behind for the next test.
        HttpContext.Current = New HttpContext(New ReportPageRequest())
        Try
            Return make(report)
        Finally
            HttpContext.Current = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rendering through a viewer makes the tests check the HTML a page would show, not the report
    ''' object's internals.
    ''' </summary>
    Private Shared Function Shown(ByVal rpt As ReportDocument) As String
        Dim viewer As New CrystalReportViewer()
        viewer.ReportSource = rpt
        Dim sw As New StringWriter()
        viewer.RenderControl(New HtmlTextWriter(sw))
        Return sw.ToString()
    End Function

    <Fact>
    Public Sub ReportFromDataSetLoadsTemplateBesideThePageAndShowsRowsAndParameters()
        Dim ds As New DataSet()
        Dim tbl = ds.Tables.Add("LOG")
        tbl.Columns.Add("USERID")
        tbl.Rows.Add("admin01")
        Dim rpt = Build(Function(r) r.fcnReportFromDataSet("rptUserLog.rpt", ds, New String() {"pr_TieuDe"}, New String() {"NHAT KY"}))
        Assert.Equal(ReportPageRequest.Root & "/Modules/ViewReport/BAOCAO/rptUserLog.rpt", rpt.FileName)
        Dim html = Shown(rpt)
        Assert.Contains("<th>pr_TieuDe</th><td>NHAT KY</td>", html)
        Assert.Contains("<td>admin01</td>", html)
    End Sub

    <Fact>
    Public Sub ReportFromObjectShowsEachItemsProperties()
        Dim list As New ArrayList()
        list.Add(New LogRow With {.USERID = "teller2", .LOGINAT = "20261214"})
        Dim rpt = Build(Function(r) r.fcnReportFromObject("rptUserLog.rpt", list))
        Dim html = Shown(rpt)
        Assert.Contains("<th>USERID</th><th>LOGINAT</th>", html)
        Assert.Contains("<td>teller2</td><td>20261214</td>", html)
    End Sub

    <Fact>
    Public Sub BlankReportNameLoadsNoTemplate()
        ' A name of only spaces, passed with no parameter lists, must leave FileName as Nothing,
        ' meaning no template was loaded.
        Dim rpt = Build(Function(r) r.fcnReportFromDataSet("  ", Nothing))
        Assert.Null(rpt.FileName)
    End Sub
End Class
