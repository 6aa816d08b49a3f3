namespace CITAD.Modules.DuyetTraLoiTraSoatDen.Web
{
    public partial class frmTrx_LM_A
    {
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Menu Menu1;
        protected System.Web.UI.WebControls.Label lblSerial_No;
        protected System.Web.UI.WebControls.TextBox txtSerial_No;
        protected System.Web.UI.WebControls.Label lblBankB;
        protected System.Web.UI.WebControls.TextBox txtBankB;
        protected System.Web.UI.WebControls.CheckBox chkRV_Date;
        protected System.Web.UI.WebControls.TextBox txtRV_Date;
        protected System.Web.UI.WebControls.ImageButton imgCalendar;
        protected System.Web.UI.WebControls.Label grbTrxType;
        protected System.Web.UI.WebControls.RadioButton rdbLV;
        protected System.Web.UI.WebControls.RadioButton rdbHV;
        protected System.Web.UI.WebControls.RadioButton rdbAll;
        protected System.Web.UI.WebControls.Label lblTrxStatus;
        protected System.Web.UI.WebControls.DropDownList cboTrxStatus;
        protected System.Web.UI.WebControls.Label lblTongSo;
        protected System.Web.UI.WebControls.Label lblCount;
        protected System.Web.UI.WebControls.GridView dgvTrxList;
        protected CITAD.Controls.MessageBox MessageBox1;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
    }
}
