namespace CITAD.Modules.BangMaNganHang.Web
{
    public partial class frmCIList
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Menu Menu1;
        protected global::System.Web.UI.WebControls.Label lblMaNganHang;
        protected global::System.Web.UI.WebControls.TextBox txtCICode;
        protected global::System.Web.UI.WebControls.Label lblTinhTrang;
        protected global::System.Web.UI.WebControls.RadioButton rbtDangHoatDong;
        protected global::System.Web.UI.WebControls.RadioButton rbtKhongHoatDong;
        protected global::System.Web.UI.WebControls.RadioButton rbtTatCa1;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.RadioButton rdoTCVN3;
        protected global::System.Web.UI.WebControls.RadioButton rdoUnicode;
        protected global::System.Web.UI.WebControls.Label lblCI_CLASS;
        protected global::System.Web.UI.WebControls.RadioButton rdoCI_S;
        protected global::System.Web.UI.WebControls.RadioButton rdoCI_C;
        protected global::System.Web.UI.WebControls.RadioButton rdoAll_SC;
        protected global::System.Web.UI.WebControls.Label lblCI_TYPE;
        protected global::System.Web.UI.WebControls.RadioButton rdoHO;
        protected global::System.Web.UI.WebControls.RadioButton rdoBranch;
        protected global::System.Web.UI.WebControls.RadioButton rdoAllHB;
        protected global::System.Web.UI.WebControls.Label lblCI_DIRECT;
        protected global::System.Web.UI.WebControls.RadioButton rdoDirect;
        protected global::System.Web.UI.WebControls.RadioButton rdoInDirect;
        protected global::System.Web.UI.WebControls.RadioButton rdoAllDirect;
        protected global::System.Web.UI.WebControls.Label lblTotal;
        protected global::System.Web.UI.WebControls.Label lblCount;
        protected global::System.Web.UI.WebControls.GridView grvCIList;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected global::System.Web.UI.WebControls.HiddenField hidSQL;
    }
}
