namespace CITAD.Modules.KiemSoatLenhHoanChuyen.Web
{
    public partial class frmFundReturnApprove_List
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.TextBox txtRelation_No;
        protected global::System.Web.UI.WebControls.TextBox txtReceivingBank;
        protected global::System.Web.UI.WebControls.CheckBox chTRX_Date;
        protected global::System.Web.UI.WebControls.TextBox txtTRX_Date;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::System.Web.UI.WebControls.RadioButton rdbLV;
        protected global::System.Web.UI.WebControls.RadioButton rdbHV;
        protected global::System.Web.UI.WebControls.RadioButton rdbAll;
        protected global::System.Web.UI.WebControls.Label lblCount;
        protected global::System.Web.UI.WebControls.GridView grvListTrx;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
