namespace CITAD.Modules.NhapLuyKe.Web
{
    public partial class NhapLuyKe
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::AjaxControlToolkit.TabContainer TabContainer1;
        protected global::AjaxControlToolkit.TabPanel TabPanel1;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.TextBox dtpDate;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.RadioButton rdbDay;
        protected global::System.Web.UI.WebControls.RadioButton rdbMonth;
        protected global::System.Web.UI.WebControls.RadioButton rdbYear;
        protected global::System.Web.UI.WebControls.Label lblThongBao;
        protected global::System.Web.UI.WebControls.Label lblHF;
        protected global::System.Web.UI.WebControls.Label lblNoDi_HF;
        protected global::System.Web.UI.WebControls.TextBox txtDR_Out_HF;
        protected global::System.Web.UI.WebControls.Label lblNoDen_HF;
        protected global::System.Web.UI.WebControls.TextBox txtDR_In_HF;
        protected global::System.Web.UI.WebControls.Label lblCoDi_HF;
        protected global::System.Web.UI.WebControls.TextBox txtCR_Out_HF;
        protected global::System.Web.UI.WebControls.Label lblCoDen_HF;
        protected global::System.Web.UI.WebControls.TextBox txtCr_In_HF;
        protected global::System.Web.UI.WebControls.Label lblLF;
        protected global::System.Web.UI.WebControls.Label lblNoDi_LF;
        protected global::System.Web.UI.WebControls.TextBox txtDR_Out_LF;
        protected global::System.Web.UI.WebControls.Label lblNoDen_LF;
        protected global::System.Web.UI.WebControls.TextBox txtDR_In_LF;
        protected global::System.Web.UI.WebControls.Label lblCoDi_LF;
        protected global::System.Web.UI.WebControls.TextBox txtCR_Out_LF;
        protected global::System.Web.UI.WebControls.Label lblCoDen_LF;
        protected global::System.Web.UI.WebControls.TextBox txtCr_In_LF;
        protected global::System.Web.UI.WebControls.Button btnSave;
        protected global::System.Web.UI.WebControls.Button btnClose;
        protected global::AjaxControlToolkit.CalendarExtender defaultCalendarExtender;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender2;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender3;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender4;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender5;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender6;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender7;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender8;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender9;
        protected global::AjaxControlToolkit.TabPanel TabPanel2;
        protected global::System.Web.UI.WebControls.Label lblFromDate;
        protected global::System.Web.UI.WebControls.TextBox txtFromDate;
        protected global::System.Web.UI.WebControls.ImageButton imgFromDate;
        protected global::System.Web.UI.WebControls.Label lblToDate;
        protected global::System.Web.UI.WebControls.TextBox txtToDate;
        protected global::System.Web.UI.WebControls.ImageButton imgToDate;
        protected global::System.Web.UI.WebControls.Button btnSave2;
        protected global::System.Web.UI.WebControls.Button btnClose2;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender2;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender10;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender11;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
