namespace CITAD.Modules.BangKeGiaoDichTrongNgay.Web
{
    public partial class BangKeGiaoDichTrongNgay
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.Label Label5;
        protected global::System.Web.UI.WebControls.DropDownList cboServiceType;
        protected global::System.Web.UI.WebControls.CheckBox chkHoiSoChinh;
        protected global::System.Web.UI.WebControls.DropDownList cboThanhVien;
        protected global::System.Web.UI.WebControls.TextBox txtTrxDate;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.Label Label6;
        protected global::System.Web.UI.WebControls.RadioButton rdbDi;
        protected global::System.Web.UI.WebControls.RadioButton rdbDen;
        protected global::System.Web.UI.WebControls.Label Label7;
        protected global::System.Web.UI.WebControls.TextBox txtRelation;
        protected global::System.Web.UI.WebControls.Label lblTongSoTrang;
        protected global::System.Web.UI.WebControls.Label lblCountTrang;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::System.Web.UI.WebControls.GridView grvListTrans;
        protected global::System.Web.UI.WebControls.Label Label2;
        protected global::System.Web.UI.WebControls.Label lblCountTran;
        protected global::System.Web.UI.WebControls.Label Label3;
        protected global::System.Web.UI.WebControls.Label lblSumDebit;
        protected global::System.Web.UI.WebControls.Label Label4;
        protected global::System.Web.UI.WebControls.Label lblSumCredit;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::AjaxControlToolkit.MaskedEditValidator MaskedEditValidator1;
        protected global::System.Web.UI.WebControls.RadioButton rdbInBank;
        protected global::System.Web.UI.WebControls.RadioButton rdbInRPC;
        protected global::System.Web.UI.WebControls.RadioButton rdbReport;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
