/*
 * Shows a fixed set of six service types in a paged grid and hands the chosen service code back to
 * the window that opened this page. Page_Load fills the first page once, the paging handler
 * refills the grid at the new index, and RowDataBound numbers each row and adds hover script. The
 * session language picks which name column is shown. Selecting a row writes a script that returns
 * the code and closes the window.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using CITAD.Data;


namespace CITAD.Modules.DanhSachLoaiDichVu
{
    public partial class DanhSachLoaiDichVu : System.Web.UI.Page
    {
        /// <summary>
        /// Running row count for one data binding. A new page object is built for each request, so
        /// the count starts at 0 on every bind.
        /// </summary>
        private int m_intGridIndex;
        /// <summary>
        /// Filled only when a row is selected, from the grid's selected data key, and then written
        /// into the returned script.
        /// </summary>
        public string pstrServ_Code;
        public byte pbytStyle;
        clsDAL oDal = new clsDAL();

        /// <summary>
        /// Lay ds loai dich vu.
        /// </summary>
        /// <param name="i_intPageIndex">Trang thu may</param>
        private void subGetServiceList(int i_intPageIndex)
        {
            // The query is re-run on every call, including page changes, because nothing is cached
            // between requests.
            try
            {
                // Only the exact value "vi-VN" selects NAME_V. Any other language, or no language
                // in the session, shows NAME_E. Both columns are aliased to TenDV so the grid
                // binds to the same field name either way.
                if ((string)Session["gstrLanguage"] == "vi-VN")
                {
                    grvLoaiDichVu.DataSource = (oDal.fcnExecQuery("SELECT SERV_CODE, NAME_V as TenDV from TBLSERVICE_LIST WHERE SERV_CODE in ('LF','HF','HP','PA','LN','HN')")).Tables[0];
                }
                else
                {
                    grvLoaiDichVu.DataSource = (oDal.fcnExecQuery("SELECT SERV_CODE, NAME_E as TenDV from TBLSERVICE_LIST WHERE SERV_CODE in ('LF','HF','HP','PA','LN','HN')")).Tables[0];
                }
                // PageIndex has to be set before DataBind so that the grid binds the rows of the
                // requested page.
                grvLoaiDichVu.PageIndex = i_intPageIndex;
                grvLoaiDichVu.DataBind();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Refills only on the first load. On postbacks the grid is rebuilt from its view
                // state or by the paging handler.
                if (!this.Page.IsPostBack)
                {                                      
                    subGetServiceList(0);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void grvLoaiDichVu_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {                
                subGetServiceList(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void grvLoaiDichVu_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                pstrServ_Code = grvLoaiDichVu.SelectedValue.ToString();
                // Sets window.returnValue to the code and closes the window, so the page that
                // opened this one as a dialog receives the code.
                Response.Write("<script> window.returnValue = '" + pstrServ_Code + "'; window.close()</script> ");
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void grvLoaiDichVu_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // The ordinal counts across pages and goes in the second cell. For example,
                    // with PageSize 10 on PageIndex 2, the first row gets 2*10+1 = 21.
                    e.Row.Cells[1].Text = (grvLoaiDichVu.PageIndex * grvLoaiDichVu.PageSize + (m_intGridIndex = m_intGridIndex + 1)).ToString();
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Cai dat ngon ngu.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                // With no language in the session, the culture already on the thread is kept.
                if (Session["gstrLanguage"] != null)
                {
                    string sCulture = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(sCulture);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                // Only the message is kept. The original exception type and stack are not carried
                // over.
                throw new Exception(ex.Message);
            }
        }
    }
}
