namespace CITAD.Modules.TaoLenhDangKyCanhBao.Web
{
    public partial class frmWarning
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;

        protected global::System.Web.UI.UpdatePanel UpdatePanel2;

        protected global::System.Web.UI.WebControls.Label lblError1;

        protected global::System.Web.UI.WebControls.Label lblSerial_No1;

        protected global::System.Web.UI.WebControls.TextBox txtSerial_No1;

        protected global::System.Web.UI.WebControls.Label lblWarningTime;

        protected global::System.Web.UI.WebControls.TextBox txtWarning_Time;

        protected global::System.Web.UI.WebControls.Label lblWarning_AMT;

        protected global::System.Web.UI.WebControls.TextBox txtWarning_AMT;

        protected global::System.Web.UI.WebControls.Label lblWarning_Rate;

        protected global::System.Web.UI.WebControls.TextBox txtWarning_Rate;

        protected global::System.Web.UI.WebControls.Label lblBalance_AMT;

        protected global::System.Web.UI.WebControls.TextBox txtBalance_AMT;

        protected global::System.Web.UI.WebControls.Label Label28;

        protected global::System.Web.UI.WebControls.Button btnPrev1;

        protected global::System.Web.UI.WebControls.Button btnNext1;

        protected global::System.Web.UI.WebControls.Button btnQuery1;

        protected global::System.Web.UI.WebControls.Button btnClose1;

        protected global::System.Web.UI.WebControls.Button hiddenTargetControlForModalPopup;

        protected global::AjaxControlToolkit.ModalPopupExtender programmaticModalPopup;

        protected global::System.Web.UI.WebControls.Panel programmaticPopup;

        protected global::System.Web.UI.WebControls.Label lblThongBao;

        protected global::System.Web.UI.WebControls.Label lblTitle;

        protected global::System.Web.UI.WebControls.Button btnMsgBoxOK;

        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtMsg_key;

        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtMsg_key1;

        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtOCI_Code;

        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtO_CI_ID;

        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtTrx_Date;

        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtTrx_Status;

        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtProcess;
    }
}
