namespace CITAD.Modules.DanhSachLoaiNghiepVu.Web
{
    public partial class frmOperation2
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;

        protected global::System.Web.UI.UpdatePanel UpdatePanel1;

        protected global::System.Web.UI.WebControls.GridView grdList;
    }
}
