namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmCIGateWayProcError
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblDate;
        protected global::System.Web.UI.WebControls.TextBox txtDate;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::AjaxControlToolkit.MaskedEditValidator MaskedEditValidator1;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::AjaxControlToolkit.TabContainer TabContainer1;
        protected global::AjaxControlToolkit.TabPanel tpgOutgoingProcessError;
        protected global::System.Web.UI.WebControls.Panel rgbOutgoingFileError;
        protected global::System.Web.UI.WebControls.RadioButton rdbOutgoingFiles;
        protected global::System.Web.UI.WebControls.RadioButton rdbOutgoingFilesResult;
        protected global::System.Web.UI.WebControls.Label Label7;
        protected global::System.Web.UI.WebControls.Label lblTotalSucc_Trx;
        protected global::System.Web.UI.WebControls.Label Label5;
        protected global::System.Web.UI.WebControls.Label lblTotalErr_Trx;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.Label lblTotalOutFile;
        protected global::System.Web.UI.WebControls.GridView dgvOutgoingFileError;
        protected global::System.Web.UI.WebControls.Panel rgbOutgoingTrx;
        protected global::System.Web.UI.WebControls.GridView dgvOutgoingTransaction;
        protected global::AjaxControlToolkit.TabPanel tpgOutgoingProcessByDBNotSuccess;
        protected global::System.Web.UI.WebControls.Label lblTrxType;
        protected global::System.Web.UI.WebControls.RadioButton rdbGTCDiBangDB;
        protected global::System.Web.UI.WebControls.RadioButton rdbGTTDiBangDB;
        protected global::System.Web.UI.WebControls.RadioButton rdbTCDiBangDB;
        protected global::System.Web.UI.WebControls.Label lblImportType;
        protected global::System.Web.UI.WebControls.RadioButton rdbCreatingByFile;
        protected global::System.Web.UI.WebControls.RadioButton rdbCreatingByCITAD;
        protected global::System.Web.UI.WebControls.RadioButton rdbAll;
        protected global::System.Web.UI.WebControls.Label Label3;
        protected global::System.Web.UI.WebControls.Label lblTotalOutTrx;
        protected global::System.Web.UI.WebControls.GridView grvOutgoingProcessByDBNotSuccess;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
