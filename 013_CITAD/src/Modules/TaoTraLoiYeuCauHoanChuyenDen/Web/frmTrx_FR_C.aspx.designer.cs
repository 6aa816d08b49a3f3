namespace CITAD.Modules.TaoTraLoiYeuCauHoanChuyenDen.Web
{
    public partial class frmTrx_FR_C
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label grbTrxType;
        protected global::System.Web.UI.WebControls.Label lblSerial_No;
        protected global::System.Web.UI.WebControls.TextBox txtSerial_No;
        protected global::System.Web.UI.WebControls.Label lblSendingBank;
        protected global::System.Web.UI.WebControls.TextBox txtSendingBank;
        protected global::System.Web.UI.WebControls.CheckBox chTRX_Date;
        protected global::System.Web.UI.WebControls.TextBox txtTRX_Date;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.RadioButton rdbLV;
        protected global::System.Web.UI.WebControls.RadioButton rdbHV;
        protected global::System.Web.UI.WebControls.RadioButton rdbAll;
        protected global::System.Web.UI.WebControls.Label lblTrxStatus;
        protected global::System.Web.UI.WebControls.DropDownList cboTrx_Status;
        protected global::System.Web.UI.WebControls.Label lblTongSo;
        protected global::System.Web.UI.WebControls.Label lblCount;
        protected global::System.Web.UI.WebControls.GridView grvListTrx;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
    }
}
