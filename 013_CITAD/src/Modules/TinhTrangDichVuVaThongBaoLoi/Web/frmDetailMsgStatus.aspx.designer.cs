namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
	public partial class frmDetailMsgStatus
	{
		protected global::System.Web.UI.WebControls.Label lblStatus;
		protected global::System.Web.UI.WebControls.TextBox txtMaTT;
		protected global::System.Web.UI.WebControls.Label lblE;
		protected global::System.Web.UI.WebControls.TextBox txtEnglish;
		protected global::System.Web.UI.WebControls.Label lblV;
		protected global::System.Web.UI.WebControls.TextBox txtVietNam;
		protected global::System.Web.UI.WebControls.Button btnOK;
		protected global::System.Web.UI.WebControls.Button btnBoQua;
	}
}
