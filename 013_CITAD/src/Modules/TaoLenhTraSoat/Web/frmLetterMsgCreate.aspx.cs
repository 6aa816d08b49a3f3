/*
 * Runs an ASP.NET page where the logged-in bank creates, edits, deletes, pages through and prints
 * TBLLETTER_MSG records. Each record is tied to an earlier TBLTRANSACTIONMSG_ORG record, which is
 * found by its relation number, transaction date and direction. Page_Load calls subLoadForm on
 * every request, and subLoadForm rebuilds the CITADSession key list "TAO_LENH_TRA_SOAT" before any
 * button or change handler runs, so those handlers can use m_objCITADSession. The key of the
 * letter on screen is carried between postbacks in hidMsg_Key: an empty value means insert mode,
 * and a value means the form shows that stored letter. The lookup either prepares a blank letter
 * through fcnLoadFormForInsert or loads existing letters through subObjectToForm. subSaveData and
 * subDelete then write inside a module transaction that also holds the MAC and an audit row.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Collections;
using System.Data;
using System.Globalization;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Web;
using NHibernate;

namespace CITAD.Modules.TaoLenhTraSoat.Web
{
    public partial class frmLetterMsgCreate : System.Web.UI.Page
    {
        /// <summary>
        /// These modules and state fields last for one request only, because ASP.NET builds a new
        /// page object for every request. Anything the next postback needs is carried in hidden
        /// fields or in the CITADSession list.
        /// </summary>
        private TBLLETTER_MSGModule m_mdlTBLLETTER_MSG = new TBLLETTER_MSGModule();
        private TBLLETTER_MSGXModule m_mdlTBLLETTER_MSGX = new TBLLETTER_MSGXModule();
        private TBLTRANSACTIONMSG_AUDITModule m_mdlTBLTRANSACTIONMSG_AUDIT = new TBLTRANSACTIONMSG_AUDITModule();
        private TBLTRANSACTIONMSG_ORGModule m_mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
        private TBLSERVICE_LISTModule m_mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
        /// <summary>
        /// Ordered list of letter keys that the user can page through. subLoadForm recreates it on
        /// every request under the name "TAO_LENH_TRA_SOAT", so handlers that run after Page_Load
        /// can rely on it being set.
        /// </summary>
        private CITADSession m_objCITADSession;
        /// <summary>
        /// Holds the original transaction found by the lookup in the current request.
        /// subSetFormChanged and subSaveData each assign it before they read it.
        /// </summary>
        private TBLTRANSACTIONMSG_ORG m_objTransactionMsgOrg;
        private TBLLETTER_MSG m_objLetterMsg;

        /// <summary>
        /// Returns the current NHibernate session from the shared session manager on each access;
        /// the page keeps no session of its own.
        /// </summary>
        private ISession NHibernateSession
        {
            get
            {
                return CITAD.Data.NHibernateSessionManager.Instance.GetSession();
            }
        }
        private ITransaction stran;
        /// <summary>
        /// Chooses which audit call subSaveTransactionMsgAudit makes. The numeric values of the
        /// enum are not passed to the audit.
        /// </summary>
        private enum eFormStatus
        {
            Insert = 0,
            Update = 1,
            Delete = 2
        }

        /// <summary>
        /// Runs from Page_Load on every request, both the first load and postbacks, before any
        /// click or change handler of this page.
        /// </summary>
        private void subLoadForm()
        {
            try
            {
                m_objCITADSession = new CITADSession("TAO_LENH_TRA_SOAT");
                // Paging needs at least two keys. With one key or none, both navigation buttons
                // stay disabled.
                if (m_objCITADSession.Count > 1)
                {
                    btnNext.Enabled = true;
                    btnPrevious.Enabled = true;
                }
                else
                {
                    btnNext.Enabled = false;
                    btnPrevious.Enabled = false;
                }
                // An empty hidden key means no stored letter is on screen, so the form switches to
                // insert mode. The three input fields become editable, Save and New are enabled,
                // and Print and Delete are disabled.
                if (hidMsg_Key.Value.ToString().Length == 0)
                {
                    subSetReadOnlyTextBox(false);
                    hidMsg_Key.Value = "";
                    hidMAC.Value = "";
                    btnSave.Enabled = true;
                    btnPrint.Enabled = false;
                    btnNew.Enabled = true;
                    btnDelete.Enabled = false;
                }
                // On the first GET only, this hides the interbank fieldset and defaults the
                // original date to the business date in Application["gstrCI_Date"]. It also shows
                // the first letter of the key list when the list has one.
                if (!this.Page.IsPostBack)
                {
                    fdsInterbankMarket.Visible = false; 
                    subSetReadOnlyTextBox(false);
                    ScriptManager1.SetFocus(txtRelation_No_Org.ClientID);
                    // fcnShortDateExact parses the stored business date, and the result is shown
                    // as dd/MM/yyyy. This is the same shape that fcnToQueryDate later converts
                    // back for queries.
                    txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                    if (m_objCITADSession.Count > 0)
                    {
                        String l_strMSg = m_objCITADSession.Item(0);

                        // The first key of the list is loaded and its ID is written to hidMsg_Key,
                        // so later postbacks treat the form as showing this letter.
                        m_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(l_strMSg);

                        subObjectToForm(m_objLetterMsg);
                        hidMsg_Key.Value = m_objLetterMsg.ID;
                    }
                    rdbHV.Enabled = false;
                    rdbLV.Enabled = false;
                    rdbReceive.Enabled = true;
                    rdbSend.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                // Load errors are only written to the log. The page still renders with whatever
                // state was set before the exception.
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Load", ex.Message);
            }
        }
        /// <summary>
        /// The flag only controls txtLetter_Content, txtRelation_No_Org and txtTrx_Date_Org; every
        /// other text box is forced read-only whatever is passed. Passing false therefore opens
        /// exactly the three inputs a user fills in for a new letter. The send and receive radios
        /// are enabled and the HV and LV radios are disabled in both cases.
        /// </summary>
        private void subSetReadOnlyTextBox(bool i_bl_enable)
        {
            txtAmount.ReadOnly = true;
            txtLetter_Content.ReadOnly = i_bl_enable;
            txtLetter_ContentX.ReadOnly = true;
            txtO_CI_CODE.ReadOnly = true;
            txtO_InDirect_CODE_Org.ReadOnly = true;
            txtR_CI_CODE.ReadOnly = true;
            txtR_InDirect_CODE_Org.ReadOnly = true;
            txtRelation_No_Org.ReadOnly = i_bl_enable;
            txtSD_Time.ReadOnly = true;
            txtSerial_No.ReadOnly = true;
            txtSerial_No_Org.ReadOnly = true;
            txtTrx_Date.ReadOnly = true;
            txtTrx_Date_Org.ReadOnly = i_bl_enable;
            txtTrx_DateX.ReadOnly = true;
            txtTrx_Status.ReadOnly = true;
            txtUser_ID.ReadOnly = true;

            rdbHV.Enabled = false;
            rdbLV.Enabled = false;
            rdbReceive.Enabled = true;
            rdbSend.Enabled = true;

            dtpTRX_Date.ReadOnly = true;
            txtTrxType.ReadOnly = true;
            txtLaiSuat.ReadOnly = true;
            txtKyHan.ReadOnly = true;
            txtCurrency2.ReadOnly = true;
            txtValuablePapers.ReadOnly = true;
        }
        /// <summary>
        /// Empties the display fields and labels. With i_blFlag true the relation number is emptied
        /// as well. With false the typed relation number is kept, so a fresh lookup result can
        /// appear beside it. txtTrx_Date and txtTrx_Date_Org are never cleared here.
        /// </summary>
        private void subClearForm(bool i_blFlag)
        {
            txtAmount.Text = "";
            txtLetter_Content.Text = "";
            txtLetter_ContentX.Text = "";
            txtO_CI_CODE.Text = "";
            txtO_InDirect_CODE_Org.Text = "";
            txtR_CI_CODE.Text = "";
            txtR_InDirect_CODE_Org.Text = "";
            txtSD_Time.Text = "";
            txtSerial_No.Text = "";
            txtSerial_No_Org.Text = "";
            txtTrx_DateX.Text = "";
            txtTrx_Status.Text = "";
            txtUser_ID.Text = "";

            lblO_CI_Name.Text = "";
            lblO_InDirect_CODE_Org_Name.Text = "";
            lblR_CI_Name.Text = "";
            lblR_InDirect_CODE_Org_Name.Text = "";

            dtpTRX_Date.Text = "";
            txtTrxType.Text = "";
            lblTrxType.Text = "";
            txtLaiSuat.Text = "";
            txtKyHan.Text = "";
            txtCurrency2.Text = "";
            lblCurrency.Text = "";
            txtValuablePapers.Text = "";
            lblValuablePapers.Text = "";

            rdbReceive.Enabled = true;
            rdbSend.Enabled = true;
            rdbLV.Enabled = false;
            rdbHV.Enabled = false;
            if (i_blFlag)
            {
                txtRelation_No_Org.Text = "";
            }
        }
        /// <summary>
        /// Fills the form from a stored letter and then decides which inputs and buttons stay
        /// usable. It checks the MAC first, which may show a warning, and then fetches the original
        /// transaction named by the letter's four *_ORG fields. Next it copies values from both
        /// records and from the TBLLETTER_MSGX row. Last, it applies the access, ownership and
        /// status rules.
        /// </summary>
        private void subObjectToForm(TBLLETTER_MSG i_objLetterMsg)
        {
            try
            {
                bool l_blCheckMAC = this.fcnCheckMAC(i_objLetterMsg);
                CITAD.Data.clsDAL cls = new CITAD.Data.clsDAL();
                TBLTRANSACTIONMSG_ORG l_objTransactionMsgOrg = null;
                // The original is identified by the type, date, sending bank and serial number
                // stored on the letter. Only the first matching row is used.
                string strSQL = "FROM TBLTRANSACTIONMSG_ORG WHERE ";
                strSQL += " TRX_TYPE = '" + i_objLetterMsg.TRX_TYPE_ORG + "'";
                strSQL += " AND TRX_DATE = '" + i_objLetterMsg.TRX_DATE_ORG + "'";
                strSQL += " AND O_CI_ID = '" + i_objLetterMsg.O_CI_ID_ORG + "'";
                strSQL += " AND SERIAL_NO = '" + i_objLetterMsg.SERIAL_NO_ORG + "'";
                List<TBLTRANSACTIONMSG_ORG> l_lTBLTRANSACTIONMSG_ORG;
                l_lTBLTRANSACTIONMSG_ORG = m_mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strSQL);
                if (l_lTBLTRANSACTIONMSG_ORG.Count > 0)
                {
                    l_objTransactionMsgOrg = l_lTBLTRANSACTIONMSG_ORG[0];
                }
                if (l_lTBLTRANSACTIONMSG_ORG != null)
                {
                    string strCI_ID = Application["gstrCI_ID"].ToString().Trim();

                    // Bank codes and names come from the letter's own sender and receiver IDs. The
                    // amount, relation number and original serial come from the original
                    // transaction.
                    txtO_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.O_CI_ID.ToString());
                    lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.O_CI_ID.ToString());
                    txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.R_CI_ID.ToString());
                    lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.R_CI_ID.ToString());
                    txtAmount.Text = clsCommon.fcnFomatAmount(l_objTransactionMsgOrg.AMOUNT.ToString());
                    txtRelation_No_Org.Text = l_objTransactionMsgOrg.RELATION_NO;
                    // SD_TIME is shown as a date and time only when it holds non-blank text. Null
                    // and blank values both leave the field empty.
                    if (i_objLetterMsg.SD_TIME != null)
                    {
                        if (i_objLetterMsg.SD_TIME.Trim().Length != 0)
                        {
                            txtSD_Time.Text = clsCommon.fcnDateExact(i_objLetterMsg.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                        }
                        else
                            txtSD_Time.Text = "";
                    }
                    else
                        txtSD_Time.Text = "";
                    txtSerial_No.Text = i_objLetterMsg.SERIAL_NO;
                    txtSerial_No_Org.Text = l_objTransactionMsgOrg.SERIAL_NO;

                    //Load thong tin lien ngan hang
                    if ((l_objTransactionMsgOrg.OPERT2 + "") != "")
                    {
                        // Interbank details are shown only when the original has an OPERT2 value
                        // and that value is not a TBLOPERATION2 key. In that case the details are
                        // cut out of the original's REFERENCE string at fixed positions.
                        TBLOPERATION2 l_objOperation2 = new TBLOPERATION2Module().GetById(l_objTransactionMsgOrg.OPERT2.ToString());
                        if(l_objOperation2 == null)
                        {
                            String operation = l_objTransactionMsgOrg.REFERENCE;
                            // The first eight characters are read as DDMMYYYY and shown as
                            // DD/MM/YYYY. REFERENCE must hold at least 19 characters for the later
                            // fixed cuts to succeed.
                            String trxDate = operation.Substring(0, 8);
                            dtpTRX_Date.Text = trxDate.Substring(0, 2) + "/" + trxDate.Substring(2, 2) + "/" + trxDate.Substring(4, 4);
                            TBLTRX_TYPEModule tblTrxTypeModule = new TBLTRX_TYPEModule();
                            // The transaction type is looked up with the same OPERT2 value. Its
                            // English or Vietnamese name is chosen from Session["gstrLanguage"].
                            TBLTRX_TYPE tbltrxType = tblTrxTypeModule.GetById(l_objTransactionMsgOrg.OPERT2.ToString());
                            txtTrxType.Text = tbltrxType.ID;
                            if ((Session["gstrLanguage"].ToString() == "en-US"))
                                lblTrxType.Text = tbltrxType.NAME_E;
                            else
                                lblTrxType.Text = tbltrxType.NAME_V;
                            // Layout of REFERENCE after the date: positions 8 to 12 go to
                            // txtLaiSuat and positions 13 to 16 go to txtKyHan. Positions 17 and
                            // 18 are the currency ID, and for type 902 everything from position 19
                            // onward is the valuable-papers ID.
                            txtLaiSuat.Text = operation.Substring(8, 5);
                            txtKyHan.Text = operation.Substring(13, 4);
                            TBLCURRENCYModule tblcurrencyModule = new TBLCURRENCYModule();
                            TBLCURRENCY tblcurrency = tblcurrencyModule.GetById(operation.Substring(17, 2));
                            txtCurrency2.Text = tblcurrency.ID;
                            lblCurrency.Text = tblcurrency.CURRENCY;
                            // Only type 902 reads the valuable-papers tail. For other types those
                            // fields keep the values they already had.
                            if (tbltrxType.ID.Equals("902"))
                            {
                                TBLVALUABLE_PAPERSModule tblvaluable_paperModule = new TBLVALUABLE_PAPERSModule();
                                TBLVALUABLE_PAPERS tblvaluable_paper = tblvaluable_paperModule.GetById(operation.Substring(19, operation.Length - 19));
                                txtValuablePapers.Text = tblvaluable_paper.ID;
                                if ((Session["gstrLanguage"].ToString() == "en-US"))
                                    lblValuablePapers.Text = tblvaluable_paper.NAME_E;
                                else
                                    lblValuablePapers.Text = tblvaluable_paper.NAME_V;
                            }
                            fdsInterbankMarket.Visible = true; 
                        }
                        else
                        {
                            fdsInterbankMarket.Visible = false; 
                        }
                    }
                    // The letter's own date is shown only when present. The original date is first
                    // copied raw and then reformatted to dd/MM/yyyy a few lines below when it has
                    // text.
                    if (i_objLetterMsg.TRX_DATE != null && i_objLetterMsg.TRX_DATE.Length > 0)
                    {
                        txtTrx_Date.Text = clsCommon.fcnShortDateExact(i_objLetterMsg.TRX_DATE).ToString("dd/MM/yyyy");
                    }
                    txtTrx_Date_Org.Text = l_objTransactionMsgOrg.TRX_DATE;
                    txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(i_objLetterMsg.ID, "TBLLETTER_MSG");
                    // The approver is shown when APPR_ID has text. Null and empty values both fall
                    // back to the originator.
                    if (i_objLetterMsg.APPR_ID == null)
                    {
                        txtUser_ID.Text = i_objLetterMsg.ORIG_ID;
                    }
                    else if (i_objLetterMsg.APPR_ID != "")
                    {
                        txtUser_ID.Text = i_objLetterMsg.APPR_ID;
                    }
                    else
                    {
                        txtUser_ID.Text = i_objLetterMsg.ORIG_ID;
                    }
                    if (l_objTransactionMsgOrg.TRX_DATE != null && l_objTransactionMsgOrg.TRX_DATE.Length > 0)
                    {
                        txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(l_objTransactionMsgOrg.TRX_DATE).ToString("dd/MM/yyyy");
                    }
                    // fcnIsHighService looks at the first two characters of the letter key to
                    // decide whether rdbHV or rdbLV is ticked.
                    if (clsCommon.fcnIsHighService(i_objLetterMsg.ID.Substring(0, 2)))
                    {
                        rdbHV.Checked = true;
                        rdbLV.Checked = false;
                    }
                    else
                    {
                        rdbLV.Checked = true;
                        rdbHV.Checked = false;
                    }
                    // Direction comes from comparing the original's sender with the letter's
                    // sender, which gives send, or with the letter's receiver, which gives
                    // receive. If neither matches, the radios keep their previous state.
                    if (l_objTransactionMsgOrg.O_CI_ID == i_objLetterMsg.O_CI_ID)
                    {
                        rdbSend.Checked = true;
                        rdbReceive.Checked = false;
                    }
                    else if (l_objTransactionMsgOrg.O_CI_ID == i_objLetterMsg.R_CI_ID)
                    {
                        rdbSend.Checked = false;
                        rdbReceive.Checked = true;
                    }

                    // The indirect participants come from the letter's *_INDIRECT_ORG fields,
                    // which the insert path in subSaveData copies from the original transaction.
                    txtO_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.O_INDIRECT_ORG.ToString());
                    lblO_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.O_INDIRECT_ORG.ToString());
                    txtR_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.R_INDIRECT_ORG.ToString());
                    lblR_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.R_INDIRECT_ORG.ToString());
                    hidID.Value = i_objLetterMsg.ID;

                    txtLetter_Content.Text = i_objLetterMsg.LETTER_CONTENT;

                    // Loads the companion TBLLETTER_MSGX row, joined on serial, sending bank, date
                    // and type. When a row exists, its content and date are shown from the first
                    // row.
                    string strSQLX;
                    strSQLX = "SELECT ";
                    strSQLX += "           TBLLETTER_MSGX.LETTER_CONTENT AS LETTER_CONTENT, ";
                    strSQLX += "           TBLLETTER_MSGX.TRX_DATE AS TRX_DATE ";
                    strSQLX += "       FROM TBLLETTER_MSG ";
                    strSQLX += "           INNER JOIN TBLLETTER_MSGX ON TBLLETTER_MSG.SERIAL_NO = TBLLETTER_MSGX.LET_SERIAL_NO ";
                    strSQLX += "           AND TBLLETTER_MSG.O_CI_ID = TBLLETTER_MSGX.LET_O_CI_ID ";
                    strSQLX += "           AND TBLLETTER_MSG.TRX_DATE = TBLLETTER_MSGX.LET_TRX_DATE ";
                    strSQLX += "           AND TBLLETTER_MSG.TRX_TYPE = TBLLETTER_MSGX.LET_TRX_TYPE ";
                    strSQLX += "       WHERE TBLLETTER_MSG.MSG_KEY = '" + i_objLetterMsg.ID + "'";
                    DataSet l_dstLetterMsg = new DataSet();
                    l_dstLetterMsg = cls.fcnExecQuery(strSQLX);
                    if (l_dstLetterMsg.Tables[0].Rows.Count > 0)
                    {
                        txtLetter_ContentX.Text = l_dstLetterMsg.Tables[0].Rows[0]["LETTER_CONTENT"].ToString();
                        if (!l_dstLetterMsg.Tables[0].Rows[0].IsNull("TRX_DATE"))
                        {
                            if (l_dstLetterMsg.Tables[0].Rows[0]["TRX_DATE"].ToString().Length > 0)
                            {
                                txtTrx_DateX.Text = clsCommon.fcnShortDateExact(l_dstLetterMsg.Tables[0].Rows[0]["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
                            }
                        }
                    }

                    // Button rules follow. Each later block may overwrite what an earlier block
                    // set for btnSave and btnDelete, so the last block that applies decides the
                    // final state.
                    txtLetter_Content.ReadOnly = true;
                    btnSave.Enabled = false;
                    btnDelete.Enabled = false;
                    btnNew.Enabled = true;
                    btnPrint.Enabled = true;
                    if (m_objCITADSession.Count > 1)
                    {
                        btnNext.Enabled = true;
                        btnPrevious.Enabled = true;
                    }
                    else
                    {
                        //ẩn nghiệp vụ chọn next prev
                        btnNext.Enabled = false;
                        btnPrevious.Enabled = false;
                    }
                    //KIEM TRA DANG KY DICH VU
                    string l_strAccessTRX = clsCommon.fcnGetServiceAccess(Session["gstrLoginID"].ToString());
                    // Save is allowed only if the user's service-access string contains the
                    // letter's TRX_TYPE. This is a substring test on the returned text.
                    if (!l_strAccessTRX.Contains(i_objLetterMsg.TRX_TYPE))
                    {
                        MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Warning);
                        btnSave.Enabled = false;
                    }
                    else
                    {
                        btnSave.Enabled = true;
                    }
                    // If PROCESS is 3 or 6 and the current user is the originator, Save and Delete
                    // are enabled. Any other case disables both, which overrides the access check
                    // above.
                    if ((i_objLetterMsg.PROCESS == 3 || i_objLetterMsg.PROCESS == 6)
                        && i_objLetterMsg.ORIG_ID.ToString() == Session["gstrLoginID"].ToString())
                    {
                        btnSave.Enabled = true;
                        btnDelete.Enabled = true;
                    }
                    else
                    {
                        btnSave.Enabled = false;
                        btnDelete.Enabled = false;
                    }
                    // When fcnIsEdit accepts the status, a valid MAC plus the user being the
                    // originator reopens the content for editing. A failed MAC locks the content
                    // and disables Save, Delete and Print. In every other case the earlier
                    // settings stand.
                    bool l_blCheckStatus = clsCommon.fcnIsEdit(1, i_objLetterMsg.TRX_STATUS);
                    if (l_blCheckStatus)
                    {
                        if (l_blCheckMAC)
                        {

                            if (i_objLetterMsg.ORIG_ID.Trim().Length > 0 && i_objLetterMsg.ORIG_ID == Session["gstrLoginID"].ToString())
                            {
                                txtLetter_Content.ReadOnly = false;
                                txtLetter_Content.Focus();
                                btnSave.Enabled = true;
                                btnDelete.Enabled = true;
                                btnPrint.Enabled = true;
                            }
                        }
                        else
                        {
                            txtLetter_Content.ReadOnly = true;
                            btnSave.Enabled = false;
                            btnDelete.Enabled = false;
                            btnPrint.Enabled = false;
                        }
                    }
                    // The stored MAC goes into the hidden field. The counter shows the 1-based
                    // position of this key in the list, so the third of five keys shows 3/5.
                    hidMAC.Value = i_objLetterMsg.MAC;
                    int l_intLocation = m_objCITADSession.IndexOf(i_objLetterMsg.ID);
                    subShowTotal(l_intLocation + 1, m_objCITADSession.Count);


                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.frmLetterMsgCreate.ObjectToForm", ex.Message);
            }
        }
        /// <summary>
        /// Writes one audit record through clsCommon.fcnAudit and returns its result. Any exception
        /// is logged and returns false, which callers turn into a rollback. Insert passes action 1
        /// and update passes 2, each with "F" and 3. Delete passes 5, "T" and the letter's own
        /// PROCESS, and PROCESS.Value throws when PROCESS is null.
        /// </summary>
        private bool subSaveTransactionMsgAudit(TBLLETTER_MSG i_objLetterMsg, eFormStatus i_eFormMode, string i_strMessage)
        {
            bool l_blFlag = false;
            try
            {
                String l_strKey = i_objLetterMsg.ID.ToString();
                String l_strBusDate = Application["gstrCI_Date"].ToString();
                switch (i_eFormMode)
                {

                    case eFormStatus.Insert:
                        l_blFlag = clsCommon.fcnAudit(
                            l_strKey,
                            i_objLetterMsg.O_CI_ID.Value,
                            Session["gstrLoginID"].ToString(),
                            1,
                            l_strBusDate,
                            i_objLetterMsg.TRX_STATUS,
                            i_objLetterMsg.MAC,
                            i_strMessage,
                            i_objLetterMsg.MSG_REASON,
                            "F",
                            3,
                            i_objLetterMsg.SERIAL_NO,
                            i_objLetterMsg.TRX_DATE,
                            i_objLetterMsg.TRX_TYPE);
                        break;
                    case eFormStatus.Update:
                        l_blFlag = clsCommon.fcnAudit(
                           l_strKey,
                           i_objLetterMsg.O_CI_ID.Value,
                           Session["gstrLoginID"].ToString(),
                           2,
                           l_strBusDate,
                           i_objLetterMsg.TRX_STATUS,
                           i_objLetterMsg.MAC,
                           i_strMessage,
                           i_objLetterMsg.MSG_REASON,
                           "F",
                           3,
                           i_objLetterMsg.SERIAL_NO,
                           i_objLetterMsg.TRX_DATE,
                           i_objLetterMsg.TRX_TYPE);
                      
                        break;
                    case eFormStatus.Delete:
                        l_blFlag = clsCommon.fcnAudit(
                         l_strKey,
                        i_objLetterMsg.O_CI_ID.Value,
                        Session["gstrLoginID"].ToString(),
                        Int64.Parse("5"),
                        l_strBusDate,
                        i_objLetterMsg.TRX_STATUS,
                        i_objLetterMsg.MAC,
                        i_strMessage,
                        i_objLetterMsg.MSG_REASON,
                        "T",
                        i_objLetterMsg.PROCESS.Value,
                        i_objLetterMsg.SERIAL_NO,
                        i_objLetterMsg.TRX_DATE,
                        i_objLetterMsg.TRX_TYPE);
                        break;
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.SaveAudit", ex.Message);
            }
            return l_blFlag;
        }
        /// <summary>
        /// Runs every check instead of stopping at the first failure, so several warnings can
        /// appear at once. An apostrophe in the relation number, or a relation number failing the
        /// 40-length check, fails validation without a message of its own. The content must be
        /// non-blank and pass the 210-length check, and send or receive must be ticked.
        /// </summary>
        private bool fcnCheckValidate()
        {
            bool l_blresult = true;
            if (txtRelation_No_Org.Text.Trim().Length == 0)
            {
                l_blresult = false;
                MessageBox1.Show("VMSG35: " + clsCommon.fcnGetMessage("Vmsg35"), MessageBoxType.Warning);
            }
            if (txtRelation_No_Org.Text.Trim().Contains("'"))
            {
                l_blresult = false;
            }
            if (txtTrx_Date_Org.Text.Trim().Length == 0)
            {
                l_blresult = false;
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("VMSG20"), MessageBoxType.Warning);
            }
            if (txtLetter_Content.Text.Trim().Length == 0)
            {
                l_blresult = false;
                MessageBox1.Show("MORG136: " + clsCommon.fcnGetMessage("MORG136"), MessageBoxType.Warning);
            }

            if (!rdbReceive.Checked && !rdbSend.Checked)
            {
                l_blresult = false;
                MessageBox1.Show("BMSG06: " + clsCommon.fcnGetMessage("bMsg06"), MessageBoxType.Warning);
            }
            if (!clsCommon.fcnCheckLength(txtRelation_No_Org.Text, 40))
            {
                l_blresult = false;
            }
            if (!clsCommon.fcnCheckLength(txtLetter_Content.Text, 210))
            {
                l_blresult = false;
                MessageBox1.Show("OVER_LEN: " + clsCommon.fcnGetMessage("OVER_LEN"), MessageBoxType.Warning);
            }
            return l_blresult;
        }
        /// <summary>
        /// Passes the key, status, PROCESS and stored MAC to clsCommon.fcnCheckMAC, and shows the
        /// TRXMSG4 warning when the check returns false. Casting PROCESS to int throws if PROCESS
        /// is null.
        /// </summary>
        private bool fcnCheckMAC(TBLLETTER_MSG i_objLetterMsg)
        {
            Boolean l_blCheckStatus = clsCommon.fcnCheckMAC(i_objLetterMsg.ID, i_objLetterMsg.TRX_STATUS, (int)i_objLetterMsg.PROCESS, i_objLetterMsg.MAC);
            if (!l_blCheckStatus)
            {
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Warning);
            }

            return l_blCheckStatus;
        }
        /// <summary>
        /// Finds the original transaction from the relation number, date and direction. It then
        /// prepares an insert, loads the letters already made for that original, or clears the form
        /// with a warning. It first builds l_strTrxType, the comma list of transaction-type IDs the
        /// user may use on this menu, which gates both directions.
        /// </summary>
        private void subSetFormChanged()
        {
            try
            {
                fdsInterbankMarket.Visible = false; 
                // The lookups chain in four steps. First come the TRX_TYPE values permitted for
                // this menu, then the service codes of those types, then the access types that
                // fcnGetAccessTRX_TYPE grants for those codes, and finally the TBLSERVICE_LIST IDs
                // of those codes.
                string trxtypelist = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoLenhTraSoat);
                ArrayList l_lisservcode = new ArrayList();
                string l_strServcode = "";
                TBLSERVICE_LISTModule l_mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
                List<TBLSERVICE_LIST> l_lTBLSERVICE_LIST = l_mdlTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE TRX_TYPE in (" + trxtypelist + ")");
                foreach (TBLSERVICE_LIST l_lstTBLSERVICE_LIST in l_lTBLSERVICE_LIST)
                {
                    l_lisservcode.Add(l_lstTBLSERVICE_LIST.SERV_CODE);
                }
                foreach (string servcode in l_lisservcode)
                {
                    // Removing "code," before appending keeps a single copy of each code and moves
                    // it to the end. For example, A, B, A gives "A," then "A,B," then "B,A,".
                    l_strServcode = l_strServcode.Replace(servcode + ",", "");
                    l_strServcode = l_strServcode + servcode + ",";
                }
                string serv_type = clsCommon.fcnGetAccessTRX_TYPE(l_strServcode, Session["gstrLoginID"].ToString());
                ArrayList l_lisTrxType = new ArrayList();
                string l_strTrxType = "";
                string cvt_keys = "";

                // Each entry is quoted for the IN list: "x,y" becomes "'x','y',", and the trailing
                // comma is then cut to leave "'x','y'".
                foreach (string str in serv_type.Split(",".ToCharArray()))
                {
                    cvt_keys = cvt_keys + "'" + str + "',";
                }
                if (cvt_keys.Length > 0)
                {
                    cvt_keys = cvt_keys.Remove(cvt_keys.Length - 1);
                }
                List<TBLSERVICE_LIST> l_lTBLSERVICE_LIST2 = l_mdlTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE in (" + cvt_keys + ")");
                foreach (TBLSERVICE_LIST l_lstTBLSERVICE_LIST in l_lTBLSERVICE_LIST2)
                {
                    l_lisTrxType.Add(l_lstTBLSERVICE_LIST.ID);
                }
                foreach (string strtrxtype in l_lisTrxType)
                {
                    l_strTrxType = l_strTrxType.Replace(strtrxtype + ",", "");
                    l_strTrxType = l_strTrxType + strtrxtype + ",";
                }
                // Removes the trailing comma left by the loop above, so three IDs end as "p,q,r".
                if (l_strTrxType.Length > 0)
                {
                    l_strTrxType = l_strTrxType.Remove(l_strTrxType.Length - 1);
                }

                // lay danh sach ban tin
                if (txtRelation_No_Org.Text.Trim().Length != 0 && txtTrx_Date_Org.Text.Length != 0)
                {
                    // Apostrophes are stripped from the relation number before it goes into the
                    // query. The date becomes yyyyMMdd through fcnToQueryDate, or an empty string
                    // when the text does not have the dd/MM/yyyy shape.
                    string strRELATION_NO = txtRelation_No_Org.Text.Trim().Replace("'", "");
                    string strTrx_Date = fcnToQueryDate(txtTrx_Date_Org.Text.Trim());
                    string strSQL;
                    strSQL = "FROM TBLTRANSACTIONMSG_ORG";
                    strSQL += " WHERE RELATION_NO = '" + strRELATION_NO + "'";
                    strSQL += " AND TRX_DATE = '" + strTrx_Date + "'";

                    String l_strCICode = Application["gstrCI_ID"].ToString();
                    // Receive filters on this bank as R_CI_ID and send filters on it as O_CI_ID.
                    // With neither ticked, no bank filter is added.
                    if (rdbReceive.Checked)
                    {
                        strSQL += " AND R_CI_ID = " + l_strCICode;
                    }
                    if (rdbSend.Checked)
                    {
                        strSQL += " AND O_CI_ID = " + l_strCICode;
                    }
                    List<TBLTRANSACTIONMSG_ORG> l_lTBLTRANSACTIONMSG_ORG;
                    l_lTBLTRANSACTIONMSG_ORG = m_mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strSQL);
                    if (l_lTBLTRANSACTIONMSG_ORG.Count > 0)
                    {
                        // The first matching original is kept in m_objTransactionMsgOrg. The
                        // existing-letter search below reads its serial, bank, type and date.
                        m_objTransactionMsgOrg = l_lTBLTRANSACTIONMSG_ORG[0];
                        // xac nhan chi nhanh gui
                        if (rdbSend.Checked)
                        {
                            // On the send side RESPONSE_CODE must be non-null, have "000" at
                            // positions 1 to 3, and not equal "2000". So "1000" passes, while
                            // "2000" and "1001" fail. Substring needs the code to be at least four
                            // characters long.
                            if (l_lTBLTRANSACTIONMSG_ORG[0].RESPONSE_CODE != null && l_lTBLTRANSACTIONMSG_ORG[0].RESPONSE_CODE.ToString().Substring(1, 3) == "000" && l_lTBLTRANSACTIONMSG_ORG[0].RESPONSE_CODE.ToString() != "2000")
                            {
                                if (l_lTBLTRANSACTIONMSG_ORG[0].TRX_TYPE != null)
                                {
                                    if (l_strTrxType.Contains(l_lTBLTRANSACTIONMSG_ORG[0].TRX_TYPE.ToString()))
                                    {
                                        // With no letter on screen, a blank insert form is
                                        // prepared. With a letter on screen, the letters already
                                        // made for this original are searched first.
                                        if (hidMsg_Key.Value == "")
                                        {
                                            m_objTransactionMsgOrg = l_lTBLTRANSACTIONMSG_ORG[0];
                                            fcnLoadFormForInsert(m_objTransactionMsgOrg);
                                        }
                                        else
                                        {
                                            // kiem tra su ton tai cua letter
                                            string strSQLLetter;
                                            // Existing letters are matched on the four *_ORG
                                            // fields and limited to the TRX_TYPE list permitted
                                            // for the menu. Every match is appended to the paging
                                            // list, and the last match is loaded.
                                            strSQLLetter = "FROM TBLLETTER_MSG WHERE";
                                            strSQLLetter += " SERIAL_NO_ORG = '" + m_objTransactionMsgOrg.SERIAL_NO.Trim() + "'";
                                            strSQLLetter += " AND O_CI_ID_ORG = " + m_objTransactionMsgOrg.O_CI_ID.ToString().Trim();
                                            strSQLLetter += " AND TRX_TYPE_ORG =" + m_objTransactionMsgOrg.TRX_TYPE.Trim();
                                            strSQLLetter += " AND TRX_DATE_ORG =" + m_objTransactionMsgOrg.TRX_DATE.Trim();
                                            strSQLLetter += " AND TRX_TYPE IN (" + trxtypelist + ")";

                                            List<TBLLETTER_MSG> l_TList_ListX;
                                            l_TList_ListX = m_mdlTBLLETTER_MSG.GetByQueryString(strSQLLetter);
                                            if (l_TList_ListX.Count > 0)
                                            {
                                                string l_strMsg_Key = "";
                                                for (int I = 0; I < l_TList_ListX.Count; I++)
                                                {
                                                    TBLLETTER_MSG tmp_Object = l_TList_ListX[I];
                                                    m_objCITADSession.Add(tmp_Object.ID);
                                                    l_strMsg_Key = tmp_Object.ID.ToString();
                                                }
                                                if (m_objCITADSession.Count > 0)
                                                {
                                                    m_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(l_strMsg_Key);
                                                    subObjectToForm(m_objLetterMsg);
                                                    hidMsg_Key.Value = m_objLetterMsg.ID.ToString();
                                                }
                                            }
                                            else
                                            {
                                                fcnLoadFormForInsert(m_objTransactionMsgOrg);
                                                hidMsg_Key.Value = "";
                                            }
                                        }
                                    }
                                    else
                                    {
                                        //Code Check kiem tra dang ky dich vu
                                        MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Warning);
                                        btnSave.Enabled = false;
                                    }
                                }
                            }
                            else
                            {
                                // For a rejected send-side original, the relation number is
                                // cleared and focus is requested through hidFocusControlName. The
                                // message shown depends on whether the original's PROCESS is 9.
                                txtRelation_No_Org.Text = "";
                                hidFocusControlName.Value = txtRelation_No_Org.ClientID;
                                if (l_lTBLTRANSACTIONMSG_ORG[0].PROCESS == 9)
                                {
                                    MessageBox1.Show("MORG155: " + clsCommon.fcnGetMessage("MORG155"), MessageBoxType.Warning);
                                }
                                else
                                {
                                    MessageBox1.Show("MORG156: " + clsCommon.fcnGetMessage("MORG156"), MessageBoxType.Warning);
                                }
                            }
                        }
                        // xac nhan chi nhanh nhan
                        if (rdbReceive.Checked)
                        {
                            // On the receive side, any original with a PROCESS other than 8 is
                            // accepted. PROCESS 8 shows MORG155, clears the form and disables
                            // Save.
                            if (l_lTBLTRANSACTIONMSG_ORG[0].PROCESS != 8)
                            {
                                //Code Check kiem tra dang ky dich vu
                                if (l_lTBLTRANSACTIONMSG_ORG[0].TRX_TYPE != null)
                                {
                                    // Once the receive-side check passes, the steps are the same
                                    // as in the send branch: a type-permission test, then either
                                    // an insert form or the existing letters.
                                    if (l_strTrxType.Contains(l_lTBLTRANSACTIONMSG_ORG[0].TRX_TYPE.ToString()))
                                    {
                                        if (hidMsg_Key.Value == "")
                                        {
                                            m_objTransactionMsgOrg = l_lTBLTRANSACTIONMSG_ORG[0];
                                            fcnLoadFormForInsert(m_objTransactionMsgOrg);
                                        }
                                        else
                                        {
                                            // kiem tra su ton tai cua letter
                                            string strSQLLetter;
                                            strSQLLetter = "FROM TBLLETTER_MSG WHERE";
                                            strSQLLetter += " SERIAL_NO_ORG = '" + m_objTransactionMsgOrg.SERIAL_NO.Trim() + "'";
                                            strSQLLetter += " AND O_CI_ID_ORG = " + m_objTransactionMsgOrg.O_CI_ID.ToString().Trim();
                                            strSQLLetter += " AND TRX_TYPE_ORG =" + m_objTransactionMsgOrg.TRX_TYPE.Trim();
                                            strSQLLetter += " AND TRX_DATE_ORG =" + m_objTransactionMsgOrg.TRX_DATE.Trim();
                                            strSQLLetter += " AND TRX_TYPE IN (" + trxtypelist + ")";

                                            List<TBLLETTER_MSG> l_TList_ListX;
                                            l_TList_ListX = m_mdlTBLLETTER_MSG.GetByQueryString(strSQLLetter);
                                            if (l_TList_ListX.Count > 0)
                                            {
                                                string l_strMsg_Key = "";
                                                for (int I = 0; I < l_TList_ListX.Count; I++)
                                                {
                                                    TBLLETTER_MSG tmp_Object = l_TList_ListX[I];
                                                    m_objCITADSession.Add(tmp_Object.ID);
                                                    l_strMsg_Key = tmp_Object.ID.ToString();
                                                }
                                                if (m_objCITADSession.Count > 0)
                                                {

                                                    m_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(l_strMsg_Key);
                                                    subObjectToForm(m_objLetterMsg);
                                                    hidMsg_Key.Value = m_objLetterMsg.ID.ToString();
                                                }
                                            }
                                            else
                                            {
                                                fcnLoadFormForInsert(m_objTransactionMsgOrg);
                                                hidMsg_Key.Value = "";
                                            }
                                        }
                                    }
                                    else
                                    {
                                        //Code Check kiem tra dang ky dich vu
                                        MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Warning);
                                        btnSave.Enabled = false;
                                    }

                                    
                                }
                            }
                            else
                            {
                                MessageBox1.Show("MORG155: " + clsCommon.fcnGetMessage("MORG155"), MessageBoxType.Warning);
                                subClearForm(true);
                                btnSave.Enabled = false;
                            }
                        }

                    }
                    else
                    {
                        // No original matched, so the whole form, including the relation number,
                        // is cleared and Save is disabled.
                        MessageBox1.Show("Vmsg37: " + clsCommon.fcnGetMessage("Vmsg37"), MessageBoxType.Warning); //Trx_Ref_No' khong ton tai hoac khong thuoc thanh toan noi bo
                        subClearForm(true);
                        btnSave.Enabled = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // Every lookup error ends here and is only logged.
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.TextFormChanged", ex.Message);
            }
        }
        /// <summary>
        /// Prepares the form for a new letter against the original i_objTrans. The relation number
        /// is kept, this bank becomes the sender from Application["gstrCI_ID"] and ["gstrCI_Code"],
        /// and the user becomes the originator. The content box is emptied and opened, and a
        /// service-access check then decides whether Save is enabled.
        /// </summary>
        private void fcnLoadFormForInsert(TBLTRANSACTIONMSG_ORG i_objTrans)
        {

            String l_strInstr_code = "";
            subClearForm(false);
            long l_intTextCiid = Convert.ToInt64(Application["gstrCI_ID"]);
            String l_strTextCicode = Application["gstrCI_Code"].ToString();
            txtO_CI_CODE.Text = l_strTextCicode;
            lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(l_intTextCiid.ToString());
            txtTrx_Status.Text = clsCommon.fcnGetMessage("bMsg07");
            txtSD_Time.Text = "";
            // The business date is stored as yyyyMMdd. ToShortDateString formats it with the
            // thread culture that InitializeCulture set, so the shown format depends on the
            // session language.
            DateTime l_BusDate = DateTime.ParseExact(Application["gstrCI_Date"].ToString(), "yyyyMMdd", new DateTimeFormatInfo());
            txtTrx_Date.Text = l_BusDate.ToShortDateString();
            txtUser_ID.Text = Session["gstrLoginID"].ToString();

            //chi nhanh nhan thi R_CI = org_Ci_ID va nguoc lai
            if (rdbReceive.Checked)
            {
                // The counterparty is the other bank of the original: on receive it is the
                // original's sender, otherwise it is the original's receiver.
                txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objTrans.O_CI_ID.ToString());
                lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objTrans.O_CI_ID.ToString());
            }
            else
            {
                txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objTrans.R_CI_ID.ToString());
                lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objTrans.R_CI_ID.ToString());
            }

            txtAmount.Text = clsCommon.fcnFomatAmount(i_objTrans.AMOUNT);
            txtO_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objTrans.O_INDIRECT_ID.ToString());
            lblO_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objTrans.O_INDIRECT_ID.ToString());
            txtR_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objTrans.R_INDIRECT_ID.ToString());
            lblR_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objTrans.R_INDIRECT_ID.ToString());

            txtSerial_No_Org.Text = i_objTrans.SERIAL_NO;

            //Nếu là dịch vụ lien ngan hang thi co them hien trx_date
            if ((i_objTrans.OPERT2 + "") != "")
            {
                // Uses the same REFERENCE layout and lookups as subObjectToForm: DDMMYYYY, five
                // characters, four characters, a two-character currency ID, and for type 902 the
                // valuable-papers ID from position 19 onward.
                TBLOPERATION2 l_objOperation2 = new TBLOPERATION2Module().GetById(i_objTrans.OPERT2.ToString());
                if (l_objOperation2 == null)
                {
                    String operation = i_objTrans.REFERENCE;
                    String trxDate = operation.Substring(0, 8);
                    dtpTRX_Date.Text = trxDate.Substring(0, 2) + "/" + trxDate.Substring(2, 2) + "/" + trxDate.Substring(4, 4);
                    TBLTRX_TYPEModule tblTrxTypeModule = new TBLTRX_TYPEModule();
                    TBLTRX_TYPE tbltrxType = tblTrxTypeModule.GetById(i_objTrans.OPERT2.ToString());
                    txtTrxType.Text = tbltrxType.ID;
                    if ((Session["gstrLanguage"].ToString() == "en-US"))
                        lblTrxType.Text = tbltrxType.NAME_E;
                    else
                        lblTrxType.Text = tbltrxType.NAME_V;
                    txtLaiSuat.Text = operation.Substring(8, 5);
                    txtKyHan.Text = operation.Substring(13, 4);
                    TBLCURRENCYModule tblcurrencyModule = new TBLCURRENCYModule();
                    TBLCURRENCY tblcurrency = tblcurrencyModule.GetById(operation.Substring(17, 2));
                    txtCurrency2.Text = tblcurrency.ID;
                    lblCurrency.Text = tblcurrency.CURRENCY;
                    if (tbltrxType.ID.Equals("902"))
                    {
                        TBLVALUABLE_PAPERSModule tblvaluable_paperModule = new TBLVALUABLE_PAPERSModule();
                        TBLVALUABLE_PAPERS tblvaluable_paper = tblvaluable_paperModule.GetById(operation.Substring(19, operation.Length - 19));
                        txtValuablePapers.Text = tblvaluable_paper.ID;
                        if ((Session["gstrLanguage"].ToString() == "en-US"))
                            lblValuablePapers.Text = tblvaluable_paper.NAME_E;
                        else
                            lblValuablePapers.Text = tblvaluable_paper.NAME_V;
                    }
                    fdsInterbankMarket.Visible = true; 
                }
                else
                {
                    fdsInterbankMarket.Visible = false; 
                }
            }

            //Dua vao ID cua ban may tinh lay so ID(Instr_Code)cua chi nhanh chuyen
            String key = i_objTrans.ID.Substring(0, 2);
            // fcnIsHighService looks at the first two characters of the original key to pick the
            // HV or LV radio. It also sets the service code "HM" or "LM" that the access check
            // below uses.
            if (clsCommon.fcnIsHighService(key))
            {
                rdbLV.Checked = false;
                rdbHV.Checked = true;
                l_strInstr_code = "HM";
            }
            else
            {
                rdbLV.Checked = true;
                rdbHV.Checked = false;
                l_strInstr_code = "LM";
            }

            // chi nhanh gui
            if (i_objTrans.O_CI_ID == l_intTextCiid)
            {
                // The direction radios are reset from this bank's ID: being the original's sender
                // means send, being its receiver means receive, and neither leaves the radios
                // unchanged.
                rdbSend.Checked = true;
                rdbReceive.Checked = false;
            }
            // chi nhanh nhan
            else if (i_objTrans.R_CI_ID == l_intTextCiid)
            {
                rdbSend.Checked = false;
                rdbReceive.Checked = true;
            }

            rdbLV.Enabled = false;
            rdbHV.Enabled = false;

            txtLetter_Content.Text = "";
            txtLetter_Content.ReadOnly = false;
            txtLetter_Content.Focus();

            //KIEM TRA DANG KY DICH VU
            if (l_strInstr_code != "")
            {
                // l_strInstr_code is always "HM" or "LM" at this point, so this check always runs.
                // The service's TRX_TYPE must appear in the user's access string, otherwise Save
                // is disabled and the method returns.
                string l_strTRXType = clsCommon.fcnGetTrxTypeByServ(l_strInstr_code);
                string l_strAccessTRX = clsCommon.fcnGetServiceAccess(Session["gstrLoginID"].ToString());
                if (!l_strAccessTRX.Contains(l_strTRXType))
                {
                    MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Warning);
                    btnSave.Enabled = false;
                    return;
                }
                //Code Check kiem tra dang ky dich vu
                else
                {
                    btnSave.Enabled = true;
                }
            }


        }
        /// <summary>
        /// Moves to the key after the one on screen. When NextItem returns empty and the list is
        /// not empty, the first key is used, so paging wraps around.
        /// </summary>
        private void subNextClick()
        {
            try
            {
                string l_strID = hidMsg_Key.Value.ToString();
                subClearForm(true);
                String l_strMSG_KEY = m_objCITADSession.NextItem(l_strID);
                if (l_strMSG_KEY.Length == 0 && m_objCITADSession.Count > 0)
                {
                    l_strMSG_KEY = m_objCITADSession.Item(0);
                }
                if (l_strMSG_KEY.Length > 0)
                {
                    TBLLETTER_MSG l_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(l_strMSG_KEY);
                    subObjectToForm(l_objLetterMsg);
                    hidMsg_Key.Value = l_objLetterMsg.ID;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Next", ex.Message);
            }
        }
        private void subPreviousClick()
        {
            try
            {
                string l_strID = hidMsg_Key.Value.ToString();
                subClearForm(true);
                // Uses PreviousItem. When it returns empty, the fallback is the first key of the
                // list, not the last.
                String l_strMSG_KEY = m_objCITADSession.PreviousItem(l_strID);
                if (l_strMSG_KEY.Length == 0 && m_objCITADSession.Count > 0)
                {
                    l_strMSG_KEY = m_objCITADSession.Item(0);
                }
                if (l_strMSG_KEY.Length > 0)
                {
                    TBLLETTER_MSG l_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(l_strMSG_KEY);
                    subObjectToForm(l_objLetterMsg);
                    hidMsg_Key.Value = l_objLetterMsg.ID;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Previous", ex.Message);
            }
        }
        /// <summary>
        /// Converts dd/MM/yyyy text to yyyyMMdd by character position, so "12/34/5678" gives
        /// "56783412". Text that is not exactly 10 characters long, or that has a non-digit in the
        /// picked positions, returns an empty string. The separators at positions 2 and 5 are not
        /// checked.
        /// </summary>
        private static string fcnToQueryDate(string i_strDate)
        {
            if (i_strDate.Length != 10)
            {
                return "";
            }
            string l_strDate = i_strDate.Substring(6, 4) + i_strDate.Substring(3, 2) + i_strDate.Substring(0, 2);
            foreach (char l_chr in l_strDate)
            {
                if (l_chr < '0' || l_chr > '9')
                {
                    return "";
                }
            }
            return l_strDate;
        }
        private void subShowTotal(int i_intCurrent, int i_intTotal)
        {
            lblTotal.Text = i_intCurrent.ToString() + "/" + i_intTotal.ToString();
        }
        /// <summary>
        /// Returns to insert mode. It clears everything including the relation number, reopens the
        /// three inputs, empties the hidden key and defaults the original date to the business
        /// date.
        /// </summary>
        private void subNew()
        {
            fdsInterbankMarket.Visible = false; 
            subClearForm(true);
            subSetReadOnlyTextBox(false);
            txtTrx_Date_Org.Focus();
            hidMsg_Key.Value = "";
            txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
        }
        /// <summary>
        /// Validates the input, finds the original again with the user's permitted types, and then
        /// inserts a new letter when hidMsg_Key is empty or updates the shown letter otherwise.
        /// Each write runs inside a module transaction that also holds the MAC update and the audit
        /// row. Any failure inside it rolls back.
        /// </summary>
        private void subSaveData()
        {
            try
            {

                if (!fcnCheckValidate())
                {
                    // Delete stays disabled after a failed validation. The warnings themselves
                    // come from fcnCheckValidate.
                    btnDelete.Enabled = false;
                    return;
                }
                //KIEM TRA THONG TIN SERIAL_NO_ORG, O_CI_ID_ORG ,TRX_TYPE_ORG, TRX_DATE_ORG
                string trxtypelist = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoLenhTraSoat);
                // The permitted-type list is rebuilt here because nothing from the earlier lookup
                // request survives on the page object.
                ArrayList l_lisservcode = new ArrayList();
                string l_strServcode = "";
                TBLSERVICE_LISTModule l_mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
                List<TBLSERVICE_LIST> l_lTBLSERVICE_LIST = l_mdlTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE TRX_TYPE in (" + trxtypelist + ")");
                foreach (TBLSERVICE_LIST l_lstTBLSERVICE_LIST in l_lTBLSERVICE_LIST)
                {
                    l_lisservcode.Add(l_lstTBLSERVICE_LIST.SERV_CODE);
                }
                foreach (string servcode in l_lisservcode)
                {
                    l_strServcode = l_strServcode.Replace(servcode + ",", "");
                    l_strServcode = l_strServcode + servcode + ",";
                }
                string serv_type = clsCommon.fcnGetAccessTRX_TYPE(l_strServcode, Session["gstrLoginID"].ToString());
                ArrayList l_lisTrxType = new ArrayList();
                string l_strTrxType = "";
                string cvt_keys = "";

                foreach (string str in serv_type.Split(",".ToCharArray()))
                {
                    cvt_keys = cvt_keys + "'" + str + "',";
                }
                if (cvt_keys.Length > 0)
                {
                    cvt_keys = cvt_keys.Remove(cvt_keys.Length - 1);
                }
                List<TBLSERVICE_LIST> l_lTBLSERVICE_LIST2 = l_mdlTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE in (" + cvt_keys + ")");
                foreach (TBLSERVICE_LIST l_lstTBLSERVICE_LIST in l_lTBLSERVICE_LIST2)
                {
                    l_lisTrxType.Add(l_lstTBLSERVICE_LIST.ID);
                }
                foreach (string strtrxtype in l_lisTrxType)
                {
                    l_strTrxType = l_strTrxType.Replace(strtrxtype + ",", "");
                    l_strTrxType = l_strTrxType + strtrxtype + ",";
                }
                if (l_strTrxType.Length > 0)
                {
                    l_strTrxType = l_strTrxType.Remove(l_strTrxType.Length - 1);
                }

                //KIEM TRA SU TON TAI TRONG TRANSACTIONMSG_ORG
               
                string strTrx_Date = fcnToQueryDate(txtTrx_Date_Org.Text.Trim());
                string l_strRelation_No_Org = txtRelation_No_Org.Text.Trim();
                string l_strSerial_No_Org = txtSerial_No_Org.Text.Trim();
                String l_BusDate = Application["gstrCI_Date"].ToString();
                String l_strTAD_Code = Application["gstrTAD_Code"].ToString();
                DateTime dtBusinessDate = DateTime.ParseExact(Application["gstrCI_Date"].ToString(), "yyyyMMdd", new DateTimeFormatInfo());
                string l_strTextCiid = Application["gstrCI_ID"].ToString();
                // The original is searched again with TRX_TYPE limited to the permitted list. Send
                // requires this bank as sender and a RESPONSE_CODE ending in 000. Receive requires
                // this bank as receiver and a PROCESS other than 8.
                string strSQLx = "FROM TBLTRANSACTIONMSG_ORG WHERE RELATION_NO = '" + l_strRelation_No_Org + "' AND TRX_DATE = '" + strTrx_Date + "'";
                strSQLx += "  AND TRX_TYPE IN (" + l_strTrxType + ")";
                if (rdbSend.Checked)
                {
                    strSQLx += " AND O_CI_ID = " + l_strTextCiid + " AND RESPONSE_CODE LIKE '%000' ";
                }
                else if (rdbReceive.Checked)
                {
                    strSQLx += " AND R_CI_ID = " + l_strTextCiid + " AND PROCESS <> 8 ";
                }

                List<TBLTRANSACTIONMSG_ORG> l_lTBLTRANSACTIONMSG_ORG;
                l_lTBLTRANSACTIONMSG_ORG = m_mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strSQLx);

                if (l_lTBLTRANSACTIONMSG_ORG.Count > 0)
                {
                    //Xu ly Them A msg Hoac Edit
                    m_objTransactionMsgOrg = l_lTBLTRANSACTIONMSG_ORG[0];
                    String l_strBusDate = Application["gstrCI_Date"].ToString();
                    // The first two characters of the original key choose the service code "HM" or
                    // "LM". This code drives both the new key and the letter's TRX_TYPE.
                    String l_strKey = m_objTransactionMsgOrg.ID.ToString().Substring(0, 2);
                    var l_blHighService = clsCommon.fcnIsHighService(l_strKey);
                    String l_strInstr_code = "";
                    if (l_blHighService)
                    {
                        l_strInstr_code = "HM";
                    }
                    else
                    {
                        l_strInstr_code = "LM";
                    }
                    string keys = hidMsg_Key.Value.ToString();
                    if (keys == "")
                    {
                        // Them 
                        try
                        {

                            m_mdlTBLLETTER_MSG.BeginTransaction();
                            // The key uses the last two digits of the current system year, so
                            // "20YY" gives "YY", rather than the business date. The serial number
                            // is built from the business date and the TAD code.
                            String l_strSTR_YEAR = DateTime.Now.Year.ToString().Substring(2, 2);
                            keys = CITAD.Common.clsCommon.fcnCreateKey_Letter(l_strInstr_code, l_strSTR_YEAR);


                            m_objLetterMsg = new TBLLETTER_MSG(keys);
                            string l_strSerial = clsCommon.fcnCreateSerialNo_Letter(CITAD.Common.clsCommon.fcnDateToShortDateString(dtBusinessDate), l_strTAD_Code);
                            m_objLetterMsg.SERIAL_NO = l_strSerial; ;
                            m_objLetterMsg.MAC = "";
                            // The new letter always goes out from this bank. If this bank was the
                            // original sender, the banks are copied unchanged; otherwise sender
                            // and receiver are swapped.
                            if (l_strTextCiid == m_objTransactionMsgOrg.O_CI_ID.ToString())
                            {
                                m_objLetterMsg.O_CI_ID = m_objTransactionMsgOrg.O_CI_ID;
                                m_objLetterMsg.R_CI_ID = m_objTransactionMsgOrg.R_CI_ID;
                                String a_OCHeck = m_objTransactionMsgOrg.O_CI_ID.ToString();
                            }
                            else
                            {
                                m_objLetterMsg.O_CI_ID = m_objTransactionMsgOrg.R_CI_ID;
                                m_objLetterMsg.R_CI_ID = m_objTransactionMsgOrg.O_CI_ID;
                                String a_OCHeck = m_objTransactionMsgOrg.R_CI_ID.ToString();
                            }
                            m_objLetterMsg.MSG_TYPE = "0200";
                            // TRX_TYPE comes from the TBLSERVICE_LIST row whose SERV_CODE is "HM"
                            // or "LM". If no such row exists, TRX_TYPE is left unset.
                            List<TBLSERVICE_LIST> l_lTBLSERVICE_LIST3 = m_mdlTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE = '" + l_strInstr_code + "'");
                            if (l_lTBLSERVICE_LIST3.Count > 0)
                            {
                                m_objLetterMsg.TRX_TYPE = l_lTBLSERVICE_LIST3[0].ID;
                            }
                            m_objLetterMsg.TRX_DATE = l_BusDate;
                            // A new letter starts with this fixed status text and PROCESS 3.
                            // PROCESS 3 is one of the values that subObjectToForm and the update
                            // path accept for editing.
                            m_objLetterMsg.TRX_STATUS = "110000000000100";
                            m_objLetterMsg.PROCESS = 3;
                            m_objLetterMsg.TRX_TYPE_ORG = m_objTransactionMsgOrg.TRX_TYPE;
                            m_objLetterMsg.TRX_DATE_ORG = m_objTransactionMsgOrg.TRX_DATE;
                            m_objLetterMsg.SERIAL_NO_ORG = m_objTransactionMsgOrg.SERIAL_NO;
                            m_objLetterMsg.O_CI_ID_ORG = m_objTransactionMsgOrg.O_CI_ID;
                            m_objLetterMsg.O_INDIRECT_ORG = m_objTransactionMsgOrg.O_INDIRECT_ID;
                            m_objLetterMsg.R_INDIRECT_ORG = m_objTransactionMsgOrg.R_INDIRECT_ID;
                            m_objLetterMsg.ORIG_ID = Session["gstrLoginID"].ToString();
                            // CREATE_TIME joins the yyyyMMdd business date with the current HHmmss
                            // time, giving 14 characters.
                            m_objLetterMsg.CREATE_TIME = l_BusDate + DateTime.Now.ToString("HHmmss");
                            // Single quotes are doubled before fcnFomatContent formats the text.
                            m_objLetterMsg.LETTER_CONTENT = clsCommon.fcnFomatContent(txtLetter_Content.Text.Replace("'", "''"));
                            // Save and Flush send the row to the database before it is reloaded by
                            // ID and fcnMakeMessage builds the message from the key. The MAC is
                            // computed from that message with the stored status and PROCESS, and a
                            // second save in the same transaction writes it.
                            m_mdlTBLLETTER_MSG.Save(m_objLetterMsg);
                            m_mdlTBLLETTER_MSG.Flush();
                            TBLLETTER_MSG l_objMsg = m_mdlTBLLETTER_MSG.GetById(m_objLetterMsg.ID);
                            String l_strMessage = clsCommon.fcnMakeMessage(l_objMsg.ID);
                            l_objMsg.MAC = clsCommon.fcnCreateMAC(l_strMessage, (String)l_objMsg.TRX_STATUS, (int)l_objMsg.PROCESS, "", "");
                            m_mdlTBLLETTER_MSG.SaveOrUpdate(l_objMsg);

                            // A false audit result is turned into an exception, so the catch below
                            // rolls back the letter and its MAC together.
                            if (!subSaveTransactionMsgAudit(l_objMsg, eFormStatus.Insert, l_strMessage))
                            {
                                throw new Exception("TaoLenhTraSoat.SaveAudit");
                            }

                            m_mdlTBLLETTER_MSG.Commit();
                            // Only after the commit is the new key appended to the paging list.
                            // The form is then reloaded from the stored letter, which also applies
                            // the stored-letter button rules.
                            m_objCITADSession.Add(m_objLetterMsg.ID.ToString());
                            subObjectToForm(m_objLetterMsg);
                            hidMsg_Key.Value = m_objLetterMsg.ID;
                        }
                        catch (Exception ex)
                        {
                            m_mdlTBLLETTER_MSG.Rollback();
                            clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Save", ex.Message);
                            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
                            return;
                        }
                    }
                    else
                    {
                        //Cap nhat thong thong tin tu man hinh Text
                        try
                        {
                            m_mdlTBLLETTER_MSG.BeginTransaction();
                            // For an update, the letter is reloaded by the hidden key. The code
                            // continues only when the returned ID equals that key.
                            m_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(hidMsg_Key.Value, true);

                            if (m_objLetterMsg.ID == hidMsg_Key.Value.ToString())
                            {
                                // Editing is allowed for PROCESS 3, or for PROCESS 6 when the
                                // status character at index 4 is "1". The letter is then reset to
                                // the starting status and PROCESS 3, with this user as originator
                                // and a new CREATE_TIME.
                                if (m_objLetterMsg.PROCESS == 3 || (m_objLetterMsg.PROCESS == 6 && m_objLetterMsg.TRX_STATUS.Substring(4, 1) == "1"))
                                {
                                    m_objLetterMsg.TRX_STATUS = "110000000000100";
                                    m_objLetterMsg.ORIG_ID = Session["gstrLoginID"].ToString();
                                    m_objLetterMsg.CREATE_TIME = l_BusDate + DateTime.Now.ToString("HHmmss");
                                    m_objLetterMsg.PROCESS = 3;
                                    m_objLetterMsg.LETTER_CONTENT = clsCommon.fcnFomatContent(txtLetter_Content.Text.Replace("'", "''"));
                                    // As on insert, the changes are saved and flushed first. The
                                    // MAC is then computed from fcnMakeMessage on the key and
                                    // saved again before the audit.
                                    m_objLetterMsg = m_mdlTBLLETTER_MSG.SaveOrUpdate(m_objLetterMsg);
                                    m_mdlTBLLETTER_MSG.Flush();
                                    String l_strMessage = clsCommon.fcnMakeMessage(keys);
                                    String l_MAC = clsCommon.fcnCreateMAC(l_strMessage, (String)m_objLetterMsg.TRX_STATUS, (int)m_objLetterMsg.PROCESS, "", "");
                                    m_objLetterMsg.MAC = l_MAC;
                                    m_objLetterMsg = m_mdlTBLLETTER_MSG.SaveOrUpdate(m_objLetterMsg);
                                    //Audit all action
                                    if (!subSaveTransactionMsgAudit(m_objLetterMsg, eFormStatus.Update, l_strMessage))
                                    {
                                        throw new Exception("TaoLenhTraSoat.SaveAudit");
                                    }

                                    m_mdlTBLLETTER_MSG.Commit();
                                    subObjectToForm(m_objLetterMsg);
                                    hidMsg_Key.Value = m_objLetterMsg.ID.ToString();
                                }
                                else
                                {
                                    // The letter is not editable, so it is shown again, Save is
                                    // disabled, Trxmsg55 is displayed and the transaction is
                                    // rolled back.
                                    subObjectToForm(m_objLetterMsg);
                                    hidMsg_Key.Value = m_objLetterMsg.ID;
                                    btnSave.Enabled = false;
                                    MessageBox1.Show("Trxmsg55: " + clsCommon.fcnGetMessage("Trxmsg55"), MessageBoxType.Warning);
                                    m_mdlTBLLETTER_MSG.Rollback();
                                    return;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            m_mdlTBLLETTER_MSG.Rollback();
                            clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Save", ex.Message);
                            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
                            return;
                        }
                    }
                    // Reached only after a successful insert or update.
                    btnDelete.Enabled = true;
                    btnPrint.Enabled = true;
                }
                else
                {
                    // No original matched the checks, so nothing is written.
                    MessageBox1.Show("Vmsg37: " + clsCommon.fcnGetMessage("Vmsg37"), MessageBoxType.Warning);
                }
                btnNew.Enabled = true;
            }
            catch (Exception ex)
            {
                // Errors raised outside the inner try blocks roll back only when a transaction is
                // still open.
                if (m_mdlTBLLETTER_MSG.HaveTransaction())
                {
                    m_mdlTBLLETTER_MSG.Rollback();
                }
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Save", ex.Message);
            }
        }
        /// <summary>
        /// Adds a browser confirm with the MSRPC1 message to Delete. If the user cancels, the click
        /// returns false and no postback happens.
        /// </summary>
        private void fcnInitClientEvent()
        {
            btnDelete.Attributes.Add("onclick", "javascript:return confirm('" + clsCommon.fcnGetMessage("MSRPC1") + "');");
        }
        /// <summary>
        /// Deletes the letter on screen when fcnIsEdit accepts its status and the user is its
        /// originator. It audits the deletion and commits, then moves the screen to the next key or
        /// back to an empty insert form.
        /// </summary>
        private void subDelete()
        {
            try
            {
                String l_strKey = hidMsg_Key.Value.ToString();
                if (l_strKey.Length == 0)
                {
                    MessageBox1.Show("MORG151: " + clsCommon.fcnGetMessage("MORG151"), MessageBoxType.Warning);
                    return;
                }
                try
                {
                    m_mdlTBLLETTER_MSG.BeginTransaction();
                    // The letter is reloaded inside the transaction, so the status and originator
                    // checks use stored values rather than what the screen shows.
                    m_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(l_strKey, true);
                    if (clsCommon.fcnIsEdit(1, m_objLetterMsg.TRX_STATUS))
                    {
                        string l_strUser = Session["gstrLoginID"].ToString();
                        // The login is trimmed before it is compared with ORIG_ID; the stored
                        // ORIG_ID is compared as it is.
                        if (l_strUser.Trim() == m_objLetterMsg.ORIG_ID)

                        {
                            m_mdlTBLLETTER_MSG.Delete(m_objLetterMsg);
                            m_mdlTBLLETTER_MSG.Flush();
                            // The audit message is built from the key of the in-memory object
                            // after the row has been deleted and flushed.
                            String l_strMessage = clsCommon.fcnMakeMessage(m_objLetterMsg.ID);
                            //Audit all action
                            if (!subSaveTransactionMsgAudit(m_objLetterMsg, eFormStatus.Delete, l_strMessage))
                            {
                                throw new Exception("TaoLenhTraSoat.SaveAudit");
                            }
                            m_mdlTBLLETTER_MSG.Commit();
                            // The next key is taken while the deleted key is still in the list,
                            // and only then is that key removed.
                            String l_strNextKey = m_objCITADSession.NextItem(l_strKey);
                            m_objCITADSession.Remove(l_strKey);
                            // If keys remain, the next one is shown when NextItem found one. If
                            // none remain, the form returns to insert mode and the counter shows
                            // 0/0.
                            if (m_objCITADSession.Count > 0)
                            {
                                if (l_strNextKey.Length > 0)
                                {
                                    TBLLETTER_MSG l_objMSG = m_mdlTBLLETTER_MSG.GetById(l_strNextKey);
                                    subObjectToForm(l_objMSG);
                                    hidMsg_Key.Value = l_objMSG.ID;
                                }
                            }
                            else
                            {
                                subClearForm(true);
                                txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                                btnSave.Enabled = true;
                                btnPrint.Enabled = false;
                                btnNew.Enabled = true;
                                btnDelete.Enabled = false;
                                lblTotal.Text = "0/0";
                                hidMsg_Key.Value = "";
                            }
                        }
                    }
                    else
                    {
                        // The status is not editable, so the form is refreshed with the current
                        // status, both buttons are disabled and bMsg02 is shown.
                        txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(l_strKey, "TBLLETTER_MSG");
                        subObjectToForm(m_objLetterMsg);
                        btnDelete.Enabled = false;
                        btnSave.Enabled = false;
                        MessageBox1.Show("BMSG02: " + clsCommon.fcnGetMessage("bMsg02"), MessageBoxType.Error);
                    }
                }
                catch (Exception ex)
                {
                    m_mdlTBLLETTER_MSG.Rollback();
                    clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Delete", ex.Message);
                    MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
                }
            }
            catch (Exception ex)
            {
                if (m_mdlTBLLETTER_MSG.HaveTransaction())
                {
                    m_mdlTBLLETTER_MSG.Rollback();
                }
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Delete", ex.Message);
            }

        }
        /// <summary>
        /// Asks CitadPrint to prepare the report for the shown key. On success, the report name and
        /// parameters go into Session for XemBaoCao.aspx, and BACKURL stores this page's URL.
        /// Redirect with false does not end the response, so the rest of the page lifecycle still
        /// runs. Exceptions are logged and then rethrown.
        /// </summary>
        private void subPrint()
        {
            try
            {
                CitadPrint l_objPrint;
                l_objPrint = new CitadPrint();
                
                l_objPrint.PrintLETTER_MSG(hidMsg_Key.Value);
                if (l_objPrint.Success == false)
                {
                    MessageBox1.Show(l_objPrint.Error);
                    return;
                }
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Session["TenPara"] = l_objPrint.Param;
                Session["GiaTriPara"] = l_objPrint.ParamValue;
                Session["TenBaoCao"] = l_objPrint.ReportName;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Print", ex.Message);
                throw ex;
            }
        }
        protected void Page_Load(object sender, EventArgs e)
        {
            // MessageBox1 receives the page's ScriptManager and the client function onMBoxOK_Click
            // to run when its OK button is pressed.
            MessageBox1.ScriptManager1 = ScriptManager1;
            MessageBox1.OnOKScript = "onMBoxOK_Click()";
            // ASP.NET raises button and change events after Load, so by the time they run this
            // call has already rebuilt the key list and the insert-mode defaults.
            subLoadForm();
            fcnInitClientEvent();
        }
        protected void btnNew_Click(object sender, EventArgs e)
        {
            subNew();
        }
        protected void btnSave_Click(object sender, EventArgs e)
        {
            subSaveData();
        }
        protected void btnDelete_Click(object sender, EventArgs e)
        {
            subDelete();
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
        protected void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                // Only changes button states; no data is reloaded and no transaction is touched.
                btnDelete.Enabled = true;
                btnSave.Enabled = false;
                btnPrint.Enabled = true;
                btnNew.Enabled = true;
            }
            catch (Exception)
            {
            }
        }
        protected void txtRelation_No_Org_TextChanged(object sender, EventArgs e)
        {
            // An empty relation number clears the display and shows the Vmsg37 warning. A
            // non-empty one starts the lookup only when the original date is also filled.
            if (txtRelation_No_Org.Text.Trim().Length > 0)
            {
                if (txtTrx_Date_Org.Text.Trim().Length > 0)
                {
                    subSetFormChanged();
                }
            }
            else
            {
                subClearForm(false);
                MessageBox1.Show("Vmsg37: " + clsCommon.fcnGetMessage("Vmsg37"), MessageBoxType.Warning); //Trx_Ref_No' khong ton tai hoac khong thuoc thanh toan noi bo
            }
        }
        protected void rdbSend_CheckedChanged(object sender, EventArgs e)
        {
            // Changing direction repeats the lookup, because the direction decides which bank
            // column the original is matched on and which acceptance rule applies.
            if (txtTrx_Date_Org.Text.Trim().Length > 0 && txtRelation_No_Org.Text.Trim().Length > 0)
            {
                subSetFormChanged();
            }
        }
        protected void rdbReceive_CheckedChanged(object sender, EventArgs e)
        {
            if (txtTrx_Date_Org.Text.Trim().Length > 0 && txtRelation_No_Org.Text.Trim().Length > 0)
            {
                subSetFormChanged();
            }
        }
        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Disposes the key list before leaving for the list page, so the paging state is not
            // carried over.
            m_objCITADSession.Dispose();
            Response.Redirect("~/Modules/TaoLenhTraSoat/frmLetterMsgCreate_List.aspx");
        }

        protected void txtTrx_Date_Org_TextChanged(object sender, EventArgs e)
        {
            // Follows the same rule as the other change handlers: the lookup needs both the date
            // and the relation number.
            if (txtTrx_Date_Org.Text.Trim().Length > 0 && txtRelation_No_Org.Text.Trim().Length > 0)
            {
                subSetFormChanged();
            }
        }

        /// <summary>
        /// //Xét ngôn ngữ mặc đinh cho System
        /// </summary>
        protected override void InitializeCulture()
        {
            // Defaults to en-US when the session holds no language. en-US is applied through the
            // page's Culture and UICulture properties. Any other value is applied directly to the
            // current thread, and an unknown culture name makes the CultureInfo constructor throw.
            // This runs before Load, so all later date formatting on the page uses this culture.
            String selectedLanguage = "en-US";
            if (Session["gstrLanguage"] != null)
            {
                selectedLanguage = (string)Session["gstrLanguage"];
            }
            if (selectedLanguage == "en-US")
            {
                Culture = selectedLanguage;
                UICulture = selectedLanguage;
            }
            else
            {
                CultureInfo ci = new CultureInfo(selectedLanguage);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }
            base.InitializeCulture();
        }
    }
}
