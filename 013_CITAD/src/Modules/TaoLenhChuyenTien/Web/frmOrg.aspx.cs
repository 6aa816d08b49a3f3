/*
 * Lists the outgoing money-transfer orders of the current working date and the current
 * institution, and hands the chosen orders to the detail form. subGetListTrx builds one SQL query
 * from the status dropdown, the three search boxes, the exact-match checkbox, the category radio
 * buttons, the user's allowed transaction types and the sort kept in ViewState. It then binds the
 * whole result to the paged grid, and grvListTrx_RowDataBound turns each row's ID prefix into
 * display text. The menu, grid selection and relation-number box pass the chosen IDs to
 * frmDetailOrg.aspx through objCITADSession or the C_RelationNo session key. Page_Load must create
 * objCITADSession on every request before those handlers run.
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
using CITAD.Common;
using CITAD.Data;

namespace CITAD.Modules.TaoLenhChuyenTien.Web
{
    public partial class frmOrg : System.Web.UI.Page
    {
        #region Private
        /// <summary>
        /// Target of every redirect that opens an order, whether one order, several checked orders
        /// or a new one.
        /// </summary>
        private string _strDetailForm = "frmDetailOrg.aspx";
        /// <summary>
        /// Key under which CITADSession keeps the list of order IDs that this page hands to the
        /// detail form.
        /// </summary>
        private const string C_arrID = "arrID_TAOLENHCHUYENTIEN";
        /// <summary>
        /// Session key for a relation number typed in txtRelation_No, read by the detail form as an
        /// alternative to the ID list.
        /// </summary>
        private const string C_RelationNo = "RELATION_NO_TAOLENHCHUYENTIEN";
        #endregion
        /// <summary>
        /// Running count of data rows bound in this request, used to number the rows. A new page
        /// instance starts it at zero on each request.
        /// </summary>
        private int m_intGridIndex = 0;
        CITADSession objCITADSession;

        #region Private sub

        /// <summary>
        /// Fills the status filter. Each value is interpreted by the switch in subGetListTrx, so a
        /// new item needs a matching case there.
        /// </summary>
        private void subLoadCboTrx_Satus()
        {
            try
            {
                cboTrx_Status.Items.Clear();
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("bMsg07"), "1"));//tat ca
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG1"), "2"));//Cho phan bo
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "3"));//Chuyen
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG3"), "4"));//Cho thanh toan
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "5"));//Bat thuong
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "6"));//Hoan tat
                // Value 9 is listed before 8. Both values get special handling in the query
                // instead of a plain PROCESS match.
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG7"), "9"));//Tu choi
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG8"), "8"));//Xu ly thanh cong
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));//Bi huy
                cboTrx_Status.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                // Logs and rethrows, so the calling handler's catch shows the error message.
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.subLoadCboTrx_Satus", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Rebuilds the list from the current filter controls and shows page i_intPageIndex. Every
        /// search, paging and sort handler goes through here.
        /// </summary>
        private void subGetListTrx(int i_intPageIndex)
        {
            try
            {
                string l_strSQL = "";

                l_strSQL += " SELECT tbltrx.MSG_KEY AS ID,tbltrx.RELATION_NO, tbltrx.SERIAL_NO, tbltrx.AMOUNT, tbltrx.PROCESS,tbltrx.TRX_STATUS, tblci.CI_CODE";
                l_strSQL += " FROM TBLTRANSACTIONMSG_ORG tbltrx ";
                l_strSQL += "     INNER JOIN TBLSERVICE_LIST tblserv ON tbltrx.TRX_TYPE = tblserv.TRX_TYPE ";
                l_strSQL += "     INNER JOIN TBLCI_LIST tblci ON tbltrx.R_CI_ID = tblci.CI_ID";
                l_strSQL += " WHERE ";
                // The working date and the institution ID come from application state, so the list
                // only holds orders sent by this institution on that date.
                l_strSQL += " tbltrx.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                l_strSQL += " AND tbltrx.O_CI_ID = " + (string)Application["gstrCI_ID"] + " ";
                switch (cboTrx_Status.SelectedValue)
                {
                    case "1":
                    case "2":
                    case "3":
                    case "4":
                    case "5":
                    case "6":
                    case "7":
                        // Values 1 to 7 become an equality test on PROCESS. For example, selecting
                        // value 3 adds "PROCESS = 3".
                        l_strSQL += " AND tbltrx.PROCESS = " + cboTrx_Status.SelectedValue + " ";
                        break;
                    case "9": //Tu choi
                        // This status matches two process codes at once.
                        l_strSQL += " AND tbltrx.PROCESS IN (9,14) ";
                        break;
                    case "8": //Thanh cong
                        // This status is taken from the response code: the pattern matches any
                        // four-character code ending in 000, such as X000.
                        l_strSQL += " AND tbltrx.RESPONSE_CODE LIKE '_000' ";
                        break;
                }

                // A single checkbox switches all three text filters between exact match and
                // contains match. Doubling single quotes keeps typed quotes inside the SQL string
                // literal.
                if (txtRelation_No.Text.Trim().Length > 0)
                {
                    if (chkTimChinhXac.Checked)
                    {
                        l_strSQL += " AND tbltrx.RELATION_NO = '" + txtRelation_No.Text.Trim().Replace("'", "''") + "' ";
                    }
                    else
                    {
                        l_strSQL += " AND tbltrx.RELATION_NO LIKE '%" + txtRelation_No.Text.Trim().Replace("'", "''") + "%' ";
                    }
                }

                if (txtSerial_No.Text.Trim().Length > 0)
                {
                    if (chkTimChinhXac.Checked)
                    {
                        l_strSQL += " AND tbltrx.SERIAL_NO = '" + txtSerial_No.Text.Trim().Replace("'", "''") + "' ";
                    }
                    else
                    {
                        l_strSQL += " AND tbltrx.SERIAL_NO LIKE '%" + txtSerial_No.Text.Trim().Replace("'", "''") + "%' ";
                    }
                }

                if (txtRCICode.Text.Trim().Length > 0)
                {
                    if (chkTimChinhXac.Checked)
                    {
                        l_strSQL += " AND tblci.CI_CODE = '" + txtRCICode.Text.Trim().Replace("'", "''") + "' ";
                    }
                    else
                    {
                        l_strSQL += " AND tblci.CI_CODE LIKE '%" + txtRCICode.Text.Trim().Replace("'", "''") + "%' ";
                    }
                }

                // The user's allowed transaction types come back comma-separated and are turned
                // into a quoted IN list: A,B becomes A','B, giving IN ('A','B').
                string l_strTrxType = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.TaoLenhChuyenTien).Replace(",", "','");
                l_strSQL += " AND tblserv.TRX_TYPE IN ('" + l_strTrxType + "') ";

                // When rdbAll is chosen, neither branch adds a category filter, so both categories
                // are listed.
                if (rdbHV.Checked)
                {
                    l_strSQL += " AND tblserv.CAT_ID = '2' ";
                }
                else if (rdbLV.Checked)
                {
                    l_strSQL += " AND tblserv.CAT_ID = '1' ";
                }

                CITAD.Data.clsDAL objDAL = new CITAD.Data.clsDAL();
                // OrderString reads the sort keys that grvListTrx_Sorting stores in ViewState.
                // ORDER BY is added only when it returns something.
                string l_strSortExpression = CITAD.Common.CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                if (l_strSortExpression != "")
                {
                    l_strSQL = l_strSQL + " ORDER BY " + l_strSortExpression;
                }
                // The whole result is loaded, and the GridView pages it in memory. PageIndex is
                // set before DataBind so the requested page is rendered.
                DataSet l_dstResult = objDAL.fcnExecQuery(l_strSQL);
                grvListTrx.DataSource = l_dstResult.Tables[0];
                grvListTrx.PageIndex = i_intPageIndex;
                grvListTrx.DataBind();

                // The third menu item depends on rows on the current page. lblCount shows the row
                // total across all pages.
                Menu1.Items[2].Enabled = (grvListTrx.Rows.Count > 0);
                lblCount.Text = l_dstResult.Tables[0].Rows.Count.ToString();
                this.ScriptManager1.SetFocus(txtRelation_No);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.subGetListTrx", ex.Message);
                throw ex;
            }
        }

        #endregion
        #region Event
        #region Page
        /// <summary>
        /// objCITADSession is rebuilt on every request, because the menu and grid event handlers
        /// use it and run after Page_Load.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;

                objCITADSession = new CITADSession(C_arrID);

                // Page size, dropdown items and the first list load happen only on the first
                // visit. Postbacks rely on view state to keep them.
                if (!Page.IsPostBack)
                {
                    grvListTrx.PageSize = clsCommon.fcnGetGRID_SIZE();
                    subLoadCboTrx_Satus();
                    subGetListTrx(0);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.Page_Load", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        /// <summary>
        /// Sends the user to the home page when the menu ID for this screen is not among the menu
        /// IDs the login may access, or when the lookup fails.
        /// </summary>
        private void Page_PreLoad(System.Object sender, System.EventArgs e)
        {
            try
            {
                int l_intMenu_ID = (int)CitadMenuID.TaoLenhChuyenTien;

                // The access list is wrapped in commas so the test matches whole IDs only. For
                // example, ID 5 matches ",5," but not ",15,".
                string l_strMenuAccess = ",";
                l_strMenuAccess += clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!l_strMenuAccess.Contains("," + l_intMenu_ID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }

        }
        #endregion
        #region Menu
        /// <summary>
        /// Redirects use endResponse false, so the request is not aborted and the handler finishes
        /// normally after break.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            try
            {
                switch (e.Item.Value)
                {
                    case "mnuClose":
                        objCITADSession.Dispose();
                        this.Response.Redirect("~/Default.aspx", false);
                        break;
                    case "mnuAdd":
                         // Clearing the ID list makes the detail form start with no selected
                         // order.
                         objCITADSession.Clear();
                        Response.Redirect(_strDetailForm, false);
                        break;
                    case "mnuDetail":
                        objCITADSession.Clear();
                        // Only checked rows on the current grid page are collected, keyed by the
                        // ID data key, in grid order.
                        foreach (GridViewRow r in grvListTrx.Rows)
                        {
                            if (((HtmlInputCheckBox)(r.FindControl("chkOne"))).Checked)
                            {
                                objCITADSession.Add(grvListTrx.DataKeys[r.RowIndex]["ID"].ToString());
                            }
                        }
                        Response.Redirect(_strDetailForm, false);
                        break;
                    case "mnuQuery":
                        subGetListTrx(0);
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.Menu1_MenuItemClick", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        #endregion
        #region GridView
        protected void grvListTrx_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                subGetListTrx(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.grvListTrx_PageIndexChanging", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        /// <summary>
        /// Replaces raw column values with display text and numbers each row across pages.
        /// </summary>
        protected void grvListTrx_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // Row number = PageIndex × PageSize + running count. For example, page index 1
                    // with size 20 gives 21 for its first row.
                    e.Row.Cells[1].Text = (grvListTrx.PageIndex * grvListTrx.PageSize + (++m_intGridIndex)).ToString();

                    // The first two characters of the order ID decide the order kind and the
                    // credit or debit label. An ID shorter than two characters throws, which is
                    // logged and reported.
                    string l_strType = DataBinder.Eval(e.Row.DataItem, "ID").ToString().Substring(0, 2);
                    if ("PA,LF,LN".Contains(l_strType))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg47");//Loai lenh chi
                    }
                    else if ("HF,HP,PN,HN".Contains(l_strType))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg48");//Loai lenh thu
                    }

                    // The prefixes PA, HP and PN get one label, and every other prefix gets the
                    // other label.
                    e.Row.Cells[5].Text = clsCommon.fcnGetMessage("PA,HP,PN".Contains(l_strType) ? "Trxmsg56" : "Trxmsg57");//Ghi co : Ghi no

                    e.Row.Cells[6].Text = clsCommon.fcnFomatAmount(DataBinder.Eval(e.Row.DataItem, "Amount").ToString());
                    // Status text comes from a lookup by order ID against the ORG transaction
                    // table, one call per row.
                    e.Row.Cells[7].Text = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLTRANSACTIONMSG_ORG");

                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");

                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.grvListTrx_RowDataBound", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        /// <summary>
        /// Opening one row replaces any earlier selection with that single ID before going to the
        /// detail form.
        /// </summary>
        protected void grvListTrx_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                objCITADSession.Clear();
                objCITADSession.Add(grvListTrx.SelectedDataKey["ID"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.grvListTrx_SelectedIndexChanged", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        #endregion
        #region TextBox
        /// <summary>
        /// Changing the serial number reruns the search from the first page.
        /// </summary>
        protected void txtSerial_No_TextChanged(object sender, EventArgs e)
        {
            try
            {
                subGetListTrx(0);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.txtSerial_No_TextChanged", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        /// <summary>
        /// A non-empty relation number skips the list and opens the detail form directly, passing
        /// the number in session instead of an ID list. Empty text does nothing.
        /// </summary>
        protected void txtRelation_No_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (txtRelation_No.Text.Trim().Length > 0)
                {
                    objCITADSession.Clear();
                    Session[C_RelationNo] = txtRelation_No.Text.Trim();
                    Response.Redirect(_strDetailForm, false);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmOrg.txtRelation_No_TextChanged", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        #endregion
        #region Set Language
        /// <summary>
        /// Applies the culture stored in session to the request thread before controls are
        /// processed. When no language is stored, the current culture is kept.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string l_strLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo l_objCultureInfo = new System.Globalization.CultureInfo(l_strLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = l_objCultureInfo;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = l_objCultureInfo;
                }

                base.InitializeCulture();
            }
            catch (Exception ex) { throw ex; }
        }
        #endregion
        #region OnSorting

        /// <summary>
        /// Clicking the same column while it is ascending switches it to descending, and any other
        /// click uses the direction the grid supplies. On the first sort the stored expression is
        /// null, so the comparison fails before the direction is unboxed.
        /// </summary>
        protected void grvListTrx_Sorting(object sender, GridViewSortEventArgs e)
        {
            if (e.SortExpression == (string)ViewState["_SortExpression"] && (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
            {
                e.SortDirection = SortDirection.Descending;
            }
            // The AMOUNT column is flagged so that OrderString can sort it as a number instead of
            // text.
            ViewState["_ConvertToNumber"] = false;
            if (e.SortExpression == "AMOUNT")
            {
                this.ViewState["_ConvertToNumber"] = true;
            }

            ViewState["_SortDirection"] = e.SortDirection;
            ViewState["_SortExpression"] = e.SortExpression;
            // The current page index is kept, so sorting reorders the data without jumping back to
            // page one.
            subGetListTrx(grvListTrx.PageIndex);
        }
        #endregion
        #endregion
    }
}
