namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
    public partial class frmDetailService
    {
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.TextBox txtSERVCODE;
        protected global::System.Web.UI.WebControls.Label lblNhomDV;
        protected global::System.Web.UI.WebControls.DropDownList cboTypeService;
        protected global::System.Web.UI.WebControls.Label Label2;
        protected global::System.Web.UI.WebControls.TextBox txtNameE;
        protected global::System.Web.UI.WebControls.Label Label3;
        protected global::System.Web.UI.WebControls.TextBox txtNameV;
        protected global::System.Web.UI.WebControls.Button btnDongY;
        protected global::System.Web.UI.WebControls.Button btnBoQua;
    }
}
