namespace CITAD.Modules.KiemSoatYeuCauKhoiPhucDuLieuTuRPC.Web
{
    public partial class frmRestoreFromRPCApprove_List
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblSerial_No;
        protected global::System.Web.UI.WebControls.TextBox txtSerial_No;
        protected global::System.Web.UI.WebControls.Label lblTrx_Status;
        protected global::System.Web.UI.WebControls.DropDownList cboTrx_Status;
        protected global::System.Web.UI.WebControls.CheckBox chkTRX_DATE;
        protected global::System.Web.UI.WebControls.Label lblTrx_Date;
        protected global::System.Web.UI.WebControls.TextBox txtTrx_Date;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.Label lblTongSo;
        protected global::System.Web.UI.WebControls.Label lblCount;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::System.Web.UI.WebControls.GridView grvRestore;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
