namespace CITAD.Modules.LoaiNghiepVu.Web
{
    public partial class frmOperation2Detail
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Label lblEIS_OP2;
        protected global::System.Web.UI.WebControls.TextBox txtEIS_OP2;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator rfvTextEIS_OP2;
        protected global::System.Web.UI.WebControls.Label lblName;
        protected global::System.Web.UI.WebControls.TextBox txtName;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator rfvTextName;
        protected global::System.Web.UI.WebControls.Button btnSave;
        protected global::System.Web.UI.WebControls.Button btnClose;
        protected global::System.Web.UI.WebControls.HiddenField hidOperationID;
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.WebControls.Label lblMessageTitle;
        protected global::System.Web.UI.WebControls.Label lblMessage;
        protected global::System.Web.UI.WebControls.Button OkButton;
        protected global::System.Web.UI.WebControls.HiddenField hidModalPopup;
        protected global::AjaxControlToolkit.FilteredTextBoxExtender ftbOPRT2;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtender1;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
