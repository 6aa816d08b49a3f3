namespace CITAD.Modules.GiamSatTruyCapUngDung.Web
{
    public partial class frmUsing
    {
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.GridView grvUsing;
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.WebControls.Label lblTieuDeThongBao;
        protected global::System.Web.UI.WebControls.Label lblMessage;
        protected global::System.Web.UI.WebControls.Button OkButton;
        protected global::System.Web.UI.WebControls.HiddenField hidModalPopup;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtender1;
        protected global::System.Web.UI.WebControls.HiddenField hidConfirmDelete;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected global::System.Web.UI.WebControls.Panel Panel2;
        protected global::System.Web.UI.WebControls.Label lblConfirmDelete;
        protected global::System.Web.UI.WebControls.Button btnOKDelete;
        protected global::System.Web.UI.WebControls.Button btnCancelDelete;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtenderConfirm;
    }
}
