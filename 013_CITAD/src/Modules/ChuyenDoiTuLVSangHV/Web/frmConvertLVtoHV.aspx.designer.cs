namespace CITAD.Modules.ChuyenDoiTuLVSangHV.Web
{
    public partial class frmConvertLVtoHV
    {
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Menu Menu1;
        protected System.Web.UI.WebControls.Label lblRelation_No;
        protected System.Web.UI.WebControls.TextBox txtRelation_No;
        protected System.Web.UI.WebControls.Label lblTrx_Status;
        protected System.Web.UI.WebControls.DropDownList cboTrx_Status;
        protected System.Web.UI.WebControls.Label lblRCI;
        protected System.Web.UI.WebControls.TextBox txtRCICode;
        protected System.Web.UI.WebControls.Label grbTrxDate;
        protected System.Web.UI.WebControls.CheckBox chkTuNgay;
        protected System.Web.UI.WebControls.TextBox dtpTuNgay;
        protected System.Web.UI.WebControls.ImageButton imgCalendar;
        protected System.Web.UI.WebControls.CheckBox chkDenNgay;
        protected System.Web.UI.WebControls.TextBox dtpDenNgay;
        protected System.Web.UI.WebControls.ImageButton imgCalendarDenNgay;
        protected System.Web.UI.WebControls.Label lblTongSo;
        protected System.Web.UI.WebControls.Label lblCount;
        protected AjaxControlToolkit.TabContainer TabContainer1;
        protected AjaxControlToolkit.TabPanel tpgLV2HV;
        protected System.Web.UI.WebControls.GridView grvListTrx;
        protected AjaxControlToolkit.TabPanel tpgLV2HV_Error;
        protected System.Web.UI.WebControls.GridView grvListTrxError;
        protected AjaxControlToolkit.TabPanel tpgLV2HV_Success;
        protected System.Web.UI.WebControls.GridView grvListTrxSuccess;
        protected System.Web.UI.WebControls.HiddenField txtRCIID;
        protected CITAD.Controls.MessageBox MessageBox1;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender2;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender2;
    }
}
