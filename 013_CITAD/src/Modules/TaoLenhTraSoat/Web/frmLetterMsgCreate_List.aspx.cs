/*
 * Lists letter messages joined to their original transaction messages for the current institution,
 * and lets the user open checked rows or start a new one. The list can be filtered by status,
 * relation number, receiving bank code prefix, date and service prefix. Page_PreLoad checks menu
 * access first. On the first request Page_Load sets defaults, fills the status list and calls
 * subGetTrxList, which builds the SQL text, binds it to grvTrxList and enables the fourth menu
 * item when rows come back. Paging, sorting and the query menu item rerun the same search, with
 * the sort kept in ViewState. Selected letter IDs go to the detail page through a CITADSession
 * named TAO_LENH_TRA_SOAT, which every navigation clears before filling.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Data;
using System.Globalization;
using CITAD.Common;

namespace CITAD.Modules.TaoLenhTraSoat.Web
{
    public class frmLetterMsgCreate_List : Page
    {
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Menu Menu1;
        protected Label lblSerialNo;
        protected TextBox txtSerialNo;
        protected Label lblReceiveBank;
        protected TextBox txtBankB;
        protected Label lblTrxStatus;
        protected DropDownList cboTrxStatus;
        protected Label lblTrxType;
        protected RadioButton rdbLV;
        protected RadioButton rdbHV;
        protected RadioButton rdbAll;
        protected CheckBox chkTRX_Date;
        protected TextBox dtpTRX_Date;
        protected ImageButton imgCalendar;
        protected AjaxControlToolkit.MaskedEditExtender mee;
        protected AjaxControlToolkit.MaskedEditValidator MaskedEditValidator5;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected Label lblTongSo;
        protected Label lblCount;
        protected GridView grvTrxList;
        protected CITAD.Controls.MessageBox MessageBox1;

        /// <summary>
        /// Detail page used when a single grid row is selected; subOpen and subNew redirect to the
        /// module path of a page with the same name instead.
        /// </summary>
        private string _strDetailForm = "frmLetterMsgCreate.aspx";
        /// <summary>
        /// Recreated in every Page_Load, postbacks included, and holds the letter IDs handed to the
        /// detail page.
        /// </summary>
        private CITADSession m_objCITADSession;
        private TBLLETTER_MSGModule m_mdlLetterMsg = new TBLLETTER_MSGModule();
        private TBLTRANSACTIONMSG_ORGModule m_mdlTransactionMsgOrg = new TBLTRANSACTIONMSG_ORGModule();

        #region private void subFcnSetCheckBoxTRX_Date()
        private void fcnSetCheckBoxTRX_Date()
        {
            if (chkTRX_Date.Checked == true)
            {
                dtpTRX_Date.Enabled = true;
                CalendarExtender1.Enabled = true;
                mee.Enabled = true;
                // Each time the box is checked, the date is reset to the application's CI date in
                // dd/MM/yyyy, discarding whatever was typed before.
                dtpTRX_Date.Text = Common.clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                dtpTRX_Date.Focus();
            }
            else
            {
                // Emptying the text means subGetTrxList neither adds a date condition nor rejects
                // the field as an invalid date.
                dtpTRX_Date.Text = "";
                dtpTRX_Date.Enabled = false;
                CalendarExtender1.Enabled = false;
                mee.Enabled = false;
            }
        }
        #endregion

        #region private string fcnGetTRX_STATUS(string i_strMsg)
        /// <summary>
        /// Turns a cboTrxStatus item value into a WHERE fragment on TBLLETTER_MSG. STMSG15 and any
        /// unknown value give an empty string, which means no status condition. Each fragment
        /// starts with a space so it can follow AND directly.
        /// </summary>
        private string fcnGetTRX_STATUS(string i_strMsg)
        {
            string fcnGetTRX_STATUS = "";
            switch (i_strMsg)
            {
                case "STMSG15":     //tất cả
                    break;
                case "STMSG2":      //Trả lần đầu
                    fcnGetTRX_STATUS = " TBLLETTER_MSG.PROCESS = 3";
                    break;
                case "STMSG4":      //Đang yêu cầu
                    fcnGetTRX_STATUS = " TBLLETTER_MSG.PROCESS = 5";
                    break;
                case "STMSG5":      //Yêu cầu trả lời
                    fcnGetTRX_STATUS = " TBLLETTER_MSG.PROCESS = 6";
                    break;
                case "STMSG7":      //Yêu cầu hủy
                    fcnGetTRX_STATUS = " TBLLETTER_MSG.PROCESS = 9";
                    break;
                case "STMSG8":      //Thành công
                    // The pattern matches any response code whose last three characters are 000,
                    // whatever comes before them.
                    fcnGetTRX_STATUS = " TBLLETTER_MSG.RESPONSE_CODE LIKE '%000'";
                    break;
            }
            return fcnGetTRX_STATUS;
        }
        #endregion

        #region private void subLoadCboTrx_Status()
        /// <summary>
        /// Item values are the keys fcnGetTRX_STATUS understands, and display text is the message
        /// fetched for the same key. STMSG15 is added last, so the list opens on STMSG2.
        /// </summary>
        private void subLoadCboTrx_Status()
        {
            try
            {
                //Khai báo và lưu trữ vào mảng ds trạng thái giao dịch
                ArrayList ArrListTrx_Status = new ArrayList();
                ArrListTrx_Status.Add(new cboTrangThai("STMSG2", Common.clsCommon.fcnGetMessage("STMSG2")));
                ArrListTrx_Status.Add(new cboTrangThai("STMSG4", Common.clsCommon.fcnGetMessage("STMSG4")));
                ArrListTrx_Status.Add(new cboTrangThai("STMSG5", Common.clsCommon.fcnGetMessage("STMSG5")));
                ArrListTrx_Status.Add(new cboTrangThai("STMSG7", Common.clsCommon.fcnGetMessage("STMSG7")));
                ArrListTrx_Status.Add(new cboTrangThai("STMSG8", Common.clsCommon.fcnGetMessage("STMSG8")));
                ArrListTrx_Status.Add(new cboTrangThai("STMSG15", Common.clsCommon.fcnGetMessage("STMSG15")));

                cboTrxStatus.DataSource = ArrListTrx_Status;
                // These strings name properties of cboTrangThai, and DataBind resolves them by
                // name.
                cboTrxStatus.DataTextField = "strMsgContent";
                cboTrxStatus.DataValueField = "strMsgID";
                cboTrxStatus.DataBind();
            }
            catch (Exception ex)
            {
                // Rethrows a new exception carrying only the message; Page_Load, the caller here,
                // logs it and rethrows again.
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region private void subGetTrxList(int intPageIndex)
        /// <summary>
        /// Runs the search with the current filter controls and binds the result at intPageIndex.
        /// Any exception is written to the log under TaoLenhTraSoat.Query and not rethrown.
        /// </summary>
        private void subGetTrxList(int intPageIndex)
        {
            try
            {
                // Clearing first means a rejected date or a failed query leaves no rows from the
                // previous search on screen.
                grvTrxList.DataSource = null;
                grvTrxList.DataBind();
                DateTime tmpDate;
                // An empty date passes. A non-empty one must be exactly two-digit day, two-digit
                // month and four-digit year separated by slashes; a single-digit day without its
                // leading zero is rejected and no query runs.
                if (dtpTRX_Date.Text.Trim() != "" && DateTime.TryParseExact(dtpTRX_Date.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out tmpDate) == false)
                {
                    MessageBox1.Show("VMSG20: " + Common.clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Info);
                    return;
                }

                // This value is appended unquoted in the final O_CI_ID condition.
                string strCICODE = Application["gstrCI_ID"].ToString();        //mặc đinh là CITAD Code
                string strTrxStatusID = cboTrxStatus.SelectedItem.Value;
                string strSerialNo = txtSerialNo.Text.Trim();
                //                                         ngân hàng nhân    tình trạng       số điện tra soát
                string strQuery = "SELECT TBLTRANSACTIONMSG_ORG.MSG_KEY AS TRANS_MSG_KEY, TBLLETTER_MSG.MSG_KEY AS ID, TBLTRANSACTIONMSG_ORG.RELATION_NO AS RELATION_NO, TBLLETTER_MSG.SERIAL_NO AS SERIAL_NO,";         //Chọn ID của TBLLETTER_MSG
                //                          	số tiền                 tt giao dịch                   mã đơn vị r_ci_id
                strQuery += " TBLTRANSACTIONMSG_ORG.AMOUNT AS AMOUNT, TBLLETTER_MSG.TRX_STATUS AS TRX_STATUS, TBLCI_LIST.CI_CODE AS CI_CODE";
                strQuery += " FROM TBLLETTER_MSG INNER JOIN";
                // The original transaction is matched on four columns together: type, date,
                // originating institution and serial number.
                strQuery += " TBLTRANSACTIONMSG_ORG ON TBLLETTER_MSG.TRX_TYPE_ORG = TBLTRANSACTIONMSG_ORG.TRX_TYPE AND";
                strQuery += " TBLLETTER_MSG.TRX_DATE_ORG = TBLTRANSACTIONMSG_ORG.TRX_DATE AND";
                strQuery += " TBLLETTER_MSG.O_CI_ID_ORG = TBLTRANSACTIONMSG_ORG.O_CI_ID AND";
                strQuery += " TBLLETTER_MSG.SERIAL_NO_ORG = TBLTRANSACTIONMSG_ORG.SERIAL_NO INNER JOIN";
                // Inner joins leave out letters with no matching original transaction or no
                // receiving institution row in TBLCI_LIST.
                strQuery += " TBLCI_LIST ON TBLLETTER_MSG.R_CI_ID = TBLCI_LIST.CI_ID";
                //Biến dùng cho điều kiện where
                string strTrxStatus = "";
                string strSerial = "";
                string strCIReceive = "";
                string strDate = "";
                string strService = "";
                //Điều kiện TRX_
                if (fcnGetTRX_STATUS(strTrxStatusID).ToString().Length > 0)
                {
                    strTrxStatus = fcnGetTRX_STATUS(strTrxStatusID).ToString();
                }
                //Điều kiện số điện
                if (strSerialNo.Length > 0)
                {
                    // The typed number is matched anywhere inside RELATION_NO of the original
                    // transaction, and single quotes are doubled to keep the SQL literal closed.
                    strSerial = " TBLTRANSACTIONMSG_ORG.RELATION_NO LIKE '%" + strSerialNo.Replace("'", "''") + "%'";
                }
                //Điều kiện Ngân hàng nhận
                if (txtBankB.Text.Trim().Length > 0)
                {
                    // Bank text is a prefix match on CI_CODE, so entering 01 also returns banks
                    // whose codes begin with 010 or 012.
                    strCIReceive = " TBLLETTER_MSG.R_CI_ID IN (SELECT CI_ID FROM TBLCI_LIST WHERE CI_CODE LIKE '" + txtBankB.Text.Trim().Replace("'", "''") + "%')";
                }

                //Điều kiện ngày giao dịch
                if (chkTRX_Date.Checked == true)
                {
                    if (dtpTRX_Date.Text.Trim().Length > 0)
                    {
                        String strTmpDate = dtpTRX_Date.Text.Trim();
                        // Rebuilds dd/MM/yyyy as yyyyMMdd from characters 6 to 9, 3 to 4 and 0 to
                        // 1, the form compared with TRX_DATE as a string. The exact-format check
                        // above guarantees the ten characters Substring needs.
                        strTmpDate = strTmpDate.Substring(6, 4) + strTmpDate.Substring(3, 2) + strTmpDate.Substring(0, 2);
                        strDate = " TBLLETTER_MSG.TRX_DATE = '" + strTmpDate + "'";
                    }
                }
                // High-value letters have MSG_KEY starting HM and low-value ones LM. The checks
                // run HV, LV, All, so the later checked button wins and All removes the service
                // condition.
                if (rdbHV.Checked == true)
                {
                    strService = " TBLLETTER_MSG.MSG_KEY LIKE 'HM%'";
                }
                if (rdbLV.Checked == true)
                {
                    strService = " TBLLETTER_MSG.MSG_KEY LIKE 'LM%'";
                }
                if (rdbAll.Checked == true)
                {
                    strService = "";
                }

                // The WHERE clause limits rows to transaction types the login may use under the
                // TaoLenhTraSoat menu. Every later condition is appended with AND, so this must be
                // added before them.
                string strRole = " WHERE TBLLETTER_MSG.TRX_TYPE IN (" + clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoLenhTraSoat) + ")"; //Transaction Access

                strQuery += strRole;
                if (strTrxStatus.Length > 0) strQuery = strQuery + " AND " + strTrxStatus;   //Tinh Trang
                if (strSerial.Length > 0) strQuery = strQuery + " AND " + strSerial; //SoDienTraSoat
                if (strCIReceive.Length > 0) strQuery = strQuery + " AND " + strCIReceive;  //NganHangNhan
                if (strDate.Length > 0) strQuery = strQuery + " AND " + strDate;    //ngay gd
                if (strService.Length > 0) strQuery = strQuery + " AND " + strService;  //loai dich vu

                // Keeps only letters whose originating institution is this application's CI ID.
                strQuery = strQuery + " AND TBLLETTER_MSG.O_CI_ID =" + strCICODE;

                clsDAL objDAL = new clsDAL();
                // Sort text is derived from the ViewState keys set in grvTrxList_Sorting; an empty
                // string means the query gets no ORDER BY.
                String strSortString = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                if (strSortString != "")
                    strQuery = strQuery + " ORDER BY " + strSortString;

                DataSet myDataSet = objDAL.fcnExecQuery(strQuery);
                // An empty GRID_SIZE falls back to 10 rows per page. A non-numeric value makes
                // Int32.Parse throw, and the catch below logs it.
                string m_PageSize = Common.clsCommon.fcnGetENVControl("GRID_SIZE");
                if (m_PageSize == "")
                {
                    grvTrxList.PageSize = 10;
                }
                else
                {
                    grvTrxList.PageSize = Int32.Parse(m_PageSize);
                }
                grvTrxList.DataSource = myDataSet.Tables[0];
                // PageIndex is set before DataBind so the requested page is the one rendered.
                grvTrxList.PageIndex = intPageIndex;
                grvTrxList.DataBind();
                if (myDataSet.Tables[0].Rows.Count > 0)
                {
                    // Menu item at index 3 is enabled only when at least one row came back.
                    Menu1.Items[3].Enabled = true;
                }
                else
                {
                    Menu1.Items[3].Enabled = false;
                }

                // Shows the total rows returned by the query, not just those on the current page.
                lblCount.Text = myDataSet.Tables[0].Rows.Count.ToString();
                ScriptManager1.SetFocus(txtSerialNo);

            }
            catch (Exception ex)
            {
                CITAD.Common.clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Query", ex.Message);
            }
        }
        #endregion

        #region private void subOpen()
        /// <summary>
        /// Gathers the ID data key of every row whose chkOne box is checked, looking only at rows
        /// of the page on screen. With none checked it shows IGB00R4 and stays on the list;
        /// otherwise the detail page opens.
        /// </summary>
        private void subOpen()
        {
            m_objCITADSession.Clear();
            int intSelectedCount = 0;
            for (int i = 0; i < grvTrxList.Rows.Count; i++)
            {
                HtmlInputCheckBox Cbh = (HtmlInputCheckBox)grvTrxList.Rows[i].FindControl("chkOne");
                if (Cbh.Checked == true)
                {
                    intSelectedCount++;
                    m_objCITADSession.Add(grvTrxList.DataKeys[i]["ID"].ToString());
                }
            }
            if (intSelectedCount == 0)
            {
                MessageBox1.Show("IGB00R4: " + Common.clsCommon.fcnGetMessage("IGB00R4"), MessageBoxType.Info);
                return;
            }
            // Passing false lets the request finish instead of ending the response at once.
            Response.Redirect("~/Modules/TaoLenhTraSoat/frmLetterMsgCreate.aspx", false);
        }
        #endregion

        #region private void subNew()
        /// <summary>
        /// The session is emptied so the detail page receives no IDs; this Redirect overload ends
        /// the response immediately.
        /// </summary>
        private void subNew()
        {
            m_objCITADSession.Clear();
            Response.Redirect("~/Modules/TaoLenhTraSoat/frmLetterMsgCreate.aspx");
        }
        #endregion

        #region Protected void Page_Load(object sender, EventArgs e)
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                m_objCITADSession = new CITADSession("TAO_LENH_TRA_SOAT");
                MessageBox1.ScriptManager1 = ScriptManager1;
                // First request only: show all services, enable and preset the date to the CI
                // date, fill the status list and run the initial search at page 0. Postbacks keep
                // the controls' posted state.
                if (this.Page.IsPostBack == false)
                {
                    rdbHV.Checked = false;
                    rdbLV.Checked = false;
                    rdbAll.Checked = true;
                    chkTRX_Date.Checked = true;
                    dtpTRX_Date.Enabled = true;
                    subLoadCboTrx_Status();
                    dtpTRX_Date.Text = Common.clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                    txtSerialNo.Focus();
                    subGetTrxList(0);
                }
            }
            catch (Exception ex)
            {
                CITAD.Common.clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Load", ex.Message);
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region private void Page_PreLoad(object sender, EventArgs e)
        /// <summary>
        /// Sends the user to Default.aspx unless menu item 35 is in the comma-separated access list
        /// for the login. Wrapping the list in commas makes 35 match only as a whole entry, not
        /// inside 135 or 350. Any exception here also leads to Default.aspx.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intMenuItemId = 35;

                String m_strAccess = "," + Common.clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!m_strAccess.Contains("," + intMenuItemId + ",")) //GL Authorization
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch
            {
                Response.Redirect("~/Default.aspx");
            }
        }
        #endregion

        /// <summary>
        /// Toggles the date field without rerunning the search.
        /// </summary>
        protected void chkTRX_Date_CheckedChanged(object sender, EventArgs e)
        {
            fcnSetCheckBoxTRX_Date();
        }
        protected void grvTrxList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // Paging reruns the full query and binds the new page.
            subGetTrxList(e.NewPageIndex);
        }
        protected void grvTrxList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // RowIndex counts from 0 within the page shown, so numbering restarts at 1 on
                    // every page.
                    int intRowIndex = e.Row.RowIndex + 1;
                    e.Row.Cells[(int)eColGridLM.SO_THU_TU].Text = intRowIndex.ToString();

                    // The first two characters of the letter ID choose the service label: category
                    // 2 when fcnIsHighService accepts them, otherwise category 1.
                    string strMsgKeyh = DataBinder.Eval(e.Row.DataItem, "ID").ToString().Substring(0, 2);
                    if (Common.clsCommon.fcnIsHighService(strMsgKeyh))
                        e.Row.Cells[(int)eColGridLM.LOAI_DICH_VU].Text = Common.clsCommon.fcnGetCATEGORISE(2);
                    else
                        e.Row.Cells[(int)eColGridLM.LOAI_DICH_VU].Text = Common.clsCommon.fcnGetCATEGORISE(1);

                    string strTransKey = DataBinder.Eval(e.Row.DataItem, "TRANS_MSG_KEY").ToString().Substring(0, 2);
                    // The first two characters of the original transaction key choose the label:
                    // Trxmsg56 when they occur in the text PA,HP,PN, Trxmsg57 otherwise.
                    e.Row.Cells[(int)eColGridLM.COL_DEBIT_CREDIT].Text = Common.clsCommon.fcnGetMessage("PA,HP,PN".Contains(strTransKey) ? "Trxmsg56" : "Trxmsg57");

                    // The amount cell defaults to 0 and is formatted only when AMOUNT is
                    // non-empty. A database null converts to an empty string and therefore shows
                    // 0.
                    e.Row.Cells[(int)eColGridLM.SO_TIEN].Text = "0";
                    if (DataBinder.Eval(e.Row.DataItem, "AMOUNT").ToString() != "")
                    {
                        e.Row.Cells[(int)eColGridLM.SO_TIEN].Text = Common.clsCommon.fcnFomatAmount(DataBinder.Eval(e.Row.DataItem, "AMOUNT").ToString());
                    }

                    // Status text is looked up per row by letter ID, so each bound row makes its
                    // own call.
                    string strStatus = Common.clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLLETTER_MSG");
                    e.Row.Cells[(int)eColGridLM.TINH_TRANG].Text = strStatus;

                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                    // The row element carries the letter ID as its ID attribute, plus hover
                    // handlers that call row_ChangeBackColor.
                    e.Row.Attributes.Add("ID", DataBinder.Eval(e.Row.DataItem, "ID").ToString());
                }
            }
            catch (Exception err)
            {
                throw new Exception(err.Message);
            }
        }

        /// <summary>
        /// Cell positions used by grvTrxList_RowDataBound; the values must follow the grid's column
        /// order, starting from the selection column at 0.
        /// </summary>
        private enum eColGridLM
        {
            CHON = 0,
            SO_THU_TU,
            SO_BUT_TOAN,
            SO_DIEN_TRA_SOAT,
            LOAI_DICH_VU,
            COL_DEBIT_CREDIT,
            SO_TIEN,
            TINH_TRANG,
            NGAN_HANG_NHAN,
        }

        /// <summary>
        /// Opening one row replaces the session contents with that row's ID and goes to the detail
        /// page. Failures are logged and MSG001 is shown instead.
        /// </summary>
        protected void grvTrxList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                m_objCITADSession.Clear();
                m_objCITADSession.Add(grvTrxList.SelectedDataKey["ID"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                Common.clsCommon.fcnWriteLogFile("TaoLenhTraSoat.frmLetterMsgCreate_List.grvListTrx_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + Common.clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Info);
            }
        }
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // Menu values not listed here are ignored; mnuQuery always starts again from page 0.
            switch (e.Item.Value.ToString())
            {
                case "mnuClose":
                    Response.Redirect("~/Default.aspx", false);
                    break;

                case "mnuAdd":
                    subNew();
                    break;

                case "mnuOpen":
                    subOpen();
                    break;

                case "mnuQuery":
                    subGetTrxList(0);
                    break;
            }
        }

        #region Multi Language
        /// <summary>
        /// Language comes from Session gstrLanguage and defaults to en-US when absent. Any other
        /// value is handed to CultureInfo, which throws for an unknown culture name.
        /// </summary>
        protected override void InitializeCulture()
        {
            string m_strLanguage = "en-US";
            if (Session["gstrLanguage"] != null)
                m_strLanguage = (string)Session["gstrLanguage"];

            if (m_strLanguage == "en-US")
            {
                Culture = m_strLanguage;
                UICulture = m_strLanguage;
            }
            else
            {
                CultureInfo ci = new CultureInfo(m_strLanguage);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }

            base.InitializeCulture();

        }
        #endregion Multi Language

        #region Sorting
        protected void grvTrxList_Sorting(object sender, GridViewSortEventArgs e)
        {
            // On the first sort the stored expression is null, so the comparison fails before the
            // stored direction is read. Clicking the same column again while it is ascending
            // switches it to descending; any other click keeps the direction the grid supplies.
            if (e.SortExpression == (string)ViewState["_SortExpression"] && (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
                e.SortDirection = SortDirection.Descending;
            // Only AMOUNT sets _ConvertToNumber for CitadSortGrid; every other column clears it.
            this.ViewState["_ConvertToNumber"] = false;

            if (e.SortExpression == "AMOUNT")
                this.ViewState["_ConvertToNumber"] = true;

            this.ViewState["_SortDirection"] = e.SortDirection;
            this.ViewState["_SortExpression"] = e.SortExpression;

            // Reruns the query on the current page with the new order.
            subGetTrxList(grvTrxList.PageIndex);
        }
        #endregion Sorting
    }
}
