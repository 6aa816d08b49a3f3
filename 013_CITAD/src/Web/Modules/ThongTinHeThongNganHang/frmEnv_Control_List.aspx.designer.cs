namespace CITAD.Web.Modules.ThongTinHeThongNganHang
{
    public partial class frmEnv_Control_List
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblTenThamSo;
        protected global::System.Web.UI.WebControls.TextBox txtTenThamSo;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.GridView grvEnvControlList;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
