namespace CITAD.Web.Popup
{
    public partial class frmCurrency
    {
        protected global::System.Web.UI.HtmlControls.HtmlHead Head1;
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::System.Web.UI.WebControls.Label lblCode;
        protected global::System.Web.UI.WebControls.Label lblName;
        protected global::System.Web.UI.WebControls.ListBox lsb;
        protected global::System.Web.UI.WebControls.Button btnChon;
        protected global::System.Web.UI.WebControls.Button btnDong;
    }
}
