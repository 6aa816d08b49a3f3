namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
    public partial class frmMsgStatus
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.GridView dgvList;
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.WebControls.Label lblTieuDeThongBao;
        protected global::System.Web.UI.WebControls.Label lblMessage;
        protected global::System.Web.UI.WebControls.Button OkButton;
        protected global::System.Web.UI.WebControls.HiddenField hidModalPopup;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtender1;
    }
}
