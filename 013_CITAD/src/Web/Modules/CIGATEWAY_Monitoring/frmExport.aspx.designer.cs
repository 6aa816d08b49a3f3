namespace CITAD.Web.Modules.CIGATEWAY_Monitoring
{
    public partial class frmExport
    {
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblDate;
        protected global::System.Web.UI.WebControls.TextBox txtDate;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::AjaxControlToolkit.MaskedEditValidator MaskedEditValidator1;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::System.Web.UI.WebControls.RadioButton rdbGDChuyentien;
        protected global::System.Web.UI.WebControls.RadioButton rdbDLDoiChieuDi;
        protected global::System.Web.UI.WebControls.RadioButton rdbDLDoiChieuDen;
        protected global::System.Web.UI.WebControls.RadioButton rdbGTCDenBangDB;
        protected global::System.Web.UI.WebControls.RadioButton rdbGTTDenBangDB;
        protected global::System.Web.UI.WebControls.RadioButton rdbTCDenBangDB;
        protected global::System.Web.UI.WebControls.Label Label4;
        protected global::System.Web.UI.WebControls.Label lblTotalInTrx;
        protected global::System.Web.UI.WebControls.GridView grvIncomingProcessByDB;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
