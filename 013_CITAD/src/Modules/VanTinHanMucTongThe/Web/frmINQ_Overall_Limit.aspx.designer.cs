namespace CITAD.Modules.VanTinHanMucTongThe.Web
{
    public partial class frmINQ_Overall_Limit
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.TextBox txtCi_CODE;
        protected global::System.Web.UI.WebControls.Label lblCI_Name;
        protected global::System.Web.UI.WebControls.Label Label2;
        protected global::System.Web.UI.WebControls.TextBox txtSerialNo;
        protected global::System.Web.UI.WebControls.Label Label3;
        protected global::System.Web.UI.WebControls.TextBox txtTrx_Date;
        protected global::System.Web.UI.WebControls.Label Label4;
        protected global::System.Web.UI.WebControls.TextBox txtUserID;
        protected global::System.Web.UI.WebControls.Label Label5;
        protected global::System.Web.UI.WebControls.TextBox txtStatus;
        protected global::System.Web.UI.WebControls.Label Label6;
        protected global::System.Web.UI.WebControls.TextBox txtOverall_Limit;
        protected global::System.Web.UI.WebControls.Label Label7;
        protected global::System.Web.UI.WebControls.TextBox txtCurrent_Limit;
        protected global::System.Web.UI.WebControls.TextBox txtMsg_Key;
        protected global::System.Web.UI.WebControls.Button btnInquiry;
        protected global::System.Web.UI.WebControls.Button btnDelete;
        protected global::System.Web.UI.WebControls.Button btnPrevious;
        protected global::System.Web.UI.WebControls.Button btnNext;
        protected global::System.Web.UI.WebControls.Button btnQuery;
        protected global::System.Web.UI.WebControls.Button cmdClose;
        protected global::System.Web.UI.WebControls.Label Label9;
        protected global::System.Web.UI.WebControls.Label lblTotal;
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.WebControls.Label lblTieuDeThongBao;
        protected global::System.Web.UI.WebControls.Label lblMessage;
        protected global::System.Web.UI.WebControls.Button OkButton;
        protected global::System.Web.UI.WebControls.HiddenField hidModalPopup;
        protected global::System.Web.UI.WebControls.HiddenField hidMsg_Key;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtender1;
        protected global::System.Web.UI.WebControls.HiddenField hidConfirmDelete;
        protected global::System.Web.UI.WebControls.Panel Panel2;
        protected global::System.Web.UI.WebControls.Label lblConfirmDelete;
        protected global::System.Web.UI.WebControls.Button btnOKDelete;
        protected global::System.Web.UI.WebControls.Button btnCancelDelete;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtenderConfirm;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
