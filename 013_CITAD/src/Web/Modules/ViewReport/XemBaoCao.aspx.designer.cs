namespace CITAD.Web.Modules.ViewReport
{
    public partial class XemBaoCao
    {
        protected global::System.Web.UI.WebControls.Button btnClose;

        protected global::CrystalDecisions.Web.CrystalReportViewer crvBaoCao;

        protected global::System.Web.UI.WebControls.Button btnClose1;

        protected global::System.Web.UI.WebControls.HiddenField hidBack_URL;
    }
}
