namespace CITAD.Modules.KiemSoatLenhDangKyCanhBao.Web
{
    public partial class frmAppWarning
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Label lblError;
        protected global::System.Web.UI.WebControls.Label Groupbox1;
        protected global::System.Web.UI.WebControls.Label lblSerial_No;
        protected global::System.Web.UI.WebControls.TextBox txtSerial_No;
        protected global::System.Web.UI.WebControls.Label lblTrx_Date;
        protected global::System.Web.UI.WebControls.TextBox txtDate;
        protected global::System.Web.UI.WebControls.TextBox txtTime;
        protected global::System.Web.UI.WebControls.Label lblUser_ID;
        protected global::System.Web.UI.WebControls.TextBox txtUser_ID;
        protected global::System.Web.UI.WebControls.Label lblTrx_Status;
        protected global::System.Web.UI.WebControls.TextBox txtStatus;
        protected global::System.Web.UI.WebControls.Label lblFinish_Reg_Time;
        protected global::System.Web.UI.WebControls.TextBox txtFinish_Reg_Time;
        protected global::System.Web.UI.WebControls.Label lblWarn_AMT_1;
        protected global::System.Web.UI.WebControls.TextBox txtWarn_AMT_1;
        protected global::System.Web.UI.WebControls.Label lblWarn_AMT_2;
        protected global::System.Web.UI.WebControls.TextBox txtWarn_AMT_2;
        protected global::System.Web.UI.WebControls.Label lblWarn_AMT_3;
        protected global::System.Web.UI.WebControls.TextBox txtWarn_AMT_3;
        protected global::System.Web.UI.WebControls.Label GroupBox2;
        protected global::System.Web.UI.WebControls.Label lblOldWarn_AMT_1;
        protected global::System.Web.UI.WebControls.TextBox txtOldWarn_AMT_1;
        protected global::System.Web.UI.WebControls.Label lblOldWarn_AMT_2;
        protected global::System.Web.UI.WebControls.TextBox txtOldWarn_AMT_2;
        protected global::System.Web.UI.WebControls.Label lblOldWarn_AMT_3;
        protected global::System.Web.UI.WebControls.TextBox txtOldWarn_AMT_3;
        protected global::System.Web.UI.WebControls.Button btnApprove;
        protected global::System.Web.UI.WebControls.Button btnReturn;
        protected global::System.Web.UI.WebControls.Button btnReject;
        protected global::System.Web.UI.WebControls.Button btnPrev;
        protected global::System.Web.UI.WebControls.Button btnNext;
        protected global::System.Web.UI.WebControls.Button btnQuery;
        protected global::System.Web.UI.WebControls.Button btnClose;
        protected global::System.Web.UI.WebControls.Label lblTotal;
        protected global::System.Web.UI.WebControls.Label lblcount;
        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtMsg_key;
        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtMsg_key1;
        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtOCI_Code;
        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtO_CI_ID;
        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtTrx_Date;
        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtTrx_Status;
        protected global::System.Web.UI.HtmlControls.HtmlInputHidden txtProcess;
        protected global::System.Web.UI.WebControls.HiddenField hidMAC;
        protected global::System.Web.UI.WebControls.HiddenField hidMsg_Reason;
        protected global::System.Web.UI.WebControls.HiddenField hidESIGN_MESSAGE;
        protected global::System.Web.UI.WebControls.HiddenField hidESIGN_CONTENT;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
