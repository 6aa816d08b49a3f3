namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
  public partial class ViewReports
  {
    protected global::System.Web.UI.HtmlControls.HtmlHead Head1;
    protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    protected global::System.Web.UI.WebControls.Button btnClose;
    protected global::CrystalDecisions.Web.CrystalReportViewer crvBaoCao;
    protected global::System.Web.UI.WebControls.HiddenField hidBack_URL;
    protected global::System.Web.UI.WebControls.Button btnClose1;
  }
}
