namespace CITAD.Web
{
    public partial class error
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.Image imgWarning;

        protected global::System.Web.UI.WebControls.Label lblMessage;

        protected global::System.Web.UI.WebControls.Label lblListMessage;

        protected global::System.Web.UI.WebControls.Button btnRetry;
    }
}
