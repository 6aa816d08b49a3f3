/*
 * Shows, one at a time, the letter messages whose keys an earlier page left in session as four
 * parallel lists: transaction date, serial number, CI code and transaction type. Next and Previous
 * page through them. Every request first runs subLoadForm, which recounts the letters and, on the
 * first request only, shows index 0. Page fields start fresh on each request, so the current index
 * is carried between requests in the hidden field hidIndex. fcnGetTBLLETTER turns an index into a
 * TBLLETTER_MSG row, and subObjectToForm fills the read-only form from that row, its original
 * transaction and any reply row.
 */
using System;
using System.Data;
using System.Linq;
using System.Web.UI;
using NHibernate;
using CITAD.Data;
using CITAD.Core;
using CITAD.Core.Domain;
using CITAD.Common;
using System.Globalization;
using System.Collections;
using System.Collections.Generic;
using System.Threading;

namespace BRIVANEX.Web.Modules.CIGATEWAY_Monitoring
{
    public partial class frmLetter_View : System.Web.UI.Page
    {
        #region define controller object
        /// <summary>
        /// Query modules for letter rows, their X-table rows and original transactions; they are
        /// created with the page object, so a fresh set exists for each request.
        /// </summary>
        TBLLETTER_MSGModule m_mdlTBLLETTER_MSG = new TBLLETTER_MSGModule();
        TBLLETTER_MSGXModule m_mdlTBLLETTER_MSGX = new TBLLETTER_MSGXModule();
        TBLTRANSACTIONMSG_AUDITModule m_mdlTBLTRANSACTIONMSG_AUDIT = new TBLTRANSACTIONMSG_AUDITModule();
        TBLTRANSACTIONMSG_ORGModule m_mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
        TBLSERVICE_LISTModule m_mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
        #endregion
        private CITADSession objBRIVANEXSession;
        private ITransaction stran;

        private enum eFormStatus
        {
            Insert,
            Update,
            Delete
        }

        #region properties
        private ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }
        #endregion

        /// <summary>
        /// Zero-based position of the letter on screen. It restarts at 0 on each request, so the
        /// navigation methods read the real position from hidIndex. fcnGetTBLLETTER overwrites it
        /// so that subShowTotal can print it one-based.
        /// </summary>
        public int iSessionIndex = 0;
        /// <summary>
        /// Count of letters in the session lists, set by subLoadForm on every request.
        /// fcnGetTBLLETTER and both navigation methods treat 0 as nothing to show.
        /// </summary>
        int iTotalLetter = 0;

        #region custom language
        /// <summary>
        /// Takes the language from session and defaults to en-US when none is stored. Runs before
        /// controls are built, so the culture applies to the whole page.
        /// </summary>
        protected override void InitializeCulture()
        {
            string strLanguage = "en-US";
            if (Session["gstrLanguage"] != null)
                strLanguage = (string)Session["gstrLanguage"];

            // en-US is applied through the page's Culture properties. Any other name is built into
            // a CultureInfo and set on the current thread, and the CultureInfo constructor throws
            // if the name is not a known culture.
            if (strLanguage == "en-US")
            {
                this.Culture = strLanguage;
                this.UICulture = strLanguage;
            }
            else
            {
                CultureInfo ci = new CultureInfo(strLanguage);
                Thread.CurrentThread.CurrentCulture = ci;
                Thread.CurrentThread.CurrentUICulture = ci;
            }
            base.InitializeCulture();
        }
        #endregion

        /// <summary>
        /// Runs on postbacks too, and ASP.NET calls it before click handlers. That is how
        /// iTotalLetter is already filled when subNextClick or subPreviousClick runs.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;

            subLoadForm();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNextClick();
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPreviousClick();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Passing false stops the request without aborting the thread, which avoids a
            // ThreadAbortException.
            Response.Redirect("frmLetterGWMonitoring.aspx", false);
        }

        #region private function
        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted literal in the query
        /// strings below. A null object becomes an empty string.
        /// </summary>
        private static string fcnSqlValue(object i_objValue)
        {
            return Convert.ToString(i_objValue).Replace("'", "''");
        }

        private void subLoadForm()
        {
            try
            {
                // All four lists must be present. If any is missing, the page does nothing: the
                // buttons keep their markup state and no letter is shown.
                if (Session["arlTRX_DATE"] != null
                    && Session["arlSERIAL_NO"] != null
                    && Session["arlO_CI_CODE"] != null
                    && Session["arlTRX_TYPE"] != null
                    )
                {

                    // The count is taken from the serial-number list. fcnGetTBLLETTER reads all
                    // four lists at the same index, so they are expected to have equal length.
                    ArrayList arlstrTRX_TYPE = new ArrayList();
                    arlstrTRX_TYPE = (ArrayList)Session["arlSERIAL_NO"];
                    iTotalLetter = arlstrTRX_TYPE.Count;

                    // With 0 or 1 letter there is nowhere to move, so both buttons are disabled.
                    // With 2 or more they are enabled, and navigation wraps around at the ends.
                    if (iTotalLetter > 1)
                    {
                        btnNext.Enabled = true;
                        btnPrevious.Enabled = true;
                    }
                    else
                    {
                        btnNext.Enabled = false;
                        btnPrevious.Enabled = false;
                    }

                    if (this.Page.IsPostBack == false)
                    {
                        ScriptManager1.SetFocus(txtRelation_No_Org.ClientID);
                        // A default shown on the first request; subObjectToForm replaces it with
                        // the original transaction's date when a letter loads.
                        txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                        TBLLETTER_MSG objLetterMsg;
                        if (iTotalLetter > 0)
                        {
                            // The first letter is shown, and hidIndex is seeded so that later
                            // Next/Previous postbacks know the starting position.
                            objLetterMsg = fcnGetTBLLETTER(0);
                            hidIndex.Value = "0";
                            if (objLetterMsg != null)
                            {
                                subObjectToForm(objLetterMsg);
                            }
                        }

                        // Moves the value into a hidden field and drops it from session, so it is
                        // read only by this first load.
                        if (Session["gstrMasterForm"] != null)
                        {
                            hidMasterForm.Value = (string)Session["gstrMasterForm"];
                            Session.Remove("gstrMasterForm");
                        }

                        rdbHV.Enabled = false;
                        rdbLV.Enabled = false;
                        rdbReceive.Enabled = true;
                        rdbSend.Enabled = true;
                        subSetReadOnlyTextBox(true);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure during loading is logged under this tag and reported with the
                // generic MSG001 message; the page is still rendered.
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.frmLetter_View.Load", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// The flag controls only the letter content, relation number and original-date boxes.
        /// Every other box is forced read-only whatever value is passed, and this file always
        /// passes true.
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
            txtGDTraLoi.ReadOnly = true;
            txtTrx_Status.ReadOnly = true;
            txtUser_ID.ReadOnly = true;

            rdbHV.Enabled = false;
            rdbLV.Enabled = false;
            rdbReceive.Enabled = true;
            rdbSend.Enabled = true;


            //Trai phieu
            dtpTRX_Date.ReadOnly = true;

            txtTrxType.ReadOnly = true;
            txtLaiSuat.ReadOnly = true;
            txtKyHan.ReadOnly = true;
            txtCurrency2.ReadOnly = true;
            txtValuablePapers.ReadOnly = true;
        }

        /// <summary>
        /// Fills the form from one letter. It checks service access, loads the original
        /// transaction, maps CI IDs to codes and names, optionally parses the interbank reference,
        /// then looks up a reply row. Early returns leave the form partly filled and do not update
        /// lblTotal.
        /// </summary>
        private void subObjectToForm(TBLLETTER_MSG i_objLetterMsg)
        {
            try
            {
                //Begin Kiểm tra dịch vụ
                string sTraType = clsCommon.fcnGetServiceAccess(Session["gstrLoginID"].ToString());
                // A plain substring test on the user's access string. When the letter's type is
                // absent, nothing is filled. A null TRX_TYPE throws, and the catch below reports
                // it.
                if (!sTraType.Contains(i_objLetterMsg.TRX_TYPE))
                {
                    MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Error);
                    return;
                }
                //End Kiểm tra dịch vụ

                clsDAL objDAL = new clsDAL();
                TBLTRANSACTIONMSG_ORG objML = null;

                // Builds a query that finds the original transaction by the letter's four *_ORG
                // key fields. Only the first match is used.
                string strCriteria = "FROM TBLTRANSACTIONMSG_ORG WHERE ";
                strCriteria += " TRX_TYPE = '" + fcnSqlValue(i_objLetterMsg.TRX_TYPE_ORG) + "'";
                strCriteria += " AND TRX_DATE = '" + fcnSqlValue(i_objLetterMsg.TRX_DATE_ORG) + "'";
                strCriteria += " AND O_CI_ID = '" + fcnSqlValue(i_objLetterMsg.O_CI_ID_ORG) + "'";
                strCriteria += " AND SERIAL_NO = '" + fcnSqlValue(i_objLetterMsg.SERIAL_NO_ORG) + "'";

                List<TBLTRANSACTIONMSG_ORG> objListMLs = m_mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strCriteria);
                // Without an original transaction there is no amount or relation number, so
                // display stops here with a message naming the missing serial.
                if (objListMLs.Count == 0)
                {
                    MessageBox1.Show("Không tồn tại lệnh chuyển tiền gốc serial_no: " + i_objLetterMsg.SERIAL_NO_ORG);
                    return;
                }
                else
                {
                    objML = objListMLs[0];
                }

                string strCI_ID = Application["gstrCI_ID"].ToString().Trim();

                txtO_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.O_CI_ID.ToString());
                lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.O_CI_ID.ToString());

                txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.R_CI_ID.ToString());
                lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.R_CI_ID.ToString());

                txtAmount.Text = clsCommon.fcnFomatAmount(objML.AMOUNT.ToString());
                txtRelation_No_Org.Text = objML.RELATION_NO;

                // A null or blank send time shows as empty; otherwise it is parsed and shown with
                // seconds.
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
                txtSerial_No_Org.Text = objML.SERIAL_NO;

                // Appending "" turns a null OPERT2 into an empty string, so this block runs only
                // when OPERT2 has a value.
                if ((objML.OPERT2 + "") != "")
                {
                    TBLOPERATION2Module objOP = new TBLOPERATION2Module();
                    TBLOPERATION2 objOperation = objOP.GetById(objML.OPERT2.ToString());

                    // The reference is parsed only when OPERT2 has no TBLOPERATION2 row. In that
                    // case the same ID is looked up as a TBLTRX_TYPE and the fieldset is shown.
                    if (objOperation == null)
                    {
                        string sz_Reference = objML.REFERENCE;
                        // The first 8 characters are split 2/2/4 and joined with slashes, so
                        // "AABBCCCC" becomes "AA/BB/CCCC". The reference must be at least 19
                        // characters long, or Substring throws.
                        string strTrxDate = sz_Reference.Substring(0, 8);
                        dtpTRX_Date.Text = strTrxDate.Substring(0, 2) + "/" + strTrxDate.Substring(2, 2) + "/" + strTrxDate.Substring(4, 4);

                        TBLTRX_TYPEModule objTrxType = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE objItemIBM = objTrxType.GetById(objML.OPERT2.ToString());
                        txtTrxType.Text = objItemIBM.ID;

                        if (Session["gstrLanguage"].ToString() == "en-US")
                            lblTrxType.Text = objItemIBM.NAME_E;
                        else
                            lblTrxType.Text = objItemIBM.NAME_V;

                        // Fixed slices of the reference: 5 characters from offset 8, 4 from offset
                        // 13, and a 2-character currency ID from offset 17.
                        txtLaiSuat.Text = sz_Reference.Substring(8, 5);
                        txtKyHan.Text = sz_Reference.Substring(13, 4);
                        TBLCURRENCYModule objCurrency = new TBLCURRENCYModule();
                        TBLCURRENCY objC = objCurrency.GetById(sz_Reference.Substring(17, 2));
                        txtCurrency2.Text = objC.ID;
                        lblCurrency.Text = objC.CURRENCY;

                        // Only type "902" carries a valuable-paper ID, which is everything from
                        // offset 19 to the end of the reference.
                        if (objItemIBM.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule objValuablePaper = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS objVP = objValuablePaper.GetById(sz_Reference.Substring(19, sz_Reference.Length - 19));
                            txtValuablePapers.Text = objVP.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                                lblValuablePapers.Text = objVP.NAME_E;
                            else
                                lblValuablePapers.Text = objVP.NAME_V;
                        }
                        fdsInterbankMarket.Visible = true;
                    }
                    else
                    {
                        fdsInterbankMarket.Visible = false;
                    }
                }

                // The letter's date is formatted only when present. Otherwise the box keeps
                // whatever it held.
                if (i_objLetterMsg.TRX_DATE != null && i_objLetterMsg.TRX_DATE.Length > 0)
                {
                    txtTrx_Date.Text = clsCommon.fcnShortDateExact(i_objLetterMsg.TRX_DATE).ToString("dd/MM/yyyy");
                }
                // The raw original date is written first and then replaced with the formatted form
                // below when it is non-empty.
                txtTrx_Date_Org.Text = objML.TRX_DATE;

                // For letters sent by this bank's own CI, the status comes from its send-status
                // lookup. For others, it is the response code followed by its description.
                if (i_objLetterMsg.O_CI_ID.ToString() == Application["gstrCI_ID"].ToString())
                {
                    txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(i_objLetterMsg.ID, "TBLLETTER_MSG");
                }
                else
                {
                    txtTrx_Status.Text = i_objLetterMsg.RESPONSE_CODE + clsCommon.fcnGetReponseDescription(i_objLetterMsg.RESPONSE_CODE);
                }

                // The approver is shown when APPR_ID is non-empty; a null or empty APPR_ID falls
                // back to the originator.
                if (i_objLetterMsg.APPR_ID == null)
                    txtUser_ID.Text = i_objLetterMsg.ORIG_ID;
                else if (i_objLetterMsg.APPR_ID != "")
                    txtUser_ID.Text = i_objLetterMsg.APPR_ID;
                else
                    txtUser_ID.Text = i_objLetterMsg.ORIG_ID;

                if (objML.TRX_DATE != null && objML.TRX_DATE.Length > 0)
                {
                    txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(objML.TRX_DATE).ToString("dd/MM/yyyy");
                }

                // The first two characters of the letter ID decide whether the HV or the LV radio
                // button is checked.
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
                // If the original was sent by the letter's sender, the letter is marked Send; if
                // by its receiver, Receive. If neither matches, both radio buttons keep their
                // earlier state.
                if (objML.O_CI_ID == i_objLetterMsg.O_CI_ID)
                {
                    rdbSend.Checked = true;
                    rdbReceive.Checked = false;
                }
                else if (objML.O_CI_ID == i_objLetterMsg.R_CI_ID)
                {
                    rdbSend.Checked = false;
                    rdbReceive.Checked = true;
                }

                txtO_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.O_INDIRECT_ORG.ToString());
                lblO_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.O_INDIRECT_ORG.ToString());

                txtR_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.R_INDIRECT_ORG.ToString());
                lblR_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.R_INDIRECT_ORG.ToString());

                hidID.Value = i_objLetterMsg.ID;
                txtLetter_Content.Text = i_objLetterMsg.LETTER_CONTENT;

                // Finds the reply letter: the TBLLETTER_MSGX row whose LET_* fields match this
                // letter's key, filtered by the letter ID as MSG_KEY.
                String strSql = "SELECT ";
                strSql += "           TBLLETTER_MSGX.LETTER_CONTENT AS LETTER_CONTENT, ";
                strSql += "           TBLLETTER_MSGX.SERIAL_NO AS SERIAL_NO, ";
                strSql += "           TBLLETTER_MSGX.TRX_DATE AS TRX_DATE ";
                strSql += "       FROM TBLLETTER_MSG ";
                strSql += "           INNER JOIN TBLLETTER_MSGX ON TBLLETTER_MSG.SERIAL_NO = TBLLETTER_MSGX.LET_SERIAL_NO ";
                strSql += "           AND TBLLETTER_MSG.O_CI_ID = TBLLETTER_MSGX.LET_O_CI_ID ";
                strSql += "           AND TBLLETTER_MSG.TRX_DATE = TBLLETTER_MSGX.LET_TRX_DATE ";
                strSql += "           AND TBLLETTER_MSG.TRX_TYPE = TBLLETTER_MSGX.LET_TRX_TYPE ";
                strSql += "       WHERE TBLLETTER_MSG.MSG_KEY = '" + fcnSqlValue(i_objLetterMsg.ID) + "'";

                DataSet ds = new DataSet();
                ds = objDAL.fcnExecQuery(strSql);
                // Only the first reply row is shown. When there is no reply row, the reply boxes
                // stay as cleared.
                if (ds.Tables[0].Rows.Count > 0)
                {
                    txtLetter_ContentX.Text = ds.Tables[0].Rows[0]["LETTER_CONTENT"].ToString();
                    txtGDTraLoi.Text = ds.Tables[0].Rows[0]["SERIAL_NO"].ToString();
                    if (!ds.Tables[0].Rows[0].IsNull("TRX_DATE") && ds.Tables[0].Rows[0]["TRX_DATE"].ToString().Length > 0)
                    {
                        txtTrx_DateX.Text = clsCommon.fcnShortDateExact(ds.Tables[0].Rows[0]["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
                    }
                }

                // iSessionIndex was set by fcnGetTBLLETTER, so index 2 of 3 letters displays
                // "3/3".
                subShowTotal(iSessionIndex + 1, iTotalLetter);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.frmLetter_View.ObjectToForm", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Clears every shown value and hides the interbank fieldset. The original date is not
        /// cleared, and the relation number is cleared only when the flag is true.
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
            txtGDTraLoi.Text = "";
            txtTrx_Status.Text = "";
            txtUser_ID.Text = "";
            lblO_CI_Name.Text = "";
            lblO_InDirect_CODE_Org_Name.Text = "";
            lblR_CI_Name.Text = "";
            lblR_InDirect_CODE_Org_Name.Text = "";


            ////Trai phieu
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
        /// Steps forward with wrap-around. With 3 letters, the index goes 0→1, 1→2, 2→0. The new
        /// position is saved in hidIndex for the next postback.
        /// </summary>
        private void subNextClick()
        {
            try
            {
                iSessionIndex = Convert.ToInt32(hidIndex.Value.ToString());
                subClearForm(true);
                int index = 0;

                if (iTotalLetter > 0)
                {
                    // A stored index past the end matches neither test below, so the index stays 0
                    // and the view restarts at the first letter.
                    if (iSessionIndex == iTotalLetter - 1)
                    {
                        index = 0;
                    }
                    if (iSessionIndex < iTotalLetter - 1)
                    {
                        index = iSessionIndex + 1;
                    }
                    TBLLETTER_MSG objLetterMsg = fcnGetTBLLETTER(index);
                    iSessionIndex = index;
                    if (objLetterMsg != null)
                    {
                        subObjectToForm(objLetterMsg);
                    }
                    hidIndex.Value = Convert.ToString(index);
                }
                subSetReadOnlyTextBox(true);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.frmLetter_View.Next", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// Steps backward with wrap-around. With 3 letters, the index goes 2→1, 1→0, 0→2.
        /// </summary>
        private void subPreviousClick()
        {
            try
            {
                iSessionIndex = Convert.ToInt32(hidIndex.Value.ToString());
                subClearForm(true);

                int index = 0;

                if (iTotalLetter > 0)
                {
                    // A negative stored index matches neither test, so the index stays 0.
                    if (iSessionIndex == 0)
                    {
                        index = iTotalLetter - 1;
                    }
                    if (iSessionIndex > 0)
                    {
                        index = iSessionIndex - 1;
                    }
                    TBLLETTER_MSG objLetterMsg = fcnGetTBLLETTER(index);
                    iSessionIndex = index;
                    if (objLetterMsg != null)
                    {
                        subObjectToForm(objLetterMsg);
                    }
                    hidIndex.Value = Convert.ToString(index);
                }
                subSetReadOnlyTextBox(true);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.frmLetter_View.Previous", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// Writes the position counter as "current/total", for example "1/4".
        /// </summary>
        private void subShowTotal(int i_intCurrent, int i_intTotal)
        {
            lblTotal.Text = i_intCurrent.ToString() + "/" + i_intTotal.ToString();
        }
        /// <summary>
        /// Resolves a session-list index to a TBLLETTER_MSG. It returns null when the lists are
        /// missing, iTotalLetter is 0, the index is past the end, or no row matches. The stored CI
        /// code is converted to a CI_ID for the query.
        /// </summary>
        private TBLLETTER_MSG fcnGetTBLLETTER(int i_index)
        {
            iSessionIndex = i_index;
            TBLLETTER_MSG objMS = null;
            TBLLETTER_MSGX objMSX = null;
            if (Session["arlTRX_DATE"] != null
                && Session["arlSERIAL_NO"] != null
                && Session["arlO_CI_CODE"] != null
                && Session["arlTRX_TYPE"] != null
                )
            {

                ArrayList arlstrTRX_DATE = new ArrayList();
                ArrayList arlstrSERIAL_NO = new ArrayList();
                ArrayList arlstrO_CI_CODE = new ArrayList();
                ArrayList arlstrTRX_TYPE = new ArrayList();
                arlstrTRX_TYPE = (ArrayList)Session["arlTRX_TYPE"];
                arlstrTRX_DATE = (ArrayList)Session["arlTRX_DATE"];
                arlstrSERIAL_NO = (ArrayList)Session["arlSERIAL_NO"];
                arlstrO_CI_CODE = (ArrayList)Session["arlO_CI_CODE"];

                // Depends on subLoadForm having set iTotalLetter earlier in the same request.
                if (iTotalLetter == 0)
                    return objMS;
                if (i_index > iTotalLetter - 1)
                    return objMS;

                string strRTRX_TYPE = arlstrTRX_TYPE[i_index].ToString();
                string strRTRX_DATE = arlstrTRX_DATE[i_index].ToString();
                string strRSERIAL_NO = arlstrSERIAL_NO[i_index].ToString();
                string strRO_CI_CODE = arlstrO_CI_CODE[i_index].ToString();


                // Types ending in "01" are looked up directly in TBLLETTER_MSG. Any other type is
                // first found in TBLLETTER_MSGX, and its letter is then found through the LET_*
                // fields.
                if (strRTRX_TYPE.EndsWith("01"))
                {
                    string strCriteria = "FROM TBLLETTER_MSG WHERE ";
                    strCriteria += " TRX_TYPE = '" + fcnSqlValue(strRTRX_TYPE) + "'";
                    strCriteria += " AND TRX_DATE = '" + fcnSqlValue(strRTRX_DATE) + "'";
                    strCriteria += " AND O_CI_ID= '" + fcnSqlValue(clsCommon.fcnGetCI_ID_ByCICode(strRO_CI_CODE.ToString())) + "'";
                    strCriteria += " AND SERIAL_NO = '" + fcnSqlValue(strRSERIAL_NO) + "'";

                    List<TBLLETTER_MSG> objListMSs = m_mdlTBLLETTER_MSG.GetByQueryString(strCriteria);
                    if (objListMSs.Count == 0)
                    {
                        return objMS;
                    }
                    objMS = objListMSs[0];
                }
                else
                {
                    string strCriteria = "FROM TBLLETTER_MSGX WHERE ";
                    strCriteria += " TRX_TYPE = '" + fcnSqlValue(strRTRX_TYPE) + "'";
                    strCriteria += " AND TRX_DATE = '" + fcnSqlValue(strRTRX_DATE) + "'";
                    strCriteria += " AND O_CI_ID= '" + fcnSqlValue(clsCommon.fcnGetCI_ID_ByCICode(strRO_CI_CODE.ToString())) + "'";
                    strCriteria += " AND SERIAL_NO = '" + fcnSqlValue(strRSERIAL_NO) + "'";

                    List<TBLLETTER_MSGX> objListMSXs = m_mdlTBLLETTER_MSGX.GetByQueryString(strCriteria);
                    if (objListMSXs.Count == 0)
                    {
                        return objMS;
                    }
                    objMSX = objListMSXs[0];
                    //Tim lenh goc
                    string strCriteria2 = "FROM TBLLETTER_MSG WHERE ";
                    strCriteria2 += " TRX_TYPE = '" + fcnSqlValue(objMSX.LET_TRX_TYPE) + "'";
                    strCriteria2 += " AND TRX_DATE = '" + fcnSqlValue(objMSX.LET_TRX_DATE) + "'";
                    strCriteria2 += " AND O_CI_ID= '" + fcnSqlValue(objMSX.LET_O_CI_ID) + "'";
                    strCriteria2 += " AND SERIAL_NO = '" + fcnSqlValue(objMSX.LET_SERIAL_NO) + "'";

                    List<TBLLETTER_MSG> objListMSs = m_mdlTBLLETTER_MSG.GetByQueryString(strCriteria2);
                    if (objListMSs.Count == 0)
                    {
                        return objMS;
                    }
                    objMS = objListMSs[0];
                }
            }
            return objMS;
        }
        #endregion
    }
}
