namespace BRIVANEX.Modules.InGiayBao.Web
{
    public partial class InGiayBao1
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblInGiayBao;
        protected global::System.Web.UI.WebControls.Label lblNgaygiaodich;
        protected global::System.Web.UI.WebControls.TextBox dtpNgayGD;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.Label lblSohieu;
        protected global::System.Web.UI.WebControls.TextBox txtSoHieuGD;
        protected global::System.Web.UI.WebControls.Label lblChieuGD;
        protected global::System.Web.UI.WebControls.RadioButton rdbDi;
        protected global::System.Web.UI.WebControls.RadioButton rdbDen;
        protected global::System.Web.UI.WebControls.Label lblPrint;
        protected global::System.Web.UI.WebControls.RadioButton rdbNoPrint;
        protected global::System.Web.UI.WebControls.RadioButton rdbPrinted;
        protected global::System.Web.UI.WebControls.Label lblOR_CI_ID;
        protected global::System.Web.UI.WebControls.TextBox txtOCI_Code;
        protected global::System.Web.UI.WebControls.Label lblSobuttoan;
        protected global::System.Web.UI.WebControls.TextBox txtSoButtoan;
        protected global::System.Web.UI.WebControls.Label lblThongtinNS;
        protected global::System.Web.UI.WebControls.RadioButton rbTatCaGiaoDich;
        protected global::System.Web.UI.WebControls.RadioButton rbCoTTNS;
        protected global::System.Web.UI.WebControls.RadioButton rbKhongCoTTNS;
        protected global::System.Web.UI.WebControls.Label lblTong;
        protected global::System.Web.UI.WebControls.GridView grvInGiayBao;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::System.Web.UI.WebControls.HiddenField hidID;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
