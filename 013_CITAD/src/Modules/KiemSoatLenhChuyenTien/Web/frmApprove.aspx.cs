// Manage approve KBNN/KEBD transactions info
using System;
using System.Collections;
using System.Data;
using System.Security.Cryptography;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;



using CITAD.Web;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using System.Threading;
using System.Globalization;
using System.Text.RegularExpressions;
namespace CITAD.Modules.KiemSoatLenhChuyenTien.Web
{
    public partial class frmApprove : System.Web.UI.Page
    {
        /// <summary>
        /// Index of the approve entry in Menu1.Items; subGetListTrx, fcnInitESIGN_MESSAGE and the
        /// approve handler enable or disable that entry through this index, and
        /// fcnInitESIGN_FUNCTION sets its client URL through the literal index 1.
        /// </summary>
        private const int MENUITEM_APPROVE = 1;
        /// <summary>
        /// Passed with COL_ESIGN_CONTENT to clsCommon.fcnRegisterFunctionSIGN_LIST when the client
        /// signing script is registered.
        /// </summary>
        private const int COL_ESIGN_MESSAGE = 9;
        /// <summary>
        /// Also serves as the default page size, 10, in Page_Load when the GRID_SIZE setting is
        /// empty.
        /// </summary>
        private const int COL_ESIGN_CONTENT = 10;
        /// <summary>
        /// Key under which CITADSession keeps the message keys that are handed to the detail form.
        /// </summary>
        private const string C_arrID = "arrID_KIEMSOATLENHCHUYENTIEN";
         
        /// <summary>
        /// Both flags start false on every request and are set from the USE_ESIGN and USE_PALMVEIN
        /// settings at the top of Page_Load, so they must not be read before Page_Load runs.
        /// </summary>
        private bool USE_ESIGN = false;
        private bool USE_PALMVEIN = false;

        private CITADSession objCITADSession;

        /// <summary>
        /// Running row counter used by grvListTrx_RowDataBound to number rows. It starts at 0 on
        /// each request because the page object is created anew each time.
        /// </summary>
        private int m_intGridIndex;

        #region METHOD DEFINE

        #region BUSSINESS METHODS
        /// <summary>
        /// Loads Trx_Status Combo
        /// </summary>
        private void subLoadCboTrx_Satus()
        {

            try
            {
                // Clears the items first so that a repeated call does not add duplicate status
                // entries.
                cboTrx_Status.Items.Clear();

                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("bMsg07"), "1"));
                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("STMSG1"), "2"));
                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("STMSG2"), "3"));
                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("STMSG3"), "4"));
                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("STMSG4"), "5"));
                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("STMSG5"), "6"));
                // The item shown third from the end carries value "9", which subGetListTrx turns
                // into PROCESS IN (9,14) rather than a single PROCESS value.
                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("STMSG7"), "9"));
                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("STMSG8"), "8"));
                // Value "15" matches no case in subGetListTrx's status switch, so choosing it adds
                // no status condition to the query.
                cboTrx_Status.Items.Add(new ListItem(
                            clsCommon.fcnGetMessage("STMSG15"), "15"));
                // Index 2 selects the third item, value "3". Page_Load also sets "3" explicitly
                // after calling this method.
                cboTrx_Status.SelectedIndex = 2;
            }
            catch (Exception e)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmApprove.subLoadCboTrx_Satus", e.Message);
                // Logs and rethrows, so Page_Load's own handler logs the same failure a second
                // time.
                throw e;
            }
        }

        /// <summary>
        /// Target of the redirects from the detail menu item and from row selection. That form
        /// reads the IDs stored in objCITADSession under C_arrID.
        /// </summary>
        String _strDetailForm = "frmDetailApprove.aspx";

        #region Function aprove more transaction and sort
        private string FuncSort(SortDirection sortDirection)
        {

            string strKey = string.Empty;
            // Maps the grid's sort direction to the SQL keyword. Any other value gives an empty
            // string, which leaves the ORDER BY clause without a direction.
            switch (sortDirection)
            {
                case SortDirection.Ascending:
                    strKey = "ASC";
                    break;
                case SortDirection.Descending:
                    strKey = "DESC";
                    break;

            }
            return strKey;
        }

        private DataView GridSort(DataTable dtTable, String i_strSortExpression, System.Web.UI.WebControls.SortDirection sortDirection)
        {
            DataView dvView = new DataView(dtTable);

            // An empty expression returns the view unsorted. Otherwise the view's Sort becomes,
            // for example, "AMOUNT DESC".
            if (i_strSortExpression == "")
            {
                return dvView;
            }
            dvView.Sort = i_strSortExpression + " " + FuncSort(sortDirection);
            return dvView;
        }

        public static bool fcnIsMultiApprove()
        {
            try
            {
                // The approve menu item is enabled only when the APPROVE_MULTI_TRX environment
                // setting is exactly "1". The approve handler checks the same setting again before
                // it acts.
                return clsCommon.fcnGetENVControl("APPROVE_MULTI_TRX") == "1";
            }
            catch (Exception e)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmApprove.fcnIsMultiApprove", e.Message);
                throw e;
            }
        }
        #endregion
        /// <summary>
        /// Approve list transactions
        /// </summary>
        /// <param name="arrMsgKey">Message keys list</param>
        /// <param name="arrOldMac">Mac list</param>
        /// <param name="arrESIGN">E-sign list</param>
        /// <param name="arrSERIAL_NO">Serial numbers list</param>
        /// <param name="listRelation_No">Error messages</param>
        private void subApproveListTrx
            (ArrayList arrMsgKey, ArrayList arrOldMac, ArrayList arrESIGN, ArrayList arrSERIAL_NO, out ArrayList listRelation_No)
        {

            try
            {
                clsApproveTransaction objApproveBankTransaction = new clsApproveTransaction();
                // The out list is created before any work so the caller always gets a list, even
                // when no transaction reaches the approval call.
                listRelation_No = new ArrayList();
                string strRelation_No = "";
                // These four strings are passed by ref into every fcnApproveTRANSACTIONMSG_ORG
                // call, so they can gather values across the whole loop. Each non-empty one is
                // reported once, after the loop.
                string strACCNT_ERR = "";
                string strACCNT_ERR1 = "";
                string strAmount_ERR = "";
                string strReferenceERR = "";
                string ESIGN_USER_ID = "";

                // The signer's certificate ID is looked up once per batch. When signing is off it
                // stays empty and adds nothing to the value built for each transaction.
                if (USE_ESIGN)
                {
                    ESIGN_USER_ID = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(),
                        Application["gstrCI_ID"].ToString()).ID;
                }



                // The four lists are parallel by index. arrOldMac, arrESIGN and arrSERIAL_NO must
                // each hold at least arrMsgKey.Count entries, in the same order as the message
                // keys.
                for (int i = 0; i < arrMsgKey.Count; i++)
                {
                    string esingValue = arrESIGN[i].ToString();
                    // This length check runs even when USE_ESIGN is false. A hidden signature
                    // value shorter than 172 characters after trimming is reported as a signing
                    // error with the serial number, and that transaction is not approved.
                    if (esingValue.Trim().Length < 172)
                    {
                        //len ESIGN->loi
                        listRelation_No.Add("Lỗi tạo chữ ký điên tử. Hãy duyệt lại giao dịch: "
                            + arrSERIAL_NO[i].ToString());
                        clsCommon.fcnWriteLogFileBankCode("Trace2:subApproveListTrx"
                            + arrSERIAL_NO[i].ToString(), " [Lỗi chữ ký rỗng]");
                    }
                    else
                    {
                        //esign = "SERVER SERVER_DATE"
                        string esingDate = Application["gstrCI_Date"].ToString();
                        // fcnCheck_EsignDouble receives the trimmed signature and the CI date.
                        // When it returns true, the signature counts as already used, and the
                        // transaction is rejected with a message about approving from several
                        // windows.
                        if (!clsCommon.fcnCheck_EsignDouble(esingValue.Trim(), esingDate))
                        {
                            // Before approval the untrimmed signature gets the CI date, the
                            // current time as HHmmss and the signer's certificate ID appended to
                            // it.
                            esingValue = esingValue + Application["gstrCI_Date"].ToString()
                                + DateTime.Now.ToString("HHmmss")
                                + ESIGN_USER_ID;
                            // A failed approval is reported only when the call returns false and
                            // also sets a relation number. A false result with an empty
                            // strRelation_No adds no message here.
                            if (!objApproveBankTransaction.fcnApproveTRANSACTIONMSG_ORG(
                                 arrMsgKey[i].ToString(), arrOldMac[i].ToString(),
                                 arrSERIAL_NO[i].ToString(),
                                (string)Session["gstrLoginID"],
                                 esingValue, out strRelation_No, ref strACCNT_ERR, ref strReferenceERR, ref strAmount_ERR, ref strACCNT_ERR1)
                                && !string.IsNullOrEmpty(strRelation_No))
                            {
                                listRelation_No.Add(" Duyệt lỗi. Hãy duyệt lại giao dịch:" + strRelation_No);
                                clsCommon.fcnWriteLogFileBankCode("Trace4:subApproveListTrx", " Duyệt lỗi:" + strRelation_No);
                            }
                        }
                        else
                        {
                            listRelation_No.Add("Trùng chữ ký. Không được duyệt trên nhiều cửa sổ: "
                                + arrSERIAL_NO[i].ToString());
                            clsCommon.fcnWriteLogFileBankCode("Trace5:fcnCheck_EsignDouble:"
                                + arrSERIAL_NO[i].ToString(), "[Trùng chữ ký]");
                        }
                    }
                }
               

                

                // Each error string that was gathered gets its explanatory text appended and
                // becomes one entry in the list. In this way one batch can report problems from
                // several transactions in a single message.
                if (!string.IsNullOrEmpty(strACCNT_ERR))
                {
                    strACCNT_ERR += ": Tài khoản NH phục vụ người nhận thuộc hệ thống KBNN không đúng định dạng: \n      Định dạng (1): “xxxx.x.xxxxxxx” \n      Định dạng (2): “xxxx.x.xxxxxxx.xxxxx”.";
                    listRelation_No.Add(strACCNT_ERR);
                    clsCommon.fcnWriteLogFileBankCode("Trace4:subApproveListTrx", " Duyệt lỗi:" + strACCNT_ERR);
                }

                if (!string.IsNullOrEmpty(strReferenceERR))
                {
                    strReferenceERR += ": Ngân hàng phục vụ người nhận thuộc KBNN, số tài khoản có 4 ký tự đầu là 7111 : bắt buộc phải nhập thông tin thu NSNN!";
                    listRelation_No.Add(strReferenceERR);
                }

                if (!string.IsNullOrEmpty(strACCNT_ERR1))
                {
                    strACCNT_ERR1 += " :Giao dịch có thông tin thu NSNN \n Tài khoản NH phục vụ người nhận phải thuộc hệ thống KBNN!";
                    listRelation_No.Add(strACCNT_ERR1);
                    clsCommon.fcnWriteLogFileBankCode("Trace4:subApproveListTrx", " Duyệt lỗi:" + strACCNT_ERR1);
                }

                if (!string.IsNullOrEmpty(strAmount_ERR))
                {
                    strAmount_ERR += " :GD có thông tin thu NSNN và NH phục vụ người nhận phải thuộc hệ thống KBNN : Số tài khoản phải = 7111";
                    listRelation_No.Add(strAmount_ERR);
                    clsCommon.fcnWriteLogFileBankCode("Trace4:subApproveListTrx", " Duyệt lỗi:" + strAmount_ERR);
                }
            }
            catch (Exception e)
            {
                clsCommon.fcnWriteLogFileBankCode("subApproveListTrx Exception", e.Message);
                throw e;
            }
        }

        /// <summary>
        /// Gets list transactions
        /// </summary>
        private void subGetListTrx(int i_intPageIndex)
        {

            try
            {
                string strSQL = "";
                // MSG_KEY is aliased as ID, and ID is the data key the grid, the detail redirect
                // and the approve handler read. RV_ACCNT, R_INDIRECT_ID and REFERENCE are also
                // selected because the account-format checks read them from the grid's data keys.
                strSQL += " SELECT tbltrx.MSG_KEY AS ID,tbltrx.MAC ,tbltrx.RELATION_NO, tbltrx.SERIAL_NO,tbltrx.INPUT_TYPE, " +
                    "tbltrx.AMOUNT, tbltrx.PROCESS,tbltrx.TRX_STATUS, tblci.CI_CODE , tbltrx.RV_ACCNT , tbltrx.R_INDIRECT_ID , tbltrx.REFERENCE";
                strSQL += " FROM TBLTRANSACTIONMSG_ORG tbltrx INNER JOIN";
                strSQL += " TBLSERVICE_LIST tblserv ON tbltrx.TRX_TYPE = tblserv.TRX_TYPE INNER JOIN";
                strSQL += " TBLCI_LIST tblci ON tbltrx.R_CI_ID = tblci.CI_ID";
                strSQL += " WHERE ";
                // Only transactions of the current CI date whose originating CI is this
                // institution are listed.
                strSQL += " tbltrx.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                strSQL += " AND tbltrx.O_CI_ID = " + (string)Application["gstrCI_ID"] + " ";
                // auto approval
                if (chkAutoApprove.Checked)
                {
                    // With auto approval ticked, only rows with INPUT_TYPE 'H' are listed.
                    strSQL += " AND tbltrx.INPUT_TYPE = 'H'";
                }


                // If nothing is selected, the first item, value "1", is used so the switch below
                // always sees a value.
                if (cboTrx_Status.SelectedIndex < 0)
                    cboTrx_Status.SelectedIndex = 0;
                // Values "1" to "7" filter on that exact PROCESS value. "9" covers PROCESS 9 and
                // 14. "8" filters instead on a RESPONSE_CODE of any one character followed by
                // "000".
                switch (cboTrx_Status.SelectedValue)
                {
                    case "1":
                    case "2":
                    case "3":
                    case "4":
                    case "5":
                    case "6":
                    case "7":
                        {
                            strSQL += " AND tbltrx.PROCESS = " + cboTrx_Status.SelectedValue + " ";
                            break;
                        }
                    case "9":
                        {
                            strSQL += " AND tbltrx.PROCESS IN (9,14) ";
                            break;
                        }
                    case "8":
                        {
                            strSQL += " AND tbltrx.RESPONSE_CODE LIKE '_000' ";
                            break;
                        }
                }

                if (txtRelation_No.Text.Trim().Length > 0)
                {
                    if (chkTimChinhXac.Checked)
                    {
                        // The exact-match box picks '=' or a LIKE '%text%' match for each text
                        // filter. Single quotes are doubled so that text such as O'Neil stays
                        // inside the SQL string literal.
                        strSQL += " AND tbltrx.RELATION_NO = '" + txtRelation_No.Text.Trim().Replace("'", "''") + "' ";
                    }
                    else
                    {
                        strSQL += " AND tbltrx.RELATION_NO LIKE '%" + txtRelation_No.Text.Trim().Replace("'", "''") + "%' ";
                    }
                }

                if (txtSerial_No.Text.Trim().Length > 0)
                {
                    if (chkTimChinhXac.Checked)
                    {
                        strSQL += " AND tbltrx.SERIAL_NO = '" + txtSerial_No.Text.Trim().Replace("'", "''") + "' ";
                    }
                    else
                    {
                        strSQL += " AND tbltrx.SERIAL_NO LIKE '%" + txtSerial_No.Text.Trim().Replace("'", "''") + "%' ";
                    }
                }

                if (txtRCICode.Text.Trim().Length > 0)
                {
                    if (chkTimChinhXac.Checked)
                    {
                        strSQL += " AND tblci.CI_CODE = '" + txtRCICode.Text.Trim().Replace("'", "''") + "' ";
                    }
                    else
                    {
                        strSQL += " AND tblci.CI_CODE LIKE '%" + txtRCICode.Text.Trim().Replace("'", "''") + "%' ";
                    }
                }

                // The allowed transaction types come back comma-separated. Replacing each comma
                // with ',' and wrapping the result in (' ') turns, for example, "A1,B2" into IN
                // ('A1','B2'). An empty list adds no type filter.
                string strSTRX_TYPE = clsCommon.fcnGetTRX_TYPE_Access((String)Session["gstrLoginID"], (int)CitadMenuID.KiemSoatLenhChuyenTien).Replace(",", "','");
                if (strSTRX_TYPE.Length > 0)
                {
                    strSQL += " and tblserv.TRX_TYPE IN ('" + strSTRX_TYPE + "') ";
                }
                // CAT_ID = '1' ->LV
                // CAT_ID = '2' ->HV
                if (rdbHV.Checked)
                {
                    strSQL += " and tblserv.CAT_ID = '2' ";
                }
                else if (rdbLV.Checked)
                {
                    strSQL += " and tblserv.CAT_ID = '1' ";
                }

                clsDAL objDAL = new clsDAL();
                // The sort column and direction that grvListTrx_Sorting stores in ViewState are
                // turned into an ORDER BY clause for the current database type. An empty result
                // leaves the rows in database order.
                string strOrderString = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                if (strOrderString != "")
                {
                    strSQL = strSQL + " ORDER BY " + strOrderString;
                }
                // execute sql command
                DataSet dst = objDAL.fcnExecQuery(strSQL); grvListTrx.DataSource = dst.Tables[0];
                // The page index is set before DataBind so that RowDataBound numbers rows from the
                // right offset.
                grvListTrx.PageIndex = i_intPageIndex;
                grvListTrx.DataBind();


                // multi approval
                this.Menu1.Items[MENUITEM_APPROVE].Enabled = (grvListTrx.Rows.Count > 0 && fcnIsMultiApprove()
                    && cboTrx_Status.SelectedValue == "3");

                //Enable chi tiet
                this.Menu1.Items[2].Enabled = (grvListTrx.Rows.Count > 0);

                // The hidden signing messages are filled only after DataBind, because
                // fcnInitESIGN_MESSAGE walks the bound grid rows.
                if (USE_ESIGN)
                {
                    fcnInitESIGN_MESSAGE();
                }

                // Shows the total number of rows the query returned across all pages, not only the
                // rows on the current page.
                lblCount.Text = dst.Tables[0].Rows.Count.ToString();
                ScriptManager1.SetFocus(txtRelation_No);
            }
            catch (Exception e)
            {
                clsCommon.fcnWriteLogFileBankCode("KiemSoatLenhChuyenTien.frmApprove.subGetListTrx", e.Message);
                throw e;
            }
        }

        private void fcnInitCONFIRM_FUNCTION()
        {
            // Registered on every request under the key "fcnConfirm", because
            // fcnInitESIGN_FUNCTION points the approve menu item's client URL at fcnConfirm
            // followed by fcnSign.
            string scriptString = ""
            + "\r\n"
            + "            <script type=\"text/javascript\">\r\n"
            + "            function fcnConfirm(id)\r\n"
            + "            {\r\n"
            + "                    //var result = document.getElementById(id).value;\r\n"
            + "                    //if(result == \"false\")\r\n"
            + "                    //{\r\n"
            + "                    //     alert(\"Tài khoản NH phục vụ người nhận thuộc hệ thống KBNN không đúng định dạng: \\n      Định dạng (1): “xxxx.x.xxxxxxx” \\n      Định dạng (2): “xxxx.x.xxxxxxx.xxxxx”.\");\r\n"
            + "                                    \r\n"
            + "                    //}\r\n"
            + "                }\r\n"
            + "            </script>\r\n"
            + "            ";


            ClientScript.RegisterStartupScript(typeof(Page), "fcnConfirm", scriptString);
        }

        private void fcnAllowTransNotValidFormat()
        {
            // The result goes into the hidden field hidValue, which the approve handler reads back
            // on postback. It starts as "true" and becomes "false" at the first row that fails the
            // account-format check.
            hidValue.Value = "true";

            foreach (GridViewRow row in grvListTrx.Rows)
            {
                string rv_accnt = grvListTrx.DataKeys[row.RowIndex]["RV_ACCNT"].ToString();
                string r_inditect_id = grvListTrx.DataKeys[row.RowIndex]["R_INDIRECT_ID"].ToString();
                string reference = grvListTrx.DataKeys[row.RowIndex]["REFERENCE"].ToString();
                // Only rows are checked whose R_INDIRECT_ID has "701" as its characters 3 to 5,
                // whose REFERENCE is not "IBPSVST000" and whose RV_ACCNT is not "7111". An
                // R_INDIRECT_ID shorter than five characters makes Substring throw.
                if ((string.Compare(r_inditect_id.Substring(2, 3), "701") == 0)
                    && (string.Compare(reference, "IBPSVST000") != 0) && rv_accnt != "7111")
                    {
                        // The dots in the first two patterns are not escaped, so any character
                        // fits there. Both "1234.5.6789012" and "1234X5Y6789012" match the first
                        // pattern.
                        Regex regex = new
                           Regex("^[a-zA-Z0-9]{4}.[a-zA-Z0-9]{1}.[a-zA-Z0-9]{7}$");
                        Regex regex1 = new
                           Regex("^[a-zA-Z0-9]{4}.[a-zA-Z0-9]{1}.[a-zA-Z0-9]{7}.[a-zA-Z0-9]{5}$");

                        Regex regex2 = new
                        Regex("^[a-zA-Z0-9]{12}$");
                        Regex regex3 = new
                        Regex("^[a-zA-Z0-9]{17}$");

                        if ((!regex.IsMatch(rv_accnt)) && (!regex1.IsMatch(rv_accnt)) && (!regex2.IsMatch(rv_accnt)) && (!regex3.IsMatch(rv_accnt)))
                        {
                            hidValue.Value = "false";
                            break;
                        }
                    }
            }
        }

        private bool fcnCheckFormat(string rv_Accnt)
        {
            // The exact value "7111" is accepted without any pattern test. Otherwise the same four
            // patterns as in fcnAllowTransNotValidFormat are tried, and one match is enough to
            // return true.
            if (string.Compare(rv_Accnt, "7111") == 0)
            {
                return true;
            }
            else
            {
                Regex regex = new
                          Regex("^[a-zA-Z0-9]{4}.[a-zA-Z0-9]{1}.[a-zA-Z0-9]{7}$");
                Regex regex1 = new
                   Regex("^[a-zA-Z0-9]{4}.[a-zA-Z0-9]{1}.[a-zA-Z0-9]{7}.[a-zA-Z0-9]{5}$");
                Regex regex2 = new
                Regex("^[a-zA-Z0-9]{12}$");
                Regex regex3 = new
                Regex("^[a-zA-Z0-9]{17}$");

                if ((!regex.IsMatch(rv_Accnt)) && (!regex1.IsMatch(rv_Accnt)) && (!regex2.IsMatch(rv_Accnt)) && (!regex3.IsMatch(rv_Accnt)))
                {
                    return false;
                }
            }

            return true;
        }
        #endregion

        #region EVENTS DEFINE

        // Page Event Handler
        #region Events Handler

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            try
            {

                if (e.Item.Value == "mnuClose")
                {
                    // The session list for this page is disposed before the page leaves for the
                    // site root. Passing false to Redirect lets the current request finish
                    // normally.
                    objCITADSession.Dispose();
                    Response.Redirect("../../", false);
                }
                else if (e.Item.Value == "mnuApprove")
                {
                    // The setting is read again on click, so a stale enabled menu item cannot
                    // start a bulk approval after the setting has been turned off.
                    if (clsCommon.fcnGetENVControl("APPROVE_MULTI_TRX") != "1")
                    {
                        MessageBox1.Show("MSG513: " + clsCommon.fcnGetMessage("MSG513"), CITAD.Common.MessageBoxType.Error);

                        Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                        return;
                    }
                    ArrayList arrID = new ArrayList();
                    ArrayList arrMAC = new ArrayList();
                    ArrayList arrESIGN = new ArrayList();
                    ArrayList arrSERIAL_NO = new ArrayList();

                    // hidValue is read here as it came back from the browser after
                    // fcnAllowTransNotValidFormat set it.
                    string value = hidValue.Value;
                    foreach (GridViewRow row in grvListTrx.Rows)
                    {
                        // Only rows whose "chkOne" checkbox is ticked are collected. The four
                        // lists are filled together so that the same index refers to the same
                        // transaction in each.
                        if (((HtmlInputCheckBox)row.FindControl("chkOne")).Checked)
                        {
                            String rvAccnt = grvListTrx.DataKeys[row.RowIndex]["RV_ACCNT"].ToString();
                            String rIndirecID = grvListTrx.DataKeys[row.RowIndex]["R_INDIRECT_ID"].ToString();
                            String reference6 = grvListTrx.DataKeys[row.RowIndex]["REFERENCE"].ToString();
                            bool is16TrxType = string.Compare(rIndirecID.Substring(2, 3), "701") == 0;
                            bool isStatus = string.Compare(value, "No") == 0;
                            bool isReference6 = string.Compare(reference6, "IBPSVST000") == 0;

                            // A ticked row is passed on if any one holds: R_INDIRECT_ID characters
                            // 3 to 5 are not "701", the account passes fcnCheckFormat, hidValue is
                            // not "No", or REFERENCE is "IBPSVST000". Rows failing all four are
                            // left out with no message of their own.
                            if ((!is16TrxType) || (fcnCheckFormat(rvAccnt)) || (!isStatus) || (isReference6))
                            {

                                arrID.Add(grvListTrx.DataKeys[row.RowIndex]["ID"].ToString());
                                arrMAC.Add(grvListTrx.DataKeys[row.RowIndex]["MAC"].ToString());

                                // The signature is read from the row's hidden field
                                // hidESIGN_CONTENT, which subApproveListTrx then checks for length
                                // and reuse.
                                arrESIGN.Add(((HiddenField)row.FindControl("hidESIGN_CONTENT")).Value);
                                arrSERIAL_NO.Add(
                                    grvListTrx.DataKeys[row.RowIndex]["SERIAL_NO"].ToString());
                            }
                        }
                    }
                    //Approve list

                    if (arrID.Count > 0)
                    {
                        ArrayList listRelation_No = new ArrayList();
                        subApproveListTrx(arrID, arrMAC, arrESIGN, arrSERIAL_NO, out listRelation_No);

                        // Any per-transaction or gathered error is shown as a list. Only a batch
                        // with no errors at all shows the MORG41 message.
                        if (listRelation_No.Count > 0)
                        {
                            MessageBox1.Show(listRelation_No);
                        }
                        else
                        {
                            MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), CITAD.Common.MessageBoxType.Info);
                        }
                    }
                    else
                    {
                        // MORG114 is shown when no ticked row was kept, whether nothing was ticked
                        // or every ticked row was filtered out.
                        MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), CITAD.Common.MessageBoxType.Error);
                    }
                    // The list is reloaded from page 0 so that approved rows drop out of the
                    // status-"3" view.
                    subGetListTrx(0);
                }
                else if (e.Item.Value == "mnuDetail")
                {
                    /*chi tiet*/
                    objCITADSession.Clear();
                    foreach (GridViewRow row in grvListTrx.Rows)
                    {
                        if (((HtmlInputCheckBox)row.FindControl("chkOne")).Checked)
                        {
                            // The session list was cleared above, so only the IDs ticked in this
                            // click are passed to the detail form.
                            objCITADSession.Add(grvListTrx.DataKeys[row.RowIndex]["ID"].ToString());
                        }
                    }

                    if (objCITADSession.Count == 0) //chua chon phan tu nao nguoi dung an xem chi tiết
                    {
                        MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), CITAD.Common.MessageBoxType.Error);
                    }
                    else // chon 1 hoac nhiều dòng giao dịch nguoi dung an xem chi tiết
                    {
                        Response.Redirect(_strDetailForm, false);
                    }
                }
                else if (e.Item.Value == "mnuQuery")
                {
                    subGetListTrx(0);
                    // Run after the requery so that the format flag reflects the rows now bound.
                    fcnAllowTransNotValidFormat();
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("KiemSoatLenhChuyenTien.frmApprove.Menu1_MenuItemClick", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        protected void grvListTrx_PageIndexChanging(Object sender, GridViewPageEventArgs e)
        {
            try
            {
                subGetListTrx(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmApprove.grvListTrx_PageIndexChanging", ex.Message);
                throw ex;
            }
        }

        protected void grvListTrx_RowDataBound(Object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // Numbers rows across pages. For example, the first row on page index 1 with a
                    // page size of 10 is 1×10 + 1 = 11. The prefix ++ makes numbering start at 1.
                    e.Row.Cells[1].Text = (grvListTrx.PageIndex * grvListTrx.PageSize + ++m_intGridIndex).ToString();

                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");

                    // The first two characters of the message key choose the labels. The Contains
                    // calls test against the comma-joined string, so "LF" matches "PA,LF,LN". A
                    // key with another prefix keeps its bound text in column 4.
                    string strType = DataBinder.Eval(e.Row.DataItem, "ID").ToString().Substring(0, 2);
                    if ("PA,LF,LN".Contains(strType))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg47");
                    }
                    else if ("HF,HP,PN,HN".Contains(strType))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg48");
                    }

                    // Column 5 gets Trxmsg56 for the PA, HP and PN prefixes and Trxmsg57 for every
                    // other prefix.
                    if ("PA,HP,PN".Contains(strType))
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg56");
                    }
                    else
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg57");
                    }

                    string strAmount = DataBinder.Eval(e.Row.DataItem, "Amount").ToString();

                    e.Row.Cells[6].Text = clsCommon.fcnFomatAmount(strAmount);

                    // The status text comes from a lookup by message key against
                    // TBLTRANSACTIONMSG_ORG, not from the TRX_STATUS column of the bound row.
                    e.Row.Cells[7].Text = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLTRANSACTIONMSG_ORG");

                    // The row's HTML id is set to the message key so that client script can find
                    // rows by transaction.
                    e.Row.Attributes.Add("id", DataBinder.Eval(e.Row.DataItem, "ID").ToString());
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmApprove.grvListTrx_RowDataBound", ex.Message);
                throw ex;
            }
        }

        protected void grvListTrx_SelectedIndexChanged(Object sender, EventArgs e)
        {
            try
            {
                // Clearing the list first means the detail form receives only the one selected
                // transaction.
                objCITADSession.Clear();
                objCITADSession.Add(grvListTrx.SelectedDataKey["ID"].ToString());

                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmApprove.grvListTrx_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }


        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";
                USE_PALMVEIN = clsCommon.fcnGetENVControl("USE_PALMVEIN") == "1";

                // auto approval
                chkAutoApprove.Visible = false;
                string strCI_ID = Application["gstrCI_ID"].ToString();
                // The auto-approve checkbox is shown only when fcnDV_VerifyMACBankRight returns
                // true for this CI and APPR_AUTO, which defaults to "0", is "1". The same check
                // runs again in fcnDV_SetControl.
                bool bClear = clsCommon.fcnDV_VerifyMACBankRight(strCI_ID);
                if (bClear)
                {
                    chkAutoApprove.Visible = clsCommon.fcnGetENVControl("APPR_AUTO", "0") == "1";
                }


                // Asynchronous postbacks get up to 600 seconds, which leaves time for a bulk
                // approval or a requery.
                ScriptManager1.AsyncPostBackTimeout = 600;
                //Set grid size
                String strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                // A non-empty GRID_SIZE that is not a number makes int.Parse throw, and the catch
                // below logs and rethrows the error.
                grvListTrx.PageSize = strGridSize == "" ? COL_ESIGN_CONTENT : int.Parse(strGridSize); ;
                MessageBox1.ScriptManager1 = ScriptManager1;

                // Recreated on every request before any event handler runs. The menu and selection
                // handlers that use it run after Page_Load.
                objCITADSession = new CITADSession(C_arrID);

                if (!this.Page.IsPostBack)
                {
                    // On the first load the signing check and script registration must run before
                    // subGetListTrx, because fcnInitESIGN_MESSAGE reads the ESIGN_IS_APPROVE
                    // session value that fcnInitESIGN_FUNCTION stores.
                    if (USE_ESIGN)
                    {
                        fcnInitESIGN_FUNCTION();
                    }

                    subLoadCboTrx_Satus();
                    cboTrx_Status.SelectedValue = "3";

                    subGetListTrx(0);

                    // auto approval
                    if (chkAutoApprove.Visible)
                    {
                        fcnDV_SetControl(strCI_ID);
                    }

                    // Runs after the first query because it reads the rows just bound.
                    fcnAllowTransNotValidFormat();
                }

                txtRelation_No.Focus();

                fcnInitCONFIRM_FUNCTION();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmApprove.Page_Load", ex.Message);
                throw ex;
            }
        }

        //Kiem tra xem user co quyen truy cap menu hay ko?
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intMenuID = (int)CitadMenuID.KiemSoatLenhChuyenTien;
                // Wrapping the access list in commas makes the Contains test match whole entries
                // only. With ",3,12," a menu ID of 1 does not match, because ",1," is not in the
                // string.
                String strUserMenuAccess = "," + clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";
                // Any user without this menu's ID, or any failure during the lookup, is sent to
                // the default page.
                if (!(strUserMenuAccess.Contains("," + intMenuID + ",")))
                    Response.Redirect("~/Default.aspx");
            }
            catch (Exception)
            {

                Response.Redirect("~/Default.aspx");
            }
        }
        #endregion
        // New locale for Multi-language - Ngon ngu cho Da ngon ngu.
        protected override void InitializeCulture()
        {
            try
            {

                // The culture is set from the session language before the base call, so that
                // culture-sensitive formatting and resource lookups use the user's language.
                if (Session["gstrLanguage"] != null)
                {
                    String culture = (String)Session["gstrLanguage"];
                    System.Globalization.CultureInfo newCulture = new System.Globalization.CultureInfo(culture);
                    System.Threading.Thread.CurrentThread.CurrentCulture = newCulture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = newCulture;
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
            // Until signing approval for this user is "1", bulk approval and auto approval are
            // switched off. The session value is set by fcnInitESIGN_FUNCTION, and this method
            // needs it to be present.
            if (Session["ESIGN_IS_APPROVE"].ToString() != "1")
            {
                Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                chkAutoApprove.Visible = false;
                return;
            }

            foreach (GridViewRow row in grvListTrx.Rows)
            {
                if (row.RowType == DataControlRowType.DataRow)
                {
                    // Each data row gets the content to be signed for its message key, built by
                    // clsCommon.fcnMakeESIGN_CONTENT, in its hidden field hidESIGN_MESSAGE.
                    string esignMessage = clsCommon.fcnMakeESIGN_CONTENT(grvListTrx.DataKeys[row.RowIndex]["ID"].ToString());
                    ((HiddenField)row.FindControl("hidESIGN_MESSAGE")).Value = esignMessage;
                }
            }
        }

        private void fcnInitESIGN_FUNCTION()
        {
            string strUserID = (string)Session["gstrLoginID"];
            string strCI_ID = (string)Application["gstrCI_ID"];
            string strCI_Date = (string)Application["gstrCI_Date"];

            // The approval status is computed once per session and then reused, so a change to the
            // user's certificate shows only in a new session.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int isApprove = clsCommon.fcnIsApprove_ESIGN(strUserID, strCI_ID);
                Session["ESIGN_IS_APPROVE"] = isApprove;
            }

            // The codes -1 to -5 each show their own error message. Any other value shows nothing,
            // and the registration below still needs exactly 1.
            switch ((int)(Session["ESIGN_IS_APPROVE"]))
            {
                case -1:
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), CITAD.Common.MessageBoxType.Error); break;
                case -2:
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), CITAD.Common.MessageBoxType.Error); break;
                case -3:
                    MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), CITAD.Common.MessageBoxType.Error); break;
                case -4:
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), CITAD.Common.MessageBoxType.Error); break;
                case -5:
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), CITAD.Common.MessageBoxType.Error); break;
            }

            if (Session["ESIGN_IS_APPROVE"].ToString() != "1")
            {
                return;
            }

            // REGISTER SCRIPT
            ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
            // The approve menu item's client URL is replaced so that it runs the client-side
            // confirm and signing functions.
            Menu1.Items[1].NavigateUrl = "javascript:fcnConfirm('" + hidValue.ClientID + "'); fcnSign();";
            bool isPV = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 28, "PV");

            // The client signing script is built for this user, CI and date, with the two column
            // constants and the PV service right (service 28) for this login.
            string jsFunction = clsCommon.fcnRegisterFunctionSIGN_LIST(strUserID, strCI_ID, strCI_Date, COL_ESIGN_MESSAGE, COL_ESIGN_CONTENT, isPV);

            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", jsFunction);
        }

        protected void grvListTrx_Sorting(object sender, GridViewSortEventArgs e)
        {
            // Clicking the same column again after an ascending sort switches to descending.
            // Otherwise the direction supplied by the grid is kept.
            if ((e.SortExpression == (string)ViewState["_SortExpression"])
                && ((System.Web.UI.WebControls.SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending))
                e.SortDirection = SortDirection.Descending;

            // Amount sorting is flagged separately in ViewState, next to the sort keys that
            // subGetListTrx passes to CitadSortGrid.OrderString.
            ViewState["_ConvertToNumber"] = false;
            if (e.SortExpression == "AMOUNT")
                ViewState["_ConvertToNumber"] = true;

            ViewState["_SortDirection"] = e.SortDirection;
            ViewState["_SortExpression"] = e.SortExpression;


            // The query runs again on the current page with the new order.
            subGetListTrx(grvListTrx.PageIndex);
        }

        protected void chkAutoApprove_CheckedChanged(object sender, EventArgs e)
        {
            // The timer runs only while the box is ticked and multi-approve is enabled.
            Timer1.Enabled = chkAutoApprove.Checked && fcnIsMultiApprove();
        }

        protected void Timer1_Tick(object sender, EventArgs e)
        {
            // Index 2 is status "3", the only filter under which bulk approval is enabled, so
            // every tick reloads page 0 of that view.
            cboTrx_Status.SelectedIndex = 2;
            subGetListTrx(0);
        }

        private void fcnDV_SetControl(string strCI_ID)
        {
            // Ticking the box in the browser calls fcnChkAutoApproveChange. That function is
            // registered below only when the bank-right check passes.
            chkAutoApprove.Attributes.Add("onclick", "fcnChkAutoApproveChange(this);");

            bool bClear = clsCommon.fcnDV_VerifyMACBankRight(strCI_ID);
            if (bClear)
            {
                string script = clsCommon.fcnDV_CreatAutoApp();
                ClientScript.RegisterStartupScript(typeof(Page), "JS_AutoApp", script);
                // The setting is in seconds and defaults to "60", giving a 60000 ms interval. A
                // value that is not a number leaves the timer's interval unchanged.
                string timeout1 = clsCommon.fcnGetENVControl("AUTO_APP_TIMEOUT", "60");
                int timeout2;
                if (int.TryParse(timeout1, out timeout2))
                {
                    Timer1.Interval = timeout2 * 1000;
                }
            }
            else
            {
                chkAutoApprove.Visible = false;

            }
        }

        private void subQuery2AutoAppr()
        {
            try
            {
                // The automatic query runs only when the grid has no rows on its current page.
                if (grvListTrx.Rows.Count <= 0)
                {
                    string strAPPNUM = clsCommon.fcnGetENVControl("APPR_NUM", "100");

                    CITAD.Data.clsDAL delc = new CITAD.Data.clsDAL();
                    String strFuncSubstring = (delc.DataBaseType == CITAD.Data.eDataBaseType.ORACLE ? "SUBSTR" : "SUBSTRING");
                    string strOrderString = CitadSortGrid.OrderString(delc.DataBaseType, ViewState);

                    // Access here is read for the KiemSoatLenhChuyenDen menu, and the allowed
                    // types go into the join condition on TBLSERVICE_LIST.
                    string strTrxTypeAccess = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemSoatLenhChuyenDen);
                    string strTrxTypePriLV = " AND tbl.TRX_TYPE IN ('" + strTrxTypeAccess.Replace(",", "','") + "') ";

                    string strCol = "";
                    string strFrom = "";
                    string strLeftJoin = "";
                    string strJoin = "";
                    string strSQL = "";
                    DataSet dt;

                    strLeftJoin = "";
                    // Matches rows whose receiving CI is this institution and joins the
                    // originating CI, the reverse of the join used in subGetListTrx.
                    strLeftJoin += " INNER JOIN TBLCI_LIST tblci ON tbl.O_CI_ID = tblci.CI_ID AND tbl.R_CI_ID = " + (string)Application["gstrCI_ID"];
                    strLeftJoin += " INNER JOIN TBLSERVICE_LIST tblserv ON tbl.TRX_TYPE = tblserv.TRX_TYPE " + strTrxTypePriLV;

                    strJoin = " WHERE tbl.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                    // SUBSTR or SUBSTRING is chosen to suit the database. It keeps rows whose
                    // TRX_STATUS has '0' as its sixth character, counting from 1.
                    strJoin += " AND " + strFuncSubstring + "(tbl.TRX_STATUS, 6, 1)='0'";

                    // The row cap comes from APPR_NUM, default "100". Oracle gets a ROWNUM
                    // condition here, and MSSQL gets TOP in the SELECT below.
                    if (delc.DataBaseType == CITAD.Data.eDataBaseType.ORACLE)
                    {
                        strJoin += " AND ROWNUM <= '" + strAPPNUM + "'";
                    }

                    // The session value defaults to 1, and both branches leave it at 1. The table
                    // name and the extra columns are set only when the value is 1.
                    Session["TypeQueryApprInc"] = (Session["TypeQueryApprInc"] != null) ? Session["TypeQueryApprInc"] : 1;
                    int iTypeQuery = (int)Session["TypeQueryApprInc"];

                    if (iTypeQuery == 1)
                    {
                        strFrom = "TBLTRANSACTIONMSG_ORG";
                        strCol = " tbl.RELATION_NO, tbl.AMOUNT, tbl.SD_NAME, tbl.RV_NAME, tbl.SD_ACCNT, tbl.RV_ACCNT, tbl.R_INDIRECT_ID, tbl.REFERENCE ,";
                        Session["TypeQueryApprInc"] = 1;
                    }
                    else
                    {
                        Session["TypeQueryApprInc"] = 1;
                    }

                    if (delc.DataBaseType == CITAD.Data.eDataBaseType.MSSQL)
                    {
                        strSQL += "SELECT TOP " + strAPPNUM + " ";
                    }
                    else
                    {
                        strSQL += "SELECT ";
                    }

                    // The selected columns include MSG_KEY, MAC, SERIAL_NO and E_SIGN, which
                    // subAutoAppr reads by name.
                    strSQL += " 0 AS STT, " + strCol + " tbl.SD_TIME, tbl.E_SIGN, tbl.TRX_FILE_NAME, tbl.MSG_KEY, tbl.TRX_DATE, tbl.MAC, tbl.SERIAL_NO, tbl.TRX_STATUS, tblserv.CAT_ID, tblci.CI_CODE FROM " + strFrom + " tbl ";
                    strSQL = strSQL + strLeftJoin + strJoin;


                    if (strOrderString != "")
                    {
                        strSQL = strSQL + " ORDER BY " + strOrderString;

                    }
                    dt = delc.fcnExecQuery(strSQL);
                    // subAutoAppr is called only when at least one row came back.
                    if (dt.Tables[0].Rows.Count > 0)
                    {
                        subAutoAppr(dt.Tables[0]);
                    }
                }
            }
            catch (Exception e)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmApprove.subQuery2AutoAppr", e.Message);
                throw e;
            }
        }

        private void subAutoAppr(DataTable tblAppr)
        {
            try
            {
                int i = 0;
                ArrayList arrMsgError = new ArrayList();
                clsApproveTransaction objApproveBankTransaction = new clsApproveTransaction();
                string strErr = "";
                string strMSG = "";
                string strSerNo = "";
                string strMAC = "";
                string strESIGN = "";
                string strSIGNING_TIME = "";
                string strContent = "";
                // -1: no user cert, -2: cert info modified
                string strCER_STATUS = "1";

                foreach (DataRow row in tblAppr.Rows)
                {
                    // Every per-row value is reset so that an error text or certificate status
                    // from one row cannot carry over to the next.
                    strErr = "";
                    strMSG = "";
                    strSerNo = "";
                    strMAC = "";
                    strESIGN = "";
                    strSIGNING_TIME = "";
                    strContent = "";
                    strCER_STATUS = "1";

                    // i counts every row, approved or not, so MORG114 appears only for an empty
                    // table.
                    i++;
                    strMSG = row["MSG_KEY"].ToString();
                    strESIGN = row["E_SIGN"].ToString();

                    strSerNo = row["SERIAL_NO"].ToString();
                    strMAC = row["MAC"].ToString();

                    // Rows are approved only when USE_ESIGN is on. Otherwise the loop only counts
                    // them, and the MORG41 message is still shown.
                    if (USE_ESIGN)
                    {
                        // The stored signature is cut by position: characters 0–171 are the
                        // signature, 172–185 a 14-character block, 186–193 the signer ID and, when
                        // present, 194–199 the signing time. A value shorter than 194 characters
                        // makes Substring throw.
                        string strCONTENT = strESIGN.Substring(172, 14); // Bo ESIGN_DATE
                        string USER_ID = strESIGN.Substring(186, 8);
                        string ESIGN = strESIGN.Substring(0, 172);
                        strContent = clsCommon.fcnMakeESIGN_CONTENT(strMSG);

                        TBLCERT_INFOModule certModule = new TBLCERT_INFOModule();
                        TBLCERT_INFO objCert = new TBLCERT_INFO();
                        objCert = certModule.GetById(USER_ID);
                        // Later checks overwrite earlier status codes: -1 when no certificate is
                        // found, -2 when its MAC check fails, -3 when a certificate with a status
                        // other than "00" has no signing time, and -4 when it is revoked before
                        // the signing moment.
                        if (objCert == null)
                        {
                            strCER_STATUS = "-1";
                            clsCommon.fcnWriteLogFile("subAutoAppr", "-1: Không tồn tại thông tin người ký");
                        }
                        if (objCert != null && !clsCommon.fcnCheck_CERT_MAC(objCert.ID))
                        {
                            strCER_STATUS = "-2";
                            clsCommon.fcnWriteLogFile("subAutoAppr", "-2: Thông tin người ký đã bị sửa đổi");
                        }

                        if (objCert != null && objCert.CERT_STATUS != "00")
                        {
                            if (strESIGN.Length < 200)
                            {
                                strCER_STATUS = "-3";
                                clsCommon.fcnWriteLogFile("subAutoAppr", "-3 Không có server time");
                            }
                            else
                            {
                                strSIGNING_TIME = strESIGN.Substring(194, 6);

                                // The CI date followed by the six-digit signing time forms one
                                // number, which is compared with TIME_REVOKED. If the revocation
                                // value is smaller, the certificate counts as revoked before
                                // signing.
                                if (Decimal.Parse(objCert.TIME_REVOKED) < Decimal.Parse(Application["gstrCI_Date"].ToString() + strSIGNING_TIME))
                                {
                                    strCER_STATUS = "-4";
                                    clsCommon.fcnWriteLogFile("subAutoAppr", "-4 Chứng thư số hết hạn");
                                }
                            }
                        }

                        // The certificate status is passed on with the approval. An error is
                        // recorded when the call returns false or fills strErr, even if it
                        // returned true.
                        if (!objApproveBankTransaction.fcnApproveINCOME(strMSG, strMAC, strSerNo, Session["gstrLoginID"].ToString(), strCER_STATUS, out strErr, strContent)
                            || strErr != "")
                        {
                            arrMsgError.Add(strErr);
                            clsCommon.fcnWriteLogFile("fcnApproveINCOME error", strErr);
                        }
                    }
                }

                if (i == 0)
                {
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), CITAD.Common.MessageBoxType.Error);
                }
                else
                {
                    if (arrMsgError.Count > 0)
                    {
                        // Errors gathered from every row are shown together as one warning list.
                        MessageBox1.Show(arrMsgError, CITAD.Common.MessageBoxType.Warning);
                    }
                    else
                    {
                        MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), CITAD.Common.MessageBoxType.Info);
                    }
                }
            }
            catch (Exception e)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmApprove.subAutoAppr", e.Message);
                throw e;
            }
        }
        #endregion


        #endregion
    }
}
