namespace CITAD.Modules.GuiLaiLenhChuyenDi.Web
{
    public partial class frmReply_Trx
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ToolkitScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu mnuItem;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.TextBox txtSerial_No;
        protected global::System.Web.UI.WebControls.Label Label2;
        protected global::System.Web.UI.WebControls.DropDownList cboTrx_Type;
        protected global::System.Web.UI.WebControls.GridView grvDanhSachGD;
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.WebControls.Label lblTieuDeThongBao;
        protected global::System.Web.UI.WebControls.Label lblMessage;
        protected global::System.Web.UI.WebControls.Button OkButton;
        protected global::System.Web.UI.WebControls.HiddenField hidModalPopup;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtender1;
    }
}
