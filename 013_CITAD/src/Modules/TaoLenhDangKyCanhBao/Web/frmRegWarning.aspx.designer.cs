namespace CITAD.Modules.TaoLenhDangKyCanhBao.Web
{
    public partial class frmRegWarning
    {
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Label Gropbox1;
        protected System.Web.UI.WebControls.Label lblSerial_No;
        protected System.Web.UI.WebControls.TextBox txtSerial_No;
        protected System.Web.UI.WebControls.Label lblTrx_Date;
        protected System.Web.UI.WebControls.TextBox txtDate;
        protected System.Web.UI.WebControls.TextBox txtTime;
        protected System.Web.UI.WebControls.Label lblUser_ID;
        protected System.Web.UI.WebControls.TextBox txtUser_ID;
        protected System.Web.UI.WebControls.Label lblTrx_Status;
        protected System.Web.UI.WebControls.TextBox txtStatus;
        protected System.Web.UI.WebControls.Label lblFinish_Reg_Time;
        protected System.Web.UI.WebControls.TextBox txtFinish_Reg_Time;
        protected System.Web.UI.WebControls.Label lblWarn_AMT_1;
        protected System.Web.UI.WebControls.TextBox txtWarn_AMT_1;
        protected System.Web.UI.WebControls.Label lblWarn_AMT_2;
        protected System.Web.UI.WebControls.TextBox txtWarn_AMT_2;
        protected System.Web.UI.WebControls.Label lblWarn_AMT_3;
        protected System.Web.UI.WebControls.TextBox txtWarn_AMT_3;
        protected System.Web.UI.WebControls.Label GroupBox2;
        protected System.Web.UI.WebControls.Label lblOldWarn_AMT_1;
        protected System.Web.UI.WebControls.TextBox txtOldWarn_AMT_1;
        protected System.Web.UI.WebControls.Label lblOldWarn_AMT_2;
        protected System.Web.UI.WebControls.TextBox txtOldWarn_AMT_2;
        protected System.Web.UI.WebControls.Label lblOldWarn_AMT_3;
        protected System.Web.UI.WebControls.TextBox txtOldWarn_AMT_3;
        protected System.Web.UI.WebControls.Button btnNew;
        protected System.Web.UI.WebControls.Button btnSave;
        protected System.Web.UI.WebControls.Button btnDelete;
        protected System.Web.UI.WebControls.Button btnPrev;
        protected System.Web.UI.WebControls.Button btnNext;
        protected System.Web.UI.WebControls.Button btnQuery;
        protected System.Web.UI.WebControls.Button btnClose;
        protected System.Web.UI.WebControls.Label lblTotal;
        protected System.Web.UI.WebControls.Label lblcount;
        protected System.Web.UI.HtmlControls.HtmlInputHidden txtMsg_key;
        protected System.Web.UI.HtmlControls.HtmlInputHidden txtMsg_key1;
        protected System.Web.UI.HtmlControls.HtmlInputHidden txtOCI_Code;
        protected System.Web.UI.HtmlControls.HtmlInputHidden txtO_CI_ID;
        protected System.Web.UI.HtmlControls.HtmlInputHidden txtTrx_Date;
        protected System.Web.UI.HtmlControls.HtmlInputHidden txtTrx_Status;
        protected System.Web.UI.HtmlControls.HtmlInputHidden txtProcess;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender2;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender3;
        protected CITAD.Controls.MessageBox MessageBox1;
        protected System.Web.UI.WebControls.RequiredFieldValidator rfvWarn_AMT_1;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceWarn_AMT_1;
        protected System.Web.UI.WebControls.RequiredFieldValidator rfvWarn_AMT_2;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceWarn_AMT_2;
        protected System.Web.UI.WebControls.RequiredFieldValidator rfvWarn_AMT_3;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceWarn_AMT_3;
    }
}
