namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
	public partial class frmFileTrx
	{
		protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
		protected global::System.Web.UI.WebControls.Menu Menu1;
		protected global::System.Web.UI.UpdatePanel UpdatePanel1;
		protected global::System.Web.UI.WebControls.Label lblTongSoTrang;
		protected global::System.Web.UI.WebControls.Label lblCountTrang;
		protected global::System.Web.UI.WebControls.GridView dgvList;
	}
}
