namespace CITAD.Web.Modules.Config
{
    public partial class Config
    {
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::AjaxControlToolkit.TabContainer TabContainer1;
        protected global::AjaxControlToolkit.TabPanel TabPanel1;
        protected global::System.Web.UI.WebControls.Label lblDBType;
        protected global::System.Web.UI.WebControls.DropDownList cboDbType;
        protected global::System.Web.UI.WebControls.Label lblServer;
        protected global::System.Web.UI.WebControls.TextBox txtServer;
        protected global::System.Web.UI.WebControls.Label lblDB;
        protected global::System.Web.UI.WebControls.TextBox txtDataBase;
        protected global::System.Web.UI.WebControls.Label lblUserID;
        protected global::System.Web.UI.WebControls.TextBox txtUserID;
        protected global::System.Web.UI.WebControls.Label lblPassword;
        protected global::System.Web.UI.WebControls.TextBox txtPassword;
        protected global::System.Web.UI.WebControls.Button btnSave;
        protected global::System.Web.UI.WebControls.Button btnClose;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator rfvDataBase;
        protected global::AjaxControlToolkit.ValidatorCalloutExtender vceDataBase;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator rfvUserID;
        protected global::AjaxControlToolkit.ValidatorCalloutExtender vceUserID;
        protected global::AjaxControlToolkit.TabPanel TabPanel2;
        protected global::System.Web.UI.WebControls.Label lblDBType_GW;
        protected global::System.Web.UI.WebControls.DropDownList cboDbTypeGTW;
        protected global::System.Web.UI.WebControls.Label lblServer_GW;
        protected global::System.Web.UI.WebControls.TextBox txtServerGTW;
        protected global::System.Web.UI.WebControls.Label lblDatabase_GW;
        protected global::System.Web.UI.WebControls.TextBox txtDatabaseGTW;
        protected global::System.Web.UI.WebControls.Label lblUserID_GW;
        protected global::System.Web.UI.WebControls.TextBox txtUserIDGTW;
        protected global::System.Web.UI.WebControls.Label lblPass_GW;
        protected global::System.Web.UI.WebControls.TextBox txtPasswordGTW;
        protected global::System.Web.UI.WebControls.Button btnSaveGTW;
        protected global::System.Web.UI.WebControls.Button btnCloseGTW;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator rqfServerGTW;
        protected global::AjaxControlToolkit.ValidatorCalloutExtender vceServerGTW;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator rfvDatabaseGTW;
        protected global::AjaxControlToolkit.ValidatorCalloutExtender vceDatabaseGTW;
        protected global::System.Web.UI.WebControls.RequiredFieldValidator rfvUserIDGTW;
        protected global::AjaxControlToolkit.ValidatorCalloutExtender vceUserIDGTW;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected global::System.Web.UI.UpdateProgress UpdateProgress1;
    }
}
