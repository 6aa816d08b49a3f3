/*
 * Shows a paged grid of one of two lookup lists and sets the page title from a message key. The
 * `bytOp` query-string value picks the list: "1" or missing uses `TBLOPERATION1Module`, "2" uses
 * `TBLOPERATION2Module`. `InitializeCulture` first applies the session language to the thread, and
 * `Page_Load` binds page 0 on the first request. The paging event rebinds the same list at the new
 * index, and each data row gets client-script hooks for double-click and hover.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Globalization;
using CITAD.Data;
using CITAD.Common;
using CITAD.Core.Domain;
namespace CITAD.Modules.DanhSachLoaiNghiepVu.Web
{
    public partial class frmOperation1 : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {

                // Binds only on the first request; on postbacks the grid keeps its rows from view
                // state, and page changes rebind through `grdList_PageIndexChanging`.
                if (!Page.IsPostBack)
                {
                    subGetOperation(0);
                }

            }
            catch (Exception ex)
            {
                // The rethrow keeps only the message text, so the original exception type and
                // stack trace are not carried to the caller.
                throw new Exception(ex.Message);
            }
        }
        private void subGetOperation(int intPageIndex)
        {
            string strOp;
            // A missing `bytOp` falls back to "1"; any value other than "1" or "2" leaves the grid
            // unbound and the title unchanged.
            if (Request.QueryString["bytOp"] != null)
            {
                strOp = Request.QueryString["bytOp"].ToString();
            }
            else
            {
                strOp = "1";
            }
            if (strOp == "1")
            {
                TBLOPERATION1Module objOPERATION1 = new TBLOPERATION1Module();
                grdList.DataSource = objOPERATION1.GetAll();
                // `PageIndex` is set before `DataBind` so the rows bound are those of the
                // requested page.
                grdList.PageIndex = intPageIndex;
                grdList.DataBind();
                Title = clsCommon.fcnGetMessage("DMmsg4");
            }
            else if (strOp == "2")
            {
                TBLOPERATION2Module objOPERATION2 = new TBLOPERATION2Module();
                grdList.DataSource = objOPERATION2.GetAll();
                grdList.PageIndex = intPageIndex;
                grdList.DataBind();
                Title = clsCommon.fcnGetMessage("DMmsg5");
            }
        }

        protected void grdList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // The page's client script must define `row_ondblclick` and
                    // `row_ChangeBackColor`; header, footer and pager rows get no handlers.
                    e.Row.Attributes.Add("ondblclick", "javascript:return row_ondblclick(this);");
                    e.Row.Attributes.Add("onmouseover", "javascript:return row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "javascript:return row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    // The session value must be a valid culture name, or the `CultureInfo`
                    // constructor throws and the error is rewrapped below.
                    string l_strLanguage = (string)Session["gstrLanguage"];
                    CultureInfo culture = new CultureInfo(l_strLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
                }
                // Runs whether or not a language was stored, so a request without one keeps the
                // thread's default culture.
                base.InitializeCulture();

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        protected void grdList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                // The list kind is decided again from `bytOp`, which stays in the URL on postback,
                // so paging stays on the same list.
                subGetOperation(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
