namespace CITAD.Modules.TraCuuDuLieu.Web
{
    public partial class frmFilter
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu mnuItem;
        protected global::System.Web.UI.WebControls.Label lblTransactionDate;
        protected global::System.Web.UI.WebControls.CheckBox cbFromDate;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.TextBox txtTrx_Date;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.CheckBox cbToDate;
        protected global::System.Web.UI.WebControls.Label Label2;
        protected global::System.Web.UI.WebControls.TextBox txtTrx_FromDate;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar1;
        protected global::System.Web.UI.WebControls.Label Label7;
        protected global::System.Web.UI.WebControls.RadioButton rdbDi;
        protected global::System.Web.UI.WebControls.RadioButton rdbDen;
        protected global::System.Web.UI.WebControls.Label Label14;
        protected global::System.Web.UI.WebControls.TextBox txtO_CI_CODE;
        protected global::System.Web.UI.WebControls.Label Label9;
        protected global::System.Web.UI.WebControls.DropDownList cboDichVu;
        protected global::System.Web.UI.WebControls.Label Label15;
        protected global::System.Web.UI.WebControls.TextBox txtR_CI_CODE;
        protected global::System.Web.UI.WebControls.Label Label10;
        protected global::System.Web.UI.WebControls.DropDownList cboTinhTrang;
        protected global::System.Web.UI.WebControls.Label lblAmout;
        protected global::System.Web.UI.WebControls.DropDownList cboDieuKien;
        protected global::System.Web.UI.WebControls.TextBox txtAmount;
        protected global::System.Web.UI.WebControls.Label Label11;
        protected global::System.Web.UI.WebControls.TextBox txtSoHieuGD;
        protected global::System.Web.UI.WebControls.CheckBox chkHoiSo;
        protected global::System.Web.UI.WebControls.DropDownList cboBranchList;
        protected global::System.Web.UI.WebControls.Label lblSoButToan;
        protected global::System.Web.UI.WebControls.TextBox txtSoButToan;
        protected global::System.Web.UI.WebControls.CheckBox chkPrintAll;
        protected global::System.Web.UI.WebControls.Label lblTongSoTrang;
        protected global::System.Web.UI.WebControls.Label lblCountTrang;
        protected global::System.Web.UI.WebControls.GridView grvDanhSachGD;
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.WebControls.Label lblTieuDeThongBao;
        protected global::System.Web.UI.WebControls.Label lblMessage;
        protected global::System.Web.UI.WebControls.Button OkButton;
        protected global::System.Web.UI.WebControls.HiddenField hidModalPopup;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender2;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender2;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected global::System.Web.UI.WebControls.RadioButton rdbDuLieuCI;
        protected global::System.Web.UI.WebControls.RadioButton rdbDuLieuRPC;
        protected global::System.Web.UI.WebControls.Label lblTotal;
        protected global::System.Web.UI.WebControls.Label lblNumTotal;
        protected global::System.Web.UI.WebControls.Label lblMoney;
        protected global::System.Web.UI.WebControls.Label lblTotalAmount;
    }
}
