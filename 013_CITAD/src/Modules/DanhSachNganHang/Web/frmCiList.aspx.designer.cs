namespace CITAD.Modules.DanhSachNganHang.Web
{
    public partial class frmCiList
    {
        protected global::System.Web.UI.HtmlControls.HtmlHead Head1;
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Label lblTieuChiLoc;
        protected global::System.Web.UI.WebControls.TextBox txtTieuChiLoc;
        protected global::System.Web.UI.WebControls.GridView grvCIList;
        protected global::System.Web.UI.WebControls.Label lblTotal;
        protected global::System.Web.UI.WebControls.Label lblCount;
    }
}
