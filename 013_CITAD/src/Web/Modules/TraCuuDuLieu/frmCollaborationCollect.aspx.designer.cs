namespace CITAD.Web.Modules.TraCuuDuLieu
{
    public partial class frmCollaborationCollect
    {
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblCI_CODE;
        protected global::System.Web.UI.WebControls.TextBox txtCI_CODE;
        protected global::System.Web.UI.WebControls.Label lblCI_SYSTEM_NAME;
        protected global::System.Web.UI.WebControls.TextBox txtCI_SYSTEM_NAME;
        protected global::System.Web.UI.WebControls.Label lblUsed;
        protected global::System.Web.UI.WebControls.RadioButton rbUsed;
        protected global::System.Web.UI.WebControls.RadioButton rbNotUsed;
        protected global::System.Web.UI.WebControls.GridView grvCollaborationCollect;
    }
}
