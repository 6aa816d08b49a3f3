/*
 * Lists the rows of TBLLISTRESPONSECODE in a paged grid, filtered by a case-insensitive substring
 * of RESPONSE_CODE, and sends the user to frmDetailMsgStatusRPC.aspx to add or edit one. The
 * chosen code travels to that page in Session under the key held in c_strMsgStatusRPC_id, and
 * closing the page removes that key. subQuery is the one path that rebuilds the grid: the first
 * load, the query menu item, paging and deletion all call it. Deletion runs from
 * btnOKDelete_Click, removes each checked row through TBLLISTRESPONSECODEModule and then reloads
 * page 0.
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
using CITAD.Core;
using CITAD.Core.Domain;

namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi
{
    public partial class frmMsgStatusRPC : System.Web.UI.Page
    {
        string _strDetailForm = "frmDetailMsgStatus.aspx";
        
        /// <summary>
        /// Session key under which the selected RESPONSE_CODE is passed to the detail page;
        /// mnuClose removes it.
        /// </summary>
        private const string c_strMsgStatusRPC_id = "frmMsgStatusRPC_id"; 
        /// <summary>
        /// Running count for the serial-number column, raised once per data row in
        /// dgvList_RowDataBound; a page object is created per request, so it starts at zero on each
        /// bind.
        /// </summary>
        private int m_intGridIndex;
        private CITADSession objCITADSession;
       
       #region "METHOD"

        /// <summary>
        /// Finds a row whose chkOne box is ticked, stores its RESPONSE_CODE in Session and
        /// redirects to the detail page; with no ticked row it shows message IGB00R4.
        /// </summary>
        private void subEdit()
        {
            bool blnCheckEdit = false;
            foreach (GridViewRow dgvRow in dgvList.Rows)
            {
                if (((HtmlInputCheckBox)dgvRow.FindControl("chkOne")).Checked)
                {
                    // The key is read from the grid's DataKeys by row index, not from a visible
                    // cell, so it does not depend on the column layout.
                    Session[c_strMsgStatusRPC_id] = dgvList.DataKeys[dgvRow.RowIndex]["RESPONSE_CODE"].ToString();
                    // Redirect without the false argument ends the request here, so only the first
                    // ticked row in grid order is used.
                    Response.Redirect("frmDetailMsgStatusRPC.aspx");
                    blnCheckEdit = true;
                }
            }
            if (blnCheckEdit == false)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("IGB00R4"));
            }
       }       
       
       /// <summary>
       /// For each ticked row, loads the entity by its RESPONSE_CODE, deletes it and commits
       /// straight away, so rows handled before a failing one stay deleted.
       /// </summary>
       private void subDelete()
       {
           TBLLISTRESPONSECODEModule mdlBusinessRule = new TBLLISTRESPONSECODEModule();
           TBLLISTRESPONSECODE objBusinessRule = new TBLLISTRESPONSECODE();
           foreach (GridViewRow dgvRow in dgvList.Rows)
           {
               if (((HtmlInputCheckBox)dgvRow.FindControl("chkOne")).Checked)
               {
                   objBusinessRule = mdlBusinessRule.GetById(dgvList.DataKeys[dgvRow.RowIndex]["RESPONSE_CODE"].ToString());
                   mdlBusinessRule.Delete(objBusinessRule);
                   mdlBusinessRule.Commit();
               }
           }
           // Rebinds from page 0, since fewer rows may leave the current page index past the last
           // page.
           subQuery(0);
       }

    
       /// <summary>
       /// Only checks that at least one row is ticked and shows IGB00R4 when none is; it deletes
       /// nothing itself.
       /// </summary>
       private void subCheckStatus_ToDelete()
       {
           try
           {
               bool blnCheckDelete = false;
               foreach (GridViewRow dgvRow in dgvList.Rows)
               {
                   if (((HtmlInputCheckBox)dgvRow.FindControl("chkOne")).Checked)
                   {
                       blnCheckDelete = true;
                   }
               }
               if (blnCheckDelete == false)
               {
                   MessageBox1.Show(clsCommon.fcnGetMessage("IGB00R4"));
               }
           }
           catch (Exception Ex)
           {
               throw (new Exception(Ex.Message));
           }
       }
       #endregion

        /// <summary>
        /// Connects the message box to the script manager on every request, but sizes and fills the
        /// grid only on the first GET; postbacks rely on view state and the event handlers.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (!Page.IsPostBack)
            {
                // Page size comes from shared settings through clsCommon rather than from the
                // markup.
                dgvList.PageSize = clsCommon.fcnGetGRID_SIZE();
                subQuery(0);
                txtMSGNO_QUERY.Focus();
            }

        }

        protected void dgvList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                Session[c_strMsgStatusRPC_id] = dgvList.DataKeys[dgvList.SelectedIndex]["RESPONSE_CODE"].ToString();
                // Redirect with false lets the request finish without aborting the thread, so the
                // catch below sees only real errors, such as a missing data key.
                Response.Redirect("frmDetailMsgStatusRPC.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("BangDanhSachTindientraveTuRPC.frmMSGStatusRPC.dgvList_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        protected void dgvList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // The grid is bound to a fresh DataSet each time, so changing page re-runs the whole
            // query for the new index.
            subQuery(e.NewPageIndex);
        }

        protected void dgvList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            // Serial number = PageIndex * PageSize + running count; for example, the third row on
            // page index 2 with PageSize 10 gives 2 * 10 + 3 = 23, which is written to cell 1.
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                ////Display Serial Number
                e.Row.Cells[1].Text = (dgvList.PageIndex * dgvList.PageSize + ++m_intGridIndex).ToString();

                // Hover handlers call the client function row_ChangeBackColor with true on entry
                // and false on exit.
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            try
            {
                // Dispatches on the menu item's Value; values not listed here do nothing.
                switch (e.Item.Value.ToString())
                {
                    case "mnuClose":
                        Session.Remove(c_strMsgStatusRPC_id);
                        Response.Redirect("~/Default.aspx", false); //trang chu
                        break;
                    // Opens the detail page without writing the session key.
                    case "mnuAdd":
                        Response.Redirect("frmDetailMsgStatusRPC.aspx", false); //chi tiet
                        break;
                    case "mnuEdit":
                        subEdit();
                        break;
                    case "mnuDelete":
                        subCheckStatus_ToDelete();
                        break;
                    case "mnuQuery":
                        subQuery(0);
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TinhTrangDichVuVaThongBaoLoi.Menu1_MenuItemClick", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }
        }

        /// <summary>
        /// Tìm kiếm danh mục mã phản hồi theo mã
        /// </summary>
        /// <param name="i_intPageIndex"></param>
        private void subQuery(int i_intPageIndex)
        {
            // Builds the SELECT over the five columns and appends a filter only when the search
            // box holds non-blank text.
            string strSql = "SELECT RESPONSE_CODE, DESCRIPTION_E, DESCRIPTION_V, RESEND, AUTO_IQ ";
            strSql       += " FROM TBLLISTRESPONSECODE ";
            if (txtMSGNO_QUERY.Text.Trim() != "")
            {
                // The text is trimmed, upper-cased, has each single quote doubled and is wrapped
                // in %, so an input of " ab " gives UPPER(RESPONSE_CODE) LIKE '%AB%'.
                strSql += " WHERE UPPER(RESPONSE_CODE) LIKE '%" + txtMSGNO_QUERY.Text.Trim().ToUpper().Replace("'", "''") + "%'";
            }

            clsDAL objResult = new clsDAL();
            DataSet ds = objResult.fcnExecQuery(strSql);
            dgvList.DataSource = ds;
            // PageIndex is set before DataBind so the grid renders the requested page.
            dgvList.PageIndex = i_intPageIndex;
            // The label then receives the total row count of the query's first table, not a page
            // count.
            dgvList.DataBind();
            //gan tong so trang
            lblCountTrang.Text = ds.Tables[0].Rows.Count.ToString();

        }

        protected void btnOKDelete_Click(object sender, EventArgs e)
        {
            // Deletion runs here, after the user confirms, and not from the mnuDelete menu item.
            subDelete();
        }

        /// <summary>
        /// Applies the culture name stored in Session "gstrLanguage" to both the formatting and UI
        /// culture of the thread before the controls are built; when the value is absent the
        /// default culture stays. An unknown name makes CultureInfo throw, and only its message is
        /// passed on.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(selectedLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception Ex)
            {
                throw (new Exception(Ex.Message));
            }
        }
      
    }
}
