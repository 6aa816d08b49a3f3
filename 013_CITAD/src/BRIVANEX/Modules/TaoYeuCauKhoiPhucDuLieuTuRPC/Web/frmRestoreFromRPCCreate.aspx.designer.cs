namespace BRIVANEX.Modules.TaoYeuCauKhoiPhucDuLieuTuRPC.Web
{
    public partial class frmRestoreFromRPCCreate
    {
        protected System.Web.UI.ScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Label lblTrx_Date;
        protected System.Web.UI.WebControls.TextBox txtTrx_Date;
        protected System.Web.UI.WebControls.Label lblSerial_No;
        protected System.Web.UI.WebControls.TextBox txtSerial_No;
        protected System.Web.UI.WebControls.Label lblCreate_Time;
        protected System.Web.UI.WebControls.TextBox txtCreate_Time;
        protected System.Web.UI.WebControls.Label Label5;
        protected System.Web.UI.WebControls.TextBox txtTellerID;
        protected System.Web.UI.WebControls.Label lblSD_Time;
        protected System.Web.UI.WebControls.TextBox txtSD_Time;
        protected System.Web.UI.WebControls.Label lblTrx_Status;
        protected System.Web.UI.WebControls.TextBox txtTrx_Status;
        protected System.Web.UI.WebControls.GridView grvDataRequire;
        protected System.Web.UI.WebControls.Button btnNew;
        protected System.Web.UI.WebControls.Button btnSave;
        protected System.Web.UI.WebControls.Button btnDelete;
        protected System.Web.UI.WebControls.Button btnPrevios;
        protected System.Web.UI.WebControls.Button btnNext;
        protected System.Web.UI.WebControls.Button btnClose;
        protected System.Web.UI.WebControls.Label lblCount;
        protected System.Web.UI.WebControls.Label lblTongSo;
        protected System.Web.UI.WebControls.HiddenField hidMSG_KEY;
        protected CITAD.Controls.MessageBox MessageBox1;
    }
}
