/*
 * Shows a pageable grid of operation records, picking the data source from the query string, and
 * applies the session's language before the page is built. On the first request Page_Load binds
 * page 0. Later paging clicks rebind through grdList_PageIndexChanging. Both paths go through
 * subGetOperation, which fetches the full list again each time and sets the grid's page index
 * before binding.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Common;
using CITAD.Data;

namespace CITAD.Modules.DanhSachLoaiNghiepVu.Web
{
    public class ListOperation : System.Web.UI.Page
    {
        /// <summary>
        /// A bytOp of "2" selects TBLOPERATION2Module and message DMmsg5 as the title. Any other
        /// value, or no parameter at all, falls back to TBLOPERATION1Module and DMmsg4. PageIndex
        /// must be set before DataBind so the grid shows the requested page of the fetched list.
        /// </summary>
        private void subGetOperation(Int32 intPageIndex)
        {
            string bytOp = "";
            if (Request.QueryString["bytOp"] != null)
                bytOp = Request.QueryString["bytOp"].ToString();
            if (bytOp == "2")
            {
                var objOP = new TBLOPERATION2Module();
                grdList.DataSource = objOP.GetAll();
                Page.Title = clsCommon.fcnGetMessage("DMmsg5");
            }
            else
            {
                var objOP = new TBLOPERATION1Module();
                grdList.DataSource = objOP.GetAll();
                Page.Title = clsCommon.fcnGetMessage("DMmsg4");
            }
            grdList.PageIndex = intPageIndex;
            grdList.DataBind();
        }


        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Binding only on the first request keeps the grid's state across postbacks,
                // because page changes rebind in the paging handler.
                if (!Page.IsPostBack)
                {
                    subGetOperation(0);
                }
            }
            catch (Exception ex)
            {
                // Only the message is passed on, so the original exception type and stack trace
                // are not carried in the new exception.
                throw new Exception(ex.Message);
            }
        }

        protected void grdList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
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
                // Only data rows get the hover handlers, so header, footer and pager rows keep
                // their colours. The client function row_ChangeBackColor gets true on entering a
                // row and false on leaving it.
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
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

                // The session value must be a culture name such as "en-US". An unknown name makes
                // the CultureInfo constructor throw, and the catch below rethrows it. Setting both
                // cultures affects formatting and resource lookup for the rest of the request.
                if (Session["gstrLanguage"] != null)
                {
                    string strCulture = (string)Session["gstrLanguage"];
                    var objCulture = new System.Globalization.CultureInfo(strCulture);
                    System.Threading.Thread.CurrentThread.CurrentCulture = objCulture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = objCulture;
                }

                base.InitializeCulture();

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

        }
        #region  ASP.NET C# Page ControlBinder
        /// <summary>
        /// These fields bind to the markup controls with the same IDs; grdList is the grid that
        /// subGetOperation fills.
        /// </summary>
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.GridView grdList;

        #endregion  
    }
}
