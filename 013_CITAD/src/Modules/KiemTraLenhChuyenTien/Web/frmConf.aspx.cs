/*
 * Lists the outgoing transfer orders in TBLTRANSACTIONMSG_ORG for the business date and CI id held
 * in Application state, and lets the user confirm several orders at once or open their details.
 * Page_PreLoad sends users without menu access 27 back to the default page. On the first request
 * Page_Load fills the status list, binds page 0 and runs fcnAllowTransNotValidFormat, which sets
 * hidValue from the receiving-account format checks. Menu clicks then either rebuild the list,
 * confirm the checked rows through clsApproveTransaction and show any returned messages, or put
 * the checked message keys into CITADSession and redirect to the detail page. Sort column and
 * direction are kept in ViewState and turned into the ORDER BY clause each time the query is
 * rebuilt.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Common;
using CITAD.Data;
using CITAD.Web;
using NHibernate;
using CITAD.Core.Domain;
using System.Threading;
using System.Globalization;
using System.Text.RegularExpressions;

namespace CITAD.Modules.KiemTraLenhChuyenTien.Web
{
    public partial class frmConf : System.Web.UI.Page
    {
        /// <summary>
        /// Target of both detail paths, the mnuDetail menu item and grid row selection; each fills
        /// objCITADSession with message keys before redirecting here.
        /// </summary>
        private string _strDetailForm = "frmDetailConf.aspx";
        /// <summary>
        /// Key given to the CITADSession wrapper; the selected message keys are stored under it.
        /// </summary>
        private const string C_arrID = "arrID_KIEMTRALENHCHUYENTIEN";
        /// <summary>
        /// Re-created on every Page_Load, so the menu and grid handlers that run after Page_Load
        /// can use it.
        /// </summary>
        CITADSession objCITADSession;
        /// <summary>
        /// Running row counter used by grvListTrx_RowDataBound for sequence numbers; subGetListTrx
        /// does not reset it, so each new page instance starts counting at zero.
        /// </summary>
        private int m_intGridIndex;

        #region NhibernateSession
        /// <summary>
        /// Each read returns whatever session the NHibernateSessionManager singleton currently
        /// hands out.
        /// </summary>
        private static ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }
        #endregion
        #region Procedures and Functions
        /// <summary>
        /// Item values are the filter codes that subGetListTrx switches on: "1" to "6" filter on
        /// PROCESS directly, "9" means PROCESS 9 or 14, "8" filters on RESPONSE_CODE, and "15" adds
        /// no status filter.
        /// </summary>
        private void subLoadCboTrx_Satus()
        {
            try
            {
                cboTrx_Status.Items.Clear();
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("bMsg07"), "1"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG1"), "2"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "3"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG3"), "4"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "5"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "6"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG7"), "9"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG8"), "8"));

                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));

                // Index 1 is the item with value "2". Because "2,6" contains "2", this default
                // lets the Confirm menu be enabled when multi-confirm is on and rows exist.
                cboTrx_Status.SelectedIndex = 1;//mac pelroro = 'Da chuyen tiep'
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.subLoadCboTrx_Satus", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Multi-confirm is on only when CONFIRM_MULTI_TRX is "1" and the first five characters of
        /// REINPUTITEMS are "00000". For example, "0000011" is cut to "00000" and passes, while
        /// "0000" stays four characters long and fails.
        /// </summary>
        public static bool fcnIsMultiConfirm()
        {
            try
            {
                string strENV_REINPUTITEMS = clsCommon.fcnGetENVControl("REINPUTITEMS");
                if (strENV_REINPUTITEMS.Length > 5)
                {
                    strENV_REINPUTITEMS = strENV_REINPUTITEMS.Substring(0, 5);
                }
                return ((clsCommon.fcnGetENVControl("CONFIRM_MULTI_TRX") == "1") && (strENV_REINPUTITEMS == "00000"));
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.fcnIsMultiConfirm", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// lay trang thai xu ly cua lenh goc chuyen tien
        /// </summary>
        private string fcnGetStatus_S_Trx(string i_strMsgKey, string i_strStatus)
        {
            try
            {
                string strResult = "";

                // The tenth character (index 9) of the status string chooses the path. A "0" goes
                // straight to the original order's status. A status shorter than ten characters
                // throws, and the exception is logged and rethrown.
                if (i_strStatus.Substring(9, 1) == "0")
                {
                    //ngan hang nhan don trinh lenh goc chuyen tien
                    //lay trang thai xu ly cua lenh goc chuyen tien
                    strResult = clsCommon.fcnGetStatus_S_Trx(i_strMsgKey, "TBLTRANSACTIONMSG_ORG");
                }
                else
                {
                    // The original order is loaded only to get TRX_DATE and SERIAL_NO, which
                    // identify its cancel requests in TBLCANCEL_TRX.
                    TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
                    TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG = objTBLTRANSACTIONMSG_ORG.GetById(i_strMsgKey);

                    string strSQL = "";
                    // The fragment starts at FROM because GetByQueryString is given only the FROM
                    // and WHERE part of the query.
                    strSQL += " FROM TBLCANCEL_TRX ";
                    strSQL += " WHERE TRX_DATE = '" + objTBLTRANSACTIONMSG.TRX_DATE + "' ";
                    strSQL += "   AND SERIAL_NO_ORG = '" + objTBLTRANSACTIONMSG.SERIAL_NO + "' ";

                    TBLCANCEL_TRXModule objTBLCANCEL_TRXModule = new TBLCANCEL_TRXModule();
                    List<TBLCANCEL_TRX> lstTBLCANCEL_TRX = objTBLCANCEL_TRXModule.GetByQueryString(strSQL);

                    if (lstTBLCANCEL_TRX.Count == 0)
                    {
                        //chua co lenh huy - hien thi trang thai tra loi cua lenh goc
                        strResult = clsCommon.fcnGetStatus_S_Trx(i_strMsgKey, "TBLTRANSACTIONMSG_ORG");
                    }
                    else
                    {
                        // When several cancel rows match, only the first one returned decides the
                        // status.
                        TBLCANCEL_TRX objTBLCANCEL_TRX = lstTBLCANCEL_TRX[0];
                        // Appending "" turns a null RESPONSE_CODE into "", so a null code and
                        // "????" are both treated as an unprocessed cancel request.
                        if (objTBLCANCEL_TRX.RESPONSE_CODE + "" == "" || objTBLCANCEL_TRX.RESPONSE_CODE == "????")
                        {
                            //chua xu ly lenh huy - hien thi trang thai tra loi cua lenh goc
                            strResult = clsCommon.fcnGetStatus_S_Trx(i_strMsgKey, "TBLTRANSACTIONMSG_ORG");
                        }
                        else
                        {
                            //hien thi trang thai tra loi cua lenh huy
                            if (objTBLCANCEL_TRX.RESPONSE_CODE.Substring(1, 3) == "000")
                            {
                                // Characters 1 to 3 being "000" marks the cancel as accepted. For
                                // example, "A000" gives MORG30, and any other code is described by
                                // fcnGetReponseDescription. A code shorter than four characters
                                // throws here.
                                strResult = clsCommon.fcnGetMessage("MORG30");
                            }
                            else
                            {
                                strResult = clsCommon.fcnGetReponseDescription(objTBLCANCEL_TRX.RESPONSE_CODE);
                            }
                        }
                    }
                }
                return strResult;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.fcnGetStatus_S_Trx", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Doubles each single quote so typed text stays inside the quoted SQL literal; for
        /// example, O'Ha becomes O''Ha. A null input throws.
        /// </summary>
        private static string fcnEscapeSql(string i_strValue)
        {
            return i_strValue.Replace("'", "''");
        }

        /// <summary>
        /// Builds one SQL string from the filters, runs it through clsDAL, binds the whole result
        /// table to the grid at the requested page, then sets the Confirm and Detail menu states
        /// and the row count.
        /// </summary>
        private void subGetListTrx(int i_intPageIndex)
        {
            try
            {
                string strSQL = "";
                // MSG_KEY is aliased to ID. The handlers read ID, MAC, SERIAL_NO, RV_ACCNT,
                // R_INDIRECT_ID and REFERENCE from the grid's DataKeys, so these columns must stay
                // in the select list.
                strSQL += " SELECT tbltrx.MSG_KEY AS ID, tbltrx.MAC, tbltrx.RELATION_NO, tbltrx.SERIAL_NO, tbltrx.AMOUNT, tbltrx.PROCESS," +
                                 "tbltrx.TRX_STATUS, tblci.CI_CODE , tbltrx.RV_ACCNT , tbltrx.R_INDIRECT_ID , tbltrx.REFERENCE";
                strSQL += " FROM TBLTRANSACTIONMSG_ORG tbltrx INNER JOIN";
                strSQL += " TBLSERVICE_LIST tblserv ON tbltrx.TRX_TYPE = tblserv.TRX_TYPE INNER JOIN";
                strSQL += " TBLCI_LIST tblci ON tbltrx.R_CI_ID = tblci.CI_ID";
                strSQL += " WHERE ";
                // The date is quoted but the CI id is inserted unquoted, so it is compared as a
                // number.
                strSQL += " tbltrx.TRX_DATE = '" + Application["gstrCI_Date"] + "' ";
                strSQL += " AND tbltrx.O_CI_ID = " + Application["gstrCI_ID"] + " ";

                // Forces a selection so that SelectedValue below is never empty.
                if (cboTrx_Status.SelectedIndex < 0)
                    cboTrx_Status.SelectedIndex = 0;

                // A value with no case, such as "15", adds no status condition, so every process
                // state for the day is listed.
                switch (cboTrx_Status.SelectedValue)
                {
                    case "1":
                    case "2":
                    case "3":
                    case "4":
                    case "5":
                    case "6":
                    case "7":
                        //chuyen thang, tra loi PR1,hoac tu choi
                        strSQL += " AND tbltrx.PROCESS = " + cboTrx_Status.SelectedValue + " ";
                        break;
                    case "9":
                        //loi chuyen tiep
                        strSQL += " AND tbltrx.PROCESS IN (9,14) ";
                        break;
                    case "8":
                        //dang cho 999
                        strSQL += " AND tbltrx.RESPONSE_CODE LIKE '_000' ";
                        break;
                }

                if (txtRelation_No.Text.Trim().Length > 0)
                {
                    // The exact-search checkbox applies to all three text filters: when checked
                    // they use equality, otherwise a substring LIKE.
                    if (chkTimChinhXac.Checked)
                    {
                        strSQL += " AND tbltrx.RELATION_NO = '" + fcnEscapeSql(txtRelation_No.Text.Trim()) + "' ";
                    }
                    else
                    {
                        strSQL += " AND tbltrx.RELATION_NO LIKE '%" + fcnEscapeSql(txtRelation_No.Text.Trim()) + "%' ";
                    }
                }
                if (txtSerial_No.Text.Trim().Length > 0)
                {
                    if (chkTimChinhXac.Checked)
                    {
                        strSQL += " AND tbltrx.SERIAL_NO = '" + fcnEscapeSql(txtSerial_No.Text.Trim()) + "' ";
                    }
                    else
                    {
                        strSQL += " AND tbltrx.SERIAL_NO LIKE '%" + fcnEscapeSql(txtSerial_No.Text.Trim()) + "%' ";
                    }
                }
                if (txtRCICode.Text.Trim().Length > 0)
                {
                    if (chkTimChinhXac.Checked)
                    {
                        strSQL += " AND tblci.CI_CODE = '" + fcnEscapeSql(txtRCICode.Text.Trim()) + "' ";
                    }
                    else
                    {
                        strSQL += " AND tblci.CI_CODE LIKE '%" + fcnEscapeSql(txtRCICode.Text.Trim()) + "%' ";
                    }
                }

                // The permitted types come back comma separated. The Replace turns "A,B" into
                // "A','B", which becomes IN ('A','B') once wrapped below. An empty result adds no
                // type filter.
                string strTrxType = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemTraLenhChuyenTien).Replace(",", "','");
                if (strTrxType.Length > 0)
                {
                    strSQL += " and tblserv.TRX_TYPE IN ('" + strTrxType + "') ";
                }
                // The high-value radio button limits CAT_ID to 2 and the low-value one to 1; with
                // neither checked (rdbAll), both categories are listed.
                if (rdbHV.Checked)
                {
                    strSQL += " and tblserv.CAT_ID = '2' ";
                }
                else if (rdbLV.Checked)
                {
                    strSQL += " and tblserv.CAT_ID = '1' ";
                }

                clsDAL objDAL = new clsDAL();
                // The sort comes from the ViewState keys written by grvListTrx_Sorting. An empty
                // string means no sort has been chosen yet, so no ORDER BY is added.
                string strSQLOldSortOrder = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                if (strSQLOldSortOrder != "")
                {
                    strSQL += " ORDER BY " + strSQLOldSortOrder;
                }

                DataSet objDS = objDAL.fcnExecQuery(strSQL);

                // An empty GRID_SIZE gives 10 rows per page; a non-numeric value makes int.Parse
                // throw.
                string strENV_GRID_SIZE = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (strENV_GRID_SIZE == "")
                {
                    grvListTrx.PageSize = 10;
                }
                else
                {
                    grvListTrx.PageSize = int.Parse(strENV_GRID_SIZE);
                }

                // The full table is bound and the GridView pages it in memory, so PageIndex must
                // be set before DataBind to show the requested page.
                grvListTrx.DataSource = objDS.Tables[0];
                grvListTrx.PageIndex = i_intPageIndex;
                grvListTrx.DataBind();

                //menu 'Confirm' - chi duoc xac nhan khi o trang thai da nhan don hoac tu choi
                Menu1.Items[1].Enabled = ((grvListTrx.Rows.Count > 0) && (fcnIsMultiConfirm())) && ("2,6".Contains(cboTrx_Status.SelectedValue));
                //menu 'Detail'
                Menu1.Items[2].Enabled = (grvListTrx.Rows.Count > 0);

                // lblCount shows the total number of matching rows across all pages, not the rows
                // on the visible page.
                ScriptManager1.SetFocus(txtRelation_No);
                lblCount.Text = objDS.Tables[0].Rows.Count.ToString();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.subGetListTrx", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// The three input lists are read in parallel by index n, so the old-MAC and serial lists
        /// must be at least as long as the key list. Each failure with a code adds that code to the
        /// output. The four ref strings are shared across all calls, so they accumulate whatever
        /// fcnConfirmTRANSACTIONMSG_ORG writes into them, and each gets its explanation text once
        /// after the loop.
        /// </summary>
        private void subConfirmListTrx(ArrayList arrMSG_KEY, ArrayList arrOldMAC, ArrayList arrSERIAL_NO, out ArrayList listRelation_No)
        {
            try
            {
                clsApproveTransaction objTransactionIBPS = new clsApproveTransaction();
                listRelation_No = new ArrayList();

                string strErrCode = "";
                string resultError = "";
                string strErrFormat = "";
                string strErrFormat_1 = "";
                string strErrFormat_3 = "";

                for (int n = 0; n < arrMSG_KEY.Count; n++)
                {
                    // A false return with an empty strErrCode adds nothing to the output, so that
                    // order is not reported.
                    if (!objTransactionIBPS.fcnConfirmTRANSACTIONMSG_ORG(arrMSG_KEY[n].ToString(), arrOldMAC[n].ToString(),
                        arrSERIAL_NO[n].ToString(), (string)Session["gstrLoginID"],
                        out strErrCode, ref resultError, ref strErrFormat, ref strErrFormat_1, ref strErrFormat_3))
                    {
                        if (!string.IsNullOrEmpty(strErrCode))
                        {
                            // add list relation no
                            listRelation_No.Add(strErrCode);
                        }
                    }
                }
                // Messages are appended in a fixed order: account format, then the 7111 rule, then
                // strErrFormat_3, then strErrFormat_1. An empty output list means nothing is
                // reported.
                if (!string.IsNullOrEmpty(resultError))
                {
                    resultError = resultError + ": Tài khoản NH phục vụ người nhận thuộc hệ thống KBNN không đúng định dạng: \n      Định dạng (1): “xxxx.x.xxxxxxx” \n      Định dạng (2): “xxxx.x.xxxxxxx.xxxxx”.";
                    listRelation_No.Add(resultError);
                }
                if (!string.IsNullOrEmpty(strErrFormat))
                {
                    strErrFormat = strErrFormat + ": Ngân hàng phục vụ người nhận thuộc KBNN, số tài khoản có 4 ký tự đầu là 7111 : bắt buộc phải nhập thông tin thu NSNN!";
                    listRelation_No.Add(strErrFormat);
                }
                if (!string.IsNullOrEmpty(strErrFormat_3))
                {
                    strErrFormat_3 = strErrFormat_3 + " : GD có thông tin thu NSNN và NH phục vụ người nhận phải thuộc hệ thống KBNN!";
                    listRelation_No.Add(strErrFormat_3);
                }
                if (!string.IsNullOrEmpty(strErrFormat_1))
                {
                    strErrFormat_1 = strErrFormat_1 + " : GD có thông tin thu NSNN và NH phục vụ người nhận phải thuộc hệ thống KBNN : Số tài khoản phải = 7111";
                    listRelation_No.Add(strErrFormat_1);
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.subConfirmListTrx", ex.Message);
                throw ex;
            }
        }
        #endregion

        #region Events
        /// <summary>
        /// Runs on every request. It raises the async postback timeout to 600 seconds, links the
        /// message box to the script manager and creates the session wrapper. Only the first
        /// request loads the lists.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                ScriptManager1.AsyncPostBackTimeout = 600;

                objCITADSession = new CITADSession(C_arrID);

                if (!this.Page.IsPostBack)
                {
                    // These two hidden fields supply the dates that the client fcnConfirm script
                    // compares.
                    hidCIDate.Value = Application["gstrCI_Date"].ToString();
                    hidVersionDate.Value = clsCommon.fcnGetVER_DATE();

                    subLoadCboTrx_Satus();
                    subGetListTrx(0);

                    // Must run after subGetListTrx because it reads the rows just bound; it checks
                    // only the rows on the current page.
                    fcnAllowTransNotValidFormat();
                }
                txtRelation_No.Focus();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.Page_Load", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// The menu list is wrapped in commas so that only the whole id matches; for example,
        /// ",5,127," does not contain ",27,". Any exception during the check also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intTRX_CLASS_ID = 27;//Quen ma truy van: 27 
                string arrMenu = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!arrMenu.Contains("," + intTRX_CLASS_ID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }
        }

        /// <summary>
        /// Menu item values select the action: close, confirm, detail or query.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            try
            {
                switch (e.Item.Value)
                {
                    case "mnuClose":
                        // Redirect with false lets the request finish instead of ending the
                        // response at this point.
                        objCITADSession.Dispose();
                        Response.Redirect("../../", false);
                        break;

                    case "mnuConf":
                        // Multi-confirm is checked again on the server, even though it already
                        // decided whether the Confirm menu was enabled.
                        if (!fcnIsMultiConfirm())
                        {
                            MessageBox1.Show("MSG511: " + clsCommon.fcnGetMessage("MSG511"), MessageBoxType.Error);

                            subGetListTrx(0);
                        }
                        else
                        {
                            ArrayList arrMSG_KEY = new ArrayList();
                            ArrayList arrOldMAC = new ArrayList();
                            ArrayList arrSERIAL_NO = new ArrayList();
                            // hidValue is read once for all rows. The skip rule below can only
                            // apply when it holds exactly "No".
                            string strVALUE = hidValue.Value;

                            foreach (GridViewRow one in grvListTrx.Rows)
                            {
                                if (((HtmlInputCheckBox)one.FindControl("chkOne")).Checked)
                                {
                                    string strRV_ACCNT = grvListTrx.DataKeys[one.RowIndex]["RV_ACCNT"].ToString();
                                    string strR_INDIRECT_ID = grvListTrx.DataKeys[one.RowIndex]["R_INDIRECT_ID"].ToString();
                                    string strREFERENCE = grvListTrx.DataKeys[one.RowIndex]["REFERENCE"].ToString();
                                   
                                    // Characters 2 to 4 of R_INDIRECT_ID are compared with "701";
                                    // for example, "01701xx" gives "701". An id shorter than five
                                    // characters throws, and the outer handler shows MSG001.
                                    bool bStrR_INDIRECT_ID = string.Compare(strR_INDIRECT_ID.Substring(2, 3), "701") == 0;
                                    bool bStrVALUE = string.Compare(strVALUE, "No") == 0;
                                    bool bStrRV_ACCNT = !fcnCheckFormat(strRV_ACCNT);
                                    bool bStrREFERENCE = string.Compare(strREFERENCE, "IBPSVST000") == 0;

                                    // A checked row is left out only when all four tests hold: 701
                                    // at positions 2 to 4, an account that fails fcnCheckFormat,
                                    // hidValue set to "No", and a reference other than IBPSVST000.
                                    // Every other checked row is queued with its key, MAC and
                                    // serial.
                                    if (bStrR_INDIRECT_ID && bStrRV_ACCNT && bStrVALUE && !bStrREFERENCE)
                                    {
                                        //khong co thong tin thu NSNN:Phai kiem tra pelroro dang so tai khoan NH phuc vu nguoi nhan
                                    }
                                    else
                                    {
                                        arrMSG_KEY.Add(grvListTrx.DataKeys[one.RowIndex]["ID"].ToString());
                                        arrOldMAC.Add(grvListTrx.DataKeys[one.RowIndex]["MAC"].ToString());
                                        arrSERIAL_NO.Add(grvListTrx.DataKeys[one.RowIndex]["SERIAL_NO"].ToString());
                                    }
                                }
                            }

                            // Nothing queued, because no row was checked or every checked row was
                            // skipped, gives MORG113 instead of a call to the confirmation
                            // routine.
                            if (arrMSG_KEY.Count > 0)
                            {
                                ArrayList listRelation_No = new ArrayList();
                                subConfirmListTrx(arrMSG_KEY, arrOldMAC, arrSERIAL_NO, out listRelation_No);
                                if (listRelation_No.Count > 0)
                                {
                                    // Shows each returned code or message; an empty list gives the
                                    // MORG41 success message instead.
                                    MessageBox1.Show(listRelation_No);
                                }
                                else
                                {
                                    MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), MessageBoxType.Info);
                                }
                            }
                            else
                            {
                                MessageBox1.Show("MORG113: " + clsCommon.fcnGetMessage("MORG113"), MessageBoxType.Error);
                            }

                            // Rebinds at page 0 in every case, so confirmed orders show their new
                            // status and the grid goes back to the first page.
                            subGetListTrx(0);
                        }
                        break;

                    case "mnuDetail":
                        // Clears the previous selection first. Only checked rows on the current
                        // page are added.
                        objCITADSession.Clear();
                        foreach (GridViewRow one in grvListTrx.Rows)
                        {
                            if (((HtmlInputCheckBox)one.FindControl("chkOne")).Checked)
                            {
                                objCITADSession.Add(grvListTrx.DataKeys[one.RowIndex]["ID"].ToString());
                            }

                        }
                        if (objCITADSession.Count == 0)
                        {
                            MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Error);
                            // Leaves the switch without redirecting, so the user stays on the
                            // list.
                            break;
                        }
                        // The session now holds the checked keys for the detail page, and false
                        // keeps the response from ending here.
                        Response.Redirect(_strDetailForm, false);
                        break;

                    case "mnuQuery":
                        // Rebinds at page 0 and then recomputes hidValue for the newly bound rows.
                        subGetListTrx(0);

                        fcnAllowTransNotValidFormat();
                        break;
                }
            }
            catch (Exception ex)
            {
                // Menu errors are logged and shown as MSG001 rather than rethrown, so the page
                // stays usable.
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.Menu1_MenuItemClick", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        protected void grvListTrx_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                subGetListTrx(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.grvListTrx_PageIndexChanging", ex.Message);
                throw ex;
            }
        }

        protected void grvListTrx_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // The sequence number continues across pages: page index times page size plus
                    // the row counter. For example, the third row on page index 2 with size 10
                    // shows 23.
                    e.Row.Cells[1].Text = Convert.ToString(grvListTrx.PageIndex * grvListTrx.PageSize + (++m_intGridIndex));

                    // The first two characters of the message key pick the captions. A prefix in
                    // neither list leaves cell 4 as it was bound.
                    string strID = DataBinder.Eval(e.Row.DataItem, "ID").ToString().Substring(0, 2);
                    if ("PA,LF,LN".Contains(strID))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg47");
                    }
                    else if ("HF,HP,PN,HN".Contains(strID))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg48");
                    }

                    // Cell 5 gets Trxmsg56 only for PA, HP and PN; every other prefix gets
                    // Trxmsg57.
                    if ("PA,HP,PN".Contains(strID))
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg56");
                    }
                    else
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg57");
                    }

                    string strAmount = DataBinder.Eval(e.Row.DataItem, "Amount").ToString();
                    e.Row.Cells[6].Text = clsCommon.fcnFomatAmount(strAmount);

                    // Status text is looked up once per bound row, through clsCommon against
                    // TBLTRANSACTIONMSG_ORG.
                    e.Row.Cells[7].Text = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLTRANSACTIONMSG_ORG");

                    // The row's client id is set to the message key, and the hover handlers call
                    // the page script function row_ChangeBackColor.
                    e.Row.Attributes.Add("id", DataBinder.Eval(e.Row.DataItem, "ID").ToString());
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.grvListTrx_RowDataBound", ex.Message);
                throw ex;
            }
        }

        protected void grvListTrx_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                objCITADSession.Clear();
                // Single-row selection replaces any earlier selection with just this key before
                // going to the detail page.
                objCITADSession.Add(grvListTrx.SelectedDataKey["ID"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.grvListTrx_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        #endregion

        #region InitializeCulture
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (String)Session["gstrLanguage"];
                    // Both culture and UI culture follow the session language, so number and date
                    // formatting and resource lookups match it. An unknown culture name throws,
                    // and it is rethrown as a new Exception that keeps only the message.
                    System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(selectedLanguage);
                    System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(selectedLanguage);
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region Sort Gird

        protected void grvListTrx_Sorting(object sender, GridViewSortEventArgs e)
        {
            // Clicking the column that is already sorted ascending switches it to descending;
            // otherwise the direction the event carries is kept.
            if (e.SortExpression == (string)this.ViewState["_SortExpression"] &&
                (SortDirection)this.ViewState["_SortDirection"] == SortDirection.Ascending)
            {

                e.SortDirection = SortDirection.Descending;

            }
            this.ViewState["_ConvertToNumber"] = false;
            if (e.SortExpression == "AMOUNT")
            {
                // Only the AMOUNT column sets the number-conversion flag; it is stored in
                // ViewState with the sort expression and direction.
                this.ViewState["_ConvertToNumber"] = true;
            }

            this.ViewState["_SortDirection"] = e.SortDirection;
            this.ViewState["_SortExpression"] = e.SortExpression;

            // Rebinds at the current page index so the new order shows without changing the page.
            subGetListTrx(grvListTrx.PageIndex);
        }
        #endregion

        #region Xac nhan giao dich lanh chuyen tien: thuoc he thong Kho Bac-phuc vu nguoi nhan
        /// <summary>
        /// Chap nhan cac giao dich khong dung pelroro dang (gia tri mac pelroro)
        /// </summary>
        private void fcnAllowTransNotValidFormat()
        {
            // Starts as "true" and becomes "false" at the first row on the current page that fails
            // the checks, after which the loop stops. A row is checked only when it has 701 at
            // positions 2 to 4, a reference other than IBPSVST000, and an account other than
            // exactly 7111.
            hidValue.Value = "true";
            foreach (GridViewRow one in grvListTrx.Rows)
            {
                string strRV_ACCNT = grvListTrx.DataKeys[one.RowIndex]["RV_ACCNT"].ToString();
                string strR_INDIRECT_ID = grvListTrx.DataKeys[one.RowIndex]["R_INDIRECT_ID"].ToString();
                string strREFERENCE = grvListTrx.DataKeys[one.RowIndex]["REFERENCE"].ToString();

                bool bStrR_INDIRECT_ID = string.Compare(strR_INDIRECT_ID.Substring(2, 3), "701") == 0;
                bool bStrREFERENCE = string.Compare(strREFERENCE, "IBPSVST000") == 0;
                bool bStrRV_ACCNT = strRV_ACCNT != "7111";

                if (bStrR_INDIRECT_ID && !bStrREFERENCE && bStrRV_ACCNT)
                {
                    // Accepted shapes are 4+1+7 or 4+1+7+5 alphanumeric groups, each joined by any
                    // single character, or plain runs of 12 or 17 alphanumerics. For example,
                    // "ABCD.1.1234567" matches the first shape.
                    Regex rgx0101 = new Regex(@"^[a-zA-Z0-9]{4}.[a-zA-Z0-9]{1}.[a-zA-Z0-9]{7}$");
                    Regex rgx0102 = new Regex(@"^[a-zA-Z0-9]{4}.[a-zA-Z0-9]{1}.[a-zA-Z0-9]{7}.[a-zA-Z0-9]{5}$");
                    Regex rgx02 = new Regex(@"^[a-zA-Z0-9]{12}$");
                    Regex rgx03 = new Regex(@"^[a-zA-Z0-9]{17}$");

                    //khong the xac nhan: hien thi sthn
                    if (!((rgx0101.IsMatch(strRV_ACCNT)) ||
                            (rgx0102.IsMatch(strRV_ACCNT)) ||
                            (rgx02.IsMatch(strRV_ACCNT)) ||
                            (rgx03.IsMatch(strRV_ACCNT))))
                    { hidValue.Value = "false"; break; }
                }
            }
        }

        /// <summary>
        /// Xay dung script Xac nhan giao dich
        /// </summary>
        private void fcnInitCONFIRM_FUNCTION()
        {
            // Client function: when the CI date string is greater than or equal to the version
            // date string and the hidden value is "false", it shows the format warning; in every
            // case it then posts back as mnuConf. Because the two dates are compared as strings,
            // the comparison is only meaningful when both use the same fixed-width format.
            string functionScript = "";

            string strCIDate = hidCIDate.ClientID;
            string strVersionDate = hidVersionDate.ClientID;
            functionScript +=
            @"
            <script type=""text/javascript"">
            function fcnConfirm(id)
            {
                    var result = document.getElementById(id).value;
                    var ciDate=document.getElementById('" + strCIDate + @"').value;
           var versionDate=document.getElementById('" + strVersionDate + @"').value;
                    if(ciDate>=versionDate)
                    {
                        if(result == ""false"")
                        {
                             alert(""Tài khoản NH phục vụ người nhận thuộc hệ thống KBNN không đúng định dạng: \n      Định dạng (1): “xxxx.x.xxxxxxx” \n      Định dạng (2): “xxxx.x.xxxxxxx.xxxxx”."");
                                        
                        }
                    }
                    __doPostBack('ctl00$ContentPlaceHolder1$Menu1','mnuConf');
                }
            </script>
            ";
            ClientScript.RegisterStartupScript(typeof(Page), "fcnConfirm", functionScript);
            // Makes Confirm menu item 1 run the client script instead of posting back directly,
            // passing the hidValue field's client id.
            Menu1.Items[1].NavigateUrl = "javascript:fcnConfirm('" + hidValue.ClientID + "')";
        }


        /// <summary>
        /// Returns true for exactly "7111" or for an account matching one of the same four shapes
        /// used in fcnAllowTransNotValidFormat; anything else returns false. The confirm handler
        /// skips a row only when this returns false.
        /// </summary>
        private bool fcnCheckFormat(string rv_Accnt)
        {
            if (string.Compare(rv_Accnt, "7111") == 0)
            {
                return true;
            }
            Regex rgx0101 = new Regex(@"^[a-zA-Z0-9]{4}.[a-zA-Z0-9]{1}.[a-zA-Z0-9]{7}$");
            Regex rgx0102 = new Regex(@"^[a-zA-Z0-9]{4}.[a-zA-Z0-9]{1}.[a-zA-Z0-9]{7}.[a-zA-Z0-9]{5}$");
            Regex rgx02 = new Regex(@"^[a-zA-Z0-9]{12}$");
            Regex rgx03 = new Regex(@"^[a-zA-Z0-9]{17}$");
            if (!((rgx0101.IsMatch(rv_Accnt)) ||
                           (rgx0102.IsMatch(rv_Accnt)) ||
                           (rgx02.IsMatch(rv_Accnt)) ||
                           (rgx03.IsMatch(rv_Accnt))))
            {
                return false;
            }
            return true;
 }
        #endregion
    }
}
