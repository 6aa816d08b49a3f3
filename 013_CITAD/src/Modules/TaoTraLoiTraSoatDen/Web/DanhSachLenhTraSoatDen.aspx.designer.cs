namespace CITAD.Modules.TaoTraLoiTraSoatDen.Web
{
    public partial class DanhSachLenhTraSoatDen
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label Label4;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.TextBox txtSerian_No;
        protected global::System.Web.UI.WebControls.Label lblBankB;
        protected global::System.Web.UI.WebControls.TextBox txtBankB;
        protected global::System.Web.UI.WebControls.CheckBox chkRV_Date;
        protected global::System.Web.UI.WebControls.TextBox txtTrx_Date;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.Label grbTrxType;
        protected global::System.Web.UI.WebControls.RadioButton rdbLV;
        protected global::System.Web.UI.WebControls.RadioButton rdbHV;
        protected global::System.Web.UI.WebControls.RadioButton rdbAll;
        protected global::System.Web.UI.WebControls.Label lblTrxStatus;
        protected global::System.Web.UI.WebControls.DropDownList cboTrxStatus;
        protected global::System.Web.UI.WebControls.Label lblTongSo;
        protected global::System.Web.UI.WebControls.Label lblCount;
        protected global::System.Web.UI.WebControls.GridView grvTrxList;
        protected global::System.Web.UI.WebControls.Button hiddenTargetControlForModalPopup;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
