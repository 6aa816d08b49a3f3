namespace CITAD.Web.Modules.TinhTrangGiaoDichGuiDi
{
    public partial class frmMessageQueue
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;

        protected global::System.Web.UI.UpdatePanel UpdatePanel1;

        protected global::System.Web.UI.WebControls.Menu Menu1;

        protected global::System.Web.UI.WebControls.Label Label4;

        protected global::System.Web.UI.WebControls.Label lblSerial_No;

        protected global::System.Web.UI.WebControls.TextBox txtSerial_No;

        protected global::System.Web.UI.WebControls.CheckBox chkTRX_Date;

        protected global::System.Web.UI.WebControls.TextBox txtTrx_Date;

        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;

        protected global::System.Web.UI.WebControls.Label lblTrx_Type;

        protected global::System.Web.UI.WebControls.DropDownList cboTrx_Type;

        protected global::System.Web.UI.WebControls.Label lblTongSo;

        protected global::System.Web.UI.WebControls.Label lblCount;

        protected global::System.Web.UI.WebControls.GridView grvDanhSachGD;

        protected global::CITAD.Controls.MessageBox MessageBox1;

        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;

        protected global::AjaxControlToolkit.MaskedEditValidator MaskedEditValidator1;

        protected global::AjaxControlToolkit.MaskedEditExtender mee;
    }
}
