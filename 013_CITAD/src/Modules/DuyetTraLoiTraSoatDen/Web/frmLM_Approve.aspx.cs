/*
 * Shows one TBLLETTER_MSG record at a time, taken from a key list kept in CITADSession under
 * "DUYET_TRA_LOI_TRA_SOAT_DEN", together with the TBLLETTER_MSGX row matched to it by serial
 * number, originating CI ID, transaction date and type. The user can page through the list,
 * approve or return that TBLLETTER_MSGX row, or print it. Approve and return start from the key in
 * hidMsg_Key, re-read the rows and check them through fcnIsAction before changing anything.
 * subObjectToForm renders a record and refills hidMsg_Key, hidMAC, hidMsg_KeyX and hidMACX, which
 * carry the shown record and its MACs into the next postback, so the actions call it again once
 * they finish. Approval is handed to clsApproveTransaction, while returning is done here inside a
 * transaction on the TBLLETTER_MSGX module, and when the USE_ESIGN control is on the first load
 * also wires client-side signing.
 */
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Globalization;
using System.Collections;
using System.Collections.Generic;

using NHibernate;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Web;


namespace CITAD.Modules.DuyetTraLoiTraSoatDen.Web
{
    public partial class frmLM_Approve : System.Web.UI.Page
    {
        /// <summary>
        /// Module instances created per request and shared by every method; in subReturn the
        /// TBLLETTER_MSGX module also owns the transaction that is begun, committed or rolled back.
        /// </summary>
        private TBLLETTER_MSGModule m_mdl_LM = new TBLLETTER_MSGModule();
        private TBLLETTER_MSGXModule m_mdl_LMX = new TBLLETTER_MSGXModule();

        private ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }
        /// <summary>
        /// Recomputed on every request in Page_Load, including postbacks, because subObjectToForm
        /// and subApprove read it during event handling; only the control value "1" turns it on.
        /// </summary>
        private bool USE_ESIGN;
        /// <summary>
        /// List of message keys stored in the session under the name given in Page_Load; navigation
        /// uses its Count, Item, IndexOf, NextItem and PreviousItem.
        /// </summary>
        private CITADSession m_objCITADSession;

        private NHibernate.ITransaction stran;
        /// <summary>
        /// Runs on every request: it rebuilds the session list wrapper, clears the error label and
        /// binds the message box to the script manager before any click handler runs. The
        /// first-load block only sets up signing, client events and the first record.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            m_objCITADSession = new CITADSession("DUYET_TRA_LOI_TRA_SOAT_DEN");
            lblError.Text = "";
            MessageBox1.ScriptManager1 = ScriptManager1;
            // Must be set before the IsPostBack check so that postback handlers see the same
            // switch as the first load did.
            USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1" ? true : false;
            if (!IsPostBack)
            {
                if (USE_ESIGN)
                {
                    fcnInitESIGN_FUNCTION();
                }
                initClientEvent();
                // With a non-empty list the first key is shown, and Next/Previous are enabled only
                // when there are at least two keys. With an empty list hidMsg_Key stays empty, so
                // Approve, Return, Next and Previous all return early on their empty-key checks.
                if (m_objCITADSession.Count > 0)
                {
                    hidMsg_Key.Value = m_objCITADSession.Item(0);
                    subObjectToForm(hidMsg_Key.Value);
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
                else
                {
                    // With nothing to show, Print is turned off.
                    btnPrint.Enabled = false;
                }
            }
        }

        #region "Events handling......."
        protected void btnApprove_Click(object sender, EventArgs e)
        {            
            subApprove();
        }

        protected void btnReturn_Click(object sender, EventArgs e)
        {
            subReturn();
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPrevious();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
        }

        protected void btnPrint_Click(object sender, EventArgs e)
        {
            subPrint();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Passing false as endResponse lets the current request finish normally instead of
            // ending it with a thread abort.
            Response.Redirect("~/Modules/DuyetTraLoiTraSoatDen/frmTrx_LM_A.aspx", false);
        }
        #endregion "Events handling......."

        #region "Subrountine Defines................."        
        /// <summary>
        /// Runs before controls are built, so the culture chosen here governs parsing and
        /// formatting for the whole request. The session value is a culture name such as "en-US";
        /// it sets both the formatting culture and the resource culture, and a name the runtime
        /// does not know raises an exception that is rethrown. Without a session value the thread
        /// culture is left unchanged.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (String)Session["gstrLanguage"];

                    CultureInfo newCulture = new CultureInfo(selectedLanguage);

                    System.Threading.Thread.CurrentThread.CurrentCulture = newCulture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = newCulture;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        protected string fcnGetBaseURL()
        {
            string baseURL = "http://" + Request.Url.Host;
            if (Request.Url.Port.ToString().Length > 0)
            {
                baseURL = baseURL + ":" + Request.Url.Port;
            }
            baseURL = baseURL + Request.ApplicationPath;
            if (Request.ApplicationPath.Length > 1)
            {
                baseURL = baseURL + "/";
            }
            return baseURL;
        }
        /// <summary>
        /// Gate run before approve or return. It reloads the TBLLETTER_MSGX row by MSG_KEY and
        /// returns false with message text in strERR when there is no row (IGB00R3), when
        /// fcnCheckMAC rejects the MAC saved in hidMAC at render time against the row's current ID,
        /// status, process and approval-in fields (Trxmsg4), when TRX_STATUS has '1' at index 13
        /// (Trxmsg60), or when fcnIsApproval rejects the status (Trxmsg4). strERR is set on every
        /// path.
        /// </summary>
        private bool fcnIsAction(string strMX_ID, out string strERR)
        {
            TBLLETTER_MSGXModule objModule;
            List<TBLLETTER_MSGX> objCol;
            TBLLETTER_MSGX objRow;

            objModule = new TBLLETTER_MSGXModule();

            // Single quotes in the key are doubled so they stay inside the literal, and a null key
            // becomes an empty string, which finds no row and ends in IGB00R3.
            objCol = objModule.GetByQueryString("FROM TBLLETTER_MSGX WHERE MSG_KEY='" + (strMX_ID ?? "").Replace("'", "''") + "'");

            if (objCol.Count < 1)
            {
                strERR = clsCommon.fcnGetMessage("IGB00R3");
                return false;
            }
            objRow = objCol[0];
            // Because hidMAC comes from the last render, a row changed by anyone after the page
            // was shown fails here and the action is refused.
            if (!clsCommon.fcnCheckMAC(objRow.ID, objRow.TRX_STATUS, int.Parse(objRow.PROCESS.ToString()), hidMAC.Value, objRow.APPR_IN_ID, objRow.APPR_IN_TIME))
            {
                strERR = clsCommon.fcnGetMessage("Trxmsg4");
                return false;
            }
            // Reading index 13 needs TRX_STATUS to be at least 14 characters long, or Substring
            // throws.
            if (objRow.TRX_STATUS.Substring(13, 1) == "1")
            {
                strERR = clsCommon.fcnGetMessage("Trxmsg60");
                return false;
            }

            if (!clsCommon.fcnIsApproval(objRow.TRX_STATUS))
            {
                strERR = clsCommon.fcnGetMessage("Trxmsg4");
                return false;

            }
            strERR = "";
            return true;
        }
        /// <summary>
        /// The Return button first runs the client function fcnApproveReturnReject, and a false
        /// result from it cancels the postback. subReturn later requires hidMsg_Reason to be
        /// non-blank, and nothing on the server fills that field.
        /// </summary>
        private void initClientEvent()
        {
            btnReturn.Attributes.Add("onclick", "return fcnApproveReturnReject();");
        }
        /// <summary>
        /// Shows the position and the list size, for example the third of five keys gives "3/5". It
        /// is called with IndexOf plus one, so a key missing from the list shows "0/5".
        /// </summary>
        private void subShowTotal(int i_intCurrent)
        {
            lblTotalRecord.Text = i_intCurrent.ToString() + "/" + m_objCITADSession.Count.ToString();
        }

        /// <summary>
        /// Renders the record for one TBLLETTER_MSG key. When a matching TBLLETTER_MSGX row exists,
        /// both are shown, the MAC is checked and the action buttons follow the row's status and
        /// process. When there is none, only the original is shown, the reply fields are preset and
        /// every action is disabled. The original transaction section and the hidden fields are
        /// then updated in both cases. An empty key returns at once and leaves the form as it was.
        /// </summary>
        private void subObjectToForm(string i_strMsgKey)
        {
            string strMsgKey = i_strMsgKey;
            if (strMsgKey == "") { return; }

            // Print starts disabled and is turned back on only when a TBLLETTER_MSGX row exists
            // and its MAC check passes.
            btnPrint.Enabled = false;
            //get LM
            TBLLETTER_MSG objRow;
            objRow = m_mdl_LM.GetById(strMsgKey);
            //get LMX
            TBLLETTER_MSGX objLMX = new TBLLETTER_MSGX();
            String strWhere = "FROM TBLLETTER_MSGX WHERE ";
            strWhere = strWhere + " LET_SERIAL_NO='" + objRow.SERIAL_NO + "'";
            strWhere = strWhere + " AND LET_O_CI_ID='" + objRow.O_CI_ID + "'";
            strWhere = strWhere + " AND LET_TRX_DATE='" + objRow.TRX_DATE + "'";
            strWhere = strWhere + " AND LET_TRX_TYPE='" + objRow.TRX_TYPE + "'";
            // The lookup uses the four LET_ columns; if several rows match, only the first is
            // used.
            List<TBLLETTER_MSGX> objCol = m_mdl_LMX.GetByQueryString(strWhere);
            if (objCol.Count > 0)
            {
                objLMX = objCol[0];
                // Saved for the next postback: fcnIsAction and subReturn compare against this
                // value, so a row edited after this render fails their MAC checks.
                hidMAC.Value = objLMX.MAC;
                bool isValid;
                btnPrint.Enabled = true;
                // A failed check shows Trxmsg4 and disables Print but does not block the buttons
                // set below; approve and return repeat the check through fcnIsAction before
                // acting.
                isValid = clsCommon.fcnCheckMAC(objLMX.ID, objLMX.TRX_STATUS, (int)objLMX.PROCESS.Value, objLMX.MAC, objLMX.APPR_IN_ID, objLMX.APPR_IN_TIME);
                if (!isValid)
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    btnPrint.Enabled = false;
                }
                //Message env
                if (objRow.O_CI_ID != null && objRow.O_CI_ID.ToString() != "")
                {
                    txtO_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLMX.O_CI_ID.ToString());
                    lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLMX.O_CI_ID.ToString());
                }
                if (objRow.R_CI_ID != null && objRow.R_CI_ID.ToString() != "")
                {
                    txtR_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLMX.R_CI_ID.ToString());
                    lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLMX.R_CI_ID.ToString());
                }
                if (objRow.SD_TIME != null && objRow.SD_TIME.Length > 0)
                {
                    txtSD_Time.Text = clsCommon.fcnDateExact(objRow.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }
                txtSerial_No.Text = objRow.SERIAL_NO;
                txtUser_ID.Text = "";
                // When the reply's PROCESS is 3 the user column shows ORIG_ID, and otherwise
                // APPR_ID.
                if (objLMX.PROCESS == 3)
                {
                    txtUser_ID.Text = objLMX.ORIG_ID;
                }
                else
                {
                    txtUser_ID.Text = objLMX.APPR_ID;
                }
                if (objRow.TRX_DATE != null && objLMX.TRX_DATE.Length > 0)
                {
                    txtTrxDate.Text = clsCommon.fcnShortDateExact(objLMX.TRX_DATE).ToString("dd/MM/yyyy");
                }
                // The status text is read for the TBLLETTER_MSGX row, not the original.
                txtTrxStatusName.Text = clsCommon.fcnGetStatus_S_Trx(objLMX.ID, "TBLLETTER_MSGX");
                if (objRow.TRX_DATE_ORG != null && objRow.TRX_DATE_ORG.Length > 0)
                {
                    txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(objRow.TRX_DATE_ORG).ToString("dd/MM/yyyy");
                }
                txtSerial_No_Org.Text = objRow.SERIAL_NO_ORG;
                // High/low value radio buttons follow the reply's TRX_TYPE here; the branch
                // without a reply decides from the first two characters of the original's ID
                // instead.
                if (clsCommon.fcnIsHighServiceByID(objLMX.TRX_TYPE))
                {
                    rdbHV.Checked = true;
                    rdbLV.Checked = false;
                }
                else
                {
                    rdbHV.Checked = false;
                    rdbLV.Checked = true;
                }
                txtO_Indirect_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objRow.O_INDIRECT_ORG.ToString());
                lblO_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objRow.O_INDIRECT_ORG.ToString());
                txtR_Indirect_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objRow.R_INDIRECT_ORG.ToString());
                lblR_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objRow.R_INDIRECT_ORG.ToString());
                txtLetter_Content.Text = objRow.LETTER_CONTENT;
                txtLetter_ContentX.Text = objLMX.LETTER_CONTENT;
                if (objLMX.RCI_TIME != null && objLMX.RCI_TIME.Length > 0)
                {
                    txtRCI_Time.Text = clsCommon.fcnDateExact(objLMX.RCI_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }

                // Approve is enabled only when fcnIsApproval accepts the reply's status. The text
                // to sign is prepared only with signing on and the session flag equal to 1; the
                // flag is stored as an int in fcnInitESIGN_FUNCTION, so its ToString is "1".
                if (clsCommon.fcnIsApproval(objLMX.TRX_STATUS))
                {
                    btnApprove.Enabled = true;
                    if (USE_ESIGN && Session["ESIGN_IS_APPROVE"].ToString() == "1")
                    {
                        hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(objLMX.ID);

                    }
                }
                else
                {
                    btnApprove.Enabled = false;
                }
                // Return is available only when the reply's PROCESS is exactly 3, whatever the
                // status.
                if (objLMX.PROCESS == 3)
                {
                    btnReturn.Enabled = true;
                }
                else
                {
                    btnReturn.Enabled = false;
                }
            }
            else
            {
                //Message env
                if (objRow.TRX_STATUS.Substring(5, 1) == "1" && objRow.PROCESS.ToString() == "7")
                {
                    txtRCI_Time.ReadOnly = false;
                    txtLetter_ContentX.ReadOnly = false;
                }
                else
                {
                    txtRCI_Time.ReadOnly = true;
                    txtLetter_ContentX.ReadOnly = true;
                }

                txtO_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objRow.O_CI_ID.ToString());
                lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objRow.O_CI_ID.ToString());
                txtR_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objRow.R_CI_ID.ToString());
                lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objRow.R_CI_ID.ToString());
                if (objRow.TRX_DATE != null && objRow.TRX_DATE.Length > 0)
                {
                    txtTrxDate.Text = clsCommon.fcnShortDateExact(objRow.TRX_DATE).ToString("dd/MM/yyyy");
                }
                txtSerial_No.Text = objRow.SERIAL_NO;
                // With no reply yet, the user column shows the person logged in rather than a
                // stored ID.
                txtUser_ID.Text = Session["gstrLoginID"].ToString();
                if (objRow.SD_TIME != null && objRow.SD_TIME.Length > 0)
                {
                    txtSD_Time.Text = clsCommon.fcnDateExact(objRow.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }
                txtTrxStatusName.Text = clsCommon.fcnGetStatus_S_Trx(objRow.ID, "TBLLETTER_MSG");
                if (objRow.TRX_DATE_ORG != null && objRow.TRX_DATE_ORG.Length > 0)
                {
                    txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(objRow.TRX_DATE_ORG).ToString("dd/MM/yyyy");
                }
                txtSerial_No_Org.Text = objRow.SERIAL_NO_ORG;
                // The first two characters of the original's ID decide the high/low value choice
                // in this branch.
                bool blnHighService = clsCommon.fcnIsHighService(objRow.ID.Substring(0, 2));
                if (blnHighService)
                {
                    rdbHV.Checked = true;
                    rdbLV.Checked = false;
                }
                else
                {
                    rdbHV.Checked = false;
                    rdbLV.Checked = true;
                }
                txtO_Indirect_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objRow.O_INDIRECT_ORG.ToString());
                lblO_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objRow.O_INDIRECT_ORG.ToString());
                txtR_Indirect_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objRow.R_INDIRECT_ORG.ToString());
                lblR_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objRow.R_INDIRECT_ORG.ToString());
                txtLetter_Content.Text = objRow.LETTER_CONTENT;
                // The receive time is prefilled as the CI date from Application state, read by
                // fcnShortDateExact and shown as dd/MM/yyyy, plus the server's current clock time
                // as HH:mm:ss.
                txtRCI_Time.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy") + " " + DateTime.Now.ToString("HH:mm:ss");
                txtLetter_ContentX.Text = "";
                // There is no reply row to act on, so approve, return and print are all turned
                // off.
                btnApprove.Enabled = false;
                btnReturn.Enabled = false;
                btnPrint.Enabled = false;
            }

            // Looks up the original transaction through the _ORG fields of the TBLLETTER_MSG row;
            // this runs in both branches.
            string strOrgWhere = "FROM TBLTRANSACTIONMSG_ORG WHERE SERIAL_NO = '" + objRow.SERIAL_NO_ORG + "' AND O_CI_ID = '" + objRow.O_CI_ID_ORG
                    + "' AND TRX_DATE = '" + objRow.TRX_DATE_ORG + "' AND TRX_TYPE = '" + objRow.TRX_TYPE_ORG + "' ";

            List<TBLTRANSACTIONMSG_ORG> objOrgLst = new TBLTRANSACTIONMSG_ORGModule().GetByQueryString(strOrgWhere);

            if (objOrgLst.Count > 0)
            {

                TBLTRANSACTIONMSG_ORG objOrgRow = objOrgLst[0];
                // Appending "" turns a null OPERT2 into an empty string, so this section runs only
                // when OPERT2 is set. Otherwise the fields and fdsInterbankMarket visibility keep
                // whatever the previous render left.
                if (objOrgRow.OPERT2 + "" != "")
                {
                    // Clears the previously shown record's values first so they cannot carry over
                    // while paging.
                    subClearLNH();
                    TBLOPERATION2 objOpertion2 = new TBLOPERATION2Module().GetById(objOrgRow.OPERT2.ToString());
                    // The panel is filled only when OPERT2 is not found in TBLOPERATION2; OPERT2
                    // is then read as a TBLTRX_TYPE ID instead.
                    if (objOpertion2 == null)
                    {
                        // REFERENCE is read by fixed positions: characters 0 to 7 as ddMMyyyy, 8
                        // to 12 for txtLaiSuat, 13 to 16 for txtKyHan, 17 and 18 as a currency ID,
                        // and from 19 to the end a valuable-paper ID for type 902. A shorter
                        // REFERENCE makes Substring throw.
                        string strLNH = objOrgRow.REFERENCE;
                        //NGAY GIAO DICH
                        string strTRX_Date = strLNH.Substring(0, 8);
                        // The eight digits ddMMyyyy are split as 2, 2 and 4 and joined with
                        // slashes into dd/MM/yyyy.
                        dtpTRX_Date.Text = strTRX_Date.Substring(0, 2) + "/" + strTRX_Date.Substring(2, 2) + "/" + strTRX_Date.Substring(4, 4);

                        //LOAI GIAO DICH
                        TBLTRX_TYPEModule objModule = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE colmItem = objModule.GetById(objOrgRow.OPERT2.ToString());
                        txtTrxType.Text = colmItem.ID;
                        // The session language "en-US" selects the English name NAME_E; any other
                        // value selects NAME_V.
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblTrxType.Text = colmItem.NAME_E;
                        }
                        else
                        {
                            lblTrxType.Text = colmItem.NAME_V;
                        }

                        //LAI SUAT
                        txtLaiSuat.Text = strLNH.Substring(8, 5);

                        //KY HAN
                        txtKyHan.Text = strLNH.Substring(13, 4);

                        //LOAI TIEN
                        TBLCURRENCYModule currencyModule = new TBLCURRENCYModule();
                        // The two characters at positions 17 and 18 are used as the currency ID.
                        TBLCURRENCY curr = currencyModule.GetById(strLNH.Substring(17, 2));
                        txtCurrency2.Text = curr.ID;
                        lblCurrency.Text = curr.CURRENCY;

                        //LOAI CHUNG TU

                        if (colmItem.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule vaPapersModule = new TBLVALUABLE_PAPERSModule();
                            // Everything after position 19 is taken as the valuable-paper ID, so
                            // its length may vary.
                            TBLVALUABLE_PAPERS valuablePapers = vaPapersModule.GetById(strLNH.Substring(19, strLNH.Length - 19));
                            txtValuablePapers.Text = valuablePapers.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblValuablePapers.Text = valuablePapers.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = valuablePapers.NAME_V;
                            }

                        }
                        // The panel is shown only on this path and hidden when OPERT2 is found in
                        // TBLOPERATION2.
                        fdsInterbankMarket.Visible = true;
                    }
                    else
                    {
                        fdsInterbankMarket.Visible = false;
                    }
                }
            }

            // Written last so the next postback targets exactly the record just shown. hidMACX is
            // what subApprove hands to fcnApproveLetterMsgX.
            hidMsg_Key.Value = strMsgKey;
            hidMsg_KeyX.Value = objLMX.ID;
            hidMACX.Value = objLMX.MAC;
            // IndexOf returns -1 for a key not in the list, which shows as position 0.
            int intIndex = m_objCITADSession.IndexOf(strMsgKey);
            subShowTotal(intIndex + 1);
        }

        /// <summary>
        /// Recomputes the navigation buttons from the list size, then moves to the key PreviousItem
        /// returns for the current one. An empty result leaves the page on the current record.
        /// Errors are logged and rethrown as a new Exception carrying the same message.
        /// </summary>
        private void subPrevious()
        {
            try
            {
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
                    // The current position comes from hidMsg_Key, so paging follows the record
                    // last rendered.
                    string strKey = m_objCITADSession.PreviousItem(hidMsg_Key.Value);
                    if (strKey.Length > 0)
                    {
                        subObjectToForm(strKey);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("DuyetTraLoiTraSoatDen.frmLM_Approve.Previous", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Same as subPrevious, but moves with NextItem.
        /// </summary>
        private void subNext()
        {
            try
            {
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
                    string strKey = m_objCITADSession.NextItem(hidMsg_Key.Value);
                    if (strKey.Length > 0)
                    {
                        subObjectToForm(strKey);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CITAD.Modules.DuyetTraLoiTraSoatDen.frmLM_Approve.Next", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns the matched TBLLETTER_MSGX row with the reason the user gave. It acts only on a
        /// key still in the session list, passes fcnIsAction, does nothing when the row's PROCESS
        /// is 9, and needs a non-blank reason. Changes are made inside a transaction and committed
        /// together, and the form is then re-rendered.
        /// </summary>
        private void subReturn()
        {
            try
            {
                string strMsgKey = hidMsg_Key.Value;
                if (strMsgKey.Length > 0 && m_objCITADSession.IndexOf(strMsgKey) >= 0)
                {
                    TBLLETTER_MSG objLM;
                    objLM = m_mdl_LM.GetById(strMsgKey);

                    //get LMX
                    TBLLETTER_MSGX objLMX = new TBLLETTER_MSGX();
                    String strWhere = "FROM TBLLETTER_MSGX WHERE ";
                    strWhere = strWhere + " LET_SERIAL_NO='" + objLM.SERIAL_NO + "'";
                    strWhere = strWhere + " AND LET_O_CI_ID='" + objLM.O_CI_ID  + "'";
                    strWhere = strWhere + " AND LET_TRX_DATE='" + objLM.TRX_DATE  + "'";
                    strWhere = strWhere + " AND LET_TRX_TYPE='" + objLM.TRX_TYPE+ "'";

                    List<TBLLETTER_MSGX> objCol = m_mdl_LMX.GetByQueryString(strWhere);
                    if (objCol.Count > 0)
                    {
                        objLMX = objCol[0];

                        string strERR;
                        bool isValid;
                        // fcnIsAction re-reads the row by its ID and checks the MAC from the last
                        // render, so a record changed since then is refused here with its message.
                        isValid = fcnIsAction(objLMX.ID, out strERR);
                        if (!isValid)
                        {
                            btnApprove.Enabled = false;
                            btnReturn.Enabled = false;
                            if (strERR != "")
                            {
                                MessageBox1.Show(strERR);
                            }
                            return;
                        }
                        if (objLMX.PROCESS == 9)
                        {
                            return;
                        }
                    }
                    else
                    {
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        return;
                    }

                    // A blank reason stops the action with bMsg04 before any transaction is
                    // opened.
                    if (hidMsg_Reason.Value.Trim().Length == 0)
                    {
                        MessageBox1.Show("BMSG04: " + clsCommon.fcnGetMessage("bMsg04"), CITAD.Common.MessageBoxType.Error);
                        return;
                    }
                    try
                    {
                        m_mdl_LMX.BeginTransaction();

                        TBLLETTER_MSGX temp = new TBLLETTER_MSGX();
                        // The row is read again inside the transaction, and its MAC is compared
                        // with hidMAC before anything is written.
                        temp = m_mdl_LMX.GetById(objLMX.ID.ToString(), true);
                        if (temp == null)
                        {
                            return;
                        }
                        if (temp.MAC.ToString() == hidMAC.Value.ToString())
                        {
                            temp.MSG_REASON = hidMsg_Reason.Value.ToString();
                            temp.PROCESS = 6;
                            string strStatus = temp.TRX_STATUS;
                            // Sets the character at index 4 to '1' and keeps the rest, for example
                            // "abcdefgh" becomes "abcd1fgh"; the status must be at least 5
                            // characters.
                            strStatus = strStatus.Substring(0, 4) + "1" + strStatus.Substring(5, strStatus.Length - 5);
                            temp.TRX_STATUS = strStatus;
                            temp.APPR_ID = Session["gstrLoginID"].ToString();
                            m_mdl_LMX.SaveOrUpdate(temp);
                            // Flush sends the update to the database inside the open transaction,
                            // ahead of the later steps that work from the ID alone.
                            m_mdl_LMX.Flush();


                            objLM.PROCESS = 12;//TW_PROCESS_DECLINED
                            m_mdl_LM.SaveOrUpdate(objLM);

                            //Delete in Message_queue
                            TBLMESSAGE_QUEUEModule objModuleQueue = new TBLMESSAGE_QUEUEModule();
                            // Any queued entry for this reply is removed; the queue row is found
                            // by the pair of reply ID and TRX_TYPE.
                            List<TBLMESSAGE_QUEUE> objColQueue = objModuleQueue.GetByQueryString("FROM TBLMESSAGE_QUEUE WHERE MSG_KEY ='" + objLMX.ID + "'");
                            if (objColQueue.Count > 0)
                            {
                                TBLMESSAGE_QUEUE.DomainObjectID objIDQueue = new TBLMESSAGE_QUEUE.DomainObjectID(objLMX.ID, objLMX.TRX_TYPE);
                                TBLMESSAGE_QUEUE objRowQueue = objModuleQueue.GetById(objIDQueue);
                                objModuleQueue.Delete(objRowQueue);
                            }
                            //LM  (INCOMING)
                            string sTemp = clsCommon.fcnMakeMessage(objLM.ID);
                            // The original's MAC is rebuilt after its PROCESS changed, then saved
                            // again, so the stored MAC covers the new values.
                            objLM.MAC = clsCommon.fcnCreateMAC(sTemp, objLM.TRX_STATUS, (int)objLM.PROCESS.Value, objLM.APPR_IN_ID, objLM.APPR_IN_TIME);
                            m_mdl_LM.SaveOrUpdate(objLM);


                            //LMX (OUTGOING)
                            string sTempX = clsCommon.fcnMakeMessage(objLMX.ID);
                            // The reply's MAC is rebuilt the same way from the message text for
                            // its ID, its status, process and approval-in fields.
                            objLMX.MAC = clsCommon.fcnCreateMAC(sTempX, objLMX.TRX_STATUS, (int)objLMX.PROCESS.Value, objLMX.APPR_IN_ID, objLMX.APPR_IN_TIME);
                            m_mdl_LMX.SaveOrUpdate(objLMX);

                            // The audit entry records the reply ID, CI, user, CI date, the new
                            // status string, the reply's new MAC, the message text and the reason
                            // entered.
                            clsCommon.fcnAudit(objLMX.ID,
                                               long.Parse(Application["gstrCI_ID"].ToString()),
                                               Session["gstrLoginID"].ToString(),
                                               7,
                                               Application["gstrCI_Date"].ToString(),
                                               strStatus,
                                               objLMX.MAC,
                                               sTempX,
                                               hidMsg_Reason.Value.ToString(),
                                               "F",
                                               3,
                                               objLMX.SERIAL_NO,
                                               objLMX.TRX_DATE,
                                               objLMX.TRX_TYPE
                                               );

                            // Commit happens only after every write and the audit call, so an
                            // exception in any step reaches the catch below and rolls all of them
                            // back.
                            m_mdl_LMX.Commit();
                            subObjectToForm(strMsgKey);
                        }
                        else
                        {
                            MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                            subObjectToForm(strMsgKey);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Rolls back only when a transaction is still open, then logs, shows the
                        // error and re-renders the form.
                        if (m_mdl_LMX.HaveTransaction())
                        {
                            m_mdl_LMX.Rollback();
                        }
                        clsCommon.fcnWriteLogFile("CITAD.Modules.DuyetTraLoiTraSoatDen.frmLM_Approve.Reject", ex.Message);
                        MessageBox1.Show(ex.Message, CITAD.Common.MessageBoxType.Error);
                        subObjectToForm(strMsgKey);
                    }
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CITAD.Modules.DuyetTraLoiTraSoatDen.frmLM_Approve.Reject", ex.Message);
                throw new Exception(ex.Message);
            }
        }


        private void subApproveOld()
        {
            try
            {
                string strMsgKey = hidMsg_Key.Value;
                if (strMsgKey == "") { return; }

                //get LM
                TBLLETTER_MSG objLM = m_mdl_LM.GetById(strMsgKey);

                //get LMX
                TBLLETTER_MSGX objLMX = new TBLLETTER_MSGX();
                String strWhere = "FROM TBLLETTER_MSGX WHERE ";
                strWhere = strWhere + " LET_SERIAL_NO='" + objLM.SERIAL_NO + "'";
                strWhere = strWhere + " AND LET_O_CI_ID='" + objLM.O_CI_ID  + "'";
                strWhere = strWhere + " AND LET_TRX_DATE='" + objLM.TRX_DATE  + "'";
                strWhere = strWhere + " AND LET_TRX_TYPE='" + objLM.TRX_TYPE  + "'";

                List<TBLLETTER_MSGX> objCol = m_mdl_LMX.GetByQueryString(strWhere);
                if (objCol.Count > 0)
                {
                    objLMX = objCol[0];

                    string strERR;
                    bool isValid;
                    isValid = fcnIsAction(objLMX.ID, out strERR);
                    if (!isValid)
                    {
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        if (strERR != "")
                        {
                            MessageBox1.Show(strERR);
                        }
                        return;
                    }
                }
                else
                {
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    return;
                }
                try
                {
                    m_mdl_LMX.BeginTransaction();

                    TBLLETTER_MSGX temp = new TBLLETTER_MSGX();
                    temp = m_mdl_LMX.GetById(objLMX.ID.ToString(), true);
                    if (temp == null)
                    {
                        return;
                    }
                    if (temp.MAC.ToString() == hidMAC.Value.ToString())
                    {

                        temp.PROCESS = 5;
                        string strStatus = temp.TRX_STATUS;
                        strStatus = strStatus.Substring(0, 3) + "1" + strStatus.Substring(4, 11);
                        temp.TRX_STATUS = strStatus;
                        temp.APPR_ID = Session["gstrLoginID"].ToString();
                        temp.APPR_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                        temp.E_SIGN = hidESIGN_CONTENT.Value + (string)Application["gstrCI_Date"] + DateTime.Now.ToString("HHmmss") + (string)Session["IKEY_SERIAL_NUMBER"];
                        m_mdl_LMX.SaveOrUpdate(temp);
                        m_mdl_LMX.Flush();

                        //Make filter and set MAC  for TW_Trx_LM
                        string sTemp = clsCommon.fcnMakeMessage(objLMX.ID);
                        objLMX.MAC = clsCommon.fcnCreateMAC(sTemp, objLMX.TRX_STATUS, (int)objLMX.PROCESS.Value, objLMX.APPR_IN_ID, objLMX.APPR_IN_TIME);
                        m_mdl_LMX.SaveOrUpdate(objLMX);
                        objLM.PROCESS = 11;
                        m_mdl_LM.SaveOrUpdate(objLM);
                        string sOrgTemp = clsCommon.fcnMakeMessage(objLM.ID);
                        objLM.MAC = clsCommon.fcnCreateMAC(sOrgTemp, objLM.TRX_STATUS, (int)objLM.PROCESS.Value, objLM.APPR_IN_ID, objLM.APPR_IN_TIME);

                        m_mdl_LM.SaveOrUpdate(objLM);

                        //send message to CICore
                        String strKey_Time = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                        string sQueueTemp = clsCommon.fcnMakeMessage(objLMX.ID);
                        //add message in TW_Message_Queue
                        clsCommon.fcnPutMessageToQueue("TBLLETTER_MSGX",
                                                       objLMX.ID,
                                                       sQueueTemp,
                                                       strKey_Time,
                                                       (long)objLMX.R_CI_ID
                                                       );

                        clsCommon.fcnAudit(objLMX.ID,
                                           long.Parse(Application["gstrCI_ID"].ToString()),
                                           Session["gstrLoginID"].ToString(),
                                           4,
                                           Application["gstrCI_Date"].ToString(),
                                           strStatus,
                                           objLMX.MAC,
                                           sTemp,
                                           objLMX.MSG_REASON,
                                           "",
                                           5,
                                           objLMX.SERIAL_NO,
                                           objLMX.TRX_DATE,
                                           objLMX.TRX_TYPE
                                           );

                        m_mdl_LMX.Commit();
                        subObjectToForm(strMsgKey);
                    }
                    else
                    {
                        MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                        subObjectToForm(strMsgKey);
                    }
                }
                catch
                {
                    if (m_mdl_LMX.HaveTransaction())
                    {
                        m_mdl_LMX.Rollback();
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CITAD.Modules.DuyetTraLoiTraSoatDen.frmLM_Approve.Approve", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Approves the matched TBLLETTER_MSGX row. It needs the shown key to be in the session
        /// list, a reply ID from fcnGetLetterMsgXID and a passing fcnIsAction; with signing on it
        /// also needs signed content from the client and the user's certificate. The work is handed
        /// to clsApproveTransaction.fcnApproveLetterMsgX, and once that call returns the form is
        /// re-rendered.
        /// </summary>
        private void subApprove()
        {
            try
            {
                string strMsgKey = hidMsg_Key.Value;
                if (strMsgKey == "" || m_objCITADSession.IndexOf(strMsgKey) < 0) { return; }
                //get LMX
                string MX_ID = fcnGetLetterMsgXID(strMsgKey);
                string strERR;
                bool isValid;
                if (MX_ID.Length != 0)
                {
                    isValid = fcnIsAction(MX_ID, out strERR);
                    if (!isValid)
                    {
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        if (strERR != "")
                        {
                            MessageBox1.Show(strERR);
                        }
                        return;
                    }
                }
                else
                {
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    return;
                }
                if (MX_ID.Length != 0)
                {
                    clsApproveTransaction objApp = new clsApproveTransaction();
                    ArrayList arrOutputError = new ArrayList();

                    string strERR_MSG = "";
                    // With signing on, this field holds the client-side signing output, and an
                    // empty value means signing did not happen, so the approval stops with MSG262.
                    string strKey_Time = hidESIGN_CONTENT.Value;
                    string cI_CertID = "";
                    if (USE_ESIGN)
                    {
                        if (strKey_Time.Length == 0)
                        {
                            MessageBox1.Show("MSG262: " + clsCommon.fcnGetMessage("MSG262"), CITAD.Common.MessageBoxType.Info);
                            return;
                        }

                        TBLCERT_INFO userCertificate = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString());
                        // The certificate ID comes from the user's stored certificate for this CI
                        // and is appended to the key below.
                        cI_CertID = userCertificate.ID;
                    }
                    // Concatenates the signed content, the CI date, the current HHmmss time and
                    // the certificate ID. For example content S, CI date D, time 093015 and
                    // certificate C give S + D + "093015" + C; with signing off both the
                    // certificate part and usually the content are empty.
                    strKey_Time = strKey_Time + Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss") + cI_CertID;

                    // hidMACX is the reply MAC written by the last render. On failure the returned
                    // error text is listed under MORG40.
                    if (!objApp.fcnApproveLetterMsgX(MX_ID, hidMACX.Value.ToString(), (string)Session["gstrLoginID"], (string)Application["gstrCI_Date"], strKey_Time, out strERR_MSG))
                    {
                        arrOutputError.Add(strERR_MSG);

                        string errorStr = clsCommon.fcnGetMessage("MORG40").ToString();
                        MessageBox1.Show("MORG40: " + errorStr, arrOutputError);
                    }
                }

                subObjectToForm(strMsgKey);

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CITAD.Modules.DuyetTraLoiTraSoatDen.frmLM_Approve.Approve", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Finds the TBLLETTER_MSGX ID matched to a TBLLETTER_MSG key by the same four LET_ fields
        /// as subObjectToForm. It returns "" when the key finds no record, no reply matches, or the
        /// first match has a null ID.
        /// </summary>
        private string fcnGetLetterMsgXID(string i_strMsgKey)
        {
            TBLLETTER_MSG objLM = m_mdl_LM.GetById(i_strMsgKey);
            if (objLM == null) { return ""; }
            String strWhere = "FROM TBLLETTER_MSGX WHERE ";
            strWhere = strWhere + " LET_SERIAL_NO='" + objLM.SERIAL_NO + "'";
            strWhere = strWhere + " AND LET_O_CI_ID='" + objLM.O_CI_ID + "'";
            strWhere = strWhere + " AND LET_TRX_DATE='" + objLM.TRX_DATE + "'";
            strWhere = strWhere + " AND LET_TRX_TYPE='" + objLM.TRX_TYPE + "'";
            List<TBLLETTER_MSGX> objCol = m_mdl_LMX.GetByQueryString(strWhere);
            if (objCol.Count > 0 && objCol[0].ID != null)
            {
                return objCol[0].ID;
            }
            return "";
        }

        /// <summary>
        /// Asks CitadPrint to prepare the report for the shown key. On failure its error is shown
        /// and the page stays. On success the report name, parameter names and values, plus the
        /// current URL as the way back, are put in Session and the viewer page is opened.
        /// </summary>
        private void subPrint()
        {
            try
            {
                //Goi bao cao
                CitadPrint objPrint = new CITAD.Web.CitadPrint();
                objPrint.PrintLETTER_MSG(hidMsg_Key.Value);
                if (!objPrint.Success)
                {
                    MessageBox1.Show(objPrint.Error);
                    return;
                }
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Session["TenPara"] = objPrint.Param;
                Session["GiaTriPara"] = objPrint.ParamValue;
                Session["TenBaoCao"] = objPrint.ReportName;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("frmLM_Approve.btnPrint", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Blanks every field that subObjectToForm fills from REFERENCE; the visibility of
        /// fdsInterbankMarket is left unchanged.
        /// </summary>
        private void subClearLNH()
        {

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
        /// <summary>
        /// Khởi tạo các hàm ký điện tử phía client
        /// </summary>
        private void fcnInitESIGN_FUNCTION()
        {
            // Called only on the first load with signing on. The approval result from
            // fcnIsApprove_ESIGN is cached in Session, so later loads in the same session reuse
            // it.
            string loginlID = (string)Session["gstrLoginID"];
            string Ci_Id = (string)Application["gstrCI_ID"];
            string ciDate = (string)Application["gstrCI_Date"];
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int ESIGN_IS_Approve = clsCommon.fcnIsApprove_ESIGN(loginlID, Ci_Id);
                Session["ESIGN_IS_APPROVE"] = ESIGN_IS_Approve;
            }

            // The stored value is an int; each negative code from -1 to -5 shows its own
            // informational message, and other values show nothing here.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {

                case -1: MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), CITAD.Common.MessageBoxType.Info); break;
                case -2: MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), CITAD.Common.MessageBoxType.Info); break;
                case -3: MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), CITAD.Common.MessageBoxType.Info); break;
                case -4: MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), CITAD.Common.MessageBoxType.Info); break;
                case -5: MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), CITAD.Common.MessageBoxType.Info); break;
            }

            // Any value other than 1 makes the Approve button's client click return false, so it
            // never posts back.
            if ((int)Session["ESIGN_IS_APPROVE"] != 1)
            {
                btnApprove.Attributes.Add("onclick", "return false");
                return;
            }

            // Registers the script from fcnGetIKEY_OBJECT for this request, then makes Approve
            // call fcnSign on the client before posting back.
            ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
            btnApprove.Attributes.Add("onclick", "return fcnSign();");

            bool bVPortalUser = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 47, "PV");

            // The signing function gets the client IDs of hidESIGN_MESSAGE, which subObjectToForm
            // fills with the content to sign, and hidESIGN_CONTENT, which subApprove reads back.
            String funSIGN = clsCommon.fcnRegisterFunctionSIGN(loginlID, Ci_Id, ciDate, hidESIGN_MESSAGE.ClientID, hidESIGN_CONTENT.ClientID, bVPortalUser);

            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", funSIGN);
        }
        #endregion "Subrountine Defines................."


    }
}
