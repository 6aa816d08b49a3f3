/*
 * Shows a read-only, paged list of TBLVST_PHT entries filtered by code, system name and used
 * state. FilterCondition turns the three inputs into a WHERE clause. LoadCollaborationCollect
 * appends that clause to a fixed SELECT and binds the requested page, and Page_Load, paging and
 * the Query menu item all call it. USED is translated into a display label inside the SQL itself.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Core.Domain;
using NHibernate;
using CITAD.Data;
using CITAD.Common;

namespace CITAD.Web.Modules.TraCuuDuLieu
{
    public partial class frmCollaborationCollect : System.Web.UI.Page
    {

        #region Method(s)


        #region Grid Utility
        /// <summary>
        /// If the query returns no DataSet, the grid keeps whatever it was bound to before.
        /// </summary>
        private void LoadCollaborationCollect(int i_intPageIndex)
        {
            string condition = FilterCondition();

            // The CASE maps 'U' to the in-use label and every other value, NULL included, to the
            // not-in-use label.
            string l_strSQL =
                @" SELECT CI_SYSTEM_ID, CI_SYSTEM_NAME, CI_CODE, 
                                         (Case USED WHEN 'U' Then 'Đang sử dụng' ELSE 'Không sử dụng' END ) USED 
                                   FROM TBLVST_PHT";
            l_strSQL += condition;
            clsDAL l_objDAL = new clsDAL();
            DataSet ds = l_objDAL.fcnExecQuery(l_strSQL);
            if (ds != null)
            {
                grvCollaborationCollect.DataSource = ds.Tables[0];
                grvCollaborationCollect.PageIndex = i_intPageIndex;
                grvCollaborationCollect.DataBind();
            }
        }
        #endregion

        /// <summary>
        /// Joins the active filters with AND and adds the WHERE prefix only when at least one
        /// filter applies; otherwise it returns an empty string. Example: code 01 with rbUsed
        /// checked gives " WHERE CI_CODE like '%01%' AND  USED = 'U' ". With neither radio button
        /// checked, the used state is not filtered.
        /// </summary>
        private string FilterCondition()
        {
            string l_strCondition = "";
            if (txtCI_CODE.Text.Trim() != "")
            {
                if (l_strCondition.Trim() != "")
                {
                    // Quotes are doubled so the typed text stays inside its SQL literal.
                    l_strCondition = l_strCondition + " AND CI_CODE like '%" + txtCI_CODE.Text.Trim().Replace("'", "''") + "%'";
                }
                else
                {
                    l_strCondition = l_strCondition + "CI_CODE like '%" + txtCI_CODE.Text.Trim().Replace("'", "''") + "%'";
                }
            }

            if (txtCI_SYSTEM_NAME.Text.Trim() != "")
            {
                if (l_strCondition.Trim() != "")
                {
                    l_strCondition = l_strCondition + " AND  CI_SYSTEM_NAME like '%" + txtCI_SYSTEM_NAME.Text.Trim().Replace("'", "''") + "%'";
                }
                else
                {
                    l_strCondition = l_strCondition + " CI_SYSTEM_NAME like '%" + txtCI_SYSTEM_NAME.Text.Trim().Replace("'", "''") + "%'";
                }
            }

            if (rbUsed.Checked)
            { 
                if (l_strCondition.Trim() != "")
                {
                    l_strCondition = l_strCondition + " AND  USED = 'U' ";
                }
                else
                {
                    l_strCondition = l_strCondition + " USED = 'U' ";
                }
            }
            if (rbNotUsed.Checked)
            {
                if (l_strCondition.Trim() != "")
                {
                    l_strCondition = l_strCondition + " AND  USED <> 'U' ";
                }
                else
                {
                    l_strCondition = l_strCondition + " USED <> 'U' ";
                }
            }
            if (l_strCondition.Trim() != "")
            {
                l_strCondition = " WHERE " + l_strCondition;
            }
            return l_strCondition;
        }


        #endregion

        #region Event Handler(s)


        /// <summary>
        /// The page size is set once, on the first request; the grid keeps it in view state across
        /// postbacks.
        /// </summary>
        protected void Page_Load(object sender, System.EventArgs e)
        {
            if (!IsPostBack)
            {
                // Show record per page
                grvCollaborationCollect.PageSize = clsCommon.fcnGetGRID_SIZE();

                LoadCollaborationCollect(0);
            }
        }

        protected void grvCollaborationCollect_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            LoadCollaborationCollect(e.NewPageIndex);
        }

        /// <summary>
        /// Numbers each data row across pages: page size 10, page index 1 and row index 4 give 10 *
        /// 1 + 5 = 15. Rows whose CI_SYSTEM_ID is empty keep their bound cell text.
        /// </summary>
        protected void grvCollaborationCollect_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            long iIndex = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                if (DataBinder.Eval(e.Row.DataItem, "CI_SYSTEM_ID").ToString() != "")
                {
                    iIndex = e.Row.RowIndex + 1;
                    long i = (grvCollaborationCollect.PageSize * grvCollaborationCollect.PageIndex) + iIndex;
                    e.Row.Cells[0].Text = i.ToString();
                }
            }
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // Switches on the menu's selected value: Query restarts at page 0, and Close leaves
            // for the site's start page.
            switch (Menu1.SelectedValue)
            {
                case "mniQuery":
                    LoadCollaborationCollect(0);
                    break;
                case "mniClose":
                    Response.Redirect("~/Default.aspx");
                    break;
            }
        }
        #endregion
    }
}
