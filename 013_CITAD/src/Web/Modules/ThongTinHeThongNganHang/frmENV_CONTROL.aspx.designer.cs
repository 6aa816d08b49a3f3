namespace CITAD.Web.Modules.ThongTinHeThongNganHang
{
    public partial class frmENV_CONTROL
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Label lblGRID_SIZE;
        protected global::System.Web.UI.WebControls.TextBox txtGRID_SIZE;
        protected global::System.Web.UI.WebControls.Label lblIKEY_PROVIDER;
        protected global::System.Web.UI.WebControls.TextBox txtIKEY_PROVIDER;
        protected global::System.Web.UI.WebControls.Label lblLANGUAGE;
        protected global::System.Web.UI.WebControls.TextBox txtLANGUAGE;
        protected global::System.Web.UI.WebControls.Button btnSave;
        protected global::System.Web.UI.WebControls.Button btnClose;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
