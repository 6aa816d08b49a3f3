/*
 * Drives an ASP.NET page where a user steps through a list of incoming letter messages, views each
 * one and approves or prints it. Page_Load reads the message keys from the session entry named
 * pstrTrxList and shows the first key with subObjectToForm. subObjectToForm loads the letter, its
 * linked original transaction and its MSGX reply, checks the stored MAC and sets which buttons are
 * enabled. Approval posts the key, the MAC captured at display time and the e-signature hidden
 * fields to clsApproveTransaction. When e-signing is on, fcnInitESIGN_FUNCTION_INCOME wires the
 * client-side signing script that fills those hidden fields before the postback.
 */
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Web;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace CITAD.Modules.KiemSoatLenhChuyenDen.Web
{
    public partial class frmLM_Approve : System.Web.UI.Page
    {
        #region Parameters
        
        /// <summary>
        /// Module used by subObjectToForm to check that a letter exists and then load it by its
        /// MSG_KEY.
        /// </summary>
        private TBLLETTER_MSGModule m_mdl_LM = new TBLLETTER_MSGModule();
        private TBLLETTER_MSGXModule m_mdl_LMX = new TBLLETTER_MSGXModule();
        /// <summary>
        /// Returns the session that NHibernateSessionManager's singleton hands out, fetched again
        /// on each access.
        /// </summary>
        private NHibernate.ISession NHibernateSession
        {
            get { return CITAD.Data.NHibernateSessionManager.Instance.GetSession(); }
        }

        /// <summary>
        /// Recomputed on every request in Page_Load, so a change to the ESGNCHK control value takes
        /// effect on the next postback.
        /// </summary>
        private bool USE_ESIGN;
        /// <summary>
        /// Wraps the list of message keys stored under pstrTrxList; the position display and
        /// Next/Previous navigation all read it, and btnClose disposes it.
        /// </summary>
        private CITAD.Common.CITADSession m_objCITADSession;
        
        #endregion

        protected void Page_Load(object sender, EventArgs e)
        {
            // The ESGNCHK control value must be exactly "1" for e-signing to count as on; any
            // other value, including empty, turns it off.
            USE_ESIGN = clsCommon.fcnGetENVControl("ESGNCHK") == "1"; 
            /*Initialize Parameters*/
            /*Session*/
            m_objCITADSession = new CITAD.Common.CITADSession("pstrTrxList");

            // First load only: on postbacks the hidden key and control values come back from view
            // state, so the form is not reloaded here.
            if (!IsPostBack)
            {
                if (m_objCITADSession.Count > 0)
                {
                    // Signing must be wired before subObjectToForm runs, because subObjectToForm
                    // reads the ESIGN_IS_APPROVE session value that fcnInitESIGN_FUNCTION_INCOME
                    // stores.
                    if (USE_ESIGN)
                        fcnInitESIGN_FUNCTION_INCOME();
                    hidMsg_Key.Value = m_objCITADSession.Item(0);
                    subObjectToForm(hidMsg_Key.Value);
                    // Navigation is only useful with two or more keys; with a single key both
                    // buttons stay disabled.
                    if (m_objCITADSession.Count > 1)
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
            }
        }

        #region Event Handlers
        /// <summary>
        /// Approves the message shown in hidMsg_Key through clsApproveTransaction.fcnApproveINCOME,
        /// then reloads the form so the new status, MAC and button states appear.
        /// </summary>
        protected void btnApprove_Click(object sender, EventArgs e)
        {
            clsApproveTransaction objApprove=new clsApproveTransaction();
            string strErrorMsg = "";
            try
            {
                // A non-empty error message counts as failure even when the call returns true.
                // hidMAC holds the MAC read when the form was shown, so the approver can compare
                // it with the stored record, and the two e-sign hidden fields carry what the
                // client signing script wrote into them.
                if (objApprove.fcnApproveINCOME(hidMsg_Key.Value.Trim(), hidMAC.Value, txtSerial_No.Text, Session["gstrLoginID"].ToString(), hidRESULT_VALID_ESIGN.Value, out strErrorMsg, hidESIGN_MESSAGE.Value) == false || strErrorMsg != "")
                {
                    clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmLM_Approve.btnApprove_Click", strErrorMsg);
                    MessageBox1.Show(strErrorMsg);
                }
                else
                {
                    subObjectToForm(hidMsg_Key.Value.Trim());
                }
            }
            catch (Exception ex)
            {
              // Any exception, including a missing gstrLoginID session value, ends here and shows
              // only the generic MSG001 text.
              MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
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
            // Releases the key list before leaving; passing false to Redirect lets the current
            // request finish instead of ending it with a thread abort.
            m_objCITADSession.Dispose();
            Response.Redirect("frmApprove_TrxIncom.aspx", false);
        }

        protected void btnPrint_Click(object sender, EventArgs e)
        {
            fcnPrint();
        }
        
        #endregion
        
        #region Override Func
        
        /// <summary>
        /// Applies the session language to both the formatting culture and the resource culture
        /// before the page builds its controls; with no language in session the thread keeps its
        /// current culture.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string language = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo culture;
                    culture = new System.Globalization.CultureInfo(language);
                    System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        
        #endregion
        
        #region Subs n Functions
        
        /// <summary>
        /// Display current item per total item
        /// </summary>
        /// <param name="i_intCurrent">current item</param>
        private void subShowTotal(int i_intCurrent)
        {
            // intCurrent is one-based; for example the third key of five shows "3/5".
            this.lblTotalRecord.Text = i_intCurrent.ToString() + "/" + m_objCITADSession.Count.ToString();
        }
        /// <summary>
        /// Transfer object To form and set mode
        /// </summary>
        private void subObjectToForm(string i_strMsgKey)
        {
            // Fields are made editable first, and stay that way if the method returns early or the
            // MAC check below fails; only a passing MAC check switches them to read-only.
            SetReadOnlyUI(false);
            CITAD.Data.clsDAL dal = new CITAD.Data.clsDAL();
            string msgKEY = i_strMsgKey ;
            if (msgKEY == "")
                return;
            else
            {
                // Checks that the row exists before GetById, so a key with no letter leaves the
                // form unchanged instead of loading a missing object.
                List<TBLLETTER_MSG> lstLetter=m_mdl_LM.GetByQueryString("FROM TBLLETTER_MSG WHERE MSG_KEY = '" + msgKEY.Replace("'", "''") + "'");
                if (lstLetter.Count == 0)
                    return;
                TBLLETTER_MSG msgOBJECT = m_mdl_LM.GetById(msgKEY);
                txtO_CI_Code.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(msgOBJECT.O_CI_ID.ToString());
                lblO_CI_Name.Text = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(msgOBJECT.O_CI_ID.ToString());
                txtR_CI_Code.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(msgOBJECT.R_CI_ID.ToString());
                lblR_CI_Name.Text = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(msgOBJECT.R_CI_ID.ToString());
                // Kept in a hidden field so the approval postback can send the MAC exactly as it
                // was when this message was displayed.
                hidMAC.Value = msgOBJECT.MAC;

                // SD_TIME is optional; when it is null or empty the previous value in txtSD_Time
                // is left in place.
                if (msgOBJECT.SD_TIME != null && msgOBJECT.SD_TIME.Length > 0)
                {
                    txtSD_Time.Text = clsCommon.fcnDateExact(msgOBJECT.SD_TIME).ToString("dd/MM/yyyy");
                    
                }
                txtSerial_No.Text = msgOBJECT.SERIAL_NO;
                // PROCESS 8 shows APPR_ID; every other value, including null, shows APPR_IN_ID.
                if (msgOBJECT.PROCESS == 8)
                    txtUser_ID.Text = msgOBJECT.APPR_ID;
                else
                    txtUser_ID.Text = msgOBJECT.APPR_IN_ID;
                txtTrxDate.Text = clsCommon.fcnShortDateExact(msgOBJECT.TRX_DATE).ToString("dd/MM/yyyy");
                this.txtTrxStatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_R_Trx(msgKEY, "TBLLETTER_MSG");

                txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(msgOBJECT.TRX_DATE_ORG).ToString("dd/MM/yyyy");
                txtSerial_No_Org.Text = msgOBJECT.SERIAL_NO_ORG;
                //ket noi thanh toan cao
                bool blnIsHighService = CITAD.Common.clsCommon.fcnIsHighService(msgKEY.Substring(0, 2));
                if (blnIsHighService)
                {
                    this.rdbHV.Checked = true;
                    this.rdbLV.Checked = false;
                }
                else
                {
                    this.rdbHV.Checked = false;
                    this.rdbLV.Checked = true;
                }

                this.txtO_Indirect_Code.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(msgOBJECT.O_INDIRECT_ORG.ToString());
                this.lblO_Indirect_Name.Text = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(msgOBJECT.O_INDIRECT_ORG.ToString());
                this.txtR_Indirect_Code.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(msgOBJECT.R_INDIRECT_ORG.ToString());
                this.lblR_Indirect_Name.Text = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(msgOBJECT.R_INDIRECT_ORG.ToString());
                this.txtLetter_Content.Text = msgOBJECT.LETTER_CONTENT;

                // Finds the original transaction by its four identifying columns: serial number,
                // sending CI, transaction date and transaction type, all taken from the *_ORG
                // fields of the letter.
                string strSQLCommand = "FROM TBLTRANSACTIONMSG_ORG WHERE SERIAL_NO = '" + msgOBJECT.SERIAL_NO_ORG +
                                       "' AND O_CI_ID = '" + msgOBJECT.O_CI_ID_ORG + "' AND TRX_DATE = '" + msgOBJECT.TRX_DATE_ORG +
                                       "' AND TRX_TYPE = '" + msgOBJECT.TRX_TYPE_ORG + "' ";
                TBLTRANSACTIONMSG_ORGModule tranMsgRootMDL = new TBLTRANSACTIONMSG_ORGModule();
                List<TBLTRANSACTIONMSG_ORG> tranMsgRootLST = tranMsgRootMDL.GetByQueryString(strSQLCommand);

                if (tranMsgRootLST.Count > 0)
                {
                    TBLTRANSACTIONMSG_ORG tranMsgROOT = tranMsgRootLST[0];
                    // Appending "" turns a null OPERT2 into an empty string, so null and empty
                    // both skip the interbank section.
                    if ((tranMsgROOT.OPERT2 + "") != "")
                    {
                        // Blanks the interbank fields before filling them, so values from a
                        // previously shown message do not carry over.
                        subClearLNH();

                        TBLOPERATION2Module oper2MDL = new TBLOPERATION2Module();
                        TBLOPERATION2 oper2OBJ = oper2MDL.GetById(tranMsgROOT.OPERT2.ToString());
                        // The interbank fields are filled only when OPERT2 is not found in
                        // TBLOPERATION2; the same OPERT2 value is then looked up as a TBLTRX_TYPE
                        // id.
                        if (oper2OBJ == null)
                        {
                            string strROOTREF = tranMsgROOT.REFERENCE;
                            // REFERENCE is read by position: characters 0–7 are a ddMMyyyy date
                            // shown as dd/MM/yyyy, 8–12 go to txtLaiSuat, 13–16 to txtKyHan, 17–18
                            // are a currency id, and from 19 on is a valuable-papers id used only
                            // for type 902. A REFERENCE shorter than 19 characters throws.
                            string strDate = strROOTREF.Substring(0, 8);
                            this.dtpTRX_Date.Text = strDate.Substring(0, 2) + "/" + strDate.Substring(2, 2) + "/" + strDate.Substring(4, 4);

                            TBLTRX_TYPEModule trxMdl = new TBLTRX_TYPEModule();
                            TBLTRX_TYPE trxOBJ = trxMdl.GetById(tranMsgROOT.OPERT2.ToString());
                            this.txtTrxType.Text = trxOBJ.ID;
                            // Only an exact "en-US" language shows the English name; every other
                            // language, including other English cultures, shows NAME_V.
                            if (Session["gstrLanguage"].ToString() == "en-US")
                                this.lblTrxType.Text = trxOBJ.NAME_E;
                            else
                                this.lblTrxType.Text = trxOBJ.NAME_V;

                            this.txtLaiSuat.Text = strROOTREF.Substring(8, 5);              // 5 chu so
                            this.txtKyHan.Text = strROOTREF.Substring(13, 4);               // 4 so 

                            TBLCURRENCYModule currMdl = new TBLCURRENCYModule();
                            TBLCURRENCY currOBJ = currMdl.GetById(strROOTREF.Substring(17, 2));
                            this.txtCurrency2.Text = currOBJ.ID;
                            this.lblCurrency.Text = currOBJ.CURRENCY;

                            // For type 902 the whole remainder of REFERENCE after position 19 is
                            // taken as the TBLVALUABLE_PAPERS key, with no length limit.
                            if (trxOBJ.ID.Equals("902"))
                            {
                                string strVALUABLE_PAPERS = strROOTREF.Substring(19, strROOTREF.Length - 19);

                                TBLVALUABLE_PAPERSModule mdlVALUABLE_PAPERS = new TBLVALUABLE_PAPERSModule();
                                TBLVALUABLE_PAPERS objVALUABLE_PAPERS = mdlVALUABLE_PAPERS.GetById(strVALUABLE_PAPERS);

                                this.txtValuablePapers.Text = objVALUABLE_PAPERS.ID;
                                if (Session["gstrLanguage"].ToString() == "en-US")
                                    this.lblValuablePapers.Text = objVALUABLE_PAPERS.NAME_E;
                                else
                                    this.lblValuablePapers.Text = objVALUABLE_PAPERS.NAME_V;
                            }
                            this.fdsInterbankMarket.Visible = true;
                        }
                        else
                            this.fdsInterbankMarket.Visible = false;
                    }
                }

                // Joins the letter to its TBLLETTER_MSGX rows on serial number, sending CI,
                // transaction date and transaction type; only the first returned row is displayed.
                string strSQLTRAKLETTER;
                strSQLTRAKLETTER = "";
                strSQLTRAKLETTER += "SELECT";
                strSQLTRAKLETTER += "   TBLLETTER_MSGX.MSG_KEY,TBLLETTER_MSGX.TRX_STATUS,TBLLETTER_MSGX.PROCESS,TBLLETTER_MSGX.CREATE_TIME,TBLLETTER_MSGX.LETTER_CONTENT AS LETTER_CONTENT, ";
                strSQLTRAKLETTER += "   TBLLETTER_MSGX.TRX_DATE AS TRX_DATE ";
                strSQLTRAKLETTER += "FROM TBLLETTER_MSG ";
                strSQLTRAKLETTER += "INNER JOIN TBLLETTER_MSGX ON TBLLETTER_MSG.SERIAL_NO = TBLLETTER_MSGX.LET_SERIAL_NO ";
                strSQLTRAKLETTER += "   AND TBLLETTER_MSG.O_CI_ID = TBLLETTER_MSGX.LET_O_CI_ID ";
                strSQLTRAKLETTER += "   AND TBLLETTER_MSG.TRX_DATE = TBLLETTER_MSGX.LET_TRX_DATE ";
                strSQLTRAKLETTER += "   AND TBLLETTER_MSG.TRX_TYPE = TBLLETTER_MSGX.LET_TRX_TYPE ";
                strSQLTRAKLETTER += "WHERE TBLLETTER_MSG.MSG_KEY = '" + msgOBJECT.ID.Replace("'", "''") + "'";

                DataSet dsTRAKLETTER = new DataSet();
                dsTRAKLETTER = dal.fcnExecQuery(strSQLTRAKLETTER);
                if (dsTRAKLETTER.Tables[0].Rows.Count > 0)
                {
                    this.txtLetter_ContentX.Text = dsTRAKLETTER.Tables[0].Rows[0]["LETTER_CONTENT"].ToString();
                    // The MSGX status is used only when the letter's own status lookup gave an
                    // empty string.
                    if (this.txtTrxStatusName.Text == "")
                        this.txtTrxStatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_R_Trx(dsTRAKLETTER.Tables[0].Rows[0]["MSG_KEY"].ToString(),"TBLLETTER_MSGX");

                    if (!dsTRAKLETTER.Tables[0].Rows[0].IsNull("CREATE_TIME"))
                        this.txtRCI_Time.Text = subFormatDateTime(dsTRAKLETTER.Tables[0].Rows[0]["CREATE_TIME"].ToString());
                }


                // Stored again because navigation calls this method with a new key, and the next
                // postback must act on that key.
                hidMsg_Key.Value = msgKEY;
                // IndexOf is zero-based, hence the +1 for the display.
                int intCurrent = this.m_objCITADSession.IndexOf(msgKEY);
                subShowTotal(intCurrent + 1);

                // The MAC is recomputed from the key, status, process, approver and approval time;
                // if it does not match the stored one the record is reported as altered and
                // approval is blocked.
                if (!clsCommon.fcnCheckMAC(i_strMsgKey, msgOBJECT.TRX_STATUS, msgOBJECT.PROCESS.Value, msgOBJECT.MAC, msgOBJECT.APPR_IN_ID, msgOBJECT.APPR_IN_TIME))
                {
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    this.btnApprove.Enabled = false;
                }
                else
                {
                    SetReadOnlyUI(true);

                    // The sixth character of TRX_STATUS decides the actions: "0" allows approval
                    // and "1" allows printing. Any other value disables both.
                    if (msgOBJECT.TRX_STATUS.Substring(5, 1) == "0")
                    {
                        // With e-signing on, approval is enabled only when the cached
                        // ESIGN_IS_APPROVE value is 1 and the stored signature has been loaded
                        // into the hidden fields; otherwise btnApprove keeps its current state.
                        if (USE_ESIGN)
                        {
                            if (Session["ESIGN_IS_APPROVE"] != null && (int)Session["ESIGN_IS_APPROVE"] == 1)
                            {
                                fcnINIT_VALID_ESIGN_INFO(msgOBJECT.ID, msgOBJECT.E_SIGN);
                                btnApprove.Enabled = true;
                            }
                        }
                        else
                            this.btnApprove.Enabled = true;
                    }
                    else
                        this.btnApprove.Enabled = false;

                    if (msgOBJECT.TRX_STATUS.Substring(5, 1) == "1")
                        btnPrint.Enabled = true;
                    else
                        btnPrint.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Format date/time string
        /// </summary>
        /// <param name="strDate"></param>
        /// <returns></returns>
        private string subFormatDateTime(string strDate)
        {
            // Accepts only the two compact layouts: 14 characters as yyyyMMddHHmmss become
            // dd/MM/yyyy HH:mm:ss, and 8 characters as yyyyMMdd become dd/MM/yyyy. Any other
            // length, or null, gives an empty string.
            if (strDate != null)
            {
                if (strDate.Length == 14)
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4) + " " +
                           strDate.Substring(8, 2) + ":" + strDate.Substring(10, 2) + ":" + strDate.Substring(12, 2);
                else if (strDate.Length == 8)
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);
                else
                    return "";
            }
            else
                return "";
        }

        /// <summary>
        /// Phe duyet (chuyen giao dich sang trang thai 711)
        /// </summary>
        private void subApprove()
        {
            // Approves the displayed letter in one database transaction: it re-reads the row,
            // checks it against the displayed MAC and status, sets the new status and approver,
            // computes a new MAC, writes an audit entry and commits.
            try
            {
                string errMsg;

                ArrayList alErrMsg = new ArrayList();
                string msgKEY;
                msgKEY = hidMsg_Key.Value ;
                // An empty key means no message is loaded, so nothing is started.
                if (msgKEY == "")
                    return;
                TBLLETTER_MSGModule mdl = new TBLLETTER_MSGModule();
                mdl.BeginTransaction();
                try
                {
                    List<TBLLETTER_MSG> lstLetter = mdl.GetByQueryString("FROM TBLLETTER_MSG WHERE MSG_KEY ='"
                                                                             + msgKEY.Replace("'", "''") + "' ");
                    if (lstLetter.Count == 0)
                    {
                        alErrMsg.Add(clsCommon.fcnGetMessage("BKmsg12"));
                    }
                    else
                    {
                        TBLLETTER_MSG obj = new TBLLETTER_MSG();
                        obj = mdl.GetById(msgKEY, true);
                        // Rejects the approval if the stored MAC differs from the one captured
                        // when the form was shown, or if the sixth status character is no longer
                        // "0".
                        if (hidMAC.Value != obj.MAC || obj.TRX_STATUS.Substring(5, 1) != "0")
                            alErrMsg.Add(clsCommon.fcnGetMessage("Trxmsg4"));
                        else
                        {
                            // Sets the sixth status character to "1" and keeps the characters at
                            // positions 6–14, so the result always has 15 characters; for example
                            // "AAAAA0BBBBBBBBB" becomes "AAAAA1BBBBBBBBB". A status shorter than
                            // 15 characters throws and goes to the rollback below.
                            obj.TRX_STATUS = obj.TRX_STATUS.Substring(0, 5) + "1" + obj.TRX_STATUS.Substring(6, 9);
                            obj.PROCESS = 7;
                            obj.APPR_IN_ID = (string)Session["gstrLoginID"];
                            // Approval time is the business date from application state followed
                            // by the server clock time in HHmmss.
                            obj.APPR_IN_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                            // The row is saved and flushed with its new fields before the message
                            // text is rebuilt from the key. The MAC is then computed over the
                            // updated status, process, approver and time, which are the same
                            // fields fcnCheckMAC checks when the form is shown.
                            mdl.SaveOrUpdate(obj);
                            mdl.Flush();
                            errMsg = clsCommon.fcnMakeMessage(obj.ID);
                            obj.MAC = clsCommon.fcnCreateMAC(errMsg, obj.TRX_STATUS, obj.PROCESS.Value, obj.APPR_IN_ID,
                                                             obj.APPR_IN_TIME);
                            mdl.SaveOrUpdate(obj);
                            clsCommon.fcnAudit(obj.ID, obj.O_CI_ID.Value, (string)Session["gstrLoginID"], long.Parse("4"),
                                               (string)Application["gstrCI_Date"], obj.TRX_STATUS, obj.MAC, errMsg, ""
                                               , "F", (long)obj.PROCESS.Value, obj.SERIAL_NO, obj.TRX_DATE,
                                               obj.TRX_TYPE);
                            // Commit comes after the audit call, so an exception in the audit step
                            // rolls back the status change as well.
                            mdl.Commit();
                        }

                        if (alErrMsg.Count > 0)
                        {
                            MessageBox1.Show(alErrMsg);
                        }

                        // refresh O_CI_ID
                        subObjectToForm(obj.ID);
                    }

                }
                catch (Exception exSQLDB)
                {
                    // Any failure inside the transaction rolls it back and is only written to the
                    // log; the user sees no message from this path.
                    mdl.Rollback();
                    clsCommon.fcnWriteLogFile("CITAD.Modules.DuyetTraLoiTraSoatDen.frmLM_Approve.Approve", exSQLDB.Message); 
                }
            }
            catch (Exception ex)
            {
              
            }
        }

        /// <summary>
        /// Previous item
        /// </summary>
        private void subPrevious()
        {
            // Resets the navigation buttons from the key count and then moves to the key before
            // the current one; an empty result means there is nowhere to move and the form stays
            // as it is.
            try
            {
                // Enalbe/Disable button Next/Previous
                if (m_objCITADSession.Count > 1)
                {
                    this.btnNext.Enabled = true;
                    this.btnPrevious.Enabled = true;
                }
                else
                {
                    this.btnNext.Enabled = false;
                    this.btnPrevious.Enabled = false;
                }

                if (hidMsg_Key.Value != "")
                {
                    string strPreviousTrx = m_objCITADSession.PreviousItem(hidMsg_Key.Value);
                    if (strPreviousTrx.Length > 0)
                        this.subObjectToForm(strPreviousTrx);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmLM_Approve.Previous", ex.Message); 
                // Rethrows with only the message text, so the original exception type and stack
                // trace are not carried along.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Next item
        /// </summary>
        private void subNext()
        {
            // Mirror of subPrevious, using NextItem to move to the key after the current one.
            try
            {
                // Enalbe/Disable button Next/Previous
                if (m_objCITADSession.Count > 1)
                {
                    this.btnNext.Enabled = true;
                    this.btnPrevious.Enabled = true;
                }
                else
                {
                    this.btnNext.Enabled = false;
                    this.btnPrevious.Enabled = false;
                }

                if (hidMsg_Key.Value != "")
                {
                    string strNextTrx = m_objCITADSession.NextItem(hidMsg_Key.Value);
                    if (strNextTrx.Length > 0)
                        this.subObjectToForm(strNextTrx);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CITAD.Modules.KiemSoatLenhChuyenDen.frmLM_Approve.Next", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Set readonly for all UI objects
        /// </summary>
        /// <param name="i_bl_isReadOnly"></param>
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
            // The radio buttons are disabled whatever the argument, because the service type is
            // derived from the message key and is never edited here.
            rdbHV.Enabled = false;
            rdbLV.Enabled = false;
            txtO_Indirect_Code.ReadOnly = i_bl_isReadOnly;
            txtR_Indirect_Code.ReadOnly = i_bl_isReadOnly;
            txtLetter_Content.ReadOnly = i_bl_isReadOnly;
            txtLetter_ContentX.ReadOnly = i_bl_isReadOnly;
            txtRCI_Time.ReadOnly = i_bl_isReadOnly;

            //ret balance info LNH
            dtpTRX_Date.ReadOnly = i_bl_isReadOnly;
            txtTrxType.ReadOnly = i_bl_isReadOnly;
            txtLaiSuat.ReadOnly = i_bl_isReadOnly;
            txtKyHan.ReadOnly = i_bl_isReadOnly;
            txtCurrency2.ReadOnly = i_bl_isReadOnly;
            txtValuablePapers.ReadOnly = i_bl_isReadOnly;
        }

        /// <summary>
        /// Clear all LNH
        /// </summary>
        private void subClearLNH()
        {
            // Hides the interbank fieldset; subObjectToForm shows it again only when it fills
            // these fields.
            fdsInterbankMarket.Visible = false;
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
        /// Goi ham thuc hien in yeu cau tra soat
        /// </summary>
        private void fcnPrint()
        {
            // Builds the letter report for the current key. On success it hands the report name
            // and parameters to the viewer page through the session and redirects there, storing
            // the current URL so the viewer can return.
            try
            {
                // Initialize report
                CitadPrint report = new CitadPrint();

                report.PrintLETTER_MSG(this.hidMsg_Key.Value);
                
                if (!report.Success)
                {
                    MessageBox1.Show(report.Error);
                }
                else
                {
                    // Open report form
                    Session["BACKURL"] = Request.Url.AbsoluteUri;
                    Session["TenPara"] = report.Param;
                    Session["GiaTriPara"] = report.ParamValue;
                    Session["TenBaoCao"] = report.ReportName;
                    Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Print",ex.Message);
                // The error is logged and then rethrown to the page.
                throw ex;
            }
        }
        #endregion

        /// <summary>
        /// The approval right returned by fcnIsApprove_ESIGN is cached in ESIGN_IS_APPROVE, so it
        /// is computed once per session and reused by later loads and by subObjectToForm.
        /// </summary>
        private void fcnInitESIGN_FUNCTION_INCOME()
        {
            string strLoginId = (string)Session["gstrLoginID"];
            string strCiId = (string)Application["gstrCI_ID"];
            string strCiDate = (string)Application["gstrCI_Date"];
            int intIsApprove;
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                intIsApprove = clsCommon.fcnIsApprove_ESIGN(strLoginId, strCiId);
                Session["ESIGN_IS_APPROVE"] = intIsApprove;
            }
            else
                intIsApprove = (int)Session["ESIGN_IS_APPROVE"];

            // Codes -1 to -5 each show their own warning. Any other value, including 1, shows
            // nothing.
            switch (intIsApprove)
            {
                case -1:
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), CITAD.Common.MessageBoxType.Warning);
                    break;
                case -2:
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), CITAD.Common.MessageBoxType.Warning);
                    break;
                case -3:
                    MessageBox1.Show("MSG277: " + clsCommon.fcnGetMessage("MSG277"), CITAD.Common.MessageBoxType.Warning);
                    break;
                case -4:
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), CITAD.Common.MessageBoxType.Warning);
                    break;
                case -5:
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), CITAD.Common.MessageBoxType.Warning);
                    break;
            }

            // Without the right (any value other than 1) the approve button's client click returns
            // false, so the browser never posts the approval back.
            if ((int)Session["ESIGN_IS_APPROVE"] != 1)
            {
                btnApprove.Attributes.Add("onclick", "return false");
            }
            else
            {
                // With the right, the approve click runs fcnSign() first; that postback happens
                // only if fcnSign returns true.
                ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", CITAD.Common.clsCommon.fcnGetIKEY_OBJECT(Request));
                btnApprove.Attributes.Add("onclick", "return fcnSign();");

                bool blIpCheck = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 43, "PV");

                // The generated script receives the client IDs of the four hidden fields, so the
                // client-side signing writes the certificate, signed content, message and
                // validation result into them before btnApprove_Click reads them.
                string jsFunction = clsCommon.fcnRegisterFunctionSIGN_INCOME(strLoginId, strCiId, strCiDate, hidUSER_CERT_APPR.ClientID, hidESIGN_CONTENT.ClientID, hidESIGN_MESSAGE.ClientID, hidRESULT_VALID_ESIGN.ClientID, blIpCheck);
                ClientScript.RegisterStartupScript(typeof(Page), "JS_function", jsFunction);
            }
        }

        /// <summary>
        /// Loads the stored signature of a message into the hidden fields used by the client
        /// signing script. It returns false and sets the validation result to "0" when the
        /// certificate is missing or fails its MAC check; on success the validation result is left
        /// empty.
        /// </summary>
        private bool fcnINIT_VALID_ESIGN_INFO(string i_strMSG_KEY, string i_strESIGN)
        {
            // Cleared first so a failure further down never leaves values from a previously shown
            // message.
            hidESIGN_CONTENT.Value = "";
            hidESIGN_MESSAGE.Value = "";
            hidRESULT_VALID_ESIGN.Value = "";
            hidUSER_CERT_APPR.Value = "";

            // E_SIGN is read by position: the first 172 characters are the signature content, 14
            // characters from position 172 go into strX509Tumbprint, and 8 characters from
            // position 186 are the certificate key. A value shorter than 194 characters throws.
            string strX509Tumbprint = i_strESIGN.Substring(172, 14);
            string strX509SerialNumber = i_strESIGN.Substring(186, 8);

            hidESIGN_CONTENT.Value = i_strESIGN.Substring(0, 172);
            // The message text to compare against the signature is rebuilt from the message key,
            // not read from the stored signature.
            hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(i_strMSG_KEY);

            TBLCERT_INFOModule objCertInfoModule = new TBLCERT_INFOModule();
            TBLCERT_INFO objCertInfo = new TBLCERT_INFO();
            objCertInfo = objCertInfoModule.GetById(strX509SerialNumber);
            if (objCertInfo == null)
            {
                hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }

            // Even a certificate that is found is rejected when its own stored MAC does not
            // verify.
            if (!clsCommon.fcnCheck_CERT_MAC(objCertInfo.ID))
            {
                hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }

            // Only a verified certificate's contents reach the client, where the signing script
            // uses them for approval.
            hidUSER_CERT_APPR.Value = objCertInfo.CONTENTS;

            return true;
        }
    }
}
