namespace CITAD.Web
{
    public partial class CITAD
    {
        protected global::System.Web.UI.HtmlControls.HtmlHead Head1;

        protected global::System.Web.UI.WebControls.Image img;

        protected global::System.Web.UI.WebControls.Label lblLoadingTitle;

        protected global::System.Web.UI.WebControls.Image imgLoading;

        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.HyperLink hlkHome;

        protected global::System.Web.UI.WebControls.Label lblCIDate;

        protected global::System.Web.UI.WebControls.HyperLink hlkLogo;

        protected global::System.Web.UI.WebControls.Label lblBannerTitle;

        protected global::System.Web.UI.WebControls.Label lblUserID;

        protected global::System.Web.UI.WebControls.LinkButton lbtLogout;

        protected global::System.Web.UI.WebControls.Label lblLogout;

        protected global::System.Web.UI.WebControls.Menu mnuMain;

        protected global::System.Web.UI.WebControls.LinkButton linkLang;

        protected global::System.Web.UI.WebControls.Panel pnlFormTitle;

        protected global::System.Web.UI.WebControls.Label lblFormTitle;

        protected global::System.Web.UI.WebControls.ContentPlaceHolder ContentPlaceHolder1;
    }
}
