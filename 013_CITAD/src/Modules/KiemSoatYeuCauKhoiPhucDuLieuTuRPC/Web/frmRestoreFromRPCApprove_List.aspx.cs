/*
 * Lists rows of TBLRECOVERY, filtered by a serial-number substring, an optional transaction date
 * and a status choice, in a paged grid, and lets the user approve or open the checked rows.
 * Page_PreLoad sends users without menu access back to Default.aspx. On first load, Page_Load
 * reads the e-signature setting, prepares signing if it is on, fills the status list, sets the
 * date box to the application's CI date and runs the first query. subQuery builds and runs the
 * SQL, binds the grid and enables menu items, while grvRestore_RowDataBound formats each row.
 * Approve passes parallel lists from the checked rows to subApprove, and Detail hands the selected
 * MSG_KEYs to the detail page through a CITADSession stored under C_arrID.
 */
namespace CITAD.Modules.KiemSoatYeuCauKhoiPhucDuLieuTuRPC.Web
{
    using System;
    using System.Web.UI;
    using System.Web.UI.WebControls;
    using System.Web.UI.HtmlControls;
    using CITAD.Common;
    using System.Data;
    using System.Collections;
    using CITAD.Web;
    using CITAD.Core.Domain;
    using CITAD.Data;
    using System.Globalization;
    using System.Threading;

    public partial class frmRestoreFromRPCApprove_List : System.Web.UI.Page
    {
        /// <summary>
        /// Used here only by subApprove's catch block, which rolls it back if it reports an open
        /// transaction.
        /// </summary>
        private TBLRECOVERYModule mdlTBLRECOVERY = new TBLRECOVERYModule();
        private PersonAs pPersonAs = PersonAs.Orign;
        private enum DBAction
        {
            INPUT,
            MODIFY,
            READONLY
        }
        #region Menu Command
        /// <summary>
        /// Khai bao Menu item Approve
        /// </summary>
        private const int MENUITEM_DETAIL = 2;
        /// <summary>
        /// These are positions in Menu1.Items, so they must follow the order of the menu items in
        /// the markup. subQuery and fcnInitESIGN_MESSAGE enable and disable items by these indexes.
        /// </summary>
        private const int MENUITEM_APPROVE = 1;
        /// <summary>
        /// Grid column positions of the e-sign message and content, passed to
        /// clsCommon.fcnRegisterFunctionSIGN_LIST to build the client-side signing script.
        /// </summary>
        private const int COL_ESIGN_MESSAGE = 6;
        private const int COL_ESIGN_CONTENT = 7;
        #endregion
        #region Variables Declaration
        /// <summary>
        /// Target of the Detail command, which reads the MSG_KEY list stored under C_arrID.
        /// </summary>
        private String _detailForm = "frmRestoreFromRPCApprove.aspx";
        /// <summary>
        /// Session key of the CITADSession that carries the selected MSG_KEYs from this list to the
        /// detail page.
        /// </summary>
        private const String C_arrID = "arrID_frmRestoreFromRPC";
        /// <summary>
        /// Each request gets a new page instance, so this starts as false every time and Page_Load
        /// sets it from the USE_ESIGN environment control ("1" means on).
        /// </summary>
        private bool USE_ESIGN = false;
        private String _strUserID;
        private String _strCIDate;
        private CITADSession objCITADSession;
        /// <summary>
        /// Running count of data rows bound in this request, starting at 0. grvRestore_RowDataBound
        /// adds it to the page offset to number the rows.
        /// </summary>
        private int m_intGridIndex;
        #endregion

        #region "Functions and Subroutines"
        /// <summary>
        /// Nạp trạng thái giao dịch vào list
        /// </summary>
        private void fcnLoadCboTRX_STATUS()
        {
            try
            {
                // Clearing first keeps the items from doubling if the list is filled again.
                cboTrx_Status.Items.Clear();
                // Each item's value is a status code that subQuery's switch reads: "3", "5", "6"
                // and "9" are compared with PROCESS, "8" filters on RESPONSE_CODE, and "15" adds
                // no filter.
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "3"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "5"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "6"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG7"), "9"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG8"), "8"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));
                // "3" is the default because subQuery enables Approve only while this value is
                // selected.
                cboTrx_Status.SelectedValue = "3";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile(
                    "KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove_List.fcnLoadCboTRX_STATUS",
                    ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Query du lieu
        /// </summary>
        /// <param name="i_strPageIndex"></param>
        private void subQuery(int i_strPageIndex)
        {
            try
            {
                // An invalid date shows Vmsg20 and leaves the grid as it was.
                if (!fcnValidForm())
                {
                    return;
                }

                String sqlStmt = "";
                sqlStmt += " SELECT MSG_KEY, MAC, PROCESS, TRX_STATUS, TRX_DATE, RESPONSE_CODE, SERIAL_NO, ORIG_ID, APPR_ID FROM TBLRECOVERY ";
                // Substring match on the serial number, with single quotes doubled so the input
                // stays inside the SQL literal. An empty box gives LIKE '%%', which matches every
                // non-null serial.
                sqlStmt += "    WHERE SERIAL_NO LIKE '%" + this.txtSerial_No.Text.Trim().Replace("'", "''") + "%' ";
                // The date box is enabled only while chkTRX_DATE is checked. The dd/MM/yyyy input
                // is compared as yyyyMMdd text with TRX_DATE.
                if (txtTrx_Date.Enabled)
                {
                    // fcnValidForm has already parsed this same text with the same format, so this
                    // parse does not fail for input that passed validation.
                    DateTime dateTrx_Date = DateTime.ParseExact(txtTrx_Date.Text.Trim(), "dd/MM/yyyy", new DateTimeFormatInfo());
                    sqlStmt += "    AND TRX_DATE = '" + dateTrx_Date.ToString("yyyyMMdd") + "' ";
                }
                switch (cboTrx_Status.SelectedValue)
                {
                    case "15":
                        break;
                    case "8":
                        {
                            // SQL SUBSTRING is 1-based, so this tests characters 2–4. For example,
                            // "A000" gives "000". These are the same characters that
                            // grvRestore_RowDataBound tests with the 0-based Substring(1, 3).
                            sqlStmt += " AND SUBSTRING(RESPONSE_CODE,2,3) = '000' ";
                            break;
                        }
                    case "3":
                    case "5":
                    case "6":
                    case "9":
                        {
                            // The value goes in unquoted as a number and comes only from the four
                            // literal cases above.
                            sqlStmt += " AND PROCESS = " + this.cboTrx_Status.SelectedValue;
                            break;
                        }
                }
                sqlStmt += " ORDER BY CREATE_TIME ASC";
                clsDAL conn = new clsDAL();
                if (conn.DataBaseType == eDataBaseType.ORACLE)
                {
                    // Oracle names this function SUBSTR. The replace covers every occurrence of
                    // SUBSTRING in the statement.
                    sqlStmt = sqlStmt.Replace("SUBSTRING", "SUBSTR");
                }

                DataSet ds = conn.fcnExecQuery(sqlStmt);
                this.grvRestore.DataSource = ds;
                // The page index is set before DataBind, so the grid shows the requested page of
                // the fresh result.
                this.grvRestore.PageIndex = i_strPageIndex;
                this.grvRestore.DataBind();
                // This is the total row count over all pages, while grvRestore.Rows below counts
                // only the rows on the shown page.
                this.lblCount.Text = ds.Tables[0].Rows.Count.ToString();
                this.Menu1.Items[MENUITEM_DETAIL].Enabled = (this.grvRestore.Rows.Count > 0);
                // Approve is offered only when rows are shown and status "3" is selected.
                this.Menu1.Items[MENUITEM_APPROVE].Enabled = (this.grvRestore.Rows.Count > 0 
                    && cboTrx_Status.SelectedValue == "3");
                if (USE_ESIGN && Menu1.Items[MENUITEM_APPROVE].Enabled)
                {
                    // Fills each row's hidden e-sign message. It can turn Approve off again if the
                    // session's e-sign approval state is not 1.
                    fcnInitESIGN_MESSAGE();
                }
                ScriptManager1.SetFocus(this.txtSerial_No);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove_List.subQuery",
                    ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Phe duyet cac khoan muc
        /// </summary>
        private void subApprove(ArrayList arrMsgKey,ArrayList arrOldMac, ArrayList arrSERIAL_NO, ArrayList arrESIGN, out ArrayList arrMessage)
        {
            try
            {
                clsApproveTransaction objClsApproveTransaction = new clsApproveTransaction();
                // Assigned before any call, so the out parameter is set even when the loop does
                // not run.
                arrMessage = new ArrayList();
                string strMessage = "";
                string CNAME = "";
                if (USE_ESIGN)
                {
                    // The signer's certificate ID is appended to every signature string. It stays
                    // empty when e-signing is off.
                    CNAME = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString()).ID;
                }
                              
                // The four lists are parallel, filled row by row in Menu1_MenuItemClick, so index
                // i refers to the same grid row in each.
                for (int i = 0; i < arrMsgKey.Count; i++)
                {
                    String strESIGN = arrESIGN[i].ToString();
                    // The posted content is suffixed with the CI date, the current time as HHmmss
                    // and the certificate ID. For example, content X at 14:05:09 becomes X + CI
                    // date + "140509" + ID.
                    strESIGN += Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss") + CNAME;
                    
                    // A failed row does not stop the loop: its message is collected and the next
                    // row is tried. Rows that succeed add nothing, so an empty list means every
                    // row was approved.
                    if (!objClsApproveTransaction.fcnApproveRECOVERY(arrMsgKey[i].ToString(), arrOldMac[i].ToString(), arrSERIAL_NO[i].ToString(), (String)Session["gstrLoginID"], strESIGN, out strMessage))
                    {
                        {
                            arrMessage.Add(strMessage);
                        }
                    }                    
                }
            }
            catch (Exception ex)
            {
                // Rollback happens only when an exception escapes, not when fcnApproveRECOVERY
                // returns false.
                if (mdlTBLRECOVERY.HaveTransaction())
                {
                    mdlTBLRECOVERY.Rollback();
                }
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove_List.subApprove", ex.Message);
                throw ex;
            }

        }


        /// <summary>
        /// Check gia tri khoi tao
        /// </summary>
        /// <returns></returns>
        private bool fcnValidForm()
        {
            try
            {
                // Validation runs only while the date box is enabled. Any parse failure, such as
                // empty text, another format or a day that does not exist, lands in the catch
                // block.
                if (txtTrx_Date.Enabled)
                {
                    DateTime.ParseExact(txtTrx_Date.Text.Trim(), "dd/MM/yyyy", new DateTimeFormatInfo());
                }
            }
            catch (Exception)
            {
                this.MessageBox1.Show("Vmsg20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                return false;
            }
            return true;
        }


        #endregion
        #region Form Events
        /// <summary>
        /// Event PageLoad
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                USE_ESIGN = (clsCommon.fcnGetENVControl("USE_ESIGN") == "1");
                MessageBox1.ScriptManager1 = ScriptManager1;
                // Built on every request so the menu handlers can clear and fill the stored key
                // list.
                objCITADSession = new CITADSession(C_arrID);
                _strUserID = ((String)Session["gstrLoginID"]);
                _strCIDate = ((String)Application["gstrCI_Date"]);
                // The setup and first query run only on the first request. Postbacks requery only
                // through the menu or paging.
                if (!this.Page.IsPostBack)
                {
                    if (USE_ESIGN)
                    {
                        // This must run before subQuery. It stores Session["ESIGN_IS_APPROVE"],
                        // which fcnInitESIGN_MESSAGE reads when subQuery enables Approve.
                        fcnInitESIGN_FUNCTION();
                    }

                    // The page size is set before the first query because row numbering in
                    // grvRestore_RowDataBound multiplies by PageSize.
                    this.grvRestore.PageSize = clsCommon.fcnGetGRID_SIZE();
                    fcnLoadCboTRX_STATUS();
                    this.txtTrx_Date.Text = clsCommon.fcnShortDateExact(((String)Application["gstrCI_Date"])).ToString("dd/MM/yyyy");
                    subQuery(0);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove_List.Page_Load", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// CheckAccess truoc khi load form
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int thisFunctionID = 72;
                // Commas are added on both sides so only a whole entry matches. For example,
                // "1,72,9" becomes ",1,72,9," and contains ",72,", while "172" does not. Any
                // exception, such as a missing login in the session, also redirects.
                string lstAccess = "," + clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";
                if (lstAccess.Contains("," + thisFunctionID + ","))
                {
                }
                else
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
        #region Menu Events

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value)
            {
                case "mnuApprove":
                    {
                        ArrayList arrMsgKey = new ArrayList();
                        ArrayList arrMac = new ArrayList();
                        ArrayList arrSERIAL_NO = new ArrayList();
                        ArrayList arrESIGN = new ArrayList();

                        // Only rows on the current grid page are scanned. The grid's DataKeys must
                        // include MSG_KEY, MAC and SERIAL_NO.
                        foreach (GridViewRow gvrow in grvRestore.Rows)
                        {
                            if (((HtmlInputCheckBox)gvrow.FindControl("chkOne")).Checked)
                            {
                                arrMsgKey.Add(grvRestore.DataKeys[gvrow.RowIndex]["MSG_KEY"].ToString());
                                arrMac.Add(grvRestore.DataKeys[gvrow.RowIndex]["MAC"].ToString());
                                arrSERIAL_NO.Add(grvRestore.DataKeys[gvrow.RowIndex]["SERIAL_NO"].ToString());
                                // The hidden field's value is taken exactly as the browser posted
                                // it back.
                                arrESIGN.Add(((HiddenField)gvrow.FindControl("hidESIGN_CONTENT")).Value);
                            }
                        }
                        
                        // If nothing is checked, nothing happens and no message is shown.
                        if (arrMsgKey.Count > 0)
                        {
                            ArrayList arrMessage;
                            subApprove(arrMsgKey,arrMac, arrSERIAL_NO, arrESIGN,out arrMessage);

                            // If any row failed, the collected messages are shown and the grid is
                            // not refreshed. If none failed, the list is requeried from page 0
                            // before the info message.
                            if (arrMessage.Count > 0)
                            {
                                MessageBox1.Show("IGB000S: " + clsCommon.fcnGetMessage("IGB000S"), arrMessage);
                            }
                            else
                            {
                                subQuery(0);
                                MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), MessageBoxType.Info);
                            }
                        }
                        break;
                    }
                case "mnuDetail":
                    {
                        // Cleared first so the detail page receives only this click's selections.
                        objCITADSession.Clear();
                        foreach (GridViewRow gvrow in grvRestore.Rows)
                        {
                            if (((HtmlInputCheckBox)gvrow.FindControl("chkOne")).Checked)
                            {
                                objCITADSession.Add(grvRestore.DataKeys[gvrow.RowIndex]["MSG_KEY"].ToString());
                            }
                        }
                        if (objCITADSession.Count > 0)
                        {
                            // With false the response is not ended here, so the break runs and the
                            // page finishes its lifecycle before the redirect takes effect.
                            Response.Redirect(_detailForm, false);
                        }
                        else
                        {
                            this.MessageBox1.Show("IGB00R30: " + clsCommon.fcnGetMessage("IGB00R30"), MessageBoxType.Error);
                        }
                        break;
                    }
                case "mnuQuery":
                    {
                        subQuery(0);
                        break;
                    }
                case "mnuClose":
                    {
                        // Releases the stored key list before leaving the module.
                        objCITADSession.Dispose();
                        Response.Redirect("../../", false);
                        break;
                    }
            }
        }
        protected void grvRestore_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // The row number is the page offset plus the running count. For example, on
                    // page index 1 with PageSize 10, the first row shows 1*10+1 = 11.
                    e.Row.Cells[1].Text = (grvRestore.PageIndex * grvRestore.PageSize + (m_intGridIndex += 1)).ToString();
                    e.Row.Cells[3].Text = clsCommon.fcnShortDateExact(DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString()).ToString("dd/MM/yyyy");
                    // Rows with PROCESS "3" show ORIG_ID, and all other values show APPR_ID.
                    switch (DataBinder.Eval(e.Row.DataItem, "PROCESS").ToString())
                    {
                        case "3":
                            {
                                e.Row.Cells[4].Text = DataBinder.Eval(e.Row.DataItem, "ORIG_ID").ToString();
                                break;
                            }
                        default:
                            {
                                e.Row.Cells[4].Text = DataBinder.Eval(e.Row.DataItem, "APPR_ID").ToString();
                                break;
                            }
                    }
                    String strMsg = "";
                    // The length check guards Substring. A 4-character code whose last three
                    // characters are "000" gets the same label as status "8" in the filter list.
                    if (DataBinder.Eval(e.Row.DataItem, "RESPONSE_CODE").ToString().Length == 4
                        && DataBinder.Eval(e.Row.DataItem, "RESPONSE_CODE").ToString().Substring(1, 3) == "000")
                    {
                        strMsg = clsCommon.fcnGetMessage("STMSG8");
                    }

                    if (strMsg.Length == 0)
                        strMsg = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString(), "TBLRECOVERY");
                    e.Row.Cells[5].Text = strMsg;

                    // Hover highlighting calls a client-side script function, row_ChangeBackColor.
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove_List.grvRestore_RowDataBound", ex.Message);
                throw ex;
            }
        }
        #endregion
        protected void chkTRX_DATE_CheckedChanged(object sender, EventArgs e)
        {
            bool isChecked = chkTRX_DATE.Checked;
            // The text box and both extenders are turned on and off together. Unchecking also
            // clears the text, so no stale date can reach the query.
            this.txtTrx_Date.Enabled = isChecked;

            CalendarExtender1.Enabled = isChecked;
            MaskedEditExtender1.Enabled = isChecked;

            if (!isChecked)
            {
                this.txtTrx_Date.Text = "";
            }
            ScriptManager1.SetFocus(chkTRX_DATE);
        }
        protected void grvRestore_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // The query is rerun with the new page index because the grid holds no data source
            // after a postback.
            subQuery(e.NewPageIndex);
        }
        protected void grvRestore_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A single selected row replaces the stored list with just that row's key.
            objCITADSession.Clear();
            objCITADSession.Add(grvRestore.SelectedDataKey["MSG_KEY"].ToString());

            Response.Redirect("frmRestoreFromRPCApprove.aspx");
        }
        protected override void InitializeCulture()
        {
            try
            {
                // The culture comes from the session language, set before base.InitializeCulture.
                // Without a session language the thread keeps its current culture.
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (String)Session["gstrLanguage"];
                    CultureInfo cInfo = new CultureInfo(selectedLanguage);
                    Thread.CurrentThread.CurrentCulture = cInfo;
                    Thread.CurrentThread.CurrentUICulture = cInfo;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        private void fcnInitESIGN_MESSAGE()
        {
            #region CHECK ENV
            // Set by fcnInitESIGN_FUNCTION on the first load. Any value other than 1 turns Approve
            // off and skips filling the messages.
            if (Session["ESIGN_IS_APPROVE"].ToString() != "1")
            {
                Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                return;
            }
            #endregion

            #region INIT DATA
            // Each data row's hidden message is built from its MSG_KEY by fcnMakeESIGN_CONTENT.
            foreach (GridViewRow gvrow in grvRestore.Rows)
            {
                if (gvrow.RowType == DataControlRowType.DataRow)
                {
                    ((HiddenField)gvrow.FindControl("hidESIGN_MESSAGE")).Value = clsCommon.fcnMakeESIGN_CONTENT(grvRestore.DataKeys[gvrow.RowIndex]["MSG_KEY"].ToString());
                }
            }
            #endregion //INIT DATA
        }
        private void fcnInitESIGN_FUNCTION()
        {
            String strLoginID = ((String)Session["gstrLoginID"]);
            String strCI_ID = ((String)Application["gstrCI_ID"]);
            String gstrCIDate = (String)Application["gstrCI_Date"];
            int intResult;

            #region CHECK ENV
            // The approval check runs once per session, and its int result is cached for later
            // requests.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                intResult = clsCommon.fcnIsApprove_ESIGN(strLoginID, strCI_ID);
                Session["ESIGN_IS_APPROVE"] = intResult;
            }
            #endregion

            #region CHECK ERROR
            // Codes -1 to -5 each show their own error. Any other value shows nothing here.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Error);
                    break;
                case -2:
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Error);
                    break;
                case -3:
                    MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), MessageBoxType.Error);
                    break;
                case -4:
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Error);
                    break;
                case -5:
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Error);
                    break;
            }
            // Without approval state 1, no signing script is registered and Approve keeps its
            // normal behaviour.
            if (Session["ESIGN_IS_APPROVE"].ToString() != "1")
            {
                return;
            }

            #endregion

            #region FUNCTION JAVA SCRIPT
            //START CREATE IKEY OBJECTS
            ClientScript.RegisterStartupScript(
                     typeof(Page),
                     "CreatObjIKEY",
                     clsCommon.fcnGetIKEY_OBJECT(Request));

            //PUT FUNCTION APPROVE
            Menu1.Items[MENUITEM_APPROVE].NavigateUrl = "javascript:fcnSign()";

            String jScript = "";
            bool isSign = false;
            // The script is built for this user, CI and CI date. Columns 6 and 7 tell it where the
            // e-sign message and content sit, and isSign is passed as false.
            jScript = clsCommon.fcnRegisterFunctionSIGN_LIST(
                                    strLoginID,
                                    strCI_ID,
                                    gstrCIDate,
                                    COL_ESIGN_MESSAGE,
                                    COL_ESIGN_CONTENT,
                                    isSign);

            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", jScript);
            #endregion //FUNCTION JAVA SCRIPT
        }
    }
}
