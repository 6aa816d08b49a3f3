namespace CITAD.Web.Modules.CIGATEWAY_Monitoring
{
    public partial class frmErrorList
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.GridView dgvErrorList;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
