namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
    public partial class frmDetailMsgStatusRPC
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.WebControls.Label lblMaThongBao;
        protected global::System.Web.UI.WebControls.TextBox txtResponseCode;
        protected global::System.Web.UI.WebControls.CheckBox chkResend;
        protected global::System.Web.UI.WebControls.CheckBox chkAuto_IQ;
        protected global::System.Web.UI.WebControls.Label Label2;
        protected global::System.Web.UI.WebControls.TextBox txtDescriptionEnglish;
        protected global::System.Web.UI.WebControls.Label Label3;
        protected global::System.Web.UI.WebControls.TextBox txtDescriptionVietNam;
        protected global::System.Web.UI.WebControls.Button btnDongY;
        protected global::System.Web.UI.WebControls.Button btnBoQua;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
