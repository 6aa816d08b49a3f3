/*
 * Lists every record returned by TBLOPERATION2Module in a paged GridView and sets the page title
 * from a message lookup. The first request binds page 0. Each pager click fetches the full list
 * again and rebinds it at the requested index. Every data row gets client-side double-click and
 * hover handlers. InitializeCulture runs before Page_Load, so a language stored in the session
 * applies to the whole request.
 */
using System;
using System.Data;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Globalization;
using System.Data.SqlClient;
using CITAD.Common;
using CITAD.Data;

namespace CITAD.Modules.DanhSachLoaiNghiepVu.Web 
{
    public partial class frmOperation2 : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Binding happens only on the first request; later postbacks rebuild the grid from
                // view state, and page changes arrive through grdList_PageIndexChanging instead.
                if (!Page.IsPostBack)
                {
                    subGetOperation(0);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// The whole list is read on each call and the GridView cuts out the requested page itself.
        /// PageIndex must be set before DataBind so the bind renders that page rather than the
        /// previous one.
        /// </summary>
        private void subGetOperation(int intPageIndex)
        {
            TBLOPERATION2Module objTBLOPERATION2Module = new TBLOPERATION2Module();
            grdList.DataSource = objTBLOPERATION2Module.GetAll();
            grdList.PageIndex = intPageIndex;
            grdList.DataBind();

            this.Title = clsCommon.fcnGetMessage("DMmsg5");
        }

        protected void grdList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                // NewPageIndex is zero-based, so clicking the pager link "3" passes 2 here.
                subGetOperation(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        protected void grdList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                //Highlight on grdList
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // Only DataRow rows get the handlers, so header, footer and pager rows never
                    // react to hover or double-click.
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

        /// <summary>
        /// A null session value keeps the server's default culture; an unknown culture name throws
        /// in the CultureInfo constructor and is rethrown with only its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string language = (string)Session["gstrLanguage"];
                    CultureInfo cul = new CultureInfo(language);
                    System.Threading.Thread.CurrentThread.CurrentCulture = cul;//Assign Culture here
                    System.Threading.Thread.CurrentThread.CurrentUICulture = cul;//Assign UICulture here
                }
                // The base call comes after the thread cultures are assigned, so it sees the
                // session's language.
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
