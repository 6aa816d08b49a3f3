namespace CITAD.Web.Popup
{
    public partial class frmNDKT
    {
        protected global::System.Web.UI.HtmlControls.HtmlHead Head1;
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.HtmlControls.HtmlTable tblSearch;
        protected global::System.Web.UI.HtmlControls.HtmlTableRow Tr1;
        protected global::System.Web.UI.HtmlControls.HtmlTableCell Td1;
        protected global::System.Web.UI.WebControls.Label lblMa;
        protected global::System.Web.UI.HtmlControls.HtmlTableCell Td2;
        protected global::System.Web.UI.WebControls.TextBox txtMa;
        protected global::System.Web.UI.HtmlControls.HtmlTableRow Tr2;
        protected global::System.Web.UI.HtmlControls.HtmlTableCell Td4;
        protected global::System.Web.UI.WebControls.Label lblTen;
        protected global::System.Web.UI.HtmlControls.HtmlTableCell Td5;
        protected global::System.Web.UI.WebControls.TextBox txtTen;
        protected global::System.Web.UI.HtmlControls.HtmlTableCell Td3;
        protected global::System.Web.UI.WebControls.Button btnSearch;
        protected global::System.Web.UI.WebControls.Label lblCode;
        protected global::System.Web.UI.WebControls.Label lblName;
        protected global::System.Web.UI.WebControls.ListBox lsb;
        protected global::System.Web.UI.WebControls.Button btnChon;
        protected global::System.Web.UI.WebControls.Button btnDong;
    }
}
