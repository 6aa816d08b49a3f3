/*
 * Shows one letter message at a time, read-only, together with the original transaction it refers
 * to and any linked TBLLETTER_MSGX content, and lets the user approve, reject, return or print it.
 * The keys to step through are kept in a CITADSession named after the module; hidden fields carry
 * the shown key and MAC from one postback to the next. Reject and return reload the row in a
 * transaction, require its MAC to equal the one the page showed, change TRX_STATUS, PROCESS and
 * approver fields, recompute the MAC, write an audit entry and commit. Approval is handed to
 * clsApproveTransaction. After every action the form is redrawn by subObjectToForm, which also
 * decides which buttons are visible and enabled. Electronic signing is prepared on first load when
 * the USE_ESIGN environment control is "1".
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Common;
using CITAD.Web;

using NHibernate;

namespace BRIVANEX.Modules.KiemSoatLenhTraSoat.Web
{
    public partial class frmLetterMsgApprove : System.Web.UI.Page
    {
        
        
        /// <summary>
        /// Read from the USE_ESIGN environment control at the start of every Page_Load. When true,
        /// approval needs signed content in hidESIGN_CONTENT, and the approve button is wired to
        /// client-side signing in fcnInitESIGN_FUNCTION.
        /// </summary>
        private bool USE_ESIGN;
        #region Khai bao DataModule
        public frmLetterMsgApprove()
        {
        }

        /// <summary>
        /// Data modules created with each page instance. subApproveOld, subReject and subReturn run
        /// their begin, flush, commit and rollback calls through m_mdlTBLLETTER_MSG, so every write
        /// in one action shares that module's transaction.
        /// </summary>
        private TBLLETTER_MSGModule m_mdlTBLLETTER_MSG = new TBLLETTER_MSGModule();
        private TBLLETTER_MSGXModule m_mdlTBLLETTER_MSGX = new TBLLETTER_MSGXModule();
        private TBLTRANSACTIONMSG_AUDITModule m_mdlTBLTRANSACTIONMSG_AUDIT = new TBLTRANSACTIONMSG_AUDITModule();
        private TBLTRANSACTIONMSG_ORGModule m_mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
        private TBLSERVICE_LISTModule m_mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
        #endregion

        /// <summary>
        /// Thao tác trên Form
        /// </summary>
        private enum eFormStatus
        {
            Approve,
            Reject,
            Return,
            View

        }
        /// <summary>
        /// Wrapper over the list of letter message keys stored under the module name. Page_Load
        /// builds a new wrapper on every request and immediately reads Count and Item(0) from it,
        /// so the keys live outside the page object and survive postbacks. btnClose_Click disposes
        /// it before leaving.
        /// </summary>
        CITAD.Common.CITADSession m_objBRIVANEXSession;
        /// <summary>
        /// Not set in Page_Load, so on each request it starts as Approve, the enum's zero value.
        /// subNextClick and subPreviousClick set it to View, and subSetFormTextChanged does nothing
        /// unless it is Approve.
        /// </summary>
        eFormStatus m_eFormMode;
        /// <summary>
        /// Holds the message last loaded by Page_Load or subSetFormTextChanged.
        /// </summary>
        private TBLLETTER_MSG m_objLetterMsg;

        #region Truy xuat cac session
        private NHibernate.ISession NHibernateSession
        {
            // Returns the NHibernate session held by the shared session manager instead of opening
            // one per page.
            get { return CITAD.Data.NHibernateSessionManager.Instance.GetSession(); }
        }
        #endregion

        private ITransaction stran;

        /// <summary>
        /// Vô hiệu hóa khu nhập liệu
        /// </summary>
        /// <param name="i_bl_enable"></param>
        private void subSetReadOnlyTextBox(bool i_bl_enable)
        {
            // Every display field is set read-only and both radio-button pairs are disabled,
            // whatever the argument. Values come only from subObjectToForm, and the user acts only
            // through the buttons.
            this.txtAmount.ReadOnly = true;
            this.txtLetter_Content.ReadOnly = true;
            this.txtLetter_ContentX.ReadOnly = true;
            this.txtO_CI_CODE.ReadOnly = true;
            this.txtO_InDirect_CODE_Org.ReadOnly = true;
            this.txtR_CI_CODE.ReadOnly = true;
            this.txtR_InDirect_CODE_Org.ReadOnly = true;
            this.txtRelation_No_Org.ReadOnly = true;
            this.txtSD_Time.ReadOnly = true;
            this.txtSerial_No.ReadOnly = true;
            this.txtSerial_No_Org.ReadOnly = true;
            this.txtTrx_Date.ReadOnly = true;
            this.txtTrx_Date_Org.ReadOnly = true;
            this.txtTrx_DateX.ReadOnly = true;
            this.txtTrx_Status.ReadOnly = true;
            this.txtUser_ID.ReadOnly = true;
            this.rdbHV.Enabled = false;
            this.rdbLV.Enabled = false;
            this.rdbReceive.Enabled = false;
            this.rdbSend.Enabled = false;
            this.dtpTRX_Date.ReadOnly = true;
            this.txtTrxType.ReadOnly = true;
            this.txtLaiSuat.ReadOnly = true;
            this.txtKyHan.ReadOnly = true;
            this.txtCurrency2.ReadOnly = true;
            this.txtValuablePapers.ReadOnly = true;
        }

        /// <summary>
        /// Xủa form.
        /// </summary>
        private void subClearForm()
        {
            // Txt
            this.txtAmount.Text = "";
            // Blanks every field and label that subObjectToForm fills and hides the
            // interbank-market group. Callers run this before redrawing, so no value from the
            // previous message stays behind where the next one leaves a field untouched.
            this.txtLetter_Content.Text = "";
            this.txtLetter_ContentX.Text = "";
            this.txtO_CI_CODE.Text = "";
            this.txtO_InDirect_CODE_Org.Text = "";
            this.txtR_CI_CODE.Text = "";
            this.txtR_InDirect_CODE_Org.Text = "";
            this.txtSD_Time.Text = "";
            this.txtSerial_No.Text = "";
            this.txtSerial_No_Org.Text = "";
            this.txtTrx_Date.Text = "";
            this.txtTrx_DateX.Text = "";
            this.txtTrx_Status.Text = "";
            this.txtUser_ID.Text = "";
            //
            this.lblO_CI_Name.Text = "";
            this.lblO_InDirect_CODE_Org_Name.Text = "";
            this.lblR_CI_Name.Text = "";
            this.lblR_InDirect_CODE_Org_Name.Text = "";
            //
            this.txtSerial_No_Org.Focus();
            
            // InterbankMarket
            this.fdsInterbankMarket.Visible = false;
            // The interbank-market fields are blanked here and the group is hidden.
            // subObjectToForm shows the group again only when it parses a reference.
            this.dtpTRX_Date.Text = "";
            this.txtTrxType.Text = "";
            this.lblTrxType.Text = "";
            this.txtLaiSuat.Text = "";
            this.txtKyHan.Text = "";
            this.txtCurrency2.Text = "";
            this.lblCurrency.Text = "";
            this.txtValuablePapers.Text = "";
            this.lblValuablePapers.Text = "";
        }

        /// <summary>
        /// Event
        /// </summary>
        private void initClientEvent()
        {
            // Return and Reject first run the client function fcnApproveReturnReject. If it
            // returns false, the browser cancels the postback. Approve gets its own onclick only
            // in fcnInitESIGN_FUNCTION.
            this.btnReturn.Attributes.Add("onclick", "return fcnApproveReturnReject();");
            this.btnReject.Attributes.Add("onclick", "return fcnApproveReturnReject();");

        }

        /// <summary>
        /// Lấy giao dịch gốc
        /// </summary>
        /// <param name="i_objLetterMsg"></param>
        /// <returns></returns>
        private TBLTRANSACTIONMSG_ORG fcnGetTBLTRANSACTIONMSG_ORG(TBLLETTER_MSG i_objLetterMsg)
        {
            // Finds the original transaction by the letter's four _ORG fields (type, date, sender
            // CI id and serial) and returns the first match, or null when none matches. On error
            // it logs and throws a new exception carrying only the message text, the pattern every
            // method here follows.
            TBLTRANSACTIONMSG_ORG objTRANSACTIONMSG_ORG = null;
            try
            {
                string strQuery = "FROM TBLTRANSACTIONMSG_ORG WHERE ";
                strQuery = strQuery + " TRX_TYPE = '" + i_objLetterMsg.TRX_TYPE_ORG + "'";
                strQuery = strQuery + " AND TRX_DATE = '" + i_objLetterMsg.TRX_DATE_ORG + "'";
                strQuery = strQuery + " AND O_CI_ID = '" + i_objLetterMsg.O_CI_ID_ORG + "'";
                strQuery = strQuery + " AND SERIAL_NO = '" + i_objLetterMsg.SERIAL_NO_ORG + "'";
                // Only the first row is used if several originals match.
                IList<TBLTRANSACTIONMSG_ORG> objList = m_mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strQuery);
                if (objList.Count > 0)
                {
                    objTRANSACTIONMSG_ORG = objList[0];
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.fcnGetTBLTRANSACTIONMSG_ORG", ex.Message);
                throw new Exception(ex.Message);
            }
            return objTRANSACTIONMSG_ORG;
        }

        /// <summary>
        /// Số chứng từ hiện tại đến tổng số chứng từ
        /// </summary>
        /// <param name="i_intCurrent"></param>
        /// <param name="i_intTotal"></param>
        private void subShowTotal(int i_intCurrent, int i_intTotal)
        {
            // Shows the position as "current/total". Callers pass a 1-based position, e.g. IndexOf
            // returning 2 in a list of 5 keys is shown as 3/5.
            lblTotal.Text = i_intCurrent.ToString() + "/" + i_intTotal.ToString();
        }

        /// <summary>
        /// Kiểm tra MAC
        /// </summary>
        /// <param name="i_objLetterMsg"></param>
        /// <returns></returns>
        private bool fcnCheckMAC(TBLLETTER_MSG i_objLetterMsg)
        {
            bool blnResult = true;
            // Hands the message id, status, PROCESS and stored MAC to clsCommon.fcnCheckMAC.
            // PROCESS must have a value, or .Value throws. On a mismatch the user sees Trxmsg4 and
            // false is returned.
            blnResult = CITAD.Common.clsCommon.fcnCheckMAC(i_objLetterMsg.ID, i_objLetterMsg.TRX_STATUS, (int)i_objLetterMsg.PROCESS.Value, i_objLetterMsg.MAC);
            if (!blnResult)
            {
                MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
            }
            return blnResult;
        }

        /// <summary>
        /// Kiểm tra
        /// </summary>
        /// <param name="i_objLetterMsg"></param>
        /// <returns></returns>
        private bool fcnCheckTrxLock(TBLLETTER_MSG i_objLetterMsg)
        {
            bool blnResult = true;

            // Returns true only when the original transaction exists and no TBLTRX_LOCK row has
            // its ID as MSG_KEY. A missing original also gives false, so such a letter is treated
            // as not actionable.
            string strQuery = "FROM TBLTRANSACTIONMSG_ORG WHERE ";
            strQuery = strQuery + " TRX_TYPE = '" + i_objLetterMsg.TRX_TYPE_ORG + "'";
            strQuery = strQuery + " AND TRX_DATE = '" + i_objLetterMsg.TRX_DATE_ORG + "'";
            strQuery = strQuery + " AND SERIAL_NO = '" + i_objLetterMsg.SERIAL_NO_ORG + "'";
            strQuery = strQuery + " AND O_CI_ID = " + i_objLetterMsg.O_CI_ID_ORG;

            IList<TBLTRANSACTIONMSG_ORG> objList = m_mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strQuery);
            if (objList.Count > 0)
            {
                // Kiểm tra giao dịch có đang bị lock
                String strTRX_MSG_KEY = objList[0].ID;
                TBLTRX_LOCKModule m_mdlTBLTRX_LOCK = new TBLTRX_LOCKModule();
                // Any lock row for the original's key is enough to block; nothing in the lock row
                // itself is checked.
                IList<TBLTRX_LOCK> objListLOCK = m_mdlTBLTRX_LOCK.GetByQueryString("FROM TBLTRX_LOCK WHERE MSG_KEY = '" + strTRX_MSG_KEY + "'");
                if (objListLOCK.Count > 0)
                {
                    blnResult = false;
                }
            }
            else
            {
                blnResult = false;
            }
            return blnResult;
        }

        /// <summary>
        /// Kiểm tra
        /// </summary>
        /// <param name="i_objLetterMsg"></param>
        /// <returns></returns>
        private bool fcnCheckServAcc(TBLLETTER_MSG i_objLetterMsg)
        {
            bool blnResult = true;
            // Session["gstrLoginID"] must be present, since a null entry makes ToString throw.
            string strServAcc = clsCommon.fcnGetServiceAccess(Session["gstrLoginID"].ToString());

            // Access is a plain substring test: the letter's TRX_TYPE passes if it appears
            // anywhere in the string returned for the logged-in user.
            if (strServAcc.Contains(i_objLetterMsg.TRX_TYPE) == false)
            {
                blnResult = false;
            }
            return blnResult;
        }

        /// <summary>
        /// Kiểm tra form trước khi duyệt
        /// </summary>
        /// <returns></returns>
        private bool fcnValidForm()
        {
            bool blnResult = true;
            // Both checks always run, so the user can see VMSG35 and VMSG20 together. The two
            // fields are filled by subObjectToForm from the original transaction; subClearForm
            // does not blank them.
            if (txtRelation_No_Org.Text.Trim().Length == 0)
            {
                blnResult = false;
                MessageBox1.Show("VMSG35: " + clsCommon.fcnGetMessage("Vmsg35"), MessageBoxType.Error);
            }
            if (txtTrx_Date_Org.Text.Trim().Length == 0)
            {
                blnResult = false;
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
            }

            return blnResult;
        }
 
        /// <summary>
        /// Biến đổi các giá trị sang các đối tượng giao diện
        /// </summary>
        /// <param name="i_objLetterMsg"></param>
        private void subObjectToForm(TBLLETTER_MSG i_objLetterMsg)
        {
            try
            {
                // blnResult starts true and nothing in this method changes it, so it never blocks
                // the button conditions below.
                bool blnResult = true;
              
                clsDAL obj = new clsDAL();

                // Định nghĩa obj cho phần này
                String strQuery;
                TBLTRANSACTIONMSG_ORG objTRANSACTIONMSG_ORG;

                // The original transaction supplies the amount, relation number, original serial
                // and date, and the send/receive choice. If it is null, the first property read
                // throws and the catch at the end logs and rethrows.
                objTRANSACTIONMSG_ORG = fcnGetTBLTRANSACTIONMSG_ORG(i_objLetterMsg);
                // Lấy CI_ID phía CTT
                string strCI_ID = Application["gstrCI_ID"].ToString().Trim();
                // Txt
                this.txtO_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.O_CI_ID.ToString());
                this.lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.O_CI_ID.ToString());
                this.txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.R_CI_ID.ToString());
                this.lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.R_CI_ID.ToString());
                // Lấy số tiền (format dấu phẩy cho các nhóm 3 số)
                this.txtAmount.Text = clsCommon.fcnFomatAmount(objTRANSACTIONMSG_ORG.AMOUNT);
                this.txtRelation_No_Org.Text = objTRANSACTIONMSG_ORG.RELATION_NO;
                // A null or blank SD_TIME shows as empty. Otherwise it is parsed by fcnDateExact
                // and shown as dd/MM/yyyy HH:mm:ss.
                if (i_objLetterMsg.SD_TIME != null)
                {
                    if (i_objLetterMsg.SD_TIME.Trim().Length > 0)
                    {
                        this.txtSD_Time.Text = clsCommon.fcnDateExact(i_objLetterMsg.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                    }
                    else
                    {
                        this.txtSD_Time.Text = "";
                    }
                }
                else
                {
                    this.txtSD_Time.Text = "";
                }
                this.txtSerial_No.Text = i_objLetterMsg.SERIAL_NO;
                this.txtSerial_No_Org.Text = objTRANSACTIONMSG_ORG.SERIAL_NO;

                // Fill data InterbankMarket
                if (objTRANSACTIONMSG_ORG.OPERT2 + "" != "")
                {
                    // This block runs only when OPERT2 is neither null nor empty. The group is
                    // filled when no TBLOPERATION2 row exists for OPERT2 and hidden when one does.
                    // The same OPERT2 value is then looked up as a TBLTRX_TYPE id.
                    TBLOPERATION2 objTBLOPERATION2 = new TBLOPERATION2Module().GetById(objTRANSACTIONMSG_ORG.OPERT2.ToString());
                    if (objTBLOPERATION2 == null)
                    {
                        // REFERENCE is read by fixed positions: characters 0–7 hold the date, 8–12
                        // go to txtLaiSuat, 13–16 to txtKyHan, 17–18 form the currency id, and
                        // everything from 19 onward is the valuable-papers id. A 25-character
                        // reference gives a 6-character papers id (25 − 19). A reference shorter
                        // than 19 characters makes Substring throw.
                        String strREFERENCE = objTRANSACTIONMSG_ORG.REFERENCE;
                        //Get Header
                        string strTRX_DATE = strREFERENCE.Substring(0, 8);
                        // Cuts the eight date characters at positions 2 and 4 and joins them with
                        // slashes, so "DDMMYYYY" becomes "DD/MM/YYYY".
                        dtpTRX_Date.Text = strTRX_DATE.Substring(0, 2) + "/" + strTRX_DATE.Substring(2, 2) + "/" + strTRX_DATE.Substring(4, 4);//DDMMYYYY
                        TBLTRX_TYPEModule objTBLTRX_TYPEModule = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE objTBLTRX_TYPE = objTBLTRX_TYPEModule.GetById(objTRANSACTIONMSG_ORG.OPERT2.ToString());
                        txtTrxType.Text = objTBLTRX_TYPE.ID;
                        // Names follow the session language: exactly "en-US" picks NAME_E, and any
                        // other value picks NAME_V.
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblTrxType.Text = objTBLTRX_TYPE.NAME_E;
                        }
                        else
                        {
                            lblTrxType.Text = objTBLTRX_TYPE.NAME_V;
                        }
                        txtLaiSuat.Text = strREFERENCE.Substring(8, 5);
                        txtKyHan.Text = strREFERENCE.Substring(13, 4);
                        TBLCURRENCYModule objTBLCURRENCYModule = new TBLCURRENCYModule();
                        TBLCURRENCY objTBLCURRENCY = objTBLCURRENCYModule.GetById(strREFERENCE.Substring(17, 2));
                        txtCurrency2.Text = objTBLCURRENCY.ID;
                        lblCurrency.Text = objTBLCURRENCY.CURRENCY;
                        // Only this type carries a papers id after position 19. For other types,
                        // txtValuablePapers and its label keep whatever they held before.
                        if (objTBLTRX_TYPE.ID.Equals("902"))
                        {//902 - Valuable Papers
                            TBLVALUABLE_PAPERSModule objTBLVALUABLE_PAPERSModule = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS objTBLVALUABLE_PAPERS = objTBLVALUABLE_PAPERSModule.GetById(strREFERENCE.Substring(19, strREFERENCE.Length - 19));
                            txtValuablePapers.Text = objTBLVALUABLE_PAPERS.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_V;
                            }
                        }

                        this.fdsInterbankMarket.Visible = true;
                    }
                    else
                    {
                        this.fdsInterbankMarket.Visible = false;
                    }
                }

                // TRX_DATE is parsed by fcnShortDateExact and shown as dd/MM/yyyy. txtTrx_Date_Org
                // gets the raw original date here and is overwritten with the formatted one
                // further down.
                this.txtTrx_Date.Text = clsCommon.fcnShortDateExact(i_objLetterMsg.TRX_DATE).ToString("dd/MM/yyyy");
                this.txtTrx_Date_Org.Text = objTRANSACTIONMSG_ORG.TRX_DATE;

                String strMsgKey = i_objLetterMsg.ID;
                String strStatus;
                // The status text comes from fcnGetStatus_S_Trx, given the key and table name, not
                // from TRX_STATUS directly.
                strStatus = CITAD.Common.clsCommon.fcnGetStatus_S_Trx(strMsgKey, "TBLLETTER_MSG");
                this.txtTrx_Status.Text = strStatus;

                // Shows the approver when APPR_ID is non-empty, else the originator; with both
                // null the field is blank. For example, an empty APPR_ID and a set ORIG_ID shows
                // ORIG_ID.
                if (i_objLetterMsg.APPR_ID == null)
                {
                    if (i_objLetterMsg.ORIG_ID == null)
                    {
                        this.txtUser_ID.Text = "";
                    }
                    else
                    {
                        this.txtUser_ID.Text = i_objLetterMsg.ORIG_ID.ToString();
                    }
                }
                else if (i_objLetterMsg.APPR_ID.Length > 0)
                {
                    this.txtUser_ID.Text = i_objLetterMsg.APPR_ID;
                }
                else
                {
                    this.txtUser_ID.Text = i_objLetterMsg.ORIG_ID.ToString();
                }

                this.txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(objTRANSACTIONMSG_ORG.TRX_DATE).ToString("dd/MM/yyyy");

                // Hiển thị lệnh LV-HV
                string serv_code = i_objLetterMsg.ID.Substring(0, 2);
                // HV or LV is chosen from the first two characters of the message key, passed to
                // fcnIsHighService as a service code. The key must therefore be at least two
                // characters long.
                if (clsCommon.fcnIsHighService(serv_code))
                {
                    this.rdbLV.Checked = false;
                    this.rdbHV.Checked = true;
                }
                else
                {
                    this.rdbHV.Checked = false;
                    this.rdbLV.Checked = true;
                }

                // Send is checked when the original was sent by this letter's sender, and Receive
                // when it was sent by this letter's receiver. If neither matches, both radios keep
                // their earlier state.
                if (objTRANSACTIONMSG_ORG.O_CI_ID == i_objLetterMsg.O_CI_ID)
                {
                    this.rdbSend.Checked = true;
                    this.rdbReceive.Checked = false;
                }
                else if (objTRANSACTIONMSG_ORG.O_CI_ID == i_objLetterMsg.R_CI_ID)
                {
                    this.rdbSend.Checked = false;
                    this.rdbReceive.Checked = true;
                }

                // The original's indirect sender and receiver are shown as code plus name, looked
                // up the same way as the direct participants.
                this.txtO_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.O_INDIRECT_ORG.ToString());
                this.lblO_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.O_INDIRECT_ORG.ToString());
                this.txtR_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.R_INDIRECT_ORG.ToString());
                this.lblR_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.R_INDIRECT_ORG.ToString());

                txtLetter_Content.Text = i_objLetterMsg.LETTER_CONTENT;

                // Fetches content and date from the TBLLETTER_MSGX row joined on serial, sender
                // CI, date and type. Only the first row is used; with no row, both X fields keep
                // their previous values, since stepping does not clear the form.
                strQuery = "SELECT ";
                strQuery = strQuery + @"           TBLLETTER_MSGX.LETTER_CONTENT AS LETTER_CONTENT, ";
                strQuery = strQuery + @"           TBLLETTER_MSGX.TRX_DATE AS TRX_DATE ";
                strQuery = strQuery + @"       FROM TBLLETTER_MSG ";
                strQuery = strQuery + @"           INNER JOIN TBLLETTER_MSGX ON TBLLETTER_MSG.SERIAL_NO = TBLLETTER_MSGX.LET_SERIAL_NO ";
                strQuery = strQuery + @"           AND TBLLETTER_MSG.O_CI_ID = TBLLETTER_MSGX.LET_O_CI_ID ";
                strQuery = strQuery + @"           AND TBLLETTER_MSG.TRX_DATE = TBLLETTER_MSGX.LET_TRX_DATE ";
                strQuery = strQuery + @"           AND TBLLETTER_MSG.TRX_TYPE = TBLLETTER_MSGX.LET_TRX_TYPE ";
                strQuery = strQuery + @"       WHERE TBLLETTER_MSG.MSG_KEY = '" + i_objLetterMsg.ID + "'";
                DataSet objDataSet = new DataSet();
                objDataSet = obj.fcnExecQuery(strQuery);
                if (objDataSet.Tables[0].Rows.Count > 0)
                {
                    txtLetter_ContentX.Text = objDataSet.Tables[0].Rows[0]["LETTER_CONTENT"].ToString();
                    // The date is formatted only when the column is non-null and non-empty.
                    if (objDataSet.Tables[0].Rows[0].IsNull("TRX_DATE") == false &&
                        objDataSet.Tables[0].Rows[0]["TRX_DATE"].ToString().Length > 0)
                    {
                        txtTrx_DateX.Text = clsCommon.fcnShortDateExact(objDataSet.Tables[0].Rows[0]["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
                    }
                }

                bool blnIsEdit = clsCommon.fcnIsEdit(1, i_objLetterMsg.TRX_STATUS);
                if (blnIsEdit)
                {
                    txtLetter_Content.Focus();
                }

                // Không cho phép suwark giao dịch tại chi nhánh phê duyệt giao dịch
                bool blnAuthorisedBranch = true;
                // blnAuthorisedBranch becomes false only when APPR_ID is set and differs from the
                // logged-in user. With no approver yet, anyone counts as authorised. It gates only
                // the Reject branch below.
                String strUser_ID = Session["gstrLoginID"].ToString(); 
                if (i_objLetterMsg.APPR_ID != null)
                {
                    if (strUser_ID != i_objLetterMsg.APPR_ID.ToString()){
                        blnAuthorisedBranch = false;
                    }
                }

                // Kiểm tra quyền dịch vụ
                string strServAcc = clsCommon.fcnGetServiceAccess(Session["gstrLoginID"].ToString());
                // Without service access to TRX_TYPE, every action and print button is disabled
                // and the branches below are skipped. The same test runs again inside
                // fcnCheckServAcc in the next branch.
                if (strServAcc.Contains(i_objLetterMsg.TRX_TYPE) == false)
                {
                    MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Error);
                    btnApprove.Enabled = false;
                    btnReject.Enabled = false;
                    btnReturn.Enabled = false;
                    btnPrint.Enabled = false;
                }
                else
                {
                    btnApprove.Enabled = true;
                    btnReject.Enabled = true;
                    btnReturn.Enabled = true;
                    // Two passes set the buttons, and the second overrides Reject and Return
                    // visibility. Trace 1: an approvable, unlocked letter gets Approve and Return
                    // enabled here, then the second pass fails its !fcnIsApproval test, hides
                    // Reject and keeps Return. Trace 2: a non-approvable letter that
                    // fcnIsReject(2, status) allows, unlocked and with a matching approver, gets
                    // Approve and Return disabled, then Reject shown and Return hidden.
                    if ((blnResult) && (fcnCheckTrxLock(i_objLetterMsg)) && (fcnCheckServAcc(i_objLetterMsg)) && (clsCommon.fcnIsApproval(i_objLetterMsg.TRX_STATUS)))
                    {
                        this.btnReturn.Visible = true;
                        this.btnReject.Visible = false;
                        this.btnApprove.Enabled = true;
                        this.btnReturn.Enabled = true;
                        this.btnReject.Enabled = false;
                        // With e-sign on, Approve also needs ESIGN_IS_APPROVE to be "1" in the
                        // session, set by fcnInitESIGN_FUNCTION on first load. Then the content to
                        // sign goes into hidESIGN_MESSAGE; otherwise Approve is disabled.
                        if (USE_ESIGN)
                        {
                            if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                            {
                                hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(i_objLetterMsg.ID);
                            }
                            else
                            {
                                btnApprove.Enabled = false;
                            }
                        }
                    }
                    else
                    {
                        this.btnReturn.Visible = false;
                        this.btnReject.Visible = true;
                        this.btnApprove.Enabled = false;
                        this.btnReturn.Enabled = false;
                        this.btnReject.Enabled = true;
                    }

                    // If any condition fails, Reject is hidden and disabled and Return is made
                    // visible, while Return's enabled state stays as the first pass left it.
                    if ((blnResult) && (clsCommon.fcnIsReject(2, i_objLetterMsg.TRX_STATUS)) && (fcnCheckTrxLock(i_objLetterMsg)) && (blnAuthorisedBranch == true) && (!clsCommon.fcnIsApproval(i_objLetterMsg.TRX_STATUS)))
                    {
                        this.btnReject.Visible = true;
                        this.btnReturn.Visible = false;
                        this.btnReject.Enabled = true;
                    }
                    else
                    {
                        this.btnReject.Visible = false;
                        this.btnReturn.Visible = true;
                        this.btnReject.Enabled = false;
                    }
                }

                // The print button depends only on blnResult here, separately from the access
                // check above.
                if (blnResult == false)
                {
                    this.btnPrint.Enabled = false;
                }
                else
                {
                    this.btnPrint.Enabled = true;
                }
                // The key and MAC go into hidden fields so the next postback knows which message
                // is shown. subReject, subReturn and subApproveOld compare hidMAC with the stored
                // MAC to see whether the row changed since display.
                hidMsg_Key.Value = i_objLetterMsg.ID.ToString();
                hidMAC.Value = i_objLetterMsg.MAC.ToString();

                // Stepping needs at least two keys. Page_Load applies the same rule on every
                // request.
                if (m_objBRIVANEXSession.Count > 1)
                {
                    this.btnNext.Enabled = true;
                    this.btnPrevious.Enabled = true;
                }
                else
                {
                    this.btnNext.Enabled = false;
                    this.btnPrevious.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subObjectToForm", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Lưu vết sự kiện
        /// </summary>
        /// <param name="i_objLetterMsg"></param>
        /// <param name="i_strMsgContent"></param>
        /// <param name="i_eFormMode"></param>
        private void subSaveTransactionMsgAudit(TBLLETTER_MSG i_objLetterMsg, string i_strMsgContent, eFormStatus i_eFormMode)
        {
            try
            {
                // Writes one audit entry through clsCommon.fcnAudit. The three calls differ only
                // in the numeric code passed for Approve, Reject or Return; View writes nothing.
                // The content passed is the rebuilt outgoing message, and O_CI_ID must have a
                // value.
                String strMsgKey = i_objLetterMsg.ID.ToString();
                // gstrCI_Date is application-wide state, the same for every user of the site.
                String strCI_Date = Application["gstrCI_Date"].ToString();
                switch (i_eFormMode)
                {
                    case eFormStatus.Approve:
                        bool bl4 = clsCommon.fcnAudit(strMsgKey, i_objLetterMsg.O_CI_ID.Value, Session["gstrLoginID"].ToString(),
                            4, strCI_Date, i_objLetterMsg.TRX_STATUS, i_objLetterMsg.MAC,
                            i_strMsgContent, i_objLetterMsg.MSG_REASON,
                            "F", 3, i_objLetterMsg.SERIAL_NO, i_objLetterMsg.TRX_DATE,
                            i_objLetterMsg.TRX_TYPE);
                        break;

                    case eFormStatus.Reject:
                        bool bl7 = clsCommon.fcnAudit(strMsgKey, i_objLetterMsg.O_CI_ID.Value, Session["gstrLoginID"].ToString(),
                            7, strCI_Date, i_objLetterMsg.TRX_STATUS, i_objLetterMsg.MAC,
                            i_strMsgContent, i_objLetterMsg.MSG_REASON,
                            "F", 3, i_objLetterMsg.SERIAL_NO, i_objLetterMsg.TRX_DATE,
                            i_objLetterMsg.TRX_TYPE);
                        break;

                    case eFormStatus.Return:
                        bool bl6 = clsCommon.fcnAudit(strMsgKey, i_objLetterMsg.O_CI_ID.Value, Session["gstrLoginID"].ToString(),
                            6, strCI_Date, i_objLetterMsg.TRX_STATUS, i_objLetterMsg.MAC,
                            i_strMsgContent, i_objLetterMsg.MSG_REASON,
                            "F", 3, i_objLetterMsg.SERIAL_NO, i_objLetterMsg.TRX_DATE,
                            i_objLetterMsg.TRX_TYPE);
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subSaveAudit", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Chạy tìm kiếm thông tin giao dịch trên form một cách tuần tự lên
        /// </summary>
        private void subNextClick()
        {
            try
            {
                // Setting View makes subSetFormTextChanged return early if it is reached in the
                // same request.
                m_eFormMode = eFormStatus.View;
                String strCurrentMsg_Key = hidMsg_Key.Value.ToString();
                if (m_objBRIVANEXSession.Count > 0)
                {
                    // NextItem starts from the key in hidMsg_Key, so stepping follows the list
                    // stored in the session. The position shown is looked up afresh with IndexOf.
                    string strMsgKey = m_objBRIVANEXSession.NextItem(strCurrentMsg_Key);
                    TBLLETTER_MSG objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strMsgKey);
                    subObjectToForm(objLetterMsg);
                    int intIndex = m_objBRIVANEXSession.IndexOf(strMsgKey);
                    subShowTotal(intIndex + 1, m_objBRIVANEXSession.Count);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subNext", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Chạy tìm kiếm thông tin giao dịch trên form một cách tuần tự lùi
        /// </summary>
        private void subPreviousClick()
        {
            try
            {
                // Mirror of subNextClick, moving with PreviousItem instead.
                m_eFormMode = eFormStatus.View;
                String strCurrentMsg_Key = hidMsg_Key.Value.ToString();
                if (m_objBRIVANEXSession.Count > 0)
                {
                    String strMsgKey = m_objBRIVANEXSession.PreviousItem(strCurrentMsg_Key);
                    TBLLETTER_MSG objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strMsgKey);
                    subObjectToForm(objLetterMsg);
                    int intIndex = m_objBRIVANEXSession.IndexOf(strMsgKey);
                    subShowTotal(intIndex + 1, m_objBRIVANEXSession.Count);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subSaveAudit", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Duyệt giao dịch
        /// </summary>
        private void subApprove()
        {
            try
            {
                //Kiểm tra hiệu lực của form nhập liệu
                if (!fcnValidForm())
                {
                    return;
                }

                string strMsg_Key = hidMsg_Key.Value.ToString();
                // A key that is not in this session's list ends the request silently, without a
                // message.
                if (!m_objBRIVANEXSession.Contains(strMsg_Key))
                {
                    return;
                }

                if (strMsg_Key.Length > 0)
                {
                    // With e-sign on, empty signed content stops approval with MSG262; otherwise
                    // the user's certificate ID is looked up for this CI. With e-sign off, cer_id
                    // stays empty.
                    string esign_content = hidESIGN_CONTENT.Value;
                    string cer_id = "";
                    if (this.USE_ESIGN)
                    {
                        if (esign_content.Length == 0)
                        {
                            MessageBox1.Show("MSG262: " + clsCommon.fcnGetMessage("MSG262"), MessageBoxType.Info);
                            return;
                        }
                        else
                        {
                            cer_id = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString()).ID;
                        }
                    }
                    // The value passed on is signed content + CI date + current HHmmss +
                    // certificate id. With e-sign off and no content, it is just the CI date
                    // followed by six time digits.
                    esign_content = esign_content + Application["gstrCI_Date"].ToString()
                                              + System.DateTime.Now.ToString("HHmmss")
                                              + cer_id;
                    clsApproveTransaction objApproveTransaction = new clsApproveTransaction();
                    System.Collections.ArrayList arrList = new System.Collections.ArrayList();
                    string strError = "";                    
                    // Status change, MAC and everything else for approval happen inside
                    // fcnApproveLetterMsg. On failure its error text is listed under MORG40. The
                    // row is reloaded and redrawn whether or not approval succeeded.
                    if (objApproveTransaction.fcnApproveLetterMsg(strMsg_Key, this.hidMAC.Value.ToString(),
                                                                 (string)Session["gstrLoginID"],
                                                                 (string)Application["gstrCI_Date"],
                                                                 esign_content,
                                                                 out strError) == false)
                    {
                        arrList.Add(strError);
                        MessageBox1.Show("MORG40: " + clsCommon.fcnGetMessage("MORG40"), arrList);
                    }                        
                    TBLLETTER_MSG objLetterMsg = new TBLLETTER_MSG();
                    objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strMsg_Key, true);
                    subClearForm();
                    subObjectToForm(objLetterMsg);

                }
                else
                {
                    MessageBox1.Show("BMSG09: " + clsCommon.fcnGetMessage("bMsg09"), MessageBoxType.Error);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subApprove", ex.Message);
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Approves inside a transaction on m_mdlTBLLETTER_MSG. It reloads the row and requires its
        /// MAC to equal hidMAC and pass fcnCheckMAC, with no lock, an approvable status and service
        /// access. It then updates status, process, approver and signature, recomputes the MAC,
        /// queues the message to the receiver, audits and commits.
        /// </summary>
        private void subApproveOld()
        {
            try
            {
                //Kiểm tra hiệu lực của form nhập liệu
                if (!fcnValidForm())
                {
                    return;
                }

                string strMsg_Key = hidMsg_Key.Value.ToString();
                if (!m_objBRIVANEXSession.Contains(strMsg_Key))
                {
                    return;
                }

                if (strMsg_Key.Length > 0)
                {
                    try
                    {

                        m_mdlTBLLETTER_MSG.BeginTransaction();
                        // Kiểm tra tính toàn vẹn dữ liệu và tranh chấp giao dịch (Priority)
                        TBLLETTER_MSG objLetterMsg = new TBLLETTER_MSG();
                        objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strMsg_Key, true);
                        if (objLetterMsg == null)
                        {
                            return;
                        }
                        else
                        {
                            if (objLetterMsg.MAC.ToString() == this.hidMAC.Value.ToString())
                            {
                                bool blnResult = false;
                                if ((fcnCheckMAC(objLetterMsg)) && (fcnCheckTrxLock(objLetterMsg)) && (clsCommon.fcnIsApproval(objLetterMsg.TRX_STATUS)) && (fcnCheckServAcc(objLetterMsg)))
                                {
                                    blnResult = true;
                                }
                                if (blnResult == false)
                                {
                                    MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Error);
                                    return;
                                }
                                // E_SIGN is the signed content followed by the CI date, current
                                // HHmmss and the IKEY_SERIAL_NUMBER session value.
                                objLetterMsg.E_SIGN = hidESIGN_CONTENT.Value + (string)Application["gstrCI_Date"]
                                                    + System.DateTime.Now.ToString("HHmmss")
                                                    + (string)Session["IKEY_SERIAL_NUMBER"];
                                string strNewStatus = objLetterMsg.TRX_STATUS;
                                // Sets the fourth status character (index 3) to "1" and keeps the
                                // other 14, e.g. "ABCDEFGHIJKLMNO" becomes "ABC1EFGHIJKLMNO".
                                // TRX_STATUS needs at least 15 characters, and anything past the
                                // fifteenth is dropped.
                                strNewStatus = strNewStatus.Substring(0, 3) + "1" + strNewStatus.Substring(4, 11);
                                objLetterMsg.TRX_STATUS = strNewStatus;
                                objLetterMsg.PROCESS = 5;
                                objLetterMsg.APPR_ID = Session["gstrLoginID"].ToString();
                                // APPR_TIME is the CI date followed by the server's current
                                // HHmmss.
                                objLetterMsg.APPR_TIME = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                                objLetterMsg = m_mdlTBLLETTER_MSG.SaveOrUpdate(objLetterMsg);
                                // The flush lets fcnMakeMessage, which receives only the key,
                                // build the message from the updated row. The MAC is then computed
                                // over that message with the new status and PROCESS and saved in a
                                // second update.
                                m_mdlTBLLETTER_MSG.Flush();

                                string strMsg = clsCommon.fcnMakeMessage(strMsg_Key);
                                string strMAC = clsCommon.fcnCreateMAC(strMsg, objLetterMsg.TRX_STATUS, (int)objLetterMsg.PROCESS, "", "");
                                objLetterMsg.MAC = strMAC;
                                objLetterMsg = m_mdlTBLLETTER_MSG.SaveOrUpdate(objLetterMsg);
                                m_mdlTBLLETTER_MSG.Flush();
                                // Chuyển thông điệp đi
                                string strSendMsg = clsCommon.fcnMakeMessage(strMsg_Key);
                                clsCommon.CreateE_Sign(strSendMsg);

                                string strSendTime = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                                // The rebuilt message is queued for the receiving CI, with the CI
                                // date plus current time as send time.
                                clsCommon.fcnPutMessageToQueue("TBLLETTER_MSG", objLetterMsg.ID, strSendMsg, strSendTime, objLetterMsg.R_CI_ID.Value);

                                this.btnReject.Enabled = true;

                                // Lưu vết
                                subSaveTransactionMsgAudit(objLetterMsg, strSendMsg, eFormStatus.Approve);
                                // Commit follows the queueing and audit write; the form is then
                                // cleared and redrawn from the saved row.
                                m_mdlTBLLETTER_MSG.Commit();
                                subClearForm();
                                subObjectToForm(objLetterMsg);
                            }
                            else
                            {
                                // The stored MAC no longer matches the one the page showed, so
                                // nothing is written; the user sees Trxmsg4 and the current row is
                                // redrawn.
                                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                                subObjectToForm(objLetterMsg);
                            }
                        }

                    }
                    catch
                    {
                        stran.Rollback();
                    }
                }
                else
                {
                    MessageBox1.Show("BMSG09: " + clsCommon.fcnGetMessage("bMsg09"), MessageBoxType.Error);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subApprove", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Từ chối giao dịch
        /// </summary>
        private void subReject()
        {
            try
            {
                //Kiểm tra hiệu lực của form nhập liệu
                if (!fcnValidForm())
                {
                    return;
                }

                //Review:luu vet lý do từ chối
                if (hidMsg_Reason.Value.Trim().Length == 0)
                {
                    // A blank reason stops the action with BMSG04 before any data access.
                    MessageBox1.Show("BMSG04: " + clsCommon.fcnGetMessage("bMsg04"), MessageBoxType.Error);
                    return;
                }

                string strMsg_Key = hidMsg_Key.Value.ToString();
                if (!m_objBRIVANEXSession.Contains(strMsg_Key))
                {
                    return;
                }

                if (strMsg_Key.Length > 0)
                {
                    try
                    {
                        // From here on, all writes share one transaction. Any exception rolls it
                        // back and is rethrown to the outer handler, which logs it.
                        m_mdlTBLLETTER_MSG.BeginTransaction();
                        // Kiểm tra tính toàn vẹn dữ liệu và tranh chấp giao dịch (Priority)

                        TBLLETTER_MSG objLetterMsg = new TBLLETTER_MSG();
                        objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strMsg_Key, true);
                        if (objLetterMsg == null)
                        {
                            return;
                        }
                        else
                        {
                            if (objLetterMsg.MAC == this.hidMAC.Value.ToString())
                            {
                                if (objLetterMsg.PROCESS == 9)//Neu giao dich hoan thanh khong cho phep Reject
                                {
                                    return;
                                }
                                string strNewStatus = objLetterMsg.TRX_STATUS;
                                // Sets the fifth status character (index 4) to "1", e.g.
                                // "ABCDEFGHIJKLMNO" becomes "ABCD1FGHIJKLMNO". Reject and Return
                                // make the same status and PROCESS change and differ only in queue
                                // removal and audit code.
                                strNewStatus = strNewStatus.Substring(0, 4) + "1" + strNewStatus.Substring(5, 10);
                                objLetterMsg.TRX_STATUS = strNewStatus;
                                objLetterMsg.PROCESS = 6;
                                objLetterMsg.APPR_ID = Session["gstrLoginID"].ToString();
                                // The reason typed for the rejection is stored on the row and is
                                // also passed to the audit through MSG_REASON.
                                objLetterMsg.MSG_REASON = hidMsg_Reason.Value.ToString();
                                objLetterMsg = m_mdlTBLLETTER_MSG.SaveOrUpdate(objLetterMsg);
                                m_mdlTBLLETTER_MSG.Flush();
                                string strMsg = clsCommon.fcnMakeMessage(strMsg_Key);
                                // The MAC is recomputed after the flush, so it covers the message
                                // built from the updated row, and saved in a second update.
                                string strMAC = clsCommon.fcnCreateMAC(strMsg, objLetterMsg.TRX_STATUS, (int)objLetterMsg.PROCESS);
                                objLetterMsg.MAC = strMAC;
                                m_mdlTBLLETTER_MSG.SaveOrUpdate(objLetterMsg);
                                m_mdlTBLLETTER_MSG.Flush();

                                // A queue entry for this key, if one exists, is deleted. It is
                                // found by MSG_KEY, then fetched by the composite id of key and
                                // TRX_TYPE.
                                TBLMESSAGE_QUEUEModule m_mdlTBLMESSAGE_QUEUE = new TBLMESSAGE_QUEUEModule();
                                string strQuery = @"FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = '" + strMsg_Key + "'";
                                IList<TBLMESSAGE_QUEUE> objList = m_mdlTBLMESSAGE_QUEUE.GetByQueryString(strQuery);
                                if (objList.Count > 0)
                                {
                                    TBLMESSAGE_QUEUE.DomainObjectID id = new TBLMESSAGE_QUEUE.DomainObjectID(strMsg_Key, objLetterMsg.TRX_TYPE);
                                    TBLMESSAGE_QUEUE objMSG = m_mdlTBLMESSAGE_QUEUE.GetById(id);
                                    m_mdlTBLMESSAGE_QUEUE.Delete(objMSG);
                                }
                                // Lưu vết
                                string strSendMsg = clsCommon.fcnMakeMessage(strMsg_Key);
                                // The audit records the rebuilt message under the Reject code,
                                // inside the same transaction as the update.
                                subSaveTransactionMsgAudit(objLetterMsg, strSendMsg, eFormStatus.Reject);
                                m_mdlTBLLETTER_MSG.Commit();
                                subClearForm();
                                subObjectToForm(objLetterMsg);
                            }
                            else
                            {
                                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                                subObjectToForm(objLetterMsg);
                            }
                        }
                    }
                    catch
                    {
                        m_mdlTBLLETTER_MSG.Rollback();
                        throw;
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subReject", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Trả lại giao dịch
        /// </summary>
        private void subReturn()
        {
            try
            {
                //Kiểm tra hiệu lực của form nhập liệu
                if (!fcnValidForm())
                {
                    return;
                }
                if (hidMsg_Reason.Value.Trim().Length == 0)
                {
                    MessageBox1.Show("BMSG04: " + clsCommon.fcnGetMessage("bMsg04"), MessageBoxType.Error);
                    return;
                }
                string strMsg_Key = hidMsg_Key.Value.ToString();
                if (!m_objBRIVANEXSession.Contains(strMsg_Key))
                {
                    return;
                }

                if (strMsg_Key.Length > 0)
                {
                    try
                    {
                        // Same steps as subReject, including the index-4 status change, PROCESS 6
                        // and the stored reason, but the message queue is left alone and the audit
                        // uses the Return code.
                        m_mdlTBLLETTER_MSG.BeginTransaction();
                        // Kiểm tra tính toàn vẹn dữ liệu và tranh chấp giao dịch (Priority)
                        
                        TBLLETTER_MSG objLetterMsg = new TBLLETTER_MSG();
                        objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strMsg_Key, true);
                        if (objLetterMsg == null)
                        {
                            return;
                        }
                        else
                        {
                            if (objLetterMsg.MAC.ToString() == this.hidMAC.Value.ToString())
                            {
                                if (objLetterMsg.PROCESS == 9)//Neu giao dich hoan thanh khong cho phep Reject
                                {
                                    return;
                                }
                                string strNewStatus = objLetterMsg.TRX_STATUS;
                                strNewStatus = strNewStatus.Substring(0, 4) + "1" + strNewStatus.Substring(5, 10);
                                objLetterMsg.TRX_STATUS = strNewStatus;
                                objLetterMsg.PROCESS = 6;
                                objLetterMsg.APPR_ID = Session["gstrLoginID"].ToString();
                                objLetterMsg.MSG_REASON = hidMsg_Reason.Value.ToString();
                                m_mdlTBLLETTER_MSG.SaveOrUpdate(objLetterMsg);
                                m_mdlTBLLETTER_MSG.Flush();
                                string strMsg = clsCommon.fcnMakeMessage(strMsg_Key);
                                // The new MAC covers the message rebuilt from the flushed row with
                                // its new status and PROCESS.
                                objLetterMsg.MAC = clsCommon.fcnCreateMAC(strMsg, objLetterMsg.TRX_STATUS, (int)objLetterMsg.PROCESS);
                                objLetterMsg = m_mdlTBLLETTER_MSG.SaveOrUpdate(objLetterMsg);
                                // Lưu vết
                                string strSendMsg = clsCommon.fcnMakeMessage(strMsg_Key);
                                subSaveTransactionMsgAudit(objLetterMsg, strSendMsg, eFormStatus.Return);
                                m_mdlTBLLETTER_MSG.Commit();
                                subClearForm();
                                subObjectToForm(objLetterMsg);
                            }
                            else
                            {
                                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                                subObjectToForm(objLetterMsg);
                            }
                        }
                    }
                    catch
                    {
                        m_mdlTBLLETTER_MSG.Rollback();
                        throw;
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subReturn", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Tải lại giao dịch theo số bút toán và ngày giao dịch gốc
        /// </summary>
        private void subSetFormTextChanged()
        {
            try
            {
                //Refresh thong tin txn_message
                this.fdsInterbankMarket.Visible = false;
                // Acts only while m_eFormMode is Approve, which is its value on every fresh
                // request unless stepping set View.
                if ((eFormStatus.Approve != m_eFormMode))
                {
                    return;
                }
                String strRELATION_NO = this.txtRelation_No_Org.Text;
                // The original date is parsed with the thread culture set in InitializeCulture,
                // and is then written as yyyyMMdd in the query.
                DateTime strtxtTrx_Date_Org = Convert.ToDateTime(this.txtTrx_Date_Org.Text);

                // The form is cleared and VMSG35 shown only when both the relation number and the
                // date are blank.
                if (this.txtRelation_No_Org.Text.Trim().Length == 0 && this.txtTrx_Date_Org.Text.Trim().Length == 0)
                {
                    subClearForm();
                    MessageBox1.Show("VMSG35: " + clsCommon.fcnGetMessage("Vmsg35"), MessageBoxType.Error);
                    return;
                }
                // Single quotes in the relation number are doubled so the value stays inside its
                // quoted literal. The first matching original is used.
                string strQuery = "FROM TBLTRANSACTIONMSG_ORG WHERE RELATION_NO = '" + strRELATION_NO.Replace("'", "''") + "' AND TRX_DATE = '" + strtxtTrx_Date_Org.ToString("yyyyMMdd") + "'";
                
                IList<TBLTRANSACTIONMSG_ORG> objList = m_mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strQuery);
                
                if (objList.Count > 0)
                {   
                    TBLTRANSACTIONMSG_ORG objORG = objList[0];
                    // Every letter pointing at that original by type, date, serial and sender CI
                    // is then collected.
                    strQuery = "FROM TBLLETTER_MSG WHERE ";
                    strQuery = strQuery + " TRX_TYPE_ORG = '" + objORG.TRX_TYPE + "'";
                    strQuery = strQuery + " AND TRX_DATE_ORG = '" + objORG.TRX_DATE + "'";
                    strQuery = strQuery + " AND SERIAL_NO_ORG = '" + objORG.SERIAL_NO + "'";
                    strQuery = strQuery + " AND O_CI_ID_ORG = " + objORG.O_CI_ID;

                    IList<TBLLETTER_MSG> objList2 = m_mdlTBLLETTER_MSG.GetByQueryString(strQuery);
                    if (objList2.Count > 0)
                    {
                        for (int i = 0; i < objList2.Count; i++)
                        {
                            TBLLETTER_MSG objLetterMsg = objList2[i];
                            // Keys are appended to the session list rather than replacing it, so
                            // earlier keys stay.
                            m_objBRIVANEXSession.Add(objLetterMsg.ID);
                        }
                        if (m_objBRIVANEXSession.Count > 0)
                        {
                            // The last key in the list is shown; with 3 keys, the item at index 2
                            // is loaded and the counter reads 3/3.
                            string strMsg_Key = m_objBRIVANEXSession.Item(m_objBRIVANEXSession.Count - 1);
                            m_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strMsg_Key);
                            subObjectToForm(m_objLetterMsg);
                            int intIndex = m_objBRIVANEXSession.IndexOf(strMsg_Key);
                            subShowTotal(intIndex + 1, m_objBRIVANEXSession.Count);
                        }
                    }
                    else
                    {
                        subClearForm();
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove.subTextFormChanged", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// In giao dịch
        /// </summary>
        private void subPrint()
        {
            try
            {
                // CitadPrint prepares the report name and parameters for the current key. On
                // failure its error is shown and nothing else happens.
                CitadPrint rpt = new CitadPrint();
                rpt.PrintLETTER_MSG(hidMsg_Key.Value);
                if (!rpt.Success)
                {
                    MessageBox1.Show(rpt.Error);
                    return;
                }
                // The report name, parameter names and values, and the return address are handed
                // over in session entries before redirecting to the viewer. Passing false to
                // Redirect lets the request finish normally instead of aborting the thread.
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Session["TenPara"] = rpt.Param;
                Session["GiaTriPara"] = rpt.ParamValue;
                Session["TenBaoCao"] = rpt.ReportName;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Print", ex.Message);
                throw ex;
            }
        }

        #region Form events handlers

        protected void Page_Load(object sender, EventArgs e)
        {

            // Runs on every request, before any button handler. The e-sign switch and the session
            // list wrapper are rebuilt first because the handlers use both.
            USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";

            m_objBRIVANEXSession = new CITAD.Common.CITADSession("KiemSoatLenhTraSoat");
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (!this.Page.IsPostBack)
            {
                // The e-sign state is worked out and the approve button wired only on the first
                // load; later postbacks rely on the cached session value and the registered client
                // scripts.
                if (USE_ESIGN)
                {
                    fcnInitESIGN_FUNCTION();
                } 
                subClearForm();
                subSetReadOnlyTextBox(false);
                initClientEvent();
                this.txtTrx_Date_Org.Focus();

                // On first load, the first key of the stored list, if any, is shown with the
                // counter 1/n.
                if (m_objBRIVANEXSession.Count > 0)
                {
                    string strMsg_Key = m_objBRIVANEXSession.Item(0);
                    m_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strMsg_Key);
                    subObjectToForm(m_objLetterMsg);
                    int intIndex = m_objBRIVANEXSession.IndexOf(strMsg_Key);
                    subShowTotal(intIndex + 1, m_objBRIVANEXSession.Count);
                    hidMsg_Key.Value = strMsg_Key;
                }

                
            }
            // Next and Previous are enabled only when at least two keys are stored; one or zero
            // keys disables both.
            if (m_objBRIVANEXSession.Count > 1)
            {
                this.btnNext.Enabled = true;
                this.btnPrevious.Enabled = true;
            }
            else
            {
                this.btnNext.Enabled = false;
                this.btnPrevious.Enabled = false;
            }
        }

        protected void txtRelation_No_Org_TextChanged(object sender, EventArgs e)
        {
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPreviousClick();            
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNextClick();

        }

        protected void btnPrint_Click(object sender, EventArgs e)
        {
            subPrint();
        }

        protected void btnApprove_Click(object sender, EventArgs e)
        {

            subApprove();
        }

        protected void btnReject_Click(object sender, EventArgs e)
        {
            subReject();
        }

        protected void btnReturn_Click(object sender, EventArgs e)
        {
            subReturn();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // The key list is disposed before going back to the list page. Redirect with false
            // lets the request end normally.
            m_objBRIVANEXSession.Dispose();
            Response.Redirect("~/Modules/KiemSoatLenhTraSoat/frmLetterMsgApprove_List.aspx", false);

        }
        #endregion

        protected override void InitializeCulture()
        {
            try
            {
                // ASP.NET calls this early in the page life cycle. The session language, e.g.
                // "en-US", becomes both culture and UI culture, which affects date parsing in
                // subSetFormTextChanged and localized text. With no language in the session, the
                // defaults stay.
                if (Session["gstrLanguage"] != null)
                {
                    string strCurCulture = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(strCurCulture);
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

        private void fcnInitESIGN_FUNCTION()
        {
            String LoginID = (string)Session["gstrLoginID"];
            String BranchID = (string)Application["gstrCI_ID"];
            String BranchDate = (string)Application["gstrCI_Date"];

            int iSession;
            // The user's e-sign state is computed once per session by fcnIsApprove_ESIGN and
            // cached as an int in Session["ESIGN_IS_APPROVE"]; later calls reuse the cached value.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                iSession = clsCommon.fcnIsApprove_ESIGN(LoginID, BranchID);
                Session["ESIGN_IS_APPROVE"] = iSession;
            }
            // Each negative state from -1 to -5 shows its own info message; 1 and any other value
            // show nothing here.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Info);
                    break;
                case -2:
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Info);
                    break;
                case -3:
                    MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), MessageBoxType.Info);
                    break;
                case -4:
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Info);
                    break;
                case -5:
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Info);
                    break;
                default:
                    break;
            }
            // Only state 1 enables signing. The IKEY object script is registered, Approve first
            // runs the client fcnSign, and the signing function is registered with the client ids
            // of hidESIGN_MESSAGE and hidESIGN_CONTENT so client code can read the message and
            // fill in the signed content.
            if ((int)Session["ESIGN_IS_APPROVE"] == 1)
            {
                ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
                btnApprove.Attributes.Add("onclick", "return fcnSign();");
                bool bResult = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 36, "PV");
                String ContentESIGN = clsCommon.fcnRegisterFunctionSIGN(LoginID, BranchID, BranchDate,
                    this.hidESIGN_MESSAGE.ClientID,
                    this.hidESIGN_CONTENT.ClientID,
                    bResult);
                ClientScript.RegisterStartupScript(typeof(Page), "JS_function", ContentESIGN);
            }
            else
            {
                // For any other state, the approve button's click handler returns false, so the
                // browser never posts back for Approve.
                btnApprove.Attributes.Add("onclick", "return false");
            }
        }
    }
}
