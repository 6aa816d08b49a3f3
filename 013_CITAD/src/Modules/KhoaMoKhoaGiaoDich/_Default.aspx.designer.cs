namespace CITAD.Modules.KhoaMoKhoaGiaoDich
{
    public partial class _Default
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;

        protected global::System.Web.UI.UpdatePanel UpdatePanel1;

        protected global::System.Web.UI.WebControls.Menu Menu1;

        protected global::System.Web.UI.WebControls.Label lblStatus;

        protected global::System.Web.UI.WebControls.RadioButton rdbUser;

        protected global::System.Web.UI.WebControls.Label lblNguoiDung;

        protected global::System.Web.UI.WebControls.DropDownList cboNguoiDung;

        protected global::System.Web.UI.WebControls.RadioButton rdbErrProcess;

        protected global::System.Web.UI.WebControls.RadioButton rdbUnLock;

        protected global::System.Web.UI.WebControls.GridView dgvList;
    }
}
