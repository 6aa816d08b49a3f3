namespace CITAD.Controls
{
    public partial class MessageBox
    {
        // ScriptManager1 and Messages are fields of MessageBox.ascx.cs: the page hands its own
        // script manager to ScriptManager1.
        protected global::System.Web.UI.WebControls.Panel Panel1;
        protected global::System.Web.UI.WebControls.Table Table1;
        protected global::System.Web.UI.WebControls.Image MBoxImage;
        protected global::System.Web.UI.WebControls.Label MBoxTitle;
        protected global::System.Web.UI.WebControls.Label MBoxMessage;
        protected global::System.Web.UI.WebControls.Button MBoxOK;
        protected global::System.Web.UI.WebControls.HiddenField hidModalPopup;
        protected global::AjaxControlToolkit.ModalPopupExtender ModalPopupExtender1;
    }
}
