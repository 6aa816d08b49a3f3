/*
 * Shows the warning-balance registrations (TBLREG_WARNING_BALANCE rows) for the current business
 * date one at a time, and lets a user approve, return or reject the one shown.
 * Session["txtMsg_key"] carries the current record's ID between postbacks: subShowRegWarningData
 * sets it, ClearForm removes it, and the navigation and action handlers read it, reloading the
 * list from GetListOfRegWarning each time. The Approve, Return and Reject handlers first call
 * fcnIsAction, which rereads the row and checks its MAC, a TRX_STATUS flag and its PROCESS value.
 * Return and Reject then leave an action code in Session["iActionID"] for fcnProcessReject, which
 * updates the row, recomputes its MAC, audits and commits in one transaction.
 */
using System;
using System.Data;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using AjaxControlToolkit;
using System.Collections.Generic;
using CITAD.Controls;
using CITAD.Data;
using CITAD.Common;
using CITAD.Core.Domain;
using System.Globalization;

namespace CITAD.Modules.KiemSoatLenhDangKyCanhBao.Web
{
    public partial class frmAppWarning : System.Web.UI.Page
    {
        #region Variables And Initializations
        CITAD.Common.clsCommon comm = new CITAD.Common.clsCommon();
        clsDAL dal = new clsDAL();
        /// <summary>
        /// These defaults apply only when the matching Session or Application entry is missing.
        /// Page_Load overwrites them on every request, because each request builds a new page
        /// instance.
        /// </summary>
        private string pstrLogin_ID = "USER01";
        private string pstrCI_ID = "1";
        private string pstrCI_Code = "50101020";
        /// <summary>
        /// Only the first eight characters are used as the transaction date, in
        /// GetListOfRegWarning, fcnApp and fcnProcessReject, so the Application value must hold at
        /// least eight.
        /// </summary>
        private string pstrGlobal_Trx_Date = "20070825";
        private string pstrTAD_ID = "2";

        private const string CitadDateFormat = "yyyyMMddHHmmss";
        /// <summary>
        /// This is the PROCESS value that fcnIsAction requires for Approve and Return (action type
        /// 0).
        /// </summary>
        string sProcess = "3";
        /// <summary>
        /// It is read again in every Page_Load, so it also holds on postbacks. It decides whether
        /// approval needs signed content and whether the cached e-sign result gates the Approve
        /// button.
        /// </summary>
        bool USE_ESIGN;
        CITAD.Common.PersonAs pPersonAs;

        private string sRejectOKText;
        private string sApproveOKText;
        private string sReturnOKText;
        private string sNoRegWarningDataText;
        private string sNoWarningDataText;
        private string sRejectReasonRequireText;

        /// <summary>
        /// It calls GetSession on the manager's Instance on each access instead of holding a
        /// session of its own.
        /// </summary>
        private NHibernate.ISession NHibernateSession
        {
            get { return Data.NHibernateSessionManager.Instance.GetSession(); }
        }
        #endregion
        #region Events Routed Methods
        /// <summary>
        /// On every request it reads the e-sign setting and the login, bank and date context. Only
        /// on first load does it set up e-signing, reset the buttons, show the first record and
        /// show the last accepted warning amounts.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {

                // MessageBox1 receives the page's ScriptManager1 before any handler can call Show.
                MessageBox1.ScriptManager1 = ScriptManager1;
                USE_ESIGN = CITAD.Common.clsCommon.fcnGetENVControl("USE_ESIGN") == "1";

                // The label keeps its text across postbacks through view state, so it is blanked
                // on each request.
                lblError.Text = "";

                #region Session & Context
                if (Session["gstrLoginID"] != null)
                {
                    pstrLogin_ID = Session["gstrLoginID"].ToString();
                }

                if (Application["gstrCI_ID"] != null)
                {
                    pstrCI_ID = Application["gstrCI_ID"].ToString();
                }

                if (Application["gstrCI_Code"] != null)
                {
                    pstrCI_Code = Application["gstrCI_Code"].ToString();
                }

                if (Application["gstrCI_Date"] != null)
                {
                    pstrGlobal_Trx_Date = Application["gstrCI_Date"].ToString();
                }
                if (Application["gstrTAD_Code"] != null)
                {
                    pstrTAD_ID = Application["gstrTAD_Code"].ToString();
                }
                #endregion

                if (!IsPostBack)
                {
                    if (USE_ESIGN)
                    {
                        // This must run before fcnGetWarning, because subShowRegWarningData reads
                        // Session["ESIGN_IS_APPROVE"] with ToString(), and that entry is set here.
                        fcnInitESIGN_FUNCTION();
                    }
                        
                    setButton();
                    fcnGetWarning();

                    // fcnGetWarning already calls this when records exist. This call also fills
                    // the previous amounts when the list is empty and ClearForm has blanked them.
                    subShowCurrentRegWarning();
                }
            }
            catch (Exception ex)
            {
                // The error is logged under the page's name and then rethrown, so the request
                // still fails.
                CITAD.Common.clsCommon.fcnWriteLogFile("KiemSoatLenhDangKyCanhBao.frmAppWarning.Page_Load", ex.Message);
                throw (ex);
            }

        }
        /// <summary>
        /// Looks up the TBLSERVICE_LIST row whose SERV_CODE equals the given code through the
        /// module's GetByUniqueField.
        /// </summary>
        private CITAD.Core.Domain.TBLSERVICE_LIST GetServiceListByCode(string ServiceCode)
        {
            try
            {
                CITAD.Core.Domain.TBLSERVICE_LIST value;

                CITAD.Data.TBLSERVICE_LISTModule module;

                module = new Data.TBLSERVICE_LISTModule();

                value = module.GetByUniqueField("SERV_CODE", ServiceCode);


                return value;
            }
            catch (Exception err)
            {
                // Only the message is kept, prefixed with the method name; the inner exception is
                // not attached.
                throw new Exception("GetServiceListByCode() -> " + err.Message);
            }
        }
        /// <summary>
        /// Duyet
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void btnApprove_Click(object sender, EventArgs e)
        {
            try
            {
                string msg_key;
                // The key is present only while a record is shown. ClearForm removes it, and then
                // ToString() on null throws.
                msg_key = Session["txtMsg_key"].ToString();

                string strERR;

                // Type 0 requires a valid MAC, the flag at index 13 not set, and PROCESS equal to
                // sProcess ("3"). On failure both Approve and Return are disabled. An empty strERR
                // means fcnIsAction caught an exception, so no message is shown.
                if (!fcnIsAction(msg_key, 0, out strERR))
                {
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    if (strERR != "")
                    {
                        MessageBox1.Show(strERR);
                    }
                    return;
                }

                string iError;
                // iError here is just the message key passed to fcnApproveREG_WARNING_BALANCE.
                iError = msg_key;
                CITAD.Web.clsApproveTransaction objApprove = new CITAD.Web.clsApproveTransaction();
                string strErr;
                string strUser = "";
                string strESignContent = hidESIGN_CONTENT.Value;
                if (USE_ESIGN)
                {
                    // With e-signing on, empty content stops the approval with MSG262 before
                    // anything is sent.
                    if (strESignContent.Length == 0)
                    {
                        MessageBox1.Show("MSG262: " + CITAD.Common.clsCommon.fcnGetMessage("MSG262"), CITAD.Common.MessageBoxType.Error);
                        return;
                    }
                    // The certificate ID of the logged-in user at this bank is appended to the
                    // content below. Without e-signing, strUser stays empty.
                    strUser = ((CITAD.Core.Domain.TBLCERT_INFO)CITAD.Common.clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString())).ID;
                }

                // The content gains the 8-character business date, the server's HHmmss and the
                // certificate ID. Without e-signing, empty content and an empty strUser give only
                // the date followed by a time such as "143005", 14 characters in all.
                strESignContent = strESignContent + Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss") + strUser;

                // The MAC and serial sent are the values subShowRegWarningData put on the page,
                // not a fresh read. A failure only shows strErr, and the record is redisplayed
                // either way.
                if (!objApprove.fcnApproveREG_WARNING_BALANCE(iError, hidMAC.Value, txtSerial_No.Text
                    , (string)Session["gstrLoginID"], strESignContent, out strErr))
                {
                    MessageBox1.Show(strErr);
                }

                // The record is reread by ID so the new status and buttons show. If the row is
                // gone, the form keeps its previous contents.
                subShowRegWarningData(msg_key);

            }
            catch (Exception ex)
            {
                CITAD.Common.clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.fcnApprove", ex.Message);
                throw (ex);
            }
        }

        /// <summary>
        /// Return uses the same type 0 check as Approve. It only records action 6 and hands the
        /// work to fcnProcessReject, which needs hidMsg_Reason filled.
        /// </summary>
        protected void btnReturn_Click(object sender, EventArgs e)
        {
            string msg_key = Session["txtMsg_key"].ToString();
            string strERR;

            bool pIsAction = fcnIsAction(msg_key, 0, out strERR);
            if (!pIsAction)
            {
                btnApprove.Enabled = false;
                btnReturn.Enabled = false;
                if (strERR != "")
                {
                    MessageBox1.Show(strERR);
                }
                return;
            }

            Session["iActionID"] = 6;

            fcnProcessReject();
        }

        /// <summary>
        /// This is a type 1 check: PROCESS must be 5 and APPR_ID must equal the login ignoring
        /// case, so only the user who approved the row can reject it.
        /// </summary>
        protected void btnReject_Click(object sender, EventArgs e)
        {
            #region Check MAC
            string msg_key = Session["txtMsg_key"].ToString();

            string strERR;

            bool pIsAction = fcnIsAction(msg_key, 1, out strERR);
            if (!pIsAction)
            {
                btnApprove.Enabled = false;
                btnReturn.Enabled = false;
                if (strERR != "")
                {
                    MessageBox1.Show(strERR);
                }
                return;
            }

            #endregion

            // Action 7 makes fcnProcessReject also delete the row's message-queue entry.
            Session["iActionID"] = 7;
            fcnProcessReject();

        }

        protected void btnPrev_Click(object sender, EventArgs e)
        {
            subPrev();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
        }

        /// <summary>
        /// It reloads the day's list and shows its first record, resetting the counter to "1/N".
        /// </summary>
        protected void btnQuery_Click(object sender, EventArgs e)
        {
            fcnGetWarning();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            Session.Remove("txtMsg_key");
            Response.Redirect("~/Default.aspx");
        }


        /// <summary>
        /// This confirms a reason entered after Return or Reject. fcnProcessReject acts on the
        /// action code that button left in Session and does nothing if none is there.
        /// </summary>
        protected void btnOKRejectReason_Click(object sender, EventArgs e)
        {
            fcnProcessReject();
        }
        #endregion
        #region Private Methods
        /// <summary>
        /// This is the starting state before a record is shown; subShowRegWarningData then sets the
        /// buttons for each record. Reject stays hidden until a record approved by this login is
        /// displayed.
        /// </summary>
        private void setButton()
        {
            this.btnApprove.Enabled = false;
            this.btnReturn.Visible = true;
            this.btnReturn.Enabled = false;

            this.btnReject.Visible = false;
            this.btnReject.Enabled = false;
        }
        /// <summary>
        /// Blanks every field and removes Session["txtMsg_key"]. After an empty list, subNext and
        /// subPrev therefore reload instead of moving, and the action handlers find no key.
        /// </summary>
        private void ClearForm()
        {
            try
            {
                Session.Remove("txtMsg_key");
                this.txtSerial_No.Text = "";
                this.txtDate.Text = "";
                this.txtTime.Text = "";

                this.txtUser_ID.Text = "";
                this.txtStatus.Text = "";
                this.txtFinish_Reg_Time.Text = "";

                this.txtWarn_AMT_1.Text = "";
                this.txtWarn_AMT_2.Text = "";
                this.txtWarn_AMT_3.Text = "";

                this.txtOldWarn_AMT_1.Text = "";
                this.txtOldWarn_AMT_2.Text = "";
                this.txtOldWarn_AMT_3.Text = "";


                this.txtMsg_key.Value = "";
                this.txtTrx_Status.Value = "";
                this.txtO_CI_ID.Value = "";
                this.txtTrx_Date.Value = "";
                this.txtTrx_Status.Value = "";
                this.txtProcess.Value = "";
                this.hidMAC.Value = "";
                this.btnApprove.Enabled = false;

            }
            catch (Exception ex)
            {
                throw new Exception("ClearForm() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Rereads the row by MSG_KEY instead of trusting page fields, then checks in order. The
        /// row must exist (IGB00R3), and the MAC must match ID, TRX_STATUS and PROCESS (Trxmsg4).
        /// TRX_STATUS index 13 must not be "1" (Trxmsg60), and PROCESS must fit the action
        /// (Trxmsg55). Action 0 needs PROCESS "3"; any other value needs PROCESS "5" approved by
        /// this login.
        /// </summary>
        private bool fcnIsAction(string strID, int intActionType, out string strERR)
        {
            strERR = "";
            try
            {
                CITAD.Data.TBLREG_WARNING_BALANCEModule myDAL = new Data.TBLREG_WARNING_BALANCEModule();

                // Quotes are doubled, so a key O'1 becomes 'O''1' in the query, and a null key is
                // searched as the empty string.
                List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> warnings = myDAL.GetByQueryString("FROM TBLREG_WARNING_BALANCE WHERE MSG_KEY ='" + (strID ?? "").Replace("'", "''") + "'");

                if (warnings.Count < 1)
                {
                    strERR = CITAD.Common.clsCommon.fcnGetMessage("IGB00R3");
                    return false;
                }

                CITAD.Core.Domain.TBLREG_WARNING_BALANCE regWarningBalance = warnings[0];



                // PROCESS goes through ToString and Int32.Parse, so a value outside Int32 range
                // throws and ends in the catch below.
                if (!CITAD.Common.clsCommon.fcnCheckMAC(regWarningBalance.ID, regWarningBalance.TRX_STATUS, Int32.Parse(regWarningBalance.PROCESS.ToString()), regWarningBalance.MAC))
                {
                    strERR = CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4");
                    return false;
                }

                // Substring(13, 1) needs a TRX_STATUS of at least 14 characters. A shorter value
                // throws and gives false with no message.
                if (regWarningBalance.TRX_STATUS.Substring(13, 1) == "1")
                {
                    strERR = CITAD.Common.clsCommon.fcnGetMessage("Trxmsg60");
                    return false;
                }

                if (intActionType == 0)
                {
                    if (regWarningBalance.PROCESS.ToString() != sProcess)
                    {
                        strERR = CITAD.Common.clsCommon.fcnGetMessage("Trxmsg55");
                        return false;
                    }
                }
                else
                {
                    // APPR_ID is null-checked first so that ToUpper cannot throw. The comparison
                    // ignores case, so "user01" matches "USER01".
                    if (regWarningBalance.PROCESS.ToString() != "5" || regWarningBalance.APPR_ID == null || regWarningBalance.APPR_ID.ToUpper() != Session["gstrLoginID"].ToString().ToUpper())
                    {
                        strERR = CITAD.Common.clsCommon.fcnGetMessage("Trxmsg55");
                        return false;
                    }
                }



                return true;
            }
            catch (Exception ex)
            {
                // Any exception gives false with strERR still empty, which the callers handle by
                // disabling buttons without showing a message.
                return false;
            }
        }

        /// <summary>
        /// It reloads the list each time and finds the current key in it, so records added or
        /// removed since the last postback are taken into account.
        /// </summary>
        private void subNext()
        {
            try
            {
                #region reload if need
                // With no current key (an empty list, or after ClearForm), it reloads and shows
                // the first record instead of moving.
                if (Session["txtMsg_key"] == null)
                {
                    fcnGetWarning();
                    return;
                }
                #endregion

                #region Get list
                List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> warnings = GetListOfRegWarning();

                string CurrentMSG_Key;
                CurrentMSG_Key = Session["txtMsg_key"].ToString();

                int index = GetNextObjectIndex(warnings, CurrentMSG_Key);

                // The index is -1 at the last record, or when the current key is no longer in the
                // list; the page then stays as it is.
                if (index == -1) return;

                CITAD.Core.Domain.TBLREG_WARNING_BALANCE warning = warnings[index];


                // The counter shows a 1-based position, so index 2 of 5 records shows "3/5".
                lblcount.Text = (index + 1).ToString() + "/" + warnings.Count.ToString();
                // The order matters here. subShowRegWarningData clears the form, including the
                // previous amounts, so subShowCurrentRegWarning must run after it.
                subShowRegWarningData(warning);
                subShowCurrentRegWarning();

                // Prev is off at the first record and Next is off at the last; with a single
                // record both are off.
                btnPrev.Enabled = (index > 0);
                btnNext.Enabled = (index < warnings.Count - 1);
                #endregion
            }
            catch (Exception ex)
            {
                throw new Exception("subNext() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Mirrors subNext with GetPrevObjectIndex. An index of -1, at the first record or when the
        /// key has left the list, leaves the page unchanged.
        /// </summary>
        private void subPrev()
        {
            try
            {
                #region reload if need
                if (Session["txtMsg_key"] == null)
                {
                    fcnGetWarning();
                    return;
                }
                #endregion

                #region Get list
                List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> warnings = GetListOfRegWarning();

                string CurrentMSG_Key;
                CurrentMSG_Key = Session["txtMsg_key"].ToString();

                int index = GetPrevObjectIndex(warnings, CurrentMSG_Key);

                if (index == -1) return;

                CITAD.Core.Domain.TBLREG_WARNING_BALANCE warning = warnings[index];


                lblcount.Text = (index + 1).ToString() + "/" + warnings.Count.ToString();
                subShowRegWarningData(warning);
                subShowCurrentRegWarning();

                btnPrev.Enabled = (index > 0);
                btnNext.Enabled = (index < warnings.Count - 1);
                #endregion
            }
            catch (Exception ex)
            {
                throw new Exception("subPrev() -> " + ex.Message);
            }
        }
        /// <summary>
        /// Fills the previous-amount boxes from the latest row by SD_TIME whose RESPONSE_CODE
        /// characters 2 to 4 (1-based) are "000", across all dates. Each amount is written only
        /// when not null, so a null leaves the box as it was, normally blank from ClearForm.
        /// </summary>
        private void subShowCurrentRegWarning()
        {
            clsDAL mydal = new clsDAL();
            DataSet myDataSet = new DataSet();
            string strSQL = "";
            if (mydal.DataBaseType == eDataBaseType.ORACLE)
            {
                // In Oracle, rownum is applied before ORDER BY, so the rows are sorted in an inner
                // query and rownum then keeps the latest SD_TIME.
                strSQL = "SELECT * FROM (SELECT * FROM TBLREG_WARNING_BALANCE where SUBSTR(RESPONSE_CODE,2,3)='000' ORDER BY SD_TIME DESC) where rownum <=1 ";
            }
            else
            {
                // This is the non-Oracle form, where TOP 1 is applied after ORDER BY, so no
                // subquery is needed.
                strSQL = "SELECT TOP 1 * FROM TBLREG_WARNING_BALANCE where SUBSTRING(RESPONSE_CODE,2,3)='000' ORDER BY SD_TIME DESC ";
            }
            myDataSet = mydal.fcnExecQuery(strSQL);
            // When no row matches, the boxes are left untouched.
            if ((!object.ReferenceEquals(myDataSet.Tables[0], null)) && (myDataSet.Tables[0].Rows.Count > 0))
            {
                DataRow myRow = myDataSet.Tables[0].Rows[0];
                if (myRow["WARN_AMT_1"] != DBNull.Value)
                {
                    this.txtOldWarn_AMT_1.Text = CITAD.Common.clsCommon.fcnFomatAmount(myRow["WARN_AMT_1"]);
                }
                if (myRow["WARN_AMT_2"] != DBNull.Value)
                {
                    this.txtOldWarn_AMT_2.Text = CITAD.Common.clsCommon.fcnFomatAmount(myRow["WARN_AMT_2"]);
                }
                if (myRow["WARN_AMT_3"] != DBNull.Value)
                {
                    this.txtOldWarn_AMT_3.Text = CITAD.Common.clsCommon.fcnFomatAmount(myRow["WARN_AMT_3"]);
                }
            }
        }
        /// <summary>
        /// Loads the row by primary key. A missing row (null) leaves the form and the Session key
        /// as they were.
        /// </summary>
        private void subShowRegWarningData(string i_strMSG_KEY)
        {
            Data.TBLREG_WARNING_BALANCEModule myDAL;
            CITAD.Core.Domain.TBLREG_WARNING_BALANCE warning;

            myDAL = new CITAD.Data.TBLREG_WARNING_BALANCEModule();
            warning = new CITAD.Core.Domain.TBLREG_WARNING_BALANCE();

            warning = myDAL.GetById(i_strMSG_KEY);

            if (warning != null)
            {
                subShowRegWarningData(warning);
            }
            
        }

        /// <summary>
        /// Shows the first record of the day's list with the counter "1/N". An empty list clears
        /// the form, removes the current key and disables navigation.
        /// </summary>
        private void fcnGetWarning()
        {
            try
            {
                List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> warnings = GetListOfRegWarning();

                if (warnings.Count == 0)
                {
                    ClearForm();
                    btnNext.Enabled = false;
                    btnPrev.Enabled = false;
                    return;
                }

                CITAD.Core.Domain.TBLREG_WARNING_BALANCE warning = warnings[0];
                lblcount.Text = "1/" + warnings.Count.ToString();
                subShowRegWarningData(warning);

                subShowCurrentRegWarning();

                btnPrev.Enabled = false;
                // Next is enabled only when there is a second record.
                btnNext.Enabled = (warnings.Count > 1);

                if (warnings.Count <= 0)
                { MessageBox1.Show(sNoRegWarningDataText); }
            }
            catch (Exception ex)
            {
                throw new Exception("fcnGetWarning() -> " + ex.Message);
            }
        }
        /// <summary>
        /// Duyệt
        /// </summary>
        private void fcnApp()
        {
            // This approves directly on this page. It sets TRX_STATUS index 3, PROCESS 5, the
            // approver, the time and the e-signature, recomputes the MAC, queues and audits the
            // message as action 4, and commits. It then offers Reject to the same user.
            string CurrentMSG_Key;

            int index;
            CITAD.Core.Domain.TBLREG_WARNING_BALANCE warning;

            string tempStr;
            string iError;
            string itempMacString;
            string strTrxStatus;
            string strMsgReason;
            string strMac; string strCITAD_DATE; string strSD_TIME; Int64 strPROCESS;
            string strSERIAL_NO;
            string strTRX_TYPE;

            itempMacString = "";
            Data.TBLREG_WARNING_BALANCEModule myBDAL = new CITAD.Data.TBLREG_WARNING_BALANCEModule();

            // The transaction is opened before the try so that the catch can roll it back.
            myBDAL.BeginTransaction();
            try
            {
                CurrentMSG_Key = Session["txtMsg_key"].ToString();

                List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> warnings = GetListOfRegWarning();

                index = warnings.FindIndex(delegate(CITAD.Core.Domain.TBLREG_WARNING_BALANCE obj)
                { return obj.ID == CurrentMSG_Key; });

                if (index == -1) return;

                warning = myBDAL.GetById(CurrentMSG_Key, true);
                // Sets index 3 of TRX_STATUS to "1" and keeps 15 characters: characters 0 to 2,
                // then "1", then 11 characters from index 4. This needs at least 15 characters;
                // for example, "000000000000000" becomes "000100000000000".
                warning.TRX_STATUS = warning.TRX_STATUS.Substring(0, 3) + "1" + warning.TRX_STATUS.Substring(4, 11);
                // PROCESS 5 with APPR_ID set to this login is what fcnIsAction type 1 and
                // subShowRegWarningData require before Reject is allowed.
                warning.PROCESS = 5;
                warning.APPR_ID = Session["gstrLoginID"].ToString();
                // APPR_TIME is the bank's business date followed by the server's current HHmmss.
                warning.APPR_TIME = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                warning.E_SIGN = hidESIGN_CONTENT.Value;

                myBDAL.SaveOrUpdate(warning);
                myBDAL.Flush();

                // The MAC is computed after the update and stored by a second SaveOrUpdate, so it
                // covers the new TRX_STATUS and PROCESS, the values fcnCheckMAC later checks
                // against.
                iError = CITAD.Common.clsCommon.fcnMakeMessage(warning.ID);

                tempStr = CITAD.Common.clsCommon.fcnCreateMAC(iError, warning.TRX_STATUS, Int32.Parse(warning.PROCESS.ToString()));

                // Update MAC for Warning
                warning.MAC = tempStr;
                myBDAL.SaveOrUpdate(warning);

                string strSeqNo; string iActionID;
                // Action code 4 is the approval entry in the audit log.
                iActionID = "4";
                strTrxStatus = warning.TRX_STATUS;
                strMsgReason = warning.MSG_REASON;
                strMac = warning.MAC;
                strCITAD_DATE = pstrGlobal_Trx_Date.Substring(0, 8);
                strSD_TIME = System.DateTime.Now.ToString("HHmmss");
                strSeqNo = null;
                strPROCESS = Convert.ToInt64(warning.PROCESS);
                strSERIAL_NO = warning.SERIAL_NO;
                strTRX_TYPE = warning.TRX_TYPE;


                // Đưa vào hàng đợi
                CITAD.Common.clsCommon.fcnPutMessageToQueue("TBLREG_WARNING_BALANCE", CurrentMSG_Key, iError
                    , pstrGlobal_Trx_Date.Substring(0, 8) + System.DateTime.Now.ToString("HHmmss"));

                // Đưa vào nhật ký
                CITAD.Common.clsCommon.fcnAudit(
                    CurrentMSG_Key,
                    System.Int64.Parse(pstrCI_ID),
                    pstrLogin_ID,
                    System.Int64.Parse(iActionID),
                    strSD_TIME,
                    strTrxStatus,
                    strMac,
                    itempMacString,
                    strMsgReason,
                    strSeqNo,
                    strPROCESS,
                    strSERIAL_NO,
                    strCITAD_DATE,
                    strTRX_TYPE);


                // The commit happens only after the queue and audit calls return; an exception in
                // either goes to the catch, which rolls back this module's transaction.
                myBDAL.Commit();

                txtUser_ID.Text = Session["gstrLoginID"].ToString();
                subShowRegWarningData(warning);

                // After approval the same user may reject, so Return is hidden and Reject is
                // shown.
                btnReturn.Visible = false;
                btnReject.Visible = true;
                btnReject.Enabled = true;
                btnApprove.Enabled = false;

                subShowCurrentRegWarning();
            }
            catch (Exception ex)
            {
                myBDAL.Rollback();
                throw new Exception("fcnApp() -> " + ex.Message);
            }
        }

        private void fcnProcessReject()
        {
            // This is shared by Return (action 6) and Reject (action 7). Both set PROCESS 6, flag
            // index 4 of TRX_STATUS, store the reason and approver, recompute the MAC and audit
            // under the action code. Reject also deletes the row's TBLMESSAGE_QUEUE entry, and the
            // row work commits together or is rolled back.
            string CurrentMSG_Key;

            int index;
            CITAD.Core.Domain.TBLREG_WARNING_BALANCE warning;

            int iActionID;

            Int64 strPROCESS;
            string strSERIAL_NO;


            Data.TBLREG_WARNING_BALANCEModule myBDAL = new CITAD.Data.TBLREG_WARNING_BALANCEModule();

            List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> warnings;

            myBDAL.BeginTransaction();

            try
            {
                // iActionID is taken from Session and removed once a reason is given. A second
                // click, or btnOKRejectReason, without a fresh Return or Reject press returns here
                // and does nothing.
                if (Session["iActionID"] == null) { return; }
                iActionID = int.Parse(Session["iActionID"].ToString());

                // The reason check comes before iActionID is removed. With an empty reason the
                // user can enter one and confirm without pressing Return or Reject again.
                if (hidMsg_Reason.Value == "")
                {
                    MessageBox1.Show(sRejectReasonRequireText);
                    return;
                }

                #region Remove Key
                Session.Remove("iActionID");
                #endregion

                CurrentMSG_Key = Session["txtMsg_key"].ToString();

                // The record is taken from the day's list, so a key missing from it (index -1)
                // ends without change.
                warnings = GetListOfRegWarning();


                index = warnings.FindIndex(delegate(CITAD.Core.Domain.TBLREG_WARNING_BALANCE obj)
                    {
                        return obj.ID == CurrentMSG_Key;
                    });
                if (index == -1)
                {
                    return;
                }
                warning = warnings[index];

                // A row at PROCESS 9 is refused with MSG622 before anything is changed.
                if (warning.PROCESS.ToString() == "9")
                {
                    MessageBox1.Show( "MSG622: " + CITAD.Common.clsCommon.fcnGetMessage("MSG622"), CITAD.Common.MessageBoxType.Warning);
                    return;
                }

                warning.MSG_REASON = hidMsg_Reason.Value;
                // Sets index 4 to "1" and keeps 15 characters, so "000000000000000" becomes
                // "000010000000000". TRX_STATUS needs at least 15 characters.
                warning.TRX_STATUS = warning.TRX_STATUS.Substring(0, 4) + "1" + warning.TRX_STATUS.Substring(5, 10);
                warning.PROCESS = 6;
                warning.APPR_ID = Session["gstrLoginID"].ToString();
                warning.APPR_TIME = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");

                myBDAL.SaveOrUpdate(warning);
                // The update is flushed before the MAC is built, and the MAC is stored by the
                // second SaveOrUpdate, so it covers PROCESS 6 and the new status.
                myBDAL.Flush();

                string iError = CITAD.Common.clsCommon.fcnMakeMessage(warning.ID);

                string tempStr = CITAD.Common.clsCommon.fcnCreateMAC(iError, warning.TRX_STATUS, Int32.Parse(warning.PROCESS.ToString()));

                // Update MAC for Warning
                warning.MAC = tempStr;
                myBDAL.SaveOrUpdate(warning);

                string strTrxStatus;
                string strMac1; 
                string strCITAD_DATE1; 
                string strSD_TIME1; 
                string strSeqNo; 

                // The audit entry carries the button's action code (6 or 7), the new status and
                // MAC, the built message and the reason entered.
                strTrxStatus = warning.TRX_STATUS;
                strMac1 = warning.MAC;
                strCITAD_DATE1 = pstrGlobal_Trx_Date.Substring(0, 8);
                strSD_TIME1 = System.DateTime.Now.ToString("HHmmss");
                strSeqNo = null;
                strPROCESS = Convert.ToInt64(warning.PROCESS);
                strSERIAL_NO = warning.SERIAL_NO;
                string strTRX_TYPE = warning.TRX_TYPE;

                // Đưa vào nhật ký
                CITAD.Common.clsCommon.fcnAudit(CurrentMSG_Key, Int64.Parse(pstrCI_ID), pstrLogin_ID, iActionID, strSD_TIME1, strTrxStatus, strMac1, iError
                    , hidMsg_Reason.Value, strSeqNo, strPROCESS, strSERIAL_NO, strCITAD_DATE1, strTRX_TYPE);


                // Only Reject reaches this branch, and only on a row this login approved (PROCESS
                // 5). Its queue entry is looked up by message key and TRX_TYPE and deleted inside
                // the same flow.
                if (iActionID == 7)
                {
                    // Xóa khỏi hàng đợi
                    Data.TBLMESSAGE_QUEUEModule msgQueueDAL = new CITAD.Data.TBLMESSAGE_QUEUEModule();

                    CITAD.Core.Domain.TBLMESSAGE_QUEUE.DomainObjectID id = new CITAD.Core.Domain.TBLMESSAGE_QUEUE.DomainObjectID(CurrentMSG_Key, strTRX_TYPE);

                    CITAD.Core.Domain.TBLMESSAGE_QUEUE objMsgQueue = msgQueueDAL.GetById(id);

                    msgQueueDAL.Delete(objMsgQueue);

                    btnApprove.Enabled = false;
                    btnReject.Enabled = false;
                }
                else
                {
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                }

                myBDAL.Commit();

                txtUser_ID.Text = Session["gstrLoginID"].ToString();
                // The redisplay reads PROCESS 6, which matches none of the enabling branches, so
                // every action stays off unless the MAC check fails.
                subShowRegWarningData(warning);

                subShowCurrentRegWarning();
            }
            catch (Exception ex)
            {
                myBDAL.Rollback();
                throw new Exception("fcnProcessReject() -> " + ex.Message);
            }
        }

        /// <summary>
        /// This is the central display step. It fills the form from the row, makes the row the
        /// current record in Session, and sets the buttons from its MAC and PROCESS. ClearForm runs
        /// first and also blanks the previous amounts, so callers run subShowCurrentRegWarning
        /// afterwards.
        /// </summary>
        private void subShowRegWarningData(CITAD.Core.Domain.TBLREG_WARNING_BALANCE warning)
        {
            try
            {
                ClearForm();

                #region Show info
                txtSerial_No.Text = warning.SERIAL_NO;

                DateTime dtTime;
                // TRX_DATE must be 8 or 14 digits; any other value throws through
                // CitadString2Date.
                dtTime = CitadString2Date(warning.TRX_DATE);
                txtDate.Text = dtTime.ToString("dd/MM/yyyy");
                // The time box shows the server's current time, not a time taken from the row.
                txtTime.Text = DateTime.Now.ToString("HH:mm:ss");

                txtUser_ID.Text = warning.ORIG_ID;
                txtStatus.Text = CITAD.Common.clsCommon.fcnGetStatus_S_Trx(warning.ID,"TBLREG_WARNING_BALANCE");
                if (warning.FINISH_RESG_TIME != null)
                {
                    // Values of any other length leave the box blank instead of throwing.
                    if (warning.FINISH_RESG_TIME.Length == 8 || warning.FINISH_RESG_TIME.Length == 14)
                    {
                        dtTime = CitadString2Date(warning.FINISH_RESG_TIME);
                        txtFinish_Reg_Time.Text = dtTime.ToString("dd/MM/yyyy HH:mm:ss");
                    }				
                }

                #region new add
                txtWarn_AMT_1.Text=CITAD.Common.clsCommon.fcnFomatAmount(warning.WARN_AMT_1);
                txtWarn_AMT_2.Text=CITAD.Common.clsCommon.fcnFomatAmount(warning.WARN_AMT_2);
                txtWarn_AMT_3.Text=CITAD.Common.clsCommon.fcnFomatAmount(warning.WARN_AMT_3);

                #endregion


                #endregion

                #region Set Values
                // The key is set again here because ClearForm removed it; every later postback
                // acts on this key.
                Session["txtMsg_key"] = warning.ID;
                txtTrx_Status.Value = warning.TRX_STATUS;
                txtO_CI_ID.Value = warning.O_CI_ID.ToString();
                txtTrx_Date.Value = warning.TRX_DATE;
                txtTrx_Status.Value = warning.TRX_STATUS;
                txtProcess.Value = warning.PROCESS.ToString();
                // The MAC is kept on the page for btnApprove_Click, which sends it with the
                // approval.
                hidMAC.Value = warning.MAC;

                #endregion

                #region Check UserID
                // Shows who acted last. At PROCESS 3 that is the originator, and at 5 and 6 the
                // approver. At 7 and 8 it is the approver, or the originator if there is none, and
                // for any other value the approver when one exists.
                if (warning.PROCESS.ToString() == "3")
                {
                    txtUser_ID.Text = warning.ORIG_ID;
                }
                else if (warning.PROCESS.ToString() == "5" ||
                      warning.PROCESS.ToString() == "6")
                {
                    txtUser_ID.Text = warning.APPR_ID;
                }
                else if (warning.PROCESS.ToString() == "7" ||
                    warning.PROCESS.ToString() == "8")
                {
                    if (warning.APPR_ID != null)
                        txtUser_ID.Text = warning.APPR_ID;
                    else
                        txtUser_ID.Text = warning.ORIG_ID;
                }
                else if (warning.APPR_ID != null)
                {
                    txtUser_ID.Text = warning.APPR_ID;
                }
                #endregion
                // The buttons are reset to off before the branches below decide which ones to turn
                // on.
                btnApprove.Enabled = false;
                btnReturn.Visible = true;
                btnReturn.Enabled = false;

                btnReject.Visible = false;

                // A MAC mismatch warns with Trxmsg4 and returns before the PROCESS branches.
                // Approve and Return therefore stay disabled even though Return and Reject become
                // visible.
                if(!CITAD.Common.clsCommon.fcnCheckMAC(warning.ID,warning.TRX_STATUS,Int32.Parse(warning.PROCESS.ToString()),warning.MAC))
                {
                    MessageBox1.Show("Trxmsg4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                    btnReject.Visible = true;
                    btnReturn.Visible = true;
                    return;
                }
                else if(warning.PROCESS.ToString() == "3")
                {
                    // PROCESS 3 is awaiting control. Return is offered, and Approve is too, unless
                    // e-signing is on and the cached e-sign result is not 1.
                    btnReturn.Visible = true;
                    btnReturn.Enabled = true;
                    btnReject.Visible = false;


                    if (USE_ESIGN)
                    {
                        // fcnInitESIGN_FUNCTION stored the value as an int and its text is
                        // compared here, so only 1 enables Approve. The e-sign message for the
                        // client-side signer is built from the row ID first.
                        if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                        {
                            hidESIGN_MESSAGE.Value = CITAD.Common.clsCommon.fcnMakeESIGN_CONTENT(warning.ID);
                            btnApprove.Enabled = true;
                        }
                        else
                            btnApprove.Enabled = false;
                    }
                    else
                        btnApprove.Enabled = true;
                }
                else if (warning.PROCESS.ToString() == "5" &&
                    warning.APPR_ID == Session["gstrLoginID"].ToString())
                {
                        // A row this login approved (PROCESS 5, exact match) can be rejected but
                        // not approved again.
                        btnApprove.Enabled = false;
                        btnReturn.Visible = false;
                        btnReject.Enabled = true;
                        btnReject.Visible = true;

                }
            }
            catch (Exception ex)
            {
                throw new Exception("subShowRegWarningData() -> " + ex.Message);
            }
        }


        /// <summary>
        /// This is HQL on the mapped entity. It returns every row whose TRX_DATE equals the first
        /// eight characters of the business date. Since TRX_DATE is fixed by the filter, the
        /// ordering reduces to newest create_time first.
        /// </summary>
        private List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> GetListOfRegWarning()
        {
            try
            {
                List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> result;

                String strSql;


                Data.TBLREG_WARNING_BALANCEModule myDAL = new CITAD.Data.TBLREG_WARNING_BALANCEModule();

                // Quotes in the date are doubled; Substring(0, 8) throws if the date has fewer
                // than eight characters.
                strSql = "from TBLREG_WARNING_BALANCE where TRX_DATE='" + this.pstrGlobal_Trx_Date.Substring(0, 8).Replace("'", "''") + "' order by TRX_DATE,create_time desc ";

                result = myDAL.GetByQueryString(strSql);
                return result;

            }
            catch (Exception ex)
            {
                throw new Exception("GetListOfRegWarning() -> " + ex.Message);
            }
        }

        /// <summary>
        /// With 3 records, current index 0 gives 1 and index 2 (the last) gives -1. A key that is
        /// not found (FindIndex -1) also gives -1.
        /// </summary>
        private int GetNextObjectIndex(List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> lstWarning, string CurrentMSG_Key)
        {
            int index;
            try
            {
                index = lstWarning.FindIndex(delegate(CITAD.Core.Domain.TBLREG_WARNING_BALANCE obj)
                {
                    return obj.ID == CurrentMSG_Key;
                });

                if (lstWarning.Count - 1 > index && index >= 0)
                    ++index;
                else
                    index = -1;
                return index;
            }
            catch (Exception ex)
            {
                throw new Exception("GetNextObjectIndex() -> " + ex.Message);
            }
        }

        /// <summary>
        /// With 3 records, index 2 gives 1 and index 0 gives -1. A key that is not found gives -1
        /// because index &gt; 0 fails.
        /// </summary>
        private int GetPrevObjectIndex(List<CITAD.Core.Domain.TBLREG_WARNING_BALANCE> lstWarning, string CurrentMSG_Key)
        {
            int index;
            try
            {
                index = lstWarning.FindIndex(delegate(CITAD.Core.Domain.TBLREG_WARNING_BALANCE obj)
                {
                    return obj.ID == CurrentMSG_Key;
                });

                if (lstWarning.Count > index && index > 0)
                    --index;
                else
                    index = -1;
                return index;
            }
            catch (Exception ex)
            {
                throw new Exception("GetPrevObjectIndex() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Parses yyyyMMdd or yyyyMMddHHmmss; an 8-character value gets "000000" appended, so it
        /// means midnight. Non-digits or out-of-range parts make Int32.Parse or the DateTime
        /// constructor throw, and the error is rethrown with the method name.
        /// </summary>
        private DateTime CitadString2Date(string CitadString)
        {
            try
            {
                DateTime theDate;
                string strDate = CitadString;


                if (CitadString.Length == 8)
                    strDate = CitadString + "000000";

                theDate = new DateTime(
                    Int32.Parse(strDate.Substring(0, 4))
                    , Int32.Parse(strDate.Substring(4, 2))
                    , Int32.Parse(strDate.Substring(6, 2))
                    , Int32.Parse(strDate.Substring(8, 2))
                    , Int32.Parse(strDate.Substring(10, 2))
                    , Int32.Parse(strDate.Substring(12, 2)));

                return theDate;
            }
            catch (Exception ex)
            {
                throw new Exception("CitadString2Date() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Parses dd/MM/yyyy HH:mm:ss. After spaces are removed the text is dd/MM/yyyyHH:mm:ss, so
        /// day, month, year, hour, minute and second start at 0, 3, 6, 10, 13 and 16. The
        /// separators are skipped by position, not checked.
        /// </summary>
        private DateTime PresentString2Date(string PresentString)
        {
            DateTime theDate;

            string strDate = PresentString.Replace(" ", "");
            try
            {
                theDate = new DateTime(
                    Int32.Parse(strDate.Substring(6, 4))
                    , Int32.Parse(strDate.Substring(3, 2))
                    , Int32.Parse(strDate.Substring(0, 2))
                    , Int32.Parse(strDate.Substring(10, 2))
                    , Int32.Parse(strDate.Substring(13, 2))
                    , Int32.Parse(strDate.Substring(16, 2)));

                return theDate;
            }
            catch (Exception ex)
            {
                throw new Exception("PresentString2Date() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Uses the same positions as PresentString2Date but returns yyyyMMddHHmmss text. Any input
        /// that is not 18 characters after removing spaces gives "".
        /// </summary>
        private string PresentString2CitadString(string PresentString)
        {
            string citadDate;

            string strDate = PresentString.Replace(" ", "");
            try
            {
                if (strDate.Length != 18) return "";


                citadDate = strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2)
                    + strDate.Substring(10, 2) + strDate.Substring(13, 2) + strDate.Substring(16, 2);

                return citadDate;
            }
            catch (Exception ex)
            {
                throw new Exception("PresentString2CitadString() -> " + ex.Message);
            }
        }




        protected string fcnGetBaseURL()
        {
            string strURL;

            strURL = "http://" + Request.Url.Host;
            if (Request.Url.Port.ToString().Length > 0)
            {
                strURL = strURL + ":" + Request.Url.Port;
            }

            strURL = strURL + Request.ApplicationPath;
            if (Request.ApplicationPath.Length > 1)
            {
                strURL = strURL + "/";
            }

            return strURL;
        }

        #endregion

        #region ESIGN_FUNCTION

        /// <summary>
        /// Runs on first load only, with e-signing on. The e-sign result for this login and bank is
        /// computed once per session and cached as an int. Negative results show their message.
        /// Unless the result is 1, Approve's client click is cancelled; otherwise the signing
        /// script is registered and Approve runs fcnSign() first.
        /// </summary>
        private void fcnInitESIGN_FUNCTION()
        {
            // These locals shadow the page fields and use the raw Session and Application values,
            // not the defaults.
            string pstrLogin_ID = (string)Session["gstrLoginID"];
            string pstrCI_ID = (string)Application["gstrCI_ID"];
            string pstrGlobal_Trx_Date = (string)Application["gstrCI_Date"];

            int iResult;

            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                iResult = clsCommon.fcnIsApprove_ESIGN(pstrLogin_ID, pstrCI_ID);
                Session["ESIGN_IS_APPROVE"] = iResult;
            }
            // Codes -1 to -5 each show an error message; any other value shows nothing.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    MessageBox1.Show("MSG275: " + CITAD.Common.clsCommon.fcnGetMessage("MSG275"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -2:
                    MessageBox1.Show("MSG276: " + CITAD.Common.clsCommon.fcnGetMessage("MSG276"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -3:
                    MessageBox1.Show("MSG271: " + CITAD.Common.clsCommon.fcnGetMessage("MSG271"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -4:
                    MessageBox1.Show("MSG272: " + CITAD.Common.clsCommon.fcnGetMessage("MSG272"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -5:
                    MessageBox1.Show("MSG273: " + CITAD.Common.clsCommon.fcnGetMessage("MSG273"), CITAD.Common.MessageBoxType.Error);
                    break;
            }

            if ((int)Session["ESIGN_IS_APPROVE"] != 1)
            {
                // With "return false" as its onclick, the button never posts back, so
                // btnApprove_Click cannot be reached from it.
                btnApprove.Attributes.Add("onclick", "return false");
                return;
            }
            ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
            // With "return fcnSign();" the postback happens only when fcnSign returns true.
            btnApprove.Attributes.Add("onclick", "return fcnSign();");

            bool bSERV_CODE_Access = CITAD.Common.clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 38, "PV");

            // The script receives the client IDs of hidESIGN_MESSAGE and hidESIGN_CONTENT, the
            // fields that subShowRegWarningData fills and btnApprove_Click reads.
            string strJSRegster = CITAD.Common.clsCommon.fcnRegisterFunctionSIGN(pstrLogin_ID, pstrCI_ID, pstrGlobal_Trx_Date,
                hidESIGN_MESSAGE.ClientID, hidESIGN_CONTENT.ClientID, bSERV_CODE_Access); ;
            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", strJSRegster);
        }
        #endregion
        #region Culture info

        /// <summary>
        /// Runs before Page_Load and applies the session's language to the thread's culture. The
        /// '/' and ':' in the custom formats used by subShowRegWarningData are the culture's date
        /// and time separators, so this culture decides them. An unknown culture name throws and is
        /// rethrown with only its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {

                    string gstrLanguage = (string)Session["gstrLanguage"];

                    System.Globalization.CultureInfo ci = new CultureInfo(gstrLanguage);

                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;

                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;

                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion
    }
}
