/*
 * Lists active banks in a paged grid for a picker window, filtered either by a bank-code prefix
 * typed in a text box or by a fixed comma-separated list of codes from the query string.
 * Page_PreLoad sends the user to the home page unless their menu rights include the bank-list
 * menu. Page_Load sets up the filter once, and every filter change or page change re-runs
 * subGetCIList. That method builds an NHibernate HQL query, shows the total count and binds the
 * current page. Rows get double-click and hover script for choosing a bank on the client.
 */
using System;
using System.Web.UI.WebControls;
using System.Collections.Generic;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Web;
using NHibernate;

namespace CITAD.Modules.DanhSachNganHang.Web
{
    public partial class frmCiList : System.Web.UI.Page
    {
        private TBLCI_LISTModule mdlTBLCI_LIST = new TBLCI_LISTModule();
        
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                if (!this.Page.IsPostBack)
                {                    
                    // FeeCIList takes priority over CICode. When it is present the text filter is
                    // disabled because the code list alone decides the rows.
                    if (Request.QueryString["FeeCIList"] != null)
                    {
                        txtTieuChiLoc.Enabled = false;
                    }
                    else if (Request.QueryString["CICode"] != null)
                    {
                        txtTieuChiLoc.Text = Request.QueryString["CICode"].Trim();
                    }
                    subGetCIList(0);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int MenuId = (int)CitadMenuID.BangMaNganHang; //Danh sách ngân hàng
                // The access list is wrapped in commas so that Contains matches whole IDs only.
                // For example, rights "3,15" become ",3,15,", which does not match ",5,".
                string AccessRight = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!(AccessRight.Contains("," + MenuId + ",")))
                {
                    System.Web.HttpContext.Current.Response.Redirect("~/Default.aspx");

                }
            }
            catch(Exception ex)
            {
                // Any failure while reading rights, such as a missing login in the session, also
                // ends on the home page.
                System.Web.HttpContext.Current.Response.Redirect("~/Default.aspx");
            }
        }
        private void subGetCIList(int intPageIndex)
        {
            try
            {
                string strTieuChiLoc = txtTieuChiLoc.Text.Trim();
                // Only rows with USED = 'U' are listed. The CI_CODE condition is completed below
                // by one of the two branches.
                string query = "FROM TBLCI_LIST WHERE USED ='U' AND CI_CODE ";
                ISession session = NHibernateSessionManager.Instance.GetSession();
                IQuery hqlQuery;
                if (Request.QueryString["FeeCIList"] != null)
                {
                    // Split keeps each entry exactly as given, without trimming, so "A, B" looks
                    // for the code " B".
                    string[] arrFeeCIList = Request.QueryString["FeeCIList"].Split(',');
                    query = query + " IN (:ciCodes)";
                    hqlQuery = session.CreateQuery(query);
                    // SetParameterList binds each code as its own parameter of the IN list rather
                    // than joining them into the query text.
                    hqlQuery.SetParameterList("ciCodes", arrFeeCIList);
                }
                else
                {
                    query = query + " LIKE :ciCode";
                    hqlQuery = session.CreateQuery(query);
                    // Prefix match: "%" is added to the trimmed filter, so an empty box matches
                    // every active bank.
                    hqlQuery.SetString("ciCode", strTieuChiLoc + "%");
                }                
                IList<TBLCI_LIST> lstTblCiList = hqlQuery.List<TBLCI_LIST>();
                // The count is for the whole result, not just the page that is shown, because all
                // rows are loaded and the grid pages them in memory.
                lblCount.Text = lstTblCiList.Count.ToString();
                grvCIList.DataSource = lstTblCiList;
                grvCIList.PageIndex = intPageIndex;
                grvCIList.DataBind();               
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void txtTieuChiLoc_TextChanged(object sender, EventArgs e)
        {
            subGetCIList(0);
        }

        protected void grvCIList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // Double-clicking a row calls the client function row_ondblclick, which
                    // receives the row element.
                    e.Row.Attributes.Add("ondblclick", "javascript:return row_ondblclick(this);");
                    e.Row.Attributes.Add("onmouseover", "javascript:return row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "javascript:return row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void grvCIList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            subGetCIList(e.NewPageIndex);
        }

        /// <summary>
        /// Sets the thread culture from the session language before the controls are built, so
        /// localized resources follow the user's choice.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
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
                throw ex;
            }
        }
    }
}
