/*
 * Lists incoming fund-return transactions addressed to the current institution and lets a user
 * approve them in bulk or open them for detailed review. Page_Load sets the e-sign flag and, on
 * first load, fills the filters and the grid through prcLoadFund_Return, which builds SQL from the
 * filters and the sort state in ViewState and caches the result in Session. Menu clicks drive the
 * rest: approval gathers keys from the checked rows and hands them to subApproveListTrx, and open
 * or double-click puts message keys in Session["arrFR_ID"] and redirects to the approval page.
 * When e-signing is on, signing is registered as client script, and the Approve item runs the
 * browser-side fcnSign.
 */
#region
using System;
using System.Web;
using System.Web.Configuration;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Threading;
using System.Globalization;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using NHibernate;
using NHibernate.Cfg;
using NHibernate.Tool.hbm2ddl;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Common;
using CITAD.Controls;
using CITAD.Web;
#endregion


namespace CITAD.Modules.DuyetTraLoiYeuCauHoanChuyenDen.Web
{
    public partial class frmTrx_FR_A : System.Web.UI.Page
    {
        /// <summary>
        /// Indexes into Menu1.Items, used to enable or disable the Approve and Detail items after
        /// each grid load.
        /// </summary>
        private const int MENUITEM_APPROVE = 1;
        private const int MENUITEM_DETAIL = 2;

        /// <summary>
        /// Grid column indexes passed to the client-side signing script, which reads the message
        /// and signature content from these columns.
        /// </summary>
        private const int COL_ESIGN_MESSAGE = 7;
        private const int COL_ESIGN_CONTENT = 8;
        /// <summary>
        /// An instance field, so it resets on every request; Page_Load sets it before any event
        /// handler runs.
        /// </summary>
        bool USE_ESIGN = false;
        #region Method 
        /// <summary>
        /// Builds the quoted, comma-separated list of transaction type IDs for the SQL IN clause.
        /// Any type in the user's access string that matches an HE, HT, LE or LT service is mapped
        /// to its return code, first letter plus "R" (HE and HT give 'HR', LE and LT give 'LR'),
        /// with duplicates skipped. The IDs of those return services are then quoted and joined. If
        /// nothing matches, "''" is returned so the IN clause still parses.
        /// </summary>
        private string fcnGetTrx_TypeIsAccess()
        {
            string TrxTypeID = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.DuyetTraLoiYeuCauHoanChuyenDen);
            if (TrxTypeID == null && TrxTypeID == "")
            {
                return "";
            }
            TBLSERVICE_LISTModule mdlSERVICE_LIST = new TBLSERVICE_LISTModule();
            IList<TBLSERVICE_LIST> lstSERVICE_LIST = mdlSERVICE_LIST.GetByQueryString(@"FROM TBLSERVICE_LIST WHERE SERV_CODE IN ('HE','HT','LE','LT')");
            string servcode = "''";
            foreach (TBLSERVICE_LIST entSERVICE_LIST in lstSERVICE_LIST)
            {
                // Substring match: a service counts as accessible if its ID occurs anywhere in the
                // access string.
                if (TrxTypeID.IndexOf(entSERVICE_LIST.ID) > -1)
                {
                    if (servcode == "")
                        servcode = "'" + entSERVICE_LIST.SERV_CODE.Substring(0, 1).ToUpper() + "R'";
                    else
                    {
                        string key = "'" + entSERVICE_LIST.SERV_CODE.Substring(0, 1).ToUpper() + "R'";
                        // Stops a second H or L service from adding the same return code twice.
                        if (servcode.IndexOf(key) < 0)
                        {
                            servcode += "," + key;
                        }
                    }
                }
            }
            if (servcode == "")
            {
                return "''";
            }
            lstSERVICE_LIST = null;
            // Second lookup turns the return service codes (for example 'HR','LR') into their IDs.
            lstSERVICE_LIST = mdlSERVICE_LIST.GetByQueryString(@"FROM TBLSERVICE_LIST WHERE SERV_CODE IN(" + servcode + ")");
            string strTrx_Type = "";
            foreach (TBLSERVICE_LIST entSERVICE_LIST in lstSERVICE_LIST)
                strTrx_Type = strTrx_Type + ",'" + entSERVICE_LIST.ID + "'";
            if (strTrx_Type != "")
            {
                // Drops the leading comma left by the loop, so ",'a','b'" becomes "'a','b'".
                return strTrx_Type.Substring(1);
            }
            return "''";
        }

        #region Protected method
        /// <summary>
        /// Runs before the controls load, so the culture chosen here governs the parsing and
        /// formatting of the whole request. Vietnamese is used when the session has no language
        /// yet.
        /// </summary>
        protected override void InitializeCulture()
        {
            if (Session["gstrLanguage"] == null)
                Session["gstrLanguage"] = "vi-VN";

            if (Session["gstrLanguage"] != null)
            {
                string lang = (string)Session["gstrLanguage"];
                CultureInfo culture = new CultureInfo(lang);

                Thread.CurrentThread.CurrentCulture = culture;
                Thread.CurrentThread.CurrentUICulture = culture;
            }
            base.InitializeCulture();
        }
        #endregion
        #region Private Method
        /// <summary>
        /// Fills the status filter. The first item starts selected, and only that item enables
        /// Approve after a load. Value 15 has no case in the filter switch, so it adds no status
        /// condition.
        /// </summary>
        private void subLoadCboTrx_Satus()
        {
            cboTrx_Status.Items.Clear();
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "2"));              //Reject
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG11"), "11"));            //RM Inputter
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG12"), "12"));            //RM Approver
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "4"));              //Approved
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "5"));              //Settled
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG14"), "14"));            //Hold
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));            //Release
            cboTrx_Status.SelectedIndex = 0;
        }
        /// <summary>
        /// Rebuilds the grid for the given page. The query always limits rows to the current
        /// institution as receiver and to the accessible transaction types, then adds the optional
        /// filters. The result is stored in Session["TBLFUND_RETURN"], and each row's number, type
        /// label, status text and formatted amount are filled in before binding. Any exception is
        /// only logged, so the grid stays empty and no message is shown.
        /// </summary>
        private void prcLoadFund_Return(int intPageIndex)
        {
            try
            {
                DateTime dteTRX_DATE;
                // Clears the grid first, so an invalid date or a failed query leaves no stale rows
                // on screen.
                grvListTrx.DataSource = null;
                grvListTrx.DataBind();
                if (this.txtTRX_Date.Text.Trim() != "") 
                {

                    // Stops the search before any SQL is built when the date is not in dd/MM/yyyy
                    // form.
                    if (!DateTime.TryParseExact(this.txtTRX_Date.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out dteTRX_DATE))
                    {
                        this.MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                }
                string sqlStr = "";
                string where = " where FR.R_CI_ID ='" + Application["gstrCI_ID"].ToString() + "' ";
                string trxType = fcnGetTrx_TypeIsAccess();
                where = where + " and FR.TRX_TYPE IN (" + trxType + ") ";
                string sqlFilter = "";
                clsDAL db = new clsDAL();
                DataSet dstFundReturn = new DataSet();
                string strSubStr = "SUBSTR";
                // SQL Server names the function SUBSTRING while Oracle uses SUBSTR, and the status
                // filters below depend on it.
                if (db.DataBaseType == eDataBaseType.MSSQL)
                {
                    strSubStr = "SUBSTRING";
                }
                else if (db.DataBaseType == eDataBaseType.ORACLE)
                {
                    strSubStr = "SUBSTR";
                }
                // No, LOAIGIAODICH and TINHTRANG are placeholder columns filled per row after the
                // query. The left join brings in the matching FUND_RETURNX record on type, date,
                // serial and sending institution. When none exists, MSG_KEY_X and MAC_X are
                // DBNull.
                sqlStr = "SELECT FR.SD_TIME, '0' as No,'' as LOAIGIAODICH, '' as TINHTRANG,FR.*,CI.CI_CODE as O_CI_CODE, FRX.MSG_KEY as MSG_KEY_X, FRX.MAC as MAC_X FROM TBLFUND_RETURN FR " +
                               "INNER JOIN TBLCI_LIST CI ON FR.O_CI_ID = CI.CI_ID " +
                               "LEFT OUTER JOIN TBLFUND_RETURNX FRX ON FR.TRX_TYPE = FRX.RET_TRX_TYPE AND FR.TRX_DATE = FRX.RET_TRX_DATE AND FR.SERIAL_NO = FRX.RET_SERIAL_NO AND FR.O_CI_ID = FRX.RET_O_CI_ID ";
                // Each filter begins with "and" because it is appended directly after the fixed
                // where clause.
                if (this.txtSerial_No.Text.Trim() != string.Empty)
                    sqlFilter = sqlFilter + "and FR.Serial_No like '%" + clsCommon.fcnFomatString(this.txtSerial_No.Text.Trim()) + "%'";
                if (this.txtSendingBank.Text.Trim() != string.Empty)
                    sqlFilter = sqlFilter + "and CI.CI_CODE ='" + clsCommon.fcnFomatString(this.txtSendingBank.Text.Trim()) + "'";
                if (chTRX_Date.Checked)
                {
                    if (this.txtTRX_Date.Text.Trim() != string.Empty)
                    {
                        string dtTRXDate = this.txtTRX_Date.Text.Trim();
                        // Reorders the dd/MM/yyyy text into yyyyMMdd, the form TRX_DATE is
                        // compared in: characters 6-9 give the year, 3-4 the month and 0-1 the
                        // day.
                        string tmpDate = dtTRXDate.Substring(6, 4) + dtTRXDate.Substring(3, 2) + dtTRXDate.Substring(0, 2);

                        sqlFilter = sqlFilter + "and FR.TRX_DATE = '" + tmpDate + "'";
                    }
                }

                // rdbHV and rdbLV limit the list to the HR or LR return type. With rdbAll checked,
                // only the access-based type list applies.
                if (rdbHV.Checked == true)
                {
                    TBLSERVICE_LIST entSERVICE_LIST = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule mdlSERVICE_LIST = new TBLSERVICE_LISTModule();
                    entSERVICE_LIST = mdlSERVICE_LIST.GetByUniqueField("SERV_CODE", "HR");
                    sqlFilter = sqlFilter + "and FR.TRX_TYPE ='" + entSERVICE_LIST.ID + "'";
                }
                if (rdbLV.Checked == true)
                {
                    TBLSERVICE_LIST entSERVICE_LIST = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule mdlSERVICE_LIST = new TBLSERVICE_LISTModule();
                    entSERVICE_LIST = mdlSERVICE_LIST.GetByUniqueField("SERV_CODE", "LR");
                    sqlFilter = sqlFilter + "and FR.TRX_TYPE ='" + entSERVICE_LIST.ID + "'";
                }
                if (cboTrx_Status.SelectedItem != null)
                {
                    switch (cboTrx_Status.SelectedValue.ToString())
                    {
                        case "11": //Chờ điện nhập
                            // Checks the sixth character of TRX_STATUS (1-based in SQL) together
                            // with the PROCESS code.
                            sqlFilter += "and " + strSubStr + "(FR.TRX_STATUS,6,1)='" + "0" + "' and FR.PROCESS ='8' ";
                            break;
                        case "12": //Chờ điện duyệt
                            sqlFilter += "and " + strSubStr + "(FR.TRX_STATUS,6,1)='" + "1" + "' and FR.PROCESS ='7' ";
                            break;
                        case "2": //Bị từ chối
                            sqlFilter += "and FR.PROCESS ='10'";
                            break;
                        case "4": //Phê chuẩn 
                            sqlFilter += "and FR.PROCESS ='11'";
                            break;
                        case "5": //Quyết toán
                            sqlFilter += "and FR.PROCESS ='12'";
                            break;
                        case "14": //Phát lại điện, hỗ trợ xử lý, khôi phục trạng thái 
                            // Also needs the joined FUND_RETURNX row to be at process 9, so rows
                            // with no such record are excluded.
                            sqlFilter += "and FR.PROCESS ='11' and FRX.PROCESS='9'"; 
                            break;
                    }
                }

                // Clause order is fixed: select and joins, then where, then filters, then ORDER
                // BY.
                sqlStr = sqlStr + where;
                if (sqlFilter != string.Empty)
                    sqlStr = sqlStr + sqlFilter;
                //Thực hiện lọc key sắp xếp
                string sOrderBy = CitadSortGrid.OrderString(db.DataBaseType, this.ViewState);
                // The sort clause comes from the column and direction that grvListTrx_Sorting
                // stored in ViewState. It is empty until a column is sorted.
                if (sOrderBy != "")
                    sqlStr = sqlStr + " ORDER BY " + sOrderBy;

                dstFundReturn = db.fcnExecQuery(sqlStr);
                string sPageSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                // The GRID_SIZE setting sets rows per page, with 10 when it is empty.
                if (sPageSize == "")
                {
                    grvListTrx.PageSize = 10;
                }
                else
                {
                    grvListTrx.PageSize = Int32.Parse(sPageSize);
                }

                if (dstFundReturn.Tables[0] != null)
                {
                    if (dstFundReturn.Tables[0].Rows.Count > 0)
                    {
                        Session["TBLFUND_RETURN"] = null;
                        Session["TBLFUND_RETURN"] = dstFundReturn;

                        int nCount = 0;
                        foreach (DataRow dr in dstFundReturn.Tables[0].Rows)
                        {
                            // Numbers rows 1..n across the whole result, not per page.
                            dr["No"] = nCount + 1;
                            dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage(dr["MSG_KEY"].ToString().Contains("HR") ? "Trxmsg48" : "Trxmsg47");
                            // When the companion FUND_RETURNX record exists, its status is shown
                            // instead of the base record's.
                            if (dr["MSG_KEY_X"] == DBNull.Value)
                                dr["TINHTRANG"] = clsCommon.fcnGetStatus_S_Trx(dr["MSG_KEY"].ToString(), "TBLFUND_RETURN");
                            else
                                dr["TINHTRANG"] = clsCommon.fcnGetStatus_S_Trx(dr["MSG_KEY_X"].ToString(), "TBLFUND_RETURNX");
                            dr["AMOUNT_ORG"] = clsCommon.fcnFomatAmount(dr["AMOUNT_ORG"]);
                            nCount++;
                        }
                        // Commits the edits to the computed columns so the bound table carries no
                        // pending changes.
                        dstFundReturn.Tables[0].AcceptChanges();
                        string size = clsCommon.fcnGetENVControl("GRID_SIZE");
                        if (size != "")
                        {
                            grvListTrx.PageSize = Int32.Parse(size);
                        }
                        grvListTrx.DataSource = dstFundReturn;
                        grvListTrx.PageIndex = intPageIndex;
                        grvListTrx.DataBind();
                        lblCount.Visible = true;
                        lblTongSo.Visible = true;
                        lblCount.Text = dstFundReturn.Tables[0].Rows.Count.ToString();
                        Menu1.Items[MENUITEM_DETAIL].Enabled = true;
                        // Approve is offered only when the first status item is selected. For any
                        // other status it is disabled, even when rows are found.
                        if (cboTrx_Status.SelectedIndex == 0)
                        {
                            Menu1.Items[MENUITEM_APPROVE].Enabled = true;
                            if (USE_ESIGN)
                            {
                                // Must run after DataBind, because it writes into hidden fields of
                                // the grid rows just created.
                                fcnInitESIGN_MESSAGE();
                            }
                        }
                        else
                        {
                            Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                        }
                    }
                    else
                    {
                        // Nothing matched: the grid stays bound to null, and the count and both
                        // actions are hidden or disabled.
                        lblCount.Visible = false;
                        lblTongSo.Visible = false;
                        Menu1.Items[MENUITEM_DETAIL].Enabled = false;
                        Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("DuyetTraLoiYeuCauHoanChuyenDen.frmTrx_FR_A.aspx.prcLoadFund_Return", ex.Message);
            }
        }
        /// <summary>
        /// Collects the first data key of every checked row and hands the list to the approval page
        /// through Session["arrFR_ID"]. Passing false to Redirect lets the current request finish
        /// instead of aborting the thread. With nothing checked, an error message is shown.
        /// </summary>
        private void prcOpenFund_Return()
        {
            ArrayList arrFundReturn = new ArrayList();
            string strFundReturn="";
            for (int i = 0; i < grvListTrx.Rows.Count; i++)
            {
                GridViewRow grvSelect = grvListTrx.Rows[i];
                HtmlInputCheckBox chkOne = (HtmlInputCheckBox)grvSelect.FindControl("chkOne");
                if (chkOne.Checked)
                {
                    strFundReturn = grvListTrx.DataKeys[i].Value.ToString();
                    arrFundReturn.Add(strFundReturn);
                }
            }
            if (arrFundReturn.Count > 0)
            {
                Session["arrFR_ID"] = arrFundReturn;
                Response.Redirect("frmTrx_FR_Approve.aspx", false);
            }
            else
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// Approves each selected item in turn. The four lists are read by the same index, so entry
        /// i in each must belong to the same row. The signed data is the row's e-sign content, then
        /// the business date, the current time as HHmmss and the user's certificate ID, which stays
        /// empty when e-signing is off. The serial number of every item that fails approval is
        /// returned. A failure on one item does not stop the others, but an exception stops the
        /// loop and is logged and rethrown.
        /// </summary>
        private void subApproveListTrx(ArrayList arrFR_MsgKey, ArrayList arrFRX_MSG_KEY, ArrayList arrFRX_OLD_MAC, ArrayList arrESIGN, out ArrayList arrSerial_No)
        {
            try
            {
                clsApproveTransaction objApproveTrx = new clsApproveTransaction();
                arrSerial_No = new ArrayList();
                string userCertID = "";
                if (USE_ESIGN)
                {
                    userCertID = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString()).ID;
                }
                string Serial_No = "";
                for (int i = 0; i < arrFR_MsgKey.Count; i++)
                {
                    string dataSign = arrESIGN[i].ToString();
                    dataSign += Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss") + userCertID;
                    bool blnApprove = objApproveTrx.fcnApproveFundReturnX(arrFR_MsgKey[i].ToString(), arrFRX_MSG_KEY[i].ToString(), arrFRX_OLD_MAC[i].ToString(), (string)Session["gstrLoginID"], (string)Application["gstrCI_Date"], dataSign, out Serial_No);
                    if (!blnApprove)
                    {
                        arrSerial_No.Add(Serial_No);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("DuyetTraLoiYeuCauHoanChuyenDen.frmTrx_FR_A.subApproveListTrx", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Gathers MSG_KEY, MSG_KEY_X, MAC_X and the hidden e-sign content for every checked row,
        /// adding all four together so their indexes stay aligned. After approval the grid is
        /// reloaded at page 0 to show the new states. Any failed serials are listed in the message
        /// box, otherwise a success message is shown.
        /// </summary>
        private void prcApprove()
        {
            ArrayList arrFR_MsgKey = new ArrayList();
            ArrayList arrFRX_MSG_KEY = new ArrayList();
            ArrayList arrFRX_OLD_MAC = new ArrayList();
            ArrayList arrESIGN = new ArrayList();
            HtmlInputCheckBox chkOne;
            foreach (GridViewRow grvSelect in grvListTrx.Rows)
            {
                chkOne = (HtmlInputCheckBox)grvSelect.FindControl("chkOne");
                if (chkOne.Checked)
                {
                    arrFR_MsgKey.Add(grvListTrx.DataKeys[grvSelect.RowIndex]["MSG_KEY"].ToString());
                    arrESIGN.Add(((HiddenField)grvSelect.FindControl("hidESIGN_CONTENT")).Value);
                    arrFRX_MSG_KEY.Add(grvListTrx.DataKeys[grvSelect.RowIndex]["MSG_KEY_X"].ToString());
                    arrFRX_OLD_MAC.Add(grvListTrx.DataKeys[grvSelect.RowIndex]["MAC_X"].ToString());
                }
            }
            if (arrFR_MsgKey.Count > 0)
            {
                ArrayList arrSerial_No = new ArrayList();
                subApproveListTrx(arrFR_MsgKey, arrFRX_MSG_KEY, arrFRX_OLD_MAC, arrESIGN, out arrSerial_No);
                prcLoadFund_Return(0);
                if (arrSerial_No.Count > 0)
                {
                    MessageBox1.Show("MORG40: " + clsCommon.fcnGetMessage("MORG40"), arrSerial_No);
                }
                else
                {
                    MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), MessageBoxType.Info);
                }
            }
            else
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Error);
            }
        }
        #endregion
        #endregion

        #region Event
        protected void Page_Load(object sender, EventArgs e)
        {
            // The message box needs the page's script manager to register its scripts during
            // partial postbacks.
            MessageBox1.ScriptManager1 = ScriptManager1;

            txtSendingBank.Attributes.Add("onkeydown", "javascript:fcnShowO_CI_List('" + txtSendingBank.ClientID + "');");

            // Read on every request, including postbacks, because the field does not survive
            // between requests.
            USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";
            if (!this.Page.IsPostBack)
            {
                if (USE_ESIGN)
                {
                    fcnInitESIGN_FUNCTION();
                }
                chTRX_Date.Checked = true;
                string date = Application["gstrCI_Date"].ToString();
                // The business date is stored as yyyyMMdd and shown as dd/MM/yyyy, which is what
                // prcLoadFund_Return parses.
                txtTRX_Date.Text = date.Substring(6, 2) + "/" + date.Substring(4, 2) + "/" + date.Substring(0, 4);

                Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                Menu1.Items[MENUITEM_DETAIL].Enabled = false;
                subLoadCboTrx_Satus();
                // Loads the grid only after the status list is filled, because the status filter
                // and the Approve rule read its selection.
                prcLoadFund_Return(0);
                txtSerial_No.Focus();
            }
        }

        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int menuCode = 49;
                // Wrapping the list and the code in commas makes the match exact, so 49 does not
                // match 149 or 490.
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strMenuAccess.Contains("," + menuCode + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any failure while checking access, such as a missing session login, also sends
                // the user back to the default page.
                Response.Redirect("~/Default.aspx");
            }
        }

        protected void grvListTrx_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Exposes the row's message key to the client-side double-click handler.
                e.Row.Attributes.Add("msg_key", DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString());
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                e.Row.Attributes.Add("ondblclick", "row_ondblclick(this);");
            }
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "mnuClose":
                    // Only clears the pending selection kept for the approval page.
                    Session["arrFR_ID"] = null;
                    break;
                case "mnuOpen":
                    prcOpenFund_Return();
                    break;
                case "mnuIquiry":
                    prcLoadFund_Return(0);
                    break;
                case "mnuApprove":
                    prcApprove();
                    break;
            }
        }

        /// <summary>
        /// Checking the box again resets the date to the business date. Unchecking clears it, so no
        /// date filter is applied.
        /// </summary>
        protected void chTRX_Date_CheckedChanged(object sender, EventArgs e)
        {
            if (this.chTRX_Date.Checked == true)
            {
                this.txtTRX_Date.Enabled = true;
                CalendarExtender1.Enabled = true;
                MaskedEditExtender1.Enabled = true;
                string date = Application["gstrCI_Date"].ToString();
                txtTRX_Date.Text = date.Substring(6, 2) + "/" + date.Substring(4, 2) + "/" + date.Substring(0, 4);
            }
            else
            {
                this.txtTRX_Date.Text = "";
                this.txtTRX_Date.Enabled = false;
                CalendarExtender1.Enabled = false;
                MaskedEditExtender1.Enabled = false;
            }
        }

        /// <summary>
        /// Opens the selected row alone by putting its MSG_KEY in the same Session list used for
        /// multi-select open.
        /// </summary>
        protected void grvListTrx_SelectedIndexChanged(object sender, EventArgs e)
        {
            ArrayList arrFundReturn = new ArrayList();
            string strFundReturn = grvListTrx.SelectedDataKey["MSG_KEY"].ToString();
            arrFundReturn.Add(strFundReturn);
            Session["arrFR_ID"] = arrFundReturn;
            Response.Redirect("frmTrx_FR_Approve.aspx", false);
        }

        /// <summary>
        /// Called after each bind when Approve is enabled. If the user may not sign, Approve is
        /// disabled again. Otherwise each row's hidden message field gets the content to sign,
        /// built from its FUND_RETURNX key.
        /// </summary>
        private void fcnInitESIGN_MESSAGE()
        {
            if (Session["ESIGN_IS_APPROVE"].ToString() != "1")
            {
                Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                return;
            }
            foreach (GridViewRow row in grvListTrx.Rows)
            {
                if (row.RowType == DataControlRowType.DataRow)
                {
                    ((HiddenField)row.FindControl("hidESIGN_MESSAGE")).Value = clsCommon.fcnMakeESIGN_CONTENT(grvListTrx.DataKeys[row.RowIndex]["MSG_KEY_X"].ToString());
                }
            }
        }

        /// <summary>
        /// Runs on first load only. The user's signing permission is looked up once and cached in
        /// Session["ESIGN_IS_APPROVE"]. A negative code shows its warning. Only the value 1 sets up
        /// signing: it registers the client object script, points Approve at the browser-side
        /// fcnSign, and registers the list-signing script with the two column indexes.
        /// </summary>
        private void fcnInitESIGN_FUNCTION()
        {
            string userID = (string)Session["gstrLoginID"];
            string branchCode = (string)Application["gstrCI_ID"];
            string dateSystem = (string)Application["gstrCI_Date"];
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int is_approve = clsCommon.fcnIsApprove_ESIGN(userID, branchCode);
                Session["ESIGN_IS_APPROVE"] = is_approve;
            }
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1://no permission to sign
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Warning);
                    break;
                case -2://Comp ID taxcode is not found in citad dir file.
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Warning);
                    break;
                case -3://Cannot create Cert
                    MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), MessageBoxType.Warning);
                    break;
                case -4://Cannot create Keystore
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Warning);
                    break;
                case -5://Cannot create Obj
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Warning);
                    break;
            }
            // Any value other than 1, including a 0 or positive code with no case above, leaves
            // the normal server-side Approve in place.
            if (Session["ESIGN_IS_APPROVE"].ToString() != "1")
                return;

            ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
            Menu1.Items[MENUITEM_APPROVE].NavigateUrl = "javascript:fcnSign()";
            // Uses the same menu code 49 as the access check to see whether this user may also
            // send with the PV service code. The result goes to the signing script.
            bool is_send_pv = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 49, "PV");
            string jsFunc = clsCommon.fcnRegisterFunctionSIGN_LIST(userID, branchCode, dateSystem, COL_ESIGN_MESSAGE, COL_ESIGN_CONTENT, is_send_pv);
            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", jsFunc);
        }

        protected void grvListTrx_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            prcLoadFund_Return(e.NewPageIndex);
        }

        protected void grvListTrx_Sorting(object sender, GridViewSortEventArgs e)
        {
            // A repeat click on a column sorted ascending switches it to descending. On the first
            // sort the stored expression is null, so the && stops before the null direction is
            // cast.
            if (e.SortExpression == (string)ViewState["_SortExpression"] &&
               (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
            {
                e.SortDirection = SortDirection.Descending;
            }
            // Marks amount columns so the sort clause built from ViewState orders them as numbers
            // rather than text.
            ViewState["_ConvertToNumber"] = false;
            if (e.SortExpression == "AMOUNT" || e.SortExpression == "AMOUNT_ORG")
            {
                ViewState["_ConvertToNumber"] = true;
            }
            ViewState["_SortDirection"] = e.SortDirection;
            ViewState["_SortExpression"] = e.SortExpression;

            // Reloads at the current page, so sorting keeps the user's position.
            prcLoadFund_Return(grvListTrx.PageIndex);
        }
        #endregion
    }
}
