/*
 * Shows incoming TBLLETTER_MSGX records one at a time, read-only, and lets the user approve or
 * print them. The records come from a list of message keys kept in a CITADSession under
 * "pstrTrxList". subObjectToForm loads the record, its TBLLETTER_MSG counterpart and any matching
 * TBLTRANSACTIONMSG_ORG row, fills the controls, checks the stored MAC, and enables Approve and
 * Print from the status string. Next and Previous walk the key list, and the hidden field
 * hidMsg_Key carries the current key across postbacks. When the ESGNCHK setting is "1", a
 * certificate status cached in Session gates approval, and signing script is registered so hidden
 * e-sign fields are posted to btnApprove_Click.
 */
using System;
using System.Collections;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Globalization;
using System.Threading;
using NHibernate;
using NHibernate.Criterion;

using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

using System.Xml.Serialization;
using System.Xml.XPath;
using System.Management;
using System.Linq;
using CITAD.Web;

namespace CITAD.Modules.KiemSoatLenhChuyenDen.Web
{
    public partial class frmApprove_LMX : System.Web.UI.Page
    {
        /// <summary>
        /// Each read asks NHibernateSessionManager for the session, so no session reference is held
        /// on the page instance.
        /// </summary>
        private ISession NHibernateSession
        {
            get
            {
                return NHibernateSessionManager.Instance.GetSession();
            }
        }

        /// <summary>
        /// Module for TBLLETTER_MSG, used to find the letter row that matches the displayed
        /// TBLLETTER_MSGX record.
        /// </summary>
        TBLLETTER_MSGModule m_mdl_LM = new TBLLETTER_MSGModule();
        /// <summary>
        /// Module for TBLLETTER_MSGX, the table whose rows are keyed by the entries of the session
        /// key list.
        /// </summary>
        TBLLETTER_MSGXModule m_mdl_LMX = new TBLLETTER_MSGXModule();

        /// <summary>
        /// Recomputed on every request in Page_Load; true only when the ESGNCHK environment control
        /// equals "1".
        /// </summary>
        bool USE_ESIGN = false;
        /// <summary>
        /// Recreated in Page_Load on every request over the same "pstrTrxList" name, so the key
        /// list is shared with the page that filled it and survives postbacks.
        /// </summary>
        private CITADSession m_objCITADSession;

        protected void Page_Load(object sender, EventArgs e)
        {
            USE_ESIGN = clsCommon.fcnGetENVControl("ESGNCHK") == "1";

            m_objCITADSession = new CITADSession("pstrTrxList");

            // On the first request the first key in the list is shown; on postbacks the current
            // key is read back from hidMsg_Key instead.
            if (IsPostBack == false)
            {
                if (m_objCITADSession.Count > 0)
                {
                    if (USE_ESIGN)
                    {
                        // Registered before subObjectToForm runs, so the certificate status is
                        // already cached in Session when subObjectToForm decides whether Approve
                        // may be enabled.
                        fcnInitESIGN_FUNCTION_INCOME();
                    }

                    hidMsg_Key.Value = m_objCITADSession.Item(0);
                    subObjectToForm(hidMsg_Key.Value);

                    // With one key, or none, there is nothing to step to, so both navigation
                    // buttons are disabled.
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
                }
            }
            else if (USE_ESIGN && m_objCITADSession.Count > 0 && Session["ESIGN_IS_APPROVE"] != null && (int)Session["ESIGN_IS_APPROVE"] == (int)CITAD.Common.ValidCertificate.VALID)
            {
                // Startup scripts registered through ClientScript last for one response only, so
                // on a postback with a valid certificate the signing functions are registered
                // again.
                fcnInitESIGN_FUNCTION_INCOME();
            }
        }

        protected void btnApprove_Click(object sender, EventArgs e)
        {
            // Approval is handed to clsApproveTransaction. The MAC captured when the form was
            // filled, the e-sign result and the e-sign message from the hidden fields are passed
            // along, so the approval can be checked against what the user saw.
            clsApproveTransaction objApprv = new clsApproveTransaction();

            string strApproveResult = "";

            try
            {
                bool blnApprove = objApprv.fcnApproveINCOME(hidMsg_Key.Value.Trim(), hidMAC.Value, txtSerial_No.Text, Session["gstrLoginID"].ToString(), hidRESULT_VALID_ESIGN.Value, out strApproveResult, hidESIGN_MESSAGE.Value);

                // A false result or any non-empty result text counts as failure and is shown as
                // is; only a clean success reloads the form.
                if(blnApprove == false || strApproveResult != "")
                {
                    MessageBox1.Show(strApproveResult);
                }
                else
                {
                    // Reloading refreshes the status text and recomputes the Approve and Print
                    // button states from the updated record.
                    this.subObjectToForm(hidMsg_Key.Value.Trim());
                }
            }
            catch (Exception)
            {
                // Any exception, including a missing gstrLoginID in Session, ends up here with the
                // generic MSG001 message.
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            this.subPrevious();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            this.subNext();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Releases the key list before leaving. Redirect with false does not end the response,
            // so the rest of the page life cycle still runs.
            m_objCITADSession.Dispose();
            Response.Redirect("frmApprove_TrxIncom.aspx", false);
        }

        protected void btnPrint_Click(object sender, EventArgs e)
        {
            fcnPrint();   
        }

        #region // * Finish * InitializeCulture * //
        /// <summary>
        /// Applies the culture named in Session["gstrLanguage"] to both the formatting culture and
        /// the UI culture before controls are processed. Without it, the thread keeps its default
        /// culture.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string lang = (string)Session["gstrLanguage"];

                    CultureInfo culture;
                    // An unknown culture name makes the CultureInfo constructor throw, and the
                    // exception is rethrown to the caller.
                    culture = new CultureInfo(lang);

                    Thread.CurrentThread.CurrentCulture = culture;
                    Thread.CurrentThread.CurrentUICulture = culture;

                }

                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #endregion

        #region // * Finish * subFormatDateTime * //
        /// <summary>
        /// Turns a compact date string into display form by position. A 14-character value such as
        /// "20100201083015" becomes "01/02/2010 08:30:15", and an 8-character "20100201" becomes
        /// "01/02/2010". Any other length, and null, give "".
        /// </summary>
        private string subFormatDateTime(string strDate)
        {
            if (strDate != null)
            {
                string result = "";

                if (strDate.Length == 14)
                {
                    result = strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4) + " "
                        + strDate.Substring(8, 2) + ":" + strDate.Substring(10, 2) + ":" + strDate.Substring(12, 2);
                }
                else if (strDate.Length == 8)
                {
                    result = strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);
                }
                else
                {
                    result = "";
                }

                return result;
            }
            else
            {
                return "";
            }
        }
        #endregion

        #region // * Finish * subShowTotal * //
        /// <summary>
        /// Shows a 1-based position over the list size; for example position 3 of 5 keys gives
        /// "3/5".
        /// </summary>
        private void subShowTotal(int i_intCurrent)
        {
            lblTotalRecord.Text = i_intCurrent.ToString() + "/" + m_objCITADSession.Count.ToString();
        }
        #endregion

        #region // * Finish * subObjectToForm * //

        /// <summary>
        /// Fills the form for one message key. Fields are unlocked first and Print is disabled. If
        /// the key is empty, or the TBLLETTER_MSGX row or its matching TBLLETTER_MSG row cannot be
        /// found, the method returns early. In that case the fields stay editable and hidMsg_Key
        /// and the position counter are left unchanged.
        /// </summary>
        private void subObjectToForm(string i_strMsgKey)
        {
            btnPrint.Enabled = false;

            this.SetReadOnlyUI(false);

            clsDAL objDAL = new clsDAL();

            string in_strMsg_Key = i_strMsgKey;
            if (in_strMsg_Key == "")
            {
                return;
            }

            // Single quotes in the key are doubled before the key is placed in the HQL text.
            IList lstLM = m_mdl_LMX.GetByQueryString("FROM TBLLETTER_MSGX WHERE MSG_KEY = '" + in_strMsg_Key.Replace("'", "''") + "'");
            if (lstLM.Count == 0)
            {
                return;
            }

            TBLLETTER_MSGX objMsgIn = new TBLLETTER_MSGX();
            // The existence check above runs as a query; the record itself is then loaded by its
            // id, which is the message key.
            objMsgIn = (TBLLETTER_MSGX)m_mdl_LMX.GetById(in_strMsg_Key);

            // The matching letter row must agree on all four LET_ fields of the TBLLETTER_MSGX
            // record: serial number, sending CI, transaction date and transaction type. Only the
            // first match is used.
            string strLogicFind = "FROM TBLLETTER_MSG WHERE SERIAL_NO ='" + objMsgIn.LET_SERIAL_NO + "' AND O_CI_ID = '" + objMsgIn.LET_O_CI_ID + "'";

            strLogicFind = strLogicFind + " AND TRX_DATE = '" + objMsgIn.LET_TRX_DATE + "' AND TRX_TYPE = '" + objMsgIn.LET_TRX_TYPE + "' ";

            IList lstMessageGoc = m_mdl_LM.GetByQueryString(strLogicFind);

            if (lstMessageGoc.Count == 0)
            {
                return;
            }

            TBLLETTER_MSG objMsgInOrg = (TBLLETTER_MSG)lstMessageGoc[0];


            // CI ids from the TBLLETTER_MSGX record are shown as a code plus a name for the
            // sending and receiving sides.
            this.txtO_CI_Code.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(objMsgIn.O_CI_ID.ToString());
            this.lblO_CI_Name.Text = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(objMsgIn.O_CI_ID.ToString());
            this.txtR_CI_Code.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(objMsgIn.R_CI_ID.ToString());
            this.lblR_CI_Name.Text = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(objMsgIn.R_CI_ID.ToString());

            // The MAC read now is kept in a hidden field so the approval step can tell whether the
            // record changed after it was displayed.
            hidMAC.Value = objMsgIn.MAC;

            if ((objMsgIn.SD_TIME != null) && (objMsgIn.SD_TIME.Length > 0))
            {
                // Only the date part of SD_TIME is shown; an empty or null value leaves the
                // previous text in place.
                this.txtSD_Time.Text = CITAD.Common.clsCommon.fcnDateExact(objMsgIn.SD_TIME).ToString("dd/MM/yyyy");
            }


            this.txtSerial_No.Text = objMsgInOrg.SERIAL_NO;

            // For PROCESS 8 the user shown is APPR_ID; for every other value, null included, it is
            // APPR_IN_ID.
            if ((objMsgIn.PROCESS == 8) && (objMsgIn.PROCESS != null))
            {
                this.txtUser_ID.Text = objMsgIn.APPR_ID;
            }
            else
            {
                this.txtUser_ID.Text = objMsgIn.APPR_IN_ID;
            }

            this.txtTrxDate.Text = CITAD.Common.clsCommon.fcnShortDateExact(objMsgIn.TRX_DATE).ToString("dd/MM/yyyy");
            this.txtTrxStatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_R_Trx(objMsgIn.ID, "TBLLETTER_MSGX");

            this.txtTrx_Date_Org.Text = CITAD.Common.clsCommon.fcnShortDateExact(objMsgInOrg.TRX_DATE_ORG).ToString("dd/MM/yyyy");
            this.txtSerial_No_Org.Text = objMsgInOrg.SERIAL_NO_ORG;

            // The service level is decided from the first two characters of the record id alone.
            // The radio pair is set so that exactly one button is checked.
            bool blnHighService = CITAD.Common.clsCommon.fcnIsHighService(objMsgIn.ID.Substring(0, 2));
            if (blnHighService == true)
            {
                this.rdbHV.Checked = true;
                this.rdbLV.Checked = false;

            }
            else
            {
                this.rdbHV.Checked = false;
                this.rdbLV.Checked = true;
            }

            // Indirect participants come from the TBLLETTER_MSG row, not from the TBLLETTER_MSGX
            // record.
            this.txtO_Indirect_Code.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(objMsgInOrg.O_INDIRECT_ORG.ToString());
            this.lblO_Indirect_Name.Text = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(objMsgInOrg.O_INDIRECT_ORG.ToString());
            this.txtR_Indirect_Code.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(objMsgInOrg.R_INDIRECT_ORG.ToString());
            this.lblR_Indirect_Name.Text = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(objMsgInOrg.R_INDIRECT_ORG.ToString());

            // The two letter contents are shown side by side: the TBLLETTER_MSG text and the
            // TBLLETTER_MSGX text.
            this.txtLetter_Content.Text = objMsgInOrg.LETTER_CONTENT;
            this.txtLetter_ContentX.Text = objMsgIn.LETTER_CONTENT;

            // Fill dữ liệu giao dịch LNH
            string strLogicLNH = "FROM TBLTRANSACTIONMSG_ORG WHERE SERIAL_NO = '" + objMsgInOrg.SERIAL_NO_ORG + "' AND O_CI_ID = '" +
                objMsgInOrg.O_CI_ID_ORG + "' AND TRX_DATE = '" + objMsgInOrg.TRX_DATE_ORG + "' AND TRX_TYPE = '" +
                objMsgInOrg.TRX_TYPE_ORG + "' ";

            // The earlier transaction is found through the _ORG fields of the letter row: serial,
            // sending CI, date and type. Only the first match is used.
            IList lstTrxOrg = new TBLTRANSACTIONMSG_ORGModule().GetByQueryString(strLogicLNH);
            if (lstTrxOrg.Count > 0)
            {
                TBLTRANSACTIONMSG_ORG objTrxIn = new TBLTRANSACTIONMSG_ORG();
                objTrxIn = (TBLTRANSACTIONMSG_ORG)lstTrxOrg[0];

                // Appending "" turns a null OPERT2 into an empty string, so both null and empty
                // skip the interbank block.
                if ((objTrxIn.OPERT2 + "") != "")
                {
                    subClearLNH();

                    TBLOPERATION2 objOPERT2 = new TBLOPERATION2Module().GetById(objTrxIn.OPERT2.ToString());
                    // The interbank panel is filled and shown only when OPERT2 is not found in
                    // TBLOPERATION2. In that case the details are read from fixed positions in
                    // REFERENCE.
                    if (objOPERT2 == null)
                    {
                        string strReference = objTrxIn.REFERENCE;

                        // Phân tích reference
                        string strTrxDate = strReference.Substring(0, 8); // 01022010
                        // The first eight characters are read as ddMMyyyy; for example "01022010"
                        // is shown as "01/02/2010".
                        dtpTRX_Date.Text = strTrxDate.Substring(0, 2) + "/" + strTrxDate.Substring(2,2) + "/"+ strTrxDate.Substring(4, 4);

                        TBLTRX_TYPEModule logicTBLTRX = new TBLTRX_TYPEModule();
                        // The same OPERT2 value is then looked up as a TBLTRX_TYPE id. The name
                        // shown is NAME_E for the "en-US" language and NAME_V for anything else.
                        TBLTRX_TYPE objTBLTRX_TYPE = (TBLTRX_TYPE)logicTBLTRX.GetById(objTrxIn.OPERT2.ToString());
                        txtTrxType.Text = objTBLTRX_TYPE.ID;
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblTrxType.Text = objTBLTRX_TYPE.NAME_E;
                        }
                        else
                        {
                            lblTrxType.Text = objTBLTRX_TYPE.NAME_V;
                        }

                        // Characters 8 to 12 go to txtLaiSuat, and characters 13 to 16 go to
                        // txtKyHan.
                        txtLaiSuat.Text = strReference.Substring(8, 5);
                        txtKyHan.Text = strReference.Substring(13, 4);

                        TBLCURRENCYModule logiCurrency = new TBLCURRENCYModule();
                        // Characters 17 and 18 are the currency id.
                        TBLCURRENCY objCurrency = (TBLCURRENCY)logiCurrency.GetById(strReference.Substring(17, 2));

                        txtCurrency2.Text = objCurrency.ID;
                        lblCurrency.Text = objCurrency.CURRENCY;


                        // Only for type "902", everything from character 19 to the end of the
                        // reference is taken as the TBLVALUABLE_PAPERS id.
                        if(objTBLTRX_TYPE.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule logiValuablePapers = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS objValuablePapers = (TBLVALUABLE_PAPERS)logiValuablePapers.GetById(strReference.Substring(19, strReference.Length - 19));

                            txtValuablePapers.Text = objValuablePapers.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblValuablePapers.Text = objValuablePapers.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = objValuablePapers.NAME_V;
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


            if (objMsgIn.CREATE_TIME != null)
            {
                // CREATE_TIME goes through subFormatDateTime, so only 14- or 8-character values
                // produce text.
                this.txtRCI_Time.Text = subFormatDateTime(objMsgIn.CREATE_TIME);
            }

            // Lưu session hiện tại
            hidMsg_Key.Value = in_strMsg_Key;

            // Đếm số thứ tự
            int intPosition = m_objCITADSession.IndexOf(in_strMsg_Key);
            // IndexOf gives a 0-based index, so one is added for the display.
            subShowTotal(intPosition + 1);

            // Khóa tất cả field
            this.SetReadOnlyUI(true);

            // If the stored MAC does not match the id, status, process, approver and approval
            // time, approval is blocked and the method stops. Print then also stays disabled from
            // the start of the method.
            if (!CITAD.Common.clsCommon.fcnCheckMAC(objMsgIn.ID, objMsgIn.TRX_STATUS, int.Parse(objMsgIn.PROCESS.ToString()), objMsgIn.MAC, objMsgIn.APPR_IN_ID, objMsgIn.APPR_IN_TIME))
            {
                this.txtTrxStatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_R_Trx(objMsgIn.ID, "TBLLETTER_MSGX");
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                this.btnApprove.Enabled = false;
                return;
            }

            // Approve is enabled only for a status string of all zeros. When e-sign is on, the
            // cached certificate status must also be VALID; otherwise the button keeps the state
            // it already had.
            if (objMsgIn.TRX_STATUS == "000000000000000")
            {
                if (USE_ESIGN)
                {
                    if (Session["ESIGN_IS_APPROVE"] != null && (int)Session["ESIGN_IS_APPROVE"] == (int)CITAD.Common.ValidCertificate.VALID)
                    {
                        // Loads the signature fields of the record into the hidden e-sign fields
                        // so the client script and btnApprove_Click can check them.
                        fcnINIT_VALID_ESIGN_INFO(objMsgIn.ID, objMsgIn.E_SIGN);

                        btnApprove.Enabled = true;
                    }
                }
                else
                {
                    btnApprove.Enabled = true;
                }
            }
            else
            {
                this.txtTrxStatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_R_Trx(objMsgIn.ID, "TBLLETTER_MSGX");
                this.btnApprove.Enabled = false;
            }
            // The sixth character (index 5) of the status is the flag that subApprove sets to "1";
            // Print is allowed only when it is "1".
            if (objMsgIn.TRX_STATUS.Substring(5, 1) == "1")
            {
                btnPrint.Enabled = true;
            }
            else
            {
                btnPrint.Enabled = false;
            }
        }
        #endregion

        #region // * Finish * subClearLNH * //
        /// <summary>
        /// Hides the interbank panel and blanks all of its fields. This is called before the panel
        /// is refilled so values from the previously shown record do not carry over.
        /// </summary>
        private void subClearLNH()
        {
            fdsInterbankMarket.Visible = false;

            dtpTRX_Date.Text = "";
            txtTrxType.Text = "";
            lblTrxType.Text = "";
            txtLaiSuat.Text = "";
            txtKyHan.Text = "";
            txtCurrency2.Text = "";
            lblCurrency.Text = "";
            txtValuablePapers.Text = "";
            lblValuablePapers.Text = "";
        }
        #endregion


        #region // * CHANGEING * subApprove * //

        /// <summary>
        /// Approves the current record inside one transaction. The approval goes ahead only if the
        /// MAC still equals the one captured at display time and the status flag at index 5 is
        /// still "0".
        /// </summary>
        private void subApprove()
        {
            try
            {

                string in_strMsg_Key = hidMsg_Key.Value;
                if (in_strMsg_Key == "")
                {
                    return;
                }

                TBLLETTER_MSGXModule objModule = new TBLLETTER_MSGXModule();
                objModule.BeginTransaction();

                try
                {
                    IList lObj = objModule.GetByQueryString("FROM TBLLETTER_MSGX WHERE MSG_KEY ='" + in_strMsg_Key.Replace("'", "''") + "' ");
                    if (lObj.Count == 0)
                    {
                        //Bao ra khong thay
                        MessageBox1.Show("BKMSG12: " + clsCommon.fcnGetMessage("BKmsg12"), CITAD.Common.MessageBoxType.Error);
                        return;
                    }

                    TBLLETTER_MSGX objMsgInInfor = new TBLLETTER_MSGX();
                    // The record is loaded by key through the module's two-argument GetById, after
                    // the query above has confirmed that it exists.
                    objMsgInInfor = (TBLLETTER_MSGX)objModule.GetById(in_strMsg_Key, true);
                    if (objMsgInInfor == null)
                    {
                        return;
                    }

                    if (hidMAC.Value != objMsgInInfor.MAC || objMsgInInfor.TRX_STATUS.Substring(5, 1) != "0")
                    {
                        //Transaction has been changed by other tellers
                        MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    }
                    else
                    {
                        // Rewrites the 15-character status with index 5 set to "1"; for example
                        // "000000000000000" becomes "000001000000000". This needs a status of at
                        // least 15 characters.
                        objMsgInInfor.TRX_STATUS = objMsgInInfor.TRX_STATUS.Substring(0, 5) + "1" + objMsgInInfor.TRX_STATUS.Substring(6, 9);
                        objMsgInInfor.PROCESS = 7;
                        objMsgInInfor.APPR_IN_ID = (String)Session["gstrLoginID"];
                        // The approval time is the CI business date from Application followed by
                        // the current clock time as HHmmss.
                        objMsgInInfor.APPR_IN_TIME = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");

                        //Cap nhat status approve
                        objModule.SaveOrUpdate(objMsgInInfor);
                        // The changed row is flushed within the open transaction before
                        // fcnMakeMessage, which is given only the record id to build the message.
                        objModule.Flush();

                        //Tao ra thi msg de tinh toan dua vao MAC truong moi code
                        String strNewMsg = clsCommon.fcnMakeMessage(objMsgInInfor.ID);
                        //Cap nhat lai MAC ( dua vao loan bien msg khong phai dua vao tung field )
                        objMsgInInfor.MAC = clsCommon.fcnCreateMAC(strNewMsg, objMsgInInfor.TRX_STATUS, objMsgInInfor.PROCESS.Value, objMsgInInfor.APPR_IN_ID, objMsgInInfor.APPR_IN_TIME);
                        objModule.SaveOrUpdate(objMsgInInfor);

                        this.txtTrxStatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_R_Trx(objMsgInInfor.ID, "TBLLETTER_MSGX");
                        btnApprove.Enabled = false;

                        // An audit entry records the new status, the MAC and the message used for
                        // it. The transaction is committed only after this call.
                        CITAD.Common.clsCommon.fcnAudit(objMsgInInfor.ID, objMsgInInfor.O_CI_ID.Value, (String)Session["gstrLoginID"],
                            Int64.Parse("4"), (String)Application["gstrCI_Date"], objMsgInInfor.TRX_STATUS, objMsgInInfor.MAC, strNewMsg, "", "F", objMsgInInfor.PROCESS.Value, objMsgInInfor.SERIAL_NO, objMsgInInfor.TRX_DATE, objMsgInInfor.TRX_TYPE);
                        //Commit lai
                        objModule.Commit();
                    }
                }
                catch (Exception)
                {
                    // On any failure inside the transaction, the transaction is rolled back if one
                    // is open, and nothing is shown to the user.
                    if (objModule.HaveTransaction())
                    {
                        objModule.Rollback();
                    }
                }
            }
            catch (Exception objException)
            {
                CITAD.Common.clsCommon.fcnWriteLogFile("CITAD.Modules.DuyetTraLoiTraSoatDen.frmLM_Approve.Approve", objException.Message);
            }
        }

        #endregion

        /// <summary>
        /// Moves to the key before the current one using CITADSession.PreviousItem. An empty result
        /// leaves the form unchanged. Errors are logged and rethrown as a new exception that
        /// carries only the message.
        /// </summary>
        private void subPrevious()
        {
            try
            {
                //Enable Button
                if (m_objCITADSession.Count <= 1)
                {
                    btnNext.Enabled = false;
                    btnPrevious.Enabled = false;
                }
                else
                {
                    btnNext.Enabled = true;
                    btnPrevious.Enabled = true;
                }

                if (hidMsg_Key.Value != "")
                {
                    string Value = m_objCITADSession.PreviousItem(hidMsg_Key.Value);
                    if (Value.Length > 0)
                    {
                        subObjectToForm(Value);
                    }
                }
            }
            catch (Exception objException)
            {
                CITAD.Common.clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmLM_Approve.Previous", objException.Message);
                throw new Exception(objException.Message);
            }
        }

        /// <summary>
        /// Mirror of subPrevious using NextItem. The navigation buttons are enabled only when the
        /// list holds more than one key.
        /// </summary>
        private void subNext()
        {
            try
            {
                //Enable Button
                if (m_objCITADSession.Count <= 1)
                {
                    btnNext.Enabled = false;
                    btnPrevious.Enabled = false;
                }
                else
                {
                    btnNext.Enabled = true;
                    btnPrevious.Enabled = true;
                }

                if (hidMsg_Key.Value != "")
                {
                    string Value = m_objCITADSession.NextItem(hidMsg_Key.Value);
                    if (Value.Length > 0)
                    {
                        subObjectToForm(Value);
                    }
                }
            }
            catch (Exception objException)
            {
                CITAD.Common.clsCommon.fcnWriteLogFile("CITAD.Modules.KiemSoatLenhChuyenDen.frmLM_Approve.Next", objException.Message);
                throw new Exception(objException.Message);
            }
        }

        /// <summary>
        /// Locks or unlocks every field in one place. The two service-level radio buttons are
        /// disabled whatever the argument is.
        /// </summary>
        private void SetReadOnlyUI(bool i_bl_isReadOnly)
        {
            txtO_CI_Code.ReadOnly = i_bl_isReadOnly;
            txtR_CI_Code.ReadOnly = i_bl_isReadOnly;
            txtSD_Time.ReadOnly = i_bl_isReadOnly;
            txtSerial_No.ReadOnly = i_bl_isReadOnly;
            txtUser_ID.ReadOnly = i_bl_isReadOnly;
            txtTrxDate.ReadOnly = i_bl_isReadOnly;

            txtTrx_Date_Org.ReadOnly = i_bl_isReadOnly;
            txtSerial_No_Org.ReadOnly = i_bl_isReadOnly;
            rdbHV.Enabled = false;
            rdbLV.Enabled = false;

            txtO_Indirect_Code.ReadOnly = i_bl_isReadOnly;
            txtR_Indirect_Code.ReadOnly = i_bl_isReadOnly;
            txtLetter_Content.ReadOnly = i_bl_isReadOnly;

            txtLetter_ContentX.ReadOnly = i_bl_isReadOnly;
            txtRCI_Time.ReadOnly = i_bl_isReadOnly;

            dtpTRX_Date.ReadOnly = i_bl_isReadOnly;
            txtTrxType.ReadOnly = i_bl_isReadOnly;
            txtLaiSuat.ReadOnly = i_bl_isReadOnly;
            txtKyHan.ReadOnly = i_bl_isReadOnly;
            txtCurrency2.ReadOnly = i_bl_isReadOnly;
            txtValuablePapers.ReadOnly = i_bl_isReadOnly;
        }

        #region // * Changing * fcnPrint
        /// <summary>
        /// Prepares the report for the current key through CitadPrint. On success the report name
        /// and its parameters are passed to the report viewer through Session, and BACKURL holds
        /// the current address so the viewer can return here.
        /// </summary>
        private void fcnPrint()
        {
            try
            {
                CitadPrint objCitadPrint = new CitadPrint();

                objCitadPrint.PrintLETTER_MSGX(hidMsg_Key.Value);
                if(!objCitadPrint.Success)
                {
                    MessageBox1.Show(objCitadPrint.Error);
                    return;
                }

                Session["BACKURL"] = Request.Url.AbsoluteUri; // Đường dẫn để back lại, và đồng thời là đường dẫn từ site map tới. Nếu dùng chung thì phải đăt chung chính xác vị trí
                Session["TenPara"] = objCitadPrint.Param;
                Session["GiaTriPara"] = objCitadPrint.ParamValue;
                Session["TenBaoCao"] = objCitadPrint.ReportName;

                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception ex)
            {
                CITAD.Common.clsCommon.fcnWriteLogFile("CITAD.Modules.KiemSoatLenhChuyenDen.frmApprove_LMX.fcnPrint", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        #endregion

        private void fcnInitESIGN_FUNCTION_INCOME()
        {
            // The user, the CI id and the business date taken here are passed to the e-sign script
            // built below.
            string strGSTR_USER = (string)Session["gstrLoginID"];
            string strGSTR_BRCD = (string)Application["gstrCI_ID"];
            string strGSTR_BDATE = (string)Application["gstrCI_Date"];

            // The certificate status is computed once per session and reused on every later
            // request, so a change in certificate status is not seen until the session ends.
            if (Session["ESIGN_IS_APPROVE"] == null) // Luu o SESSION
            {
                int intApprove = clsCommon.fcnIsApprove_ESIGN(strGSTR_USER, strGSTR_BRCD);
                Session["ESIGN_IS_APPROVE"] = intApprove;
            }

            // Each non-valid status shows its own warning message; VALID and any other value show
            // nothing here.
            switch ((Int32)Session["ESIGN_IS_APPROVE"])
            {
                case (Int32)CITAD.Common.ValidCertificate.EXPIRED:
                    this.MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Warning);

                    break;
                case (Int32)CITAD.Common.ValidCertificate.FIRED:
                    this.MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Warning);
                    break;
                case (Int32)CITAD.Common.ValidCertificate.LOCK:
                    this.MessageBox1.Show("MSG277: " + clsCommon.fcnGetMessage("MSG277"), MessageBoxType.Warning);
                    break;
                case (Int32)CITAD.Common.ValidCertificate.NONE:
                    this.MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Warning);
                    break;
                case (Int32)CITAD.Common.ValidCertificate.NOTVALID:
                    this.MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Warning);
                    break;
            }

            if ((Int32)Session["ESIGN_IS_APPROVE"] != (int)CITAD.Common.ValidCertificate.VALID)
            {
                // Any status other than VALID makes the Approve button cancel its own client
                // click, so the button cannot post back.
                btnApprove.Attributes.Add("onclick", "return false");
                return;
            }

            ///////// Import thu vien
            ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", CITAD.Common.clsCommon.fcnGetIKEY_OBJECT(Request));

            ///////// Event Onclick
            this.btnApprove.Attributes.Add("onclick", "return fcnSign();");

            bool blnServicePerm = CITAD.Common.clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), (int)CITAD.Common.OperationCode.INCOME, "PV");

            // The generated script is given the client ids of the four hidden fields, so signing
            // results are written into fields that btnApprove_Click reads on the server.
            string strJSResult = CITAD.Common.clsCommon.fcnRegisterFunctionSIGN_INCOME(strGSTR_USER, strGSTR_BRCD, strGSTR_BDATE, hidUSER_CERT_APPR.ClientID, hidESIGN_CONTENT.ClientID, hidESIGN_MESSAGE.ClientID, hidRESULT_VALID_ESIGN.ClientID, blnServicePerm);

            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", strJSResult);
        }

        /// <summary>
        /// Splits the stored signature by fixed positions. Characters 0 to 171 are the signed
        /// content, and characters 186 to 193 are the certificate id that is looked up. The
        /// signature string must therefore be at least 194 characters long.
        /// </summary>
        private bool fcnINIT_VALID_ESIGN_INFO(string i_strMSG_KEY, string i_strESIGN)
        {
            // All four hidden fields are cleared first, so values from a previously shown record
            // never remain.
            this.hidESIGN_CONTENT.Value = "";
            this.hidESIGN_MESSAGE.Value = "";
            this.hidRESULT_VALID_ESIGN.Value = "";
            this.hidUSER_CERT_APPR.Value = "";

            string strUSER_ID_APPR_CERT = i_strESIGN.Substring(186, 8);

            this.hidESIGN_CONTENT.Value = i_strESIGN.Substring(0, 172);
            this.hidESIGN_MESSAGE.Value = CITAD.Common.clsCommon.fcnMakeESIGN_CONTENT(i_strMSG_KEY);

            TBLCERT_INFOModule certInfoMdl = new TBLCERT_INFOModule();

            TBLCERT_INFO cert_info = new TBLCERT_INFO();
            cert_info = (TBLCERT_INFO)certInfoMdl.GetById(strUSER_ID_APPR_CERT);

            // A missing certificate, or one whose MAC check fails, sets the validation result to
            // "0" and returns false.
            if (cert_info == null)
            {
                this.hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }

            if (CITAD.Common.clsCommon.fcnCheck_CERT_MAC(cert_info.ID) == false)
            {
                this.hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }
            else
            {
                // On success the certificate contents are exposed to the client, and the
                // validation result field is left empty.
                hidUSER_CERT_APPR.Value = cert_info.CONTENTS;
                return true;
            }
        }
    }
}
