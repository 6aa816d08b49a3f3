namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi
{
    public partial class frmMsgStatusRPC
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.TextBox txtMSGNO_QUERY;
        protected global::System.Web.UI.WebControls.Label lblTongSoTrang;
        protected global::System.Web.UI.WebControls.Label lblCountTrang;
        protected global::System.Web.UI.WebControls.GridView dgvList;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
