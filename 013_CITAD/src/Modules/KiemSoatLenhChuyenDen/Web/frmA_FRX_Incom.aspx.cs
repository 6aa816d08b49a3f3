/*
 * Shows one incoming response to a fund-return request at a time, taken from an ordered list of
 * message keys kept in session, and lets the user approve it, move through the list or print it.
 * Page_Load rebuilds the session list wrapper on every request. On first load it may prepare
 * e-signing and then shows the first key; Previous and Next redisplay the neighbouring keys
 * through subLoadFRXDetail. subLoadFRXDetail joins the response to its original return request,
 * fills the form, and keeps the key and MAC in hidden fields, then enables Approve or Print from a
 * MAC check and the 15-character status string. Approval is passed to clsApproveTransaction with
 * those hidden values, and printing puts 58 report parameter names and values into session before
 * redirecting to the report viewer.
 */
using System;
using System.Collections;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using System.Collections.Generic;
using NHibernate;
using CITAD.Core.Domain;
using CITAD.Common;
using CITAD.Data;
using NumberToChar;
using CITAD.Controls;
using CITAD.Web;

namespace CITAD.Modules.KiemSoatLenhChuyenDen.Web
{
    public partial class frmA_FRX_Incom : System.Web.UI.Page
    {
        #region Private Variable
        /// <summary>
        /// Set on every request in Page_Load and true only when the environment control value is
        /// exactly "1". It controls both the e-sign setup on first load and the loading of
        /// signature data when a record can be approved.
        /// </summary>
        private bool USE_ESIGN;
        /// <summary>
        /// Wraps the ordered list of message keys stored under the session name "pstrTrxList".
        /// Page_Load creates it again on each request, so navigation, the position counter and the
        /// removal of keys with no row all act on that one shared list.
        /// </summary>
        private CITADSession objCITADSession;
        /// <summary>
        /// Asks the shared manager for its current session on every access instead of keeping one
        /// in this page.
        /// </summary>
        private ISession NHibernateSession
        {
            get
            {
                return NHibernateSessionManager.Instance.GetSession();
            }
        }
        private TBLFUND_RETURNXModule v_mdlTBLFUND_RETURNX = new TBLFUND_RETURNXModule();
        /// <summary>
        /// Record last loaded by subApprove. It is given the same object as the local record there,
        /// so reads of status, ID and process through this field after the update see the new
        /// values.
        /// </summary>
        private TBLFUND_RETURNX       v_tblTBLFRX = new TBLFUND_RETURNX();
        private TBLCI_LISTModule      v_mdlCI_LIST = new TBLCI_LISTModule();
        private TBLSERVICE_LISTModule v_mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
        #endregion

        #region Method
        /// <summary>
        /// The culture comes from session and defaults to "en-US" when none is stored. "en-US" is
        /// applied through the page's Culture and UICulture properties. Any other name is built
        /// into a CultureInfo and set on the current thread directly, so a name the CultureInfo
        /// constructor does not accept throws here.
        /// </summary>
        protected override void InitializeCulture()
        {
            String selectedLanguage = "en-US";
            if (Session["gstrLanguage"] != null)
            {
                selectedLanguage = (string)Session["gstrLanguage"];
            }
            if (selectedLanguage == "en-US")
            {
                this.Culture = selectedLanguage;
                this.UICulture = selectedLanguage;
            }
            else
            {
                System.Globalization.CultureInfo selectedCultureInfo = new System.Globalization.CultureInfo(selectedLanguage);
                System.Threading.Thread.CurrentThread.CurrentCulture = selectedCultureInfo;
                System.Threading.Thread.CurrentThread.CurrentUICulture = selectedCultureInfo;
            }
            base.InitializeCulture();
        }
        //Khoi tao gia tri Default cho control tren form
        private void subClearForm()
        {
            // Resets the display fields and disables Print before a record is shown. A key that
            // returns no row therefore leaves an empty form and not the previous record's data.
            // The interbank section is hidden here and is shown again only after the original
            // message's reference has been parsed. Exceptions are logged and rethrown.
            try
            {
                btnPrint.Enabled         = false;
                hidMsg_Key.Value         = "";
                txtTrx_Type.Text         = "";
                lblTrx_TypeName.Text     = "";
                txtO_CI_Code.Text        = "";
                lblO_CI_Name.Text        = "";
                txtR_CI_Code.Text        = "";
                lblR_CI_Name.Text        = "";
                txtO_Indirect_Code.Text  = "";
                lblO_Indirect_Name.Text  = "";
                txtR_Indirect_Code.Text  = "";
                lblR_Indirect_Name.Text  = "";
                txtSerial_NO.Text        = "";
                txtTrx_DateX.Text        = "";
                txtTrx_Date.Text         = "";
                txtUser_ID.Text          = "";
                txtTrxStatus.Text        = "";
                txtSerial_No_ORG.Text    = "";
                txtSD_TIME_ORG.Text      = "";
                txtAmount.Text           = "";
                txtReturn_Reason.Text    = "";
                txtSD_Name.Text          = "";
                txtSD_Accnt.Text         = "";
                txtSD_Code.Text          = "";
                txtRV_Accnt.Text         = "";
                txtRV_Name.Text          = "";
                txtRV_Code.Text          = "";
                lblRV_Code_Name.Text     = "";

                fdsInterbankMarket.Visible   = false;
                dtpTRX_Date.Text         = "";
                txtTrxType.Text          = "";
                lblTrxTypeName.Text      = "";
                txtLaiSuat.Text          = "";
                txtKyHan.Text            = "";
                txtCurrency2.Text        = "";
                lblCurrency.Text         = "";
                txtValuablePapers.Text   = "";
                lblValuablePapers.Text   = "";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmA_FRX_Incom.subClearForm", ex.Message);
                throw ex;
            }
        }
        //Format ngay LNH
        private string subFormatDateTime(string strDate)
        {
            // Converts compact digit strings by position. A 14-character value is read as
            // yyyyMMddHHmmss and an 8-character value as yyyyMMdd; for example "12345678" becomes
            // "78/56/1234". Null or any other length returns an empty string, so a malformed value
            // blanks the field and does not throw.
            if (strDate != null)
            {
                if (strDate.Length == 14)
                {
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0,4) + " " + 
                            strDate.Substring(8, 2) + ":" + strDate.Substring(10, 2) + ":" + strDate.Substring(12, 2);
                }
                else if (strDate.Length == 8)
                {
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);
                }
                else
                {
                    return "";
                }
            }
            else
            {
                return "";
            }
        }
        //Escape gia tri dua vao cau lenh truy van
        private string fcnEscapeSQL(object objValue)
        {
            // Doubles every single quote so the value can sit inside a quoted literal: "A'B"
            // becomes "A''B". A null argument becomes "" through Convert.ToString.
            return Convert.ToString(objValue).Replace("'", "''");
        }
        //Cau lenh SQL
        private string fcnCreateSQL(string strMsgKey)
        {
            // Produces one row that pairs the response with its original return request. The inner
            // join matches the four RET_ columns (serial, type, sending CI and date) to the return
            // table's own columns, so a response with no matching request returns no row and the
            // caller drops the key. The message key is the only input placed in the text, with its
            // quotes doubled.
            string strSQLCommand = "";
            strSQLCommand = "SELECT  TBLFUND_RETURNX.MSG_KEY AS MSG_KEY, ";
            strSQLCommand += "TBLFUND_RETURNX.APPR_IN_ID AS APPR_IN_ID, ";
            strSQLCommand += "TBLFUND_RETURNX.APPR_IN_TIME AS APPR_IN_TIME, ";
            strSQLCommand += "TBLFUND_RETURNX.TRX_TYPE AS TRX_TYPE, ";
            strSQLCommand += "TBLFUND_RETURNX.E_SIGN AS E_SIGN, ";
            strSQLCommand += "TBLFUND_RETURNX.O_CI_ID AS O_CI_ID, ";
            strSQLCommand += "TBLFUND_RETURNX.R_CI_ID AS R_CI_ID, ";
            strSQLCommand += "TBLFUND_RETURNX.APPR_TIME AS APPR_TIME, ";
            strSQLCommand += "TBLFUND_RETURNX.SERIAL_NO AS SERIAL_NO, ";
            strSQLCommand += "TBLFUND_RETURNX.TRX_DATE AS TRX_DATE, ";
            strSQLCommand += "TBLFUND_RETURNX.CREATE_TIME AS CREATE_TIME, ";
            strSQLCommand += "TBLFUND_RETURNX.APPR_ID AS APPR_ID, ";
            strSQLCommand += "TBLFUND_RETURNX.TRX_STATUS AS TRX_STATUS, ";
            strSQLCommand += "TBLFUND_RETURNX.PROCESS AS PROCESS, ";
            strSQLCommand += "TBLFUND_RETURNX.MAC AS MAC, ";
            strSQLCommand += "TBLFUND_RETURNX.REJECT_REASON AS REJECT_REASON, ";
            strSQLCommand += "TBLFUND_RETURN.O_CI_ID_ORG AS O_CI_ID_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.R_CI_ID_ORG AS R_CI_ID_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.AMOUNT_ORG AS AMOUNT_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.RETURN_REASON AS RETURN_REASON, ";
            strSQLCommand += "TBLFUND_RETURN.SERIAL_NO_ORG AS SERIAL_NO_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.SD_TIME_ORG AS SD_TIME_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.SD_NAME_ORG AS SD_NAME_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.SD_ACCNT_ORG AS SD_ACCNT_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.SD_CODE_ORG AS SD_CODE_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.O_INDIRECT_ORG AS O_INDIRECT_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.RV_NAME_ORG AS RV_NAME_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.RV_ACCNT_ORG AS RV_ACCNT_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.RV_CODE_ORG AS RV_CODE_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.TRX_DATE_ORG AS TRX_DATE_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.TRX_TYPE_ORG AS TRX_TYPE_ORG, ";
            strSQLCommand += "TBLFUND_RETURN.R_INDIRECT_ORG AS R_INDIRECT_ORG ";
            strSQLCommand += "FROM TBLFUND_RETURNX INNER JOIN ";
            strSQLCommand += "TBLFUND_RETURN ON TBLFUND_RETURNX.RET_SERIAL_NO = TBLFUND_RETURN.SERIAL_NO AND ";
            strSQLCommand += "TBLFUND_RETURNX.RET_TRX_TYPE = TBLFUND_RETURN.TRX_TYPE AND TBLFUND_RETURNX.RET_O_CI_ID = TBLFUND_RETURN.O_CI_ID AND ";
            strSQLCommand += "TBLFUND_RETURNX.RET_TRX_DATE = TBLFUND_RETURN.TRX_DATE ";
            strSQLCommand += "WHERE TBLFUND_RETURNX.MSG_KEY = '" + fcnEscapeSQL(strMsgKey) + "'";
            return strSQLCommand;
        }
        //Duyet yeu cau hoan chuyen
        private void subApprove()
        {
            // Uses its own module instance and transaction, not the field. Everything from reading
            // the record to writing the audit entry is committed together. Any exception rolls the
            // whole unit back and is only logged, with no message shown to the user.
            TBLFUND_RETURNXModule v_mdlTBLFUND_RETURNX = new TBLFUND_RETURNXModule();
            v_mdlTBLFUND_RETURNX.BeginTransaction();
            try
            {
                TBLFUND_RETURNX v_tblFRX = new TBLFUND_RETURNX();
                v_tblFRX = v_mdlTBLFUND_RETURNX.GetById(hidMsg_Key.Value, true);
                if (v_tblFRX == null)
                {
                    return;
                }
                v_tblTBLFRX = v_tblFRX;
                // hidMAC holds the MAC the row had when the form was filled. If the stored MAC now
                // differs, the record has changed since it was shown, so approval is refused,
                // Approve is disabled and the current status is displayed.
                if (hidMAC.Value != v_tblFRX.MAC)
                {
                    btnApprove.Enabled = false;
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(v_tblFRX.ID, "TBLFUND_RETURNX");
                    return;
                }
                // Only the sixth character of the 15-character status is set to "1" and the other
                // 14 are kept: "000000000000000" becomes "000001000000000". subLoadFRXDetail
                // enables Print when that same position is "1". A status shorter than 15
                // characters makes Substring throw, and the transaction is rolled back.
                v_tblFRX.TRX_STATUS = v_tblTBLFRX.TRX_STATUS.Substring(0, 5) + "1" + v_tblTBLFRX.TRX_STATUS.Substring(6, 9);
                v_tblFRX.PROCESS = (short?)7;//S1:Kiem soat lenh chuyen den
                v_tblFRX.APPR_IN_ID = (string)Session["gstrLoginID"];
                // The approval time is the application's CI date string followed by the server
                // clock time as HHmmss.
                v_tblFRX.APPR_IN_TIME = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                v_mdlTBLFUND_RETURNX.SaveOrUpdate(v_tblFRX);
                v_mdlTBLFUND_RETURNX.Flush();
                // The new MAC is built from the updated status, process, approver and approval
                // time, so it must come after those assignments. It covers the same fields that
                // subLoadFRXDetail later passes to fcnCheckMAC, and it is saved a second time so
                // the stored row carries it.
                v_tblFRX.MAC = clsCommon.fcnCreateMAC(clsCommon.fcnMakeMessage(v_tblTBLFRX.ID), v_tblTBLFRX.TRX_STATUS, (int)v_tblTBLFRX.PROCESS.Value, v_tblFRX.APPR_IN_ID, v_tblFRX.APPR_IN_TIME);
                v_mdlTBLFUND_RETURNX.SaveOrUpdate(v_tblFRX);
                // The audit entry records the new status and MAC inside the same transaction, so
                // it is rolled back with the update if any step fails before Commit.
                clsCommon.fcnAudit(v_tblTBLFRX.ID,
                            v_tblTBLFRX.O_CI_ID.Value,
                            (string)Session["gstrLoginID"],
                            Int64.Parse("4"),
                            (string)Application["gstrCI_Date"],
                            v_tblTBLFRX.TRX_STATUS,
                            v_tblTBLFRX.MAC,
                            clsCommon.fcnMakeMessage(v_tblTBLFRX.ID),
                            v_tblTBLFRX.MSG_REASON,
                            "F",
                            v_tblTBLFRX.PROCESS.Value,
                            v_tblTBLFRX.SERIAL_NO,
                            v_tblTBLFRX.TRX_DATE,
                            v_tblTBLFRX.TRX_TYPE);
                v_mdlTBLFUND_RETURNX.Commit();
                // Approve is disabled after a successful commit so the same rendering cannot
                // submit this record again.
                btnApprove.Enabled = false;
            }
            catch (Exception ex)
            {
                v_mdlTBLFUND_RETURNX.Rollback();
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmA_FRX_Incom.subApprove", ex.Message);
            }
        }
        //Bam nut quay lai
        private void subPrevious()
        {
            try
            {
                // Gets the key before the one shown now. If that is an empty string while the list
                // still has entries, it uses the first key instead. An empty list leaves the form
                // unchanged.
                string strPreValue = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim());
                if (strPreValue.Length == 0 && objCITADSession.Count > 0)
                {
                    strPreValue = objCITADSession.Item(0);
                }
                if (strPreValue.Length > 0)
                {
                    subLoadFRXDetail(strPreValue);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmA_FRX_Incom.subPrevious", ex.Message);
                throw ex;
            }
        }
        //Bam nut tiep
        private void subNext()
        {
            try
            {
                // Same rule as subPrevious but moving forward: an empty result with a non-empty
                // list goes back to the first key.
                string strNextValue = objCITADSession.NextItem(hidMsg_Key.Value.Trim());
                if (strNextValue.Length == 0 && objCITADSession.Count > 0)
                {
                    strNextValue = objCITADSession.Item(0);
                }
                if (strNextValue.Length > 0)
                {
                    subLoadFRXDetail(strNextValue);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmA_FRX_Incom.subNext", ex.Message);
                throw ex;
            }
        }
        //Cap nhat giao dien
        private void subUpdateUI()
        {
            try
            {
                // Both navigation buttons follow one rule and are enabled only when the list holds
                // more than one key. With a count of 1 both are disabled.
                btnNext.Enabled = btnPrevious.Enabled = objCITADSession.Count > 1;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmA_FRX_Incom.subUpdateUI", ex.Message);
                throw ex;
            }
        }
        //Load thong tin ban ghi yeu cau goi ra
        private void subLoadFRXDetail(string strMsgKey)
        {
            try
            {
                // Clearing first means that an early return or an exception leaves a blank form
                // rather than a mix of two records' data.
                subClearForm();
                string strSQL = fcnCreateSQL(strMsgKey);
                clsDAL cls = new clsDAL();
                DataSet ds = cls.fcnExecQuery(strSQL);
                // When the join finds nothing, the key is removed from the session list so later
                // navigation skips it. hidMsg_Key keeps the "" set by subClearForm.
                if (ds.Tables[0].Rows.Count == 0)
                {
                    objCITADSession.Remove(strMsgKey);
                    return;
                }
                // The key is stored before any lookups, so Approve, Print and navigation refer to
                // this record even if a later step throws.
                hidMsg_Key.Value = strMsgKey;
                //Loai ban tin
                TBLSERVICE_LIST v_tblSV_LST = v_mdlTBLSERVICE_LIST.GetById(ds.Tables[0].Rows[0]["TRX_TYPE"].ToString());
                txtTrx_Type.Text = v_tblSV_LST.SERV_CODE;
                lblTrx_TypeName.Text = clsCommon.fcnGetServiceNameByID(ds.Tables[0].Rows[0]["TRX_TYPE"].ToString());
                //Nguoi ky yeu cau hoan chuyen
                TBLCI_LIST v_tblCI_LIST = v_mdlCI_LIST.GetById(Int64.Parse(ds.Tables[0].Rows[0]["O_CI_ID"].ToString()));
                txtO_CI_Code.Text = v_tblCI_LIST.CI_CODE;
                lblO_CI_Name.Text = v_tblCI_LIST.CI_NAME;
                // This captured MAC is posted back by btnApprove_Click, and subApprove compares it
                // with the stored one to detect changes made after the record was displayed.
                hidMAC.Value = ds.Tables[0].Rows[0]["MAC"].ToString();
                //Noi nhan yeu cau hoan chuyen
                v_tblCI_LIST = v_mdlCI_LIST.GetById(Int64.Parse(ds.Tables[0].Rows[0]["R_CI_ID"].ToString()));
                txtR_CI_Code.Text = v_tblCI_LIST.CI_CODE;
                lblR_CI_Name.Text = v_tblCI_LIST.CI_NAME;
                //Ngay ky
                txtSD_TIMEX.Text = subFormatDateTime(ds.Tables[0].Rows[0]["APPR_TIME"].ToString());
                //So hieu yeu cau
                txtSerial_NO.Text = ds.Tables[0].Rows[0]["SERIAL_NO"].ToString();
                //Ngay yeu cau hoan chuyen
                txtTrx_Date.Text = subFormatDateTime(ds.Tables[0].Rows[0]["TRX_DATE"].ToString());
                //Ngay tao
                txtTrx_DateX.Text = subFormatDateTime(ds.Tables[0].Rows[0]["CREATE_TIME"].ToString());
                // When PROCESS is 8 the user shown is APPR_ID, and for any other process it is
                // APPR_IN_ID. A null column leaves the field empty.
                if (int.Parse(ds.Tables[0].Rows[0]["PROCESS"].ToString()) == 8)//S2:Kiem soat tra loi hoan chuyen
                {
                    if (ds.Tables[0].Rows[0]["APPR_ID"] != DBNull.Value)
                    {
                        txtUser_ID.Text = ds.Tables[0].Rows[0]["APPR_ID"].ToString();
                    }
                }
                else
                {
                    if (ds.Tables[0].Rows[0]["APPR_IN_ID"] != DBNull.Value)
                    {
                        txtUser_ID.Text = ds.Tables[0].Rows[0]["APPR_IN_ID"].ToString();
                    }
                }
                txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(ds.Tables[0].Rows[0]["MSG_KEY"].ToString(), "TBLFUND_RETURNX");
                // The first two characters of the key select the radio buttons. "LE" or "HE" shows
                // acceptance with an empty reason, and "LT" or "HT" shows rejection with
                // REJECT_REASON. Any other prefix leaves the buttons as they were. A key shorter
                // than two characters throws and ends in the generic error message.
                if (ds.Tables[0].Rows[0]["MSG_KEY"].ToString().Substring(0, 2) == "LE" || ds.Tables[0].Rows[0]["MSG_KEY"].ToString().Substring(0, 2) == "HE")//Hoan chuyen dien tu (LEXX) || Hoan chuyen co TK (HEXX)
                {
                    rdbAccept.Checked = true;
                    rdbReject.Checked = false;
                    txtReject_Reason.Text = "";
                }
                else if (ds.Tables[0].Rows[0]["MSG_KEY"].ToString().Substring(0, 2) == "LT" || ds.Tables[0].Rows[0]["MSG_KEY"].ToString().Substring(0, 2) == "HT")//Hoan chuyen dien tu (LTXX) || Hoan chuyen co TK (HTXX)
                {
                    rdbReject.Checked = true;
                    rdbAccept.Checked = false;
                    txtReject_Reason.Text = ds.Tables[0].Rows[0]["REJECT_REASON"].ToString();
                }
                //Noi gui yeu cau hoan chuyen
                v_tblCI_LIST = v_mdlCI_LIST.GetById(Int64.Parse(ds.Tables[0].Rows[0]["O_CI_ID_ORG"].ToString()));
                txtSD_CI_CODE_ORG.Text = v_tblCI_LIST.CI_CODE;
                lblSD_CI_ORG_Name.Text = v_tblCI_LIST.CI_NAME;
                //Noi nhan yeu cau hoan chuyen
                v_tblCI_LIST = v_mdlCI_LIST.GetById(Int64.Parse(ds.Tables[0].Rows[0]["R_CI_ID_ORG"].ToString()));
                txtRV_CI_Code_ORG.Text = v_tblCI_LIST.CI_CODE;
                lblRV_CI_ORG_Name.Text = v_tblCI_LIST.CI_NAME;
                txtAmount.Text = clsCommon.fcnFomatAmount(ds.Tables[0].Rows[0]["AMOUNT_ORG"].ToString());
                txtReturn_Reason.Text = ds.Tables[0].Rows[0]["RETURN_REASON"].ToString();
                txtSerial_No_ORG.Text = ds.Tables[0].Rows[0]["SERIAL_NO_ORG"].ToString();
                txtSD_TIME_ORG.Text = subFormatDateTime(ds.Tables[0].Rows[0]["SD_TIME_ORG"].ToString());
                txtSendingTime.Text = subFormatDateTime(ds.Tables[0].Rows[0]["SD_TIME_ORG"].ToString());
                txtSD_Name.Text = ds.Tables[0].Rows[0]["SD_NAME_ORG"].ToString();
                txtSD_Accnt.Text = ds.Tables[0].Rows[0]["SD_ACCNT_ORG"].ToString();
                txtSD_Code.Text = ds.Tables[0].Rows[0]["SD_CODE_ORG"].ToString();
                txtO_Indirect_Code.Text = ds.Tables[0].Rows[0]["O_INDIRECT_ORG"].ToString();
                lblO_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCICode(ds.Tables[0].Rows[0]["O_INDIRECT_ORG"].ToString());
                txtRV_Name.Text = ds.Tables[0].Rows[0]["RV_NAME_ORG"].ToString();
                txtRV_Accnt.Text = ds.Tables[0].Rows[0]["RV_ACCNT_ORG"].ToString();
                string strCode = "";
                strCode = ds.Tables[0].Rows[0]["RV_CODE_ORG"].ToString();
                // A non-empty RV_CODE_ORG is matched against CI codes. A match shows that CI's
                // code and name; no match shows the raw code with an empty name. An empty code
                // leaves both fields cleared.
                if (strCode + "" != "")
                {
                    TBLCI_LISTModule v_tblCI_LISTModule = new TBLCI_LISTModule();
                    IList<TBLCI_LIST> CollTBLCI_LIST = v_tblCI_LISTModule.GetByQueryString("FROM " + 
                                                                                            typeof(TBLCI_LIST).Name + 
                                                                                            " WHERE CI_CODE = '" + 
                                                                                            fcnEscapeSQL(strCode) + "'");
                    if (CollTBLCI_LIST.Count > 0)
                    {
                        TBLCI_LIST v_objAgent = CollTBLCI_LIST[0];
                        txtRV_Code.Text = v_objAgent.CI_CODE;
                        lblRV_Code_Name.Text = v_objAgent.CI_NAME;
                    }
                    else
                    {
                        txtRV_Code.Text = strCode;
                        lblRV_Code_Name.Text = "";
                    }
                }
                //Thong tin message goc
                string strQueryOrgMsg = "FROM TBLTRANSACTIONMSG_ORG WHERE SERIAL_NO = '" + 
                                        fcnEscapeSQL(ds.Tables[0].Rows[0]["SERIAL_NO_ORG"].ToString()) + "' AND O_CI_ID = '" + 
                                        fcnEscapeSQL(ds.Tables[0].Rows[0]["O_CI_ID_ORG"].ToString()) + 
                                        "' AND TRX_DATE = '" + fcnEscapeSQL(ds.Tables[0].Rows[0]["TRX_DATE_ORG"].ToString()) + 
                                        "' AND TRX_TYPE = '" + fcnEscapeSQL(ds.Tables[0].Rows[0]["TRX_TYPE_ORG"].ToString()) + "' ";
                IList<TBLTRANSACTIONMSG_ORG> collTRANSACTIONMSG_ORG = 
                            new TBLTRANSACTIONMSG_ORGModule().GetByQueryString(strQueryOrgMsg);
                if (collTRANSACTIONMSG_ORG.Count > 0)
                {
                    TBLTRANSACTIONMSG_ORG obj = collTRANSACTIONMSG_ORG[0];
                    if (obj.OPERT2 + "" != "")//De xac pelroro DVTT hay Ngan hang thuong mai
                    {
                        var v_tbl002 = new TBLOPERATION2Module().GetById(obj.OPERT2.ToString());
                        if (v_tbl002 == null)
                        {// Neu ko nam trong bang tham chieu DVTT thi luc do la NHTM
                            // REFERENCE is read by fixed positions. Characters 0–7 are a ddMMyyyy
                            // date shown as dd/MM/yyyy, 8–12 go to txtLaiSuat, 13–16 to txtKyHan,
                            // 17–18 are a currency ID, and 19 to the end are an ID used only for
                            // type "902". A reference shorter than 19 characters throws and ends
                            // in the generic error.
                            string strReference = obj.REFERENCE;
                            string strDate      = strReference.Substring(0, 8);
                            dtpTRX_Date.Text    = strDate.Substring(0, 2) + "/" + strDate.Substring(2, 2) + "/" + strDate.Substring(4, 4);
                            TBLTRX_TYPEModule v_mdlTBLTRX_TYPE = new TBLTRX_TYPEModule();
                            //Loai GD
                            TBLTRX_TYPE v_tblTRX_TYPE = v_mdlTBLTRX_TYPE.GetById(obj.OPERT2.ToString());
                            txtTrxType.Text = v_tblTRX_TYPE.ID;
                            // The session language must be set at this point. "en-US" selects
                            // NAME_E and any other value selects NAME_V.
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTrxTypeName.Text = v_tblTRX_TYPE.NAME_E;
                            }
                            else
                            {
                                lblTrxTypeName.Text = v_tblTRX_TYPE.NAME_V;
                            }
                            txtLaiSuat.Text = strReference.Substring(8, 5);
                            txtKyHan.Text = strReference.Substring(13, 4);

                            TBLCURRENCYModule v_mdlTBLCURRENCY = new TBLCURRENCYModule();
                            TBLCURRENCY v_tblTBLCURRENCY = v_mdlTBLCURRENCY.GetById(strReference.Substring(17, 2));
                            txtCurrency2.Text = v_tblTBLCURRENCY.ID;
                            lblCurrency.Text = v_tblTBLCURRENCY.CURRENCY;

                            if (v_tblTRX_TYPE.ID.Equals("902"))
                            {
                                TBLVALUABLE_PAPERSModule v_mdlVAL = new TBLVALUABLE_PAPERSModule();
                                TBLVALUABLE_PAPERS v_tblVAL = v_mdlVAL.GetById(
                                    strReference.Substring(19, strReference.Length - 19));
                                txtValuablePapers.Text = v_tblVAL.ID;
                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblValuablePapers.Text = v_tblVAL.NAME_E;
                                }
                                else
                                {
                                    lblValuablePapers.Text = v_tblVAL.NAME_V;
                                }
                            }

                            fdsInterbankMarket.Visible = true;
                        }
                        else
                        {
                            fdsInterbankMarket.Visible = false;
                        }
                    }
                }
                txtR_Indirect_Code.Text = ds.Tables[0].Rows[0]["R_INDIRECT_ORG"].ToString();
                lblR_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCICode(ds.Tables[0].Rows[0]["R_INDIRECT_ORG"].ToString());
                // The counter is one-based: the key at index 2 in a list of 5 shows "3/5".
                lblTotal.Text = (objCITADSession.IndexOf(strMsgKey) + 1) + "/" + objCITADSession.Count;
                //Xac pelroro trang thai cac nut
                subUpdateUI();
                //Kiem tra duyet mac hay khong
                if (!clsCommon.fcnCheckMAC(ds.Tables[0].Rows[0]["MSG_KEY"].ToString(),
                                            ds.Tables[0].Rows[0]["TRX_STATUS"].ToString(),
                                            (int)short.Parse(ds.Tables[0].Rows[0]["PROCESS"].ToString()),
                                            ds.Tables[0].Rows[0]["MAC"].ToString(),
                                            ds.Tables[0].Rows[0]["APPR_IN_ID"].ToString(),
                                            ds.Tables[0].Rows[0]["APPR_IN_TIME"].ToString()))
                {
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(strMsgKey, "TBLFUND_RETURNX");
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                    btnApprove.Enabled = false;
                    return;
                }
                //Xac pelroro trang thai nut duyet
                if (ds.Tables[0].Rows[0]["TRX_STATUS"].ToString() == "000000000000000")
                {
                    btnApprove.Enabled = true;
                    if (USE_ESIGN && Session["ESIGN_IS_APPROVE"] != null && (int)Session["ESIGN_IS_APPROVE"] == 1)
                    {
                        fcnINIT_VALID_ESIGN_INFO(ds.Tables[0].Rows[0]["MSG_KEY"].ToString(), ds.Tables[0].Rows[0]["E_SIGN"].ToString());
                    }
                }
                else
                {
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(strMsgKey, "TBLFUND_RETURNX");
                    btnApprove.Enabled = false;
                }
                // Print depends only on the sixth status character, the one subApprove sets to
                // "1". This does not depend on the Approve branch above.
                if (ds.Tables[0].Rows[0]["TRX_STATUS"].ToString().Substring(5, 1) == "1")
                {
                    btnPrint.Enabled = true;
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmA_FRX_Incom.subLoadFRXDetail", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        //In lenh hoan chuyen
        private void fcnPrint()
        {
            try
            {
                // Works from the current hidden key and reloads everything from the database, not
                // from the form. It follows three records: the response, its return request
                // (matched by RET_ date, sending CI and serial), and the original payment message
                // (matched by the request's original date, CI and serial). Any missing record
                // shows a message and stops before anything is put into session.
                TBLFUND_RETURNXModule v_mdlfrx = new TBLFUND_RETURNXModule();
                TBLFUND_RETURNX v_frx = new TBLFUND_RETURNX();
                v_frx = v_mdlfrx.GetById(hidMsg_Key.Value);
                if (v_frx == null)
                {
                    MessageBox1.Show("Không tồn tại lệnh trả lời hoàn chuyển.");
                    return;
                }
                TBLFUND_RETURNModule v_mdlfr = new TBLFUND_RETURNModule();
                var colfr = new List<TBLFUND_RETURN>();
                string strsql = "";
                strsql += " FROM TBLFUND_RETURN ";
                strsql += " WHERE TRX_DATE = '" + fcnEscapeSQL(v_frx.RET_TRX_DATE) + "'";
                strsql += "   AND O_CI_ID = " + v_frx.RET_O_CI_ID;
                strsql += "   AND SERIAL_NO = '" + fcnEscapeSQL(v_frx.RET_SERIAL_NO) + "'";
                colfr = v_mdlfr.GetByQueryString(strsql);
                if (colfr.Count == 0)
                {
                    MessageBox1.Show("Không tồn tại lệnh hoàn chuyển gốc");
                    return;
                }
                TBLFUND_RETURN v_fr = new TBLFUND_RETURN();
                v_fr = colfr[0];
                TBLTRANSACTIONMSG_ORGModule v_morg = new TBLTRANSACTIONMSG_ORGModule();
                string strsqlmorg = "FROM TBLTRANSACTIONMSG_ORG WHERE " + 
                                    " TRX_DATE = '" + fcnEscapeSQL(v_fr.TRX_DATE_ORG) + 
                                    "' AND O_CI_ID = '" + fcnEscapeSQL(v_fr.O_CI_ID_ORG) + 
                                    "' AND SERIAL_NO = '" + fcnEscapeSQL(v_fr.SERIAL_NO_ORG) + "'";
                var colORG = v_morg.GetByQueryString(strsqlmorg);
                if (colORG.Count == 0)
                {
                    MessageBox1.Show("Khong ton tai lenh chuyen tien goc SERIAL_NO " + v_fr.SERIAL_NO_ORG);
                    return;
                }
                TBLTRANSACTIONMSG_ORG v_morgp = colORG[0];
                // theme holds the report parameter names, and value holds the value for the same
                // index, so both arrays must stay 58 long and aligned. Indexes 0–24 and 48 carry
                // label texts, 25–47 carry record data, and 49–57 mix response fields, labels and
                // two form codes.
                string[] theme = new string[58];
                string[] value = new string[58];
                theme[0] = "prThanhToanDienTuLienNganHang";
                theme[1] = "prSoHieuGiaoDich";
                theme[2] = "prNgayLap";
                theme[3] = "prGioLap";
                theme[4] = "prNganHangGuiLenh";
                theme[5] = "prLyDo";
                theme[6] = "prCacThongTinGiaoDichGoc";
                theme[7] = "prSoHieuGiaoDich_Goc";
                theme[8] = "prNganHangGui_Goc";
                theme[9] = "prNganHangNhan_Goc";
                theme[10] = "prNguoiPhatLenh_Goc";
                theme[11] = "prNguoiPhatLenh_CMND";
                theme[12] = "prNguoiPhatLenh_TaiKhoan";
                theme[13] = "prNguoiNhanLenh_Goc";
                theme[14] = "prNguoiNhanLenh_CMND";
                theme[15] = "prNguoiNhanLenh_TaiKhoan";
                theme[16] = "prSoTienBangSo";
                theme[17] = "prSoTienBangChu";
                theme[18] = "prNgayLap_Goc";
                theme[19] = "prGioLap_Goc";
                theme[20] = "prNguoiPhatLenh_NganHang";
                theme[21] = "prNguoiNhanLenh_NganHang";
                theme[22] = "prKeToan";
                theme[23] = "prTPKeToan";
                theme[24] = "prChuTaiKhoan";
                theme[25] = "prvSoHieuGiaoDich";
                theme[26] = "prvNgayLap";
                theme[27] = "prvGioLap";
                theme[28] = "prvNganHangGuiLenh";
                theme[29] = "prvLyDo";
                theme[30] = "prvSoHieuGiaoDich_Goc";
                theme[31] = "prvNganHangGui_Goc";
                theme[32] = "prvNganHangNhan_Goc";
                theme[33] = "prvNguoiPhatLenh_Goc";
                theme[34] = "prvNguoiPhatLenh_CMND";
                theme[35] = "prvNguoiPhatLenh_TaiKhoan";
                theme[36] = "prvNguoiNhanLenh_Goc";
                theme[37] = "prvNguoiNhanLenh_CMND";
                theme[38] = "prvNguoiNhanLenh_TaiKhoan";
                theme[39] = "prvSoTienBangSo";
                theme[40] = "prvSoTienBangChu";
                theme[41] = "prvNgayLap_Goc";
                theme[42] = "prvGioLap_Goc";
                theme[43] = "prvNguoiPhatLenh_NganHang";
                theme[44] = "prvNguoiNhanLenh_NganHang";
                theme[45] = "prvKeToan";
                theme[46] = "prvTPKeToan";
                theme[47] = "prvChuTaiKhoan";
                theme[48] = "prLenhYeuCauHoanChuyen";
                theme[49] = "prCoTraLoi";
                theme[50] = "prTitleTraLoi";
                theme[51] = "prLyDoTuChoi";
                theme[52] = "prlblLyDoTuChoi";
                theme[53] = "prlblNoiDungYeuCau";
                theme[54] = "prNgayLapTL";
                theme[55] = "prGioLapTL";
                value[0] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
                value[1] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
                value[2] = clsCommon.fcnGetMessage("rptNgayGioLap");
                value[3] = clsCommon.fcnGetMessage("rptGioLap");
                value[4] = clsCommon.fcnGetMessage("rptNganHangGui");
                if (clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc") != null)
                {
                    value[6] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");
                }
                else
                {
                    value[6] = "";
                }
                value[7] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
                value[8] = clsCommon.fcnGetMessage("rptNganHangGui");
                value[9] = clsCommon.fcnGetMessage("rptNganHangNhan");
                value[10] = clsCommon.fcnGetMessage("rptNguoiPhatLenh");
                value[11] = clsCommon.fcnGetMessage("rptDiaChi");
                value[12] = clsCommon.fcnGetMessage("rptTaiKhoan");
                value[13] = clsCommon.fcnGetMessage("rptNguoiNhanLenh");
                value[14] = clsCommon.fcnGetMessage("rptDiaChi");
                value[15] = clsCommon.fcnGetMessage("rptTaiKhoan");
                value[16] = clsCommon.fcnGetMessage("rptSoTienBangSo");
                value[17] = clsCommon.fcnGetMessage("rptSoTienBangChu");
                value[18] = clsCommon.fcnGetMessage("rptThoiDiemTrungTamXL");
                value[19] = clsCommon.fcnGetMessage("rptNgayGioLap");
                value[20] = clsCommon.fcnGetMessage("rptTaiNganHang");
                value[21] = clsCommon.fcnGetMessage("rptTaiNganHang");
                value[22] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
                value[24] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();
                value[5] = clsCommon.fcnGetMessage("rptLyDo");
                value[23] = clsCommon.fcnGetMessage("rptTruongPhongKeToan").ToUpper();
                value[48] = clsCommon.fcnGetMessage("rptYeuCauHoanChuyen").ToUpper();
                value[25] = v_fr.SERIAL_NO;
                value[26] = clsCommon.fcnShortDateExact(v_fr.TRX_DATE).ToString("dd/MM/yyyy");
                // The time printed at index 27 is the server clock time when printing, not a
                // stored time.
                value[27] = System.DateTime.Now.ToString("HH:mm:ss");
                value[28] = clsCommon.fcnGetCICodeCIName_ByID(v_fr.O_CI_ID.ToString());
                value[29] = v_fr.RETURN_REASON;
                value[30] = v_fr.SERIAL_NO_ORG;
                value[31] = clsCommon.fcnGetCICodeCIName_ByID(v_fr.O_CI_ID_ORG.ToString());
                value[32] = clsCommon.fcnGetCICodeCIName_ByID(v_fr.R_CI_ID_ORG.ToString());
                value[33] = v_fr.SD_NAME_ORG;
                value[34] = v_morgp.SD_ADDR;
                value[35] = v_fr.SD_ACCNT_ORG;
                value[36] = v_fr.RV_NAME_ORG;
                value[37] = v_morgp.RV_ADDR;
                value[38] = v_fr.RV_ACCNT_ORG;
                value[39] = clsCommon.fcnFomatAmount(v_fr.AMOUNT_ORG);
                // How the amount is written in words depends on the session language. "vi-VN" uses
                // the default language of the converter with " đồng" appended; any other value
                // uses "ENGLISH" with " VNĐ" appended.
                if (Session["gstrlanguage"].ToString() == "vi-VN")
                {
                    value[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(v_fr.AMOUNT_ORG)) + " đồng";
                }
                else
                {
                    value[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(v_fr.AMOUNT_ORG, "ENGLISH")) + " VNĐ";
                }
                value[41] = clsCommon.fcnShortDateExact(v_fr.TRX_DATE_ORG).ToString("dd/MM/yyyy");
                // An empty original creation time leaves index 42 blank and is not passed to the
                // date parser.
                if (v_morgp.CREATE_TIME + "" != "")
                {
                    value[42] = clsCommon.fcnDateExact(v_morgp.CREATE_TIME).ToString("HH:mm:ss");
                }
                else
                {
                    value[42] = "";
                }

                value[43] = clsCommon.fcnGetCICodeCIName_ByID(v_morgp.O_INDIRECT_ID.ToString());
                value[44] = clsCommon.fcnGetCICodeCIName_ByID(v_morgp.R_INDIRECT_ID.ToString());
                value[45] = "";
                value[46] = "";
                value[47] = "";
                value[49] = "COTRALOI";//co tra loi duyet chap nhan hoac tu choi roi
                TBLSERVICE_LISTModule v_mdlSVRL = new TBLSERVICE_LISTModule();
                TBLSERVICE_LIST v_svrl = new TBLSERVICE_LIST();
                // The service query only decides whether this block runs. The record actually used
                // is read again by ID from the response's TRX_TYPE, and the second character of
                // its SERV_CODE sets the title. "E" gives the acceptance text with an empty
                // reason, "T" gives the rejection text with REJECT_REASON, and any other character
                // leaves indexes 50 and 51 unset.
                string strsql1 = "FROM TBLSERVICE_LIST WHERE TRX_TYPE='" + fcnEscapeSQL(v_frx.TRX_TYPE) + "'";
                var colsvrl = v_mdlSVRL.GetByQueryString(strsql1);
                if (colsvrl.Count > 0)
                {
                    v_svrl = colsvrl[0];
                    v_svrl = v_mdlSVRL.GetByUniqueField("ID", v_frx.TRX_TYPE);
                    switch (v_svrl.SERV_CODE.Substring(1, 1).ToUpper())
                    {
                        case "E":
                            value[50] = clsCommon.fcnGetMessage("rptChapNhan").ToUpper();
                            value[51] = "";
                            break;
                        case "T":
                            value[50] = clsCommon.fcnGetMessage("rptTuChoi").ToUpper();
                            value[51] = v_frx.REJECT_REASON.ToString();
                            break;
                    }
                }
                string strTime = v_frx.CREATE_TIME.ToString();
                // Only a 14-character creation time is formatted, as dd/MM/yyyy HH:mm:ss at index
                // 54; otherwise 54 and 55 are blanked. Index 55 is not set in the first branch and
                // receives "" from the loop below.
                if (strTime.Length == 14)
                {
                    value[54] = clsCommon.fcnDateExact(strTime).ToString("dd/MM/yyyy HH:mm:ss");
                }
                else
                {
                    value[54] = "";
                    value[55] = "";
                }
                value[52] = clsCommon.fcnGetMessage("rptLyDoTuChoi");
                value[53] = clsCommon.fcnGetMessage("rptNoiDungYeuCau");
                theme[56] = "prMau06";
                theme[57] = "prMau07";
                value[56] = "TTLNH-06";
                value[57] = "TTLNH-07";
                
                // Indexes that were never assigned, such as 55 or 50–51 in the cases above, are
                // changed from null to "" so the report gets no null values.
                for (int i = 0; i < value.Length; i++)
                {
                    if (value[i] == null)
                    {
                        value[i] = "";
                    }
                }

                // The report viewer takes the report file name and both arrays from these session
                // entries. BACKURL holds this page's full URL.
                Session["TenBaoCao"] = "rptHoanChuyen.rpt";
                Session["TenPara"] = theme;
                Session["GiaTriPara"] = value;
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmA_FRX_Incom.fcnPrint", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        #endregion

        #region DLC_Event
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // These two values are set on every request, including postbacks, so the click
                // handlers can use them. The e-sign setup and the display of the first key happen
                // only on first load; after that, the current record is known from the posted-back
                // hidMsg_Key.
                USE_ESIGN = (clsCommon.fcnGetENVControl("ESGNCHK") == "1");
                objCITADSession = new CITADSession("pstrTrxList");
                if (!Page.IsPostBack)
                {
                    if (USE_ESIGN)
                    {
                        fcnInitESIGN_FUNCTION_INCOME();
                    }
                    if (objCITADSession.Count > 0)
                    {
                        subLoadFRXDetail(objCITADSession.Item(0));
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmA_FRX_Incom.Page_Load", ex.Message);
                throw ex;
            }
        }

        protected void btnApprove_Click(object sender, EventArgs e)
        {
            clsApproveTransaction v_cls = new clsApproveTransaction();
            string strErrMsg = "";
            try
            {
                // Approval is delegated with the key, the MAC captured at display, the serial, the
                // user, and the e-sign result flag and signed message from hidden fields. The call
                // counts as failed if it returns false or sets any error text, and that text is
                // shown. On success the record is reloaded so the status, buttons and counter show
                // the new state. Exceptions show MSG001 without logging.
                if (!v_cls.fcnApproveINCOME(hidMsg_Key.Value.Trim(), hidMAC.Value, txtSerial_NO.Text, Session["gstrLoginID"].ToString(), hidRESULT_VALID_ESIGN.Value, out strErrMsg, hidESIGN_MESSAGE.Value) || strErrMsg != "")
                {
                    MessageBox1.Show(strErrMsg);
                }
                else
                {
                    subLoadFRXDetail(hidMsg_Key.Value);
                }
            }
            catch (Exception)
            {
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPrevious();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // The session list is disposed before returning to the list page. Redirect with false
            // lets the current request finish and does not end it at once.
            objCITADSession.Dispose();
            Response.Redirect("frmApprove_TrxIncom.aspx", false);
        }
        #endregion

        protected void btnPrint_Click(object sender, EventArgs e)
        {
            fcnPrint();
        }

        private void fcnInitESIGN_FUNCTION_INCOME()
        {
            //Get Approve Function
            string strUserId = (string)Session["gstrLoginID"];
            string strCIId = (string)Application["gstrCI_ID"];
            string strCIDate = (string)Application["gstrCI_Date"];
            // The approval-rights result is fetched only when nothing is cached under
            // ESIGN_IS_APPROVE. Later loads in the same session reuse the cached code.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int i_intResCode = clsCommon.fcnIsApprove_ESIGN(strUserId, strCIId);
                Session["ESIGN_IS_APPROVE"] = i_intResCode;
            }
            // Codes -1 to -5 each show their own warning. Other codes fall through with no
            // message.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    //Username khong ton tai trong Session
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Warning);
                    break;
                case -2:
                    //Username khong co quyen duyet lenh
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Warning);
                    break;
                case -3:
                    //Chua cau hinh IP stations can duyet
                    MessageBox1.Show("MSG277: " + clsCommon.fcnGetMessage("MSG277"), MessageBoxType.Warning);
                    break;
                case -4:
                    //Khong ton tai Session nay
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Warning);
                    break;
                case -5:
                    //Session User het han
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Warning);
                    break;
            }
            // Any code other than 1, whether listed above or not, sets Approve's onclick to return
            // false, so the browser cancels the click.
            if ((int)Session["ESIGN_IS_APPROVE"] != 1)
            {
                this.btnApprove.Attributes.Add("onclick", "return false");
                return;
            }
            //Client Script
            ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", CITAD.Common.clsCommon.fcnGetIKEY_OBJECT(Request));
            //Button Approve
            this.btnApprove.Attributes.Add("onclick", "return fcnSign();");
            // When approval is allowed, the key-object script and a generated signing function are
            // registered, and Approve's onclick returns the result of fcnSign(). PV access for
            // service 43 and the client IDs of the four hidden fields are passed into that
            // generated script.
            bool b_blnHavePVAccess = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 43, "PV");
            String strFuntionJS = CITAD.Common.clsCommon.fcnRegisterFunctionSIGN_INCOME(strUserId, strCIId, strCIDate, hidUSER_CERT_APPR.ClientID, hidESIGN_CONTENT.ClientID, hidESIGN_MESSAGE.ClientID, hidRESULT_VALID_ESIGN.ClientID, b_blnHavePVAccess);
            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", strFuntionJS);
        }
        private bool fcnINIT_VALID_ESIGN_INFO(string i_strMSG_KEY,string i_strESIGN)
        {
            // Fills the four hidden fields from the stored E_SIGN string by fixed positions.
            // Characters 0–171 are the signed content, 172–185 a 14-character time and 186–193 an
            // 8-character certificate ID, so E_SIGN must be at least 194 characters or Substring
            // throws. The message text is rebuilt from the key and not taken from E_SIGN.
            hidESIGN_CONTENT.Value = "";
            hidESIGN_MESSAGE.Value = "";
            hidRESULT_VALID_ESIGN.Value = "";
            hidUSER_CERT_APPR.Value = "";
            string strTimeSIGN = i_strESIGN.Substring(172, 14);
            string strCERT_ID = i_strESIGN.Substring(186, 8);
            hidESIGN_CONTENT.Value = i_strESIGN.Substring(0, 172);
            hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(i_strMSG_KEY);
            TBLCERT_INFOModule v_mdlTBLCERT_INFO = new TBLCERT_INFOModule();
            TBLCERT_INFO v_TBLCERT_INFO = new TBLCERT_INFO();
            v_TBLCERT_INFO = v_mdlTBLCERT_INFO.GetById(strCERT_ID);
            // If the certificate is missing or its stored MAC fails the check, the result flag is
            // set to "0" and the certificate field stays empty. Only a certificate that passes
            // puts its contents into hidUSER_CERT_APPR and returns true.
            if (v_TBLCERT_INFO == null)
            {
                hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }
            if (!clsCommon.fcnCheck_CERT_MAC(v_TBLCERT_INFO.ID))
            {
                hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }
            hidUSER_CERT_APPR.Value = v_TBLCERT_INFO.CONTENTS;
            return true;
        }
    }
}
