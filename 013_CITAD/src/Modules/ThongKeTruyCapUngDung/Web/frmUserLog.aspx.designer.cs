namespace CITAD.Modules.ThongKeTruyCapUngDung.Web
{
    public partial class frmUserLog
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu mnToolBar;
        protected global::System.Web.UI.WebControls.Label grbQueryInfo;
        protected global::System.Web.UI.WebControls.Label lblTenDangNhap;
        protected global::System.Web.UI.WebControls.TextBox txtUserID;
        protected global::System.Web.UI.WebControls.Label lblThoiGianTu;
        protected global::System.Web.UI.WebControls.TextBox txtDateFrom;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.TextBox txtTimeFrom;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.TextBox txtCOMPUTER_NAME;
        protected global::System.Web.UI.WebControls.Label lblThoiGianDen;
        protected global::System.Web.UI.WebControls.TextBox txtDateTo;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar2;
        protected global::System.Web.UI.WebControls.TextBox txtTimeTo;
        protected global::System.Web.UI.WebControls.Label lblError;
        protected global::System.Web.UI.WebControls.GridView dgvUserLog;
        protected global::AjaxControlToolkit.CalendarExtender ceDateFrom;
        protected global::AjaxControlToolkit.CalendarExtender ceDateTo;
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.WebControls.Label lblTieuDeThongBao;
        protected global::System.Web.UI.WebControls.Label lblMessage;
        protected global::System.Web.UI.WebControls.Button OkButton;
        protected global::System.Web.UI.WebControls.HiddenField hidModalPopup;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender2;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender3;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender4;
    }
}
