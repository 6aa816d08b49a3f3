namespace CITAD.Modules.DoiChieu.Web
{
    public partial class DoiChieu
    {
        protected global::AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel2;
        protected global::System.Web.UI.WebControls.Label lblNgayGiaoDich;
        protected global::System.Web.UI.WebControls.TextBox txtNgayGiaoDich;
        protected global::System.Web.UI.WebControls.ImageButton imgCalendar;
        protected global::System.Web.UI.WebControls.Label Label13;
        protected global::System.Web.UI.WebControls.RadioButton rdbdi;
        protected global::System.Web.UI.WebControls.RadioButton rdbDen;
        protected global::System.Web.UI.WebControls.Label Label12;
        protected global::System.Web.UI.WebControls.RadioButton rdbgiatrithap;
        protected global::System.Web.UI.WebControls.RadioButton rdbgiatricao;
        protected global::System.Web.UI.WebControls.RadioButton rdbtatca;
        protected global::System.Web.UI.WebControls.Label lblTongSo;
        protected global::System.Web.UI.WebControls.Label lblCount;
        protected global::System.Web.UI.WebControls.GridView grvDoiChieu;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.Label Label3;
        protected global::System.Web.UI.WebControls.Label lbliCI;
        protected global::System.Web.UI.WebControls.Label Label2;
        protected global::System.Web.UI.WebControls.Label lbliRPC;
        protected global::System.Web.UI.WebControls.Label Label4;
        protected global::System.Web.UI.WebControls.Label lbliCmp;
        protected global::System.Web.UI.WebControls.Label Label11;
        protected global::System.Web.UI.WebControls.Label Label5;
        protected global::System.Web.UI.WebControls.Label lblTotalCI;
        protected global::System.Web.UI.WebControls.Label Label7;
        protected global::System.Web.UI.WebControls.Label lblDebitCI;
        protected global::System.Web.UI.WebControls.Label Label9;
        protected global::System.Web.UI.WebControls.Label lblCreditCI;
        protected global::System.Web.UI.WebControls.Label Label6;
        protected global::System.Web.UI.WebControls.Label lblTotalRPC;
        protected global::System.Web.UI.WebControls.Label Label8;
        protected global::System.Web.UI.WebControls.Label lblDebitRPC;
        protected global::System.Web.UI.WebControls.Label Label10;
        protected global::System.Web.UI.WebControls.Label lblCreditRPC;
        protected global::System.Web.UI.WebControls.Button btnIn;
        protected global::System.Web.UI.WebControls.Button btnDoiChieu;
        protected global::System.Web.UI.WebControls.Button btnClose;
        protected global::AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected global::AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected global::CITAD.Controls.MessageBox MessageBox1;
    }
}
