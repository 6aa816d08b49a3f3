namespace CITAD.Web.Modules.ThongTinHeThongNganHang
{
    public partial class frmEnv_Control_Detail
    {
        protected global::System.Web.UI.WebControls.Menu Menu1;

        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;

        protected global::System.Web.UI.UpdatePanel UpdatePanel1;

        protected global::System.Web.UI.WebControls.Label lblTenThamSo;

        protected global::System.Web.UI.WebControls.TextBox txtTenThamSo;

        protected global::System.Web.UI.WebControls.Label lblGiaTri;

        protected global::System.Web.UI.WebControls.TextBox txtGiaTri;

        protected global::System.Web.UI.WebControls.Label lblMoTa;

        protected global::System.Web.UI.WebControls.TextBox txtMoTa;

        protected global::System.Web.UI.WebControls.HiddenField hidType;

        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
