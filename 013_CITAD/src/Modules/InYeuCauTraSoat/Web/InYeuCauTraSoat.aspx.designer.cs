namespace CITAD.Modules.InYeuCauTraSoat.Web
{
	public partial class InYeuCauTraSoat
	{
		protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
		protected global::System.Web.UI.UpdatePanel UpdatePanel1;
		protected global::System.Web.UI.WebControls.Menu Menu1;
		protected global::System.Web.UI.WebControls.Label lblInYeuCauTraSoat;
		protected global::System.Web.UI.WebControls.Label lblNgaygiaodich;
		protected global::System.Web.UI.WebControls.CheckBox chkTuNgay;
		protected global::System.Web.UI.WebControls.TextBox dtpTuNgay;
		protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
		protected global::System.Web.UI.WebControls.CheckBox chkDenNgay;
		protected global::System.Web.UI.WebControls.TextBox dtpDenNgay;
		protected global::System.Web.UI.WebControls.ImageButton imgCalendarDenNgay;
		protected global::System.Web.UI.WebControls.Label lblGD;
		protected global::System.Web.UI.WebControls.Label lblOR_CI_ID;
		protected global::System.Web.UI.WebControls.TextBox txtOCI_Code;
		protected global::System.Web.UI.WebControls.Label lblSohieu;
		protected global::System.Web.UI.WebControls.TextBox txtSoHieuGD;
		protected global::System.Web.UI.WebControls.Label lblSobuttoan;
		protected global::System.Web.UI.WebControls.TextBox txtSoButtoan;
		protected global::System.Web.UI.WebControls.Label lblChieuGD;
		protected global::System.Web.UI.WebControls.RadioButton rdbTraSoatDi;
		protected global::System.Web.UI.WebControls.RadioButton rdbTraLoiTraSoat;
		protected global::System.Web.UI.WebControls.RadioButton rdbTraSoatDen;
		protected global::System.Web.UI.WebControls.Label lblPrint;
		protected global::System.Web.UI.WebControls.RadioButton rdbNoPrint;
		protected global::System.Web.UI.WebControls.RadioButton rdbPrinted;
		protected global::System.Web.UI.WebControls.Label lblTong;
		protected global::System.Web.UI.WebControls.GridView grvInYeuCauTraSoat;
		protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
		protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
		protected global::AjaxControlToolkit.CalendarExtender CalendarExtender2;
		protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender2;
		protected global::System.Web.UI.WebControls.HiddenField hidID;
		protected global::CITAD.Controls.MessageBox MessageBox1;
	}
}
