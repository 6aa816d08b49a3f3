namespace CITAD.Modules.KiemSoatLenhChuyenTien.Web
{

    public partial class frmApprove
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblRelation_No;
        protected global::System.Web.UI.WebControls.TextBox txtRelation_No;
        protected global::System.Web.UI.WebControls.Label lblTrx_Status;
        protected global::System.Web.UI.WebControls.DropDownList cboTrx_Status;
        protected global::System.Web.UI.WebControls.CheckBox chkTimChinhXac;
        protected global::System.Web.UI.WebControls.Label grbTrxType;
        protected global::System.Web.UI.WebControls.RadioButton rdbLV;
        protected global::System.Web.UI.WebControls.RadioButton rdbHV;
        protected global::System.Web.UI.WebControls.RadioButton rdbAll;
        protected global::System.Web.UI.WebControls.Label lblRCI;
        protected global::System.Web.UI.WebControls.TextBox txtRCICode;
        protected global::System.Web.UI.WebControls.Label lblSerial_No;
        protected global::System.Web.UI.WebControls.TextBox txtSerial_No;
        protected global::System.Web.UI.WebControls.CheckBox chkAutoApprove;
        protected global::System.Web.UI.WebControls.Label lblTongSo;
        protected global::System.Web.UI.WebControls.Label lblCount;
        protected global::System.Web.UI.WebControls.GridView grvListTrx;
        protected global::System.Web.UI.WebControls.HiddenField txtRCIID;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected global::System.Web.UI.WebControls.HiddenField hidValue;
        protected global::System.Web.UI.Timer Timer1;
    }
}
