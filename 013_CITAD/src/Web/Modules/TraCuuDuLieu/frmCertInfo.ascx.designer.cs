namespace CITAD.Web.Modules.TraCuuDuLieu
{
    public partial class frmCertInfo
    {
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblCI_CODE;
        protected global::System.Web.UI.WebControls.TextBox txtCI_CODE;
        protected global::System.Web.UI.WebControls.Label lblAPPROVER_ID;
        protected global::System.Web.UI.WebControls.TextBox txtAPPROVER_ID;
        protected global::System.Web.UI.WebControls.Label lblSERIAL_NUMBER;
        protected global::System.Web.UI.WebControls.TextBox txtSERIAL_NUMBER;
        protected global::System.Web.UI.WebControls.Label lblCERT_STATUS;
        protected global::System.Web.UI.WebControls.TextBox txtCERT_STATUS;
        protected global::System.Web.UI.WebControls.Label lblTIME_EXPIRY;
        protected global::System.Web.UI.WebControls.TextBox txtTIME_EXPIRY;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.GridView grvCertInfo;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
