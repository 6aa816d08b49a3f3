namespace CITAD.Web.Modules.DanhSachLoaiNghiepVu
{
    public partial class Operation
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.Label lblCode;

        protected global::System.Web.UI.WebControls.Label lblName;

        protected global::System.Web.UI.WebControls.ListBox lsbOperation;

        protected global::System.Web.UI.WebControls.Button btnChon;

        protected global::System.Web.UI.WebControls.Button btnDong;
    }
}
