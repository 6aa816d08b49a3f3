namespace CITAD.Modules.LoaiNghiepVu.Web
{
    public partial class frmOperation2List
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblEIS_OP2;
        protected global::System.Web.UI.WebControls.TextBox txtEIS_OP2;
        protected global::System.Web.UI.WebControls.Label lblName;
        protected global::System.Web.UI.WebControls.TextBox txtName;
        protected global::System.Web.UI.WebControls.Label lblTongSo;
        protected global::System.Web.UI.WebControls.Label lblCount;
        protected global::System.Web.UI.WebControls.GridView grvOperation;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
