namespace CITAD.Web.Modules.DanhSachNoiDungKinhTe
{
  public partial class NDKTList
  {
    protected global::System.Web.UI.HtmlControls.HtmlHead Head1;
    protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
    protected global::System.Web.UI.UpdatePanel UpdatePanel1;
    protected global::System.Web.UI.HtmlControls.HtmlTable tblSearch;
    protected global::System.Web.UI.WebControls.Label lblTieuChiLoc;
    protected global::System.Web.UI.WebControls.TextBox txtTieuChiLoc;
    protected global::System.Web.UI.WebControls.Label lblTenNDKT;
    protected global::System.Web.UI.WebControls.TextBox txtNDKT;
    protected global::System.Web.UI.WebControls.Button btnSearch;
    protected global::System.Web.UI.WebControls.Label lblTotal;
    protected global::System.Web.UI.WebControls.Label lblCount;
    protected global::System.Web.UI.WebControls.Label lblCode;
    protected global::System.Web.UI.WebControls.Label lblName;
    protected global::System.Web.UI.WebControls.ListBox lsbCI;
    protected global::System.Web.UI.WebControls.Button btnChon;
    protected global::System.Web.UI.WebControls.Button btnDong;
  }
}
