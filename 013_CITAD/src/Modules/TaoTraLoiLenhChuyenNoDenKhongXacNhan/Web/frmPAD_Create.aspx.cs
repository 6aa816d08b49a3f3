/*
 * Shows one original transaction record at a time from a key list held in CITADSession, and lets
 * the user create or change an accept/reject reply to it, stored as a TBLPRE_AUTH_DEBITX row.
 * Page_Load rebuilds the key list on every request and shows the first key on the first visit;
 * Previous and Next move through the list, and every display goes through subShowRecord.
 * subShowRecord first clears the form through subUpdateUI, then fills it and picks INPUT, MODIFY
 * or READONLY mode. The create-reply button checks the reject reason, then calls fcnIsReply to
 * choose between subSave (new reply) and subUpdate (existing reply). subUpdate may delete the
 * reply and call subSave to build a replacement. Both write paths reload the original, recheck
 * access and finish by showing the record again.
 */
using System;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

using WebControls = System.Web.UI.WebControls;
using System.Globalization;
using System.Threading;

using CITAD.Common;
using CITAD.Controls;

using CITAD.Core.Domain;
using CITAD.Data;

using NHibernate;


namespace CITAD.Modules.TaoTraLoiLenhChuyenNoDenKhongXacNhan.Web
{
    public partial class frmPAD_Create : System.Web.UI.Page
    {
        /// <summary>
        /// Key handed to CITADSession in Page_Load. The list it names is what lblTotal counts and
        /// what Previous and Next walk through.
        /// </summary>
        private const string C_ARR_MSG_KEY = "arrID_TAOTRALOILENHCHUYENNODENKHONGXACNHAN";

        /// <summary>
        /// Created anew in every Page_Load, so event handlers, which run after Page_Load, can rely
        /// on it. InitializeCulture runs before Page_Load and does not touch it.
        /// </summary>
        private CITADSession objCITADSession;

        #region User defined function

        /// <summary>
        /// Looks up the original by key. When no row matches, it drops the key from the list, shows
        /// Trxmsg4 and clears the form. When rows match, only the first is shown.
        /// </summary>
        private void subShowRecord(string i_strMSG_KEY)
        {
            i_strMSG_KEY = i_strMSG_KEY.Trim();

            TBLTRANSACTIONMSG_ORGModule objTblTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            // Single quotes in the key are doubled inside the literal, so a key O'1 becomes 'O''1'
            // in the query.
            IList<TBLTRANSACTIONMSG_ORG> arrTBLTRANSACTIONMSG_ORG = objTblTRANSACTIONMSG_ORGModule.GetByQueryString(String.Concat("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='", i_strMSG_KEY.Replace("'", "''"), "' "));
            if (arrTBLTRANSACTIONMSG_ORG.Count == 0)
            {

                // The trimmed key is removed before the INPUT reset below, so the "0/n" total
                // already counts one item fewer.
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                subUpdateUI(CitadDBAction.INPUT, "");
                return;
            }

            subShowRecord(arrTBLTRANSACTIONMSG_ORG[0]);
        }

        /// <summary>
        /// Fills every field for one original. If a linked reply exists, its banks, status, radio
        /// choice and user are shown, and the reply decides whether the form is editable. Otherwise
        /// the original's status decides.
        /// </summary>
        private void subShowRecord(TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG)
        {
            try
            {
                // Resets everything first. Fields filled only on some paths, such as the reject
                // reason and hidMSG_KEY_AUTH, then cannot keep values from the previous record,
                // and the reply controls start disabled.
                subUpdateUI(CitadDBAction.INPUT, "");

                // Access is a plain substring test: the first two characters of the original's ID
                // must occur in the string returned for the LA, LU, HA and HU types.
                // fcnHasServiceAccess repeats this check.
                String arrService = clsCommon.fcnGetAccessTRX_TYPE("LA,LU,HA,HU", Session["gstrLoginID"].ToString());

                if (!arrService.Contains(objTBLTRANSACTIONMSG_ORG.ID.Substring(0, 2)))
                {
                    // On denial the key leaves the list and the form stays in the cleared state
                    // set just above.
                    objCITADSession.Remove(objTBLTRANSACTIONMSG_ORG.ID);
                    MessageBox1.Show(clsCommon.fcnGetMessage("MORG100"));
                    return;
                }
                // The key is added before IndexOf on the next lines, which needs it present in the
                // list to give a position.
                objCITADSession.Add(objTBLTRANSACTIONMSG_ORG.ID);

                TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                hidMSG_KEY_ORG.Value = objTBLTRANSACTIONMSG_ORG.ID;
                // IndexOf is zero-based, so the first of five items shows as "1/5".
                lblTotal.Text = (objCITADSession.IndexOf(objTBLTRANSACTIONMSG_ORG.ID) + 1).ToString() + "/" + objCITADSession.Count;

                TBLSERVICE_LISTModule objTBLSERVICE_LISTModule = new TBLSERVICE_LISTModule();
                // TRX_TYPE holds the service list ID. Its row supplies the service code and the
                // name in both languages.
                TBLSERVICE_LIST objTBLSERVICE_LIST = objTBLSERVICE_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.TRX_TYPE);

                txtServ_code.Text = objTBLSERVICE_LIST.SERV_CODE;

                // The Vietnamese name is used only when the session language is exactly "vi-VN".
                // Any other value, including a missing one, shows the English name.
                if ((string)Session["gstrLanguage"] == "vi-VN")
                {
                    lblTrxTypeName.Text = objTBLSERVICE_LIST.NAME_V;
                }
                else
                {
                    lblTrxTypeName.Text = objTBLSERVICE_LIST.NAME_E;
                }

                txtAmount.Text = clsCommon.fcnFomatAmount(objTBLTRANSACTIONMSG_ORG.AMOUNT);
                txtCurrency.Text = objTBLTRANSACTIONMSG_ORG.CURRENCY;
                txtTrx_Date.Text = clsCommon.fcnShortDateExact(objTBLTRANSACTIONMSG_ORG.TRX_DATE).ToString("dd/MM/yyyy");

                // Chooses which user to show from PROCESS: APPR_IN_ID at 7, APPR_ID otherwise.
                // When a reply exists, this value is replaced further down.
                if (objTBLTRANSACTIONMSG_ORG.PROCESS == 7 && objTBLTRANSACTIONMSG_ORG.PROCESS != null)
                {
                    txtUser_ID.Text = objTBLTRANSACTIONMSG_ORG.APPR_IN_ID;
                }
                else
                {
                    txtUser_ID.Text = objTBLTRANSACTIONMSG_ORG.APPR_ID;
                }

                txtSerial_No.Text = objTBLTRANSACTIONMSG_ORG.SERIAL_NO;
                // SD_TIME is turned into a string and parsed back by the helper before it is
                // formatted with seconds.
                txtSD_Time.Text = clsCommon.fcnDateExact(objTBLTRANSACTIONMSG_ORG.SD_TIME.ToString()).ToString("dd/MM/yyyy HH:mm:ss");

                txtSD_Name.Text = objTBLTRANSACTIONMSG_ORG.SD_NAME;
                txtSD_Code.Text = objTBLTRANSACTIONMSG_ORG.SD_CODE;
                txtSD_Addr.Text = objTBLTRANSACTIONMSG_ORG.SD_ADDR;
                txtSD_Accnt.Text = objTBLTRANSACTIONMSG_ORG.SD_ACCNT;
                txtSD_Identify.Text = objTBLTRANSACTIONMSG_ORG.SD_IDENTIFY;

                // Each bank lookup uses .Value on a nullable ID. A missing ID therefore throws,
                // and the exception is rethrown until a page handler shows MSG001.
                TBLCI_LIST objTBLCI_LIST = objTBLCI_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.O_INDIRECT_ID.Value);
                txtO_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                lblO_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;

                txtRV_Name.Text = objTBLTRANSACTIONMSG_ORG.RV_NAME;
                txtRV_Code.Text = objTBLTRANSACTIONMSG_ORG.RV_CODE;
                txtRV_Addr.Text = objTBLTRANSACTIONMSG_ORG.RV_ADDR;
                txtRV_Accnt.Text = objTBLTRANSACTIONMSG_ORG.RV_ACCNT;
                txtRV_Identify.Text = objTBLTRANSACTIONMSG_ORG.RV_IDENTIFY;
                txtTax_Code.Text = objTBLTRANSACTIONMSG_ORG.TAX_CODE;

                objTBLCI_LIST = objTBLCI_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID.Value);
                txtR_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                lblR_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;

                txtReference.Text = objTBLTRANSACTIONMSG_ORG.REFERENCE;
                txtContent.Text = objTBLTRANSACTIONMSG_ORG.CONTENT;

                txtEIS_OP1.Text = objTBLTRANSACTIONMSG_ORG.OPERT1;
                // The second argument, 1 or 2, tells the helper which operation field the code
                // belongs to. This matches the OPERT1 and OPERT2 pairing.
                lblEIS_OP1Name.Text = clsCommon.fcnGetOperationName(txtEIS_OP1.Text.Trim(), 1);

                txtEIS_OP2.Text = objTBLTRANSACTIONMSG_ORG.OPERT2;
                lblEIS_OP2Name.Text = clsCommon.fcnGetOperationName(txtEIS_OP2.Text.Trim(), 2);

                txtFee_Flag.Text = objTBLTRANSACTIONMSG_ORG.FEE_FLAG;
                objTBLCI_LIST = objTBLCI_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.FEE_CI_ID.Value);
                txtFee_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                lblFee_CI_Name.Text = objTBLCI_LIST.CI_NAME;

                TBLPRE_AUTH_DEBITXModule objTBLPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
                // A reply is matched on the original's date, sending CI ID and serial number.
                // subSave writes exactly these into TRX_DATE_ORG, O_CI_ID_ORG and SERIAL_NO_ORG.
                // subUpdate and fcnIsReply build the same query, so all three must change
                // together.
                String strQuery = "";
                strQuery += " FROM TBLPRE_AUTH_DEBITX ";
                strQuery += " WHERE TRX_DATE_ORG ='" + objTBLTRANSACTIONMSG_ORG.TRX_DATE + "'";
                strQuery += "   AND O_CI_ID_ORG =" + objTBLTRANSACTIONMSG_ORG.O_CI_ID;
                strQuery += "   AND SERIAL_NO_ORG ='" + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + "'";

                IList<TBLPRE_AUTH_DEBITX> arrTBLPRE_AUTH_DEBITX = objTBLPRE_AUTH_DEBITXModule.GetByQueryString(strQuery);

                // No reply yet: the status comes from the original table, and creating a reply is
                // allowed only when the sixth character of TRX_STATUS (index 5) is "1". Otherwise
                // the controls stay disabled from the reset above.
                if (arrTBLPRE_AUTH_DEBITX.Count == 0)
                {
                    txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(objTBLTRANSACTIONMSG_ORG.ID, "TBLTRANSACTIONMSG_ORG");

                    if (objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(5, 1) == "1")
                    {
                        // Passes the original's two-character prefix. subUpdateUI enables controls
                        // only for HP, PN and PA.
                        subUpdateUI(CitadDBAction.MODIFY, objTBLTRANSACTIONMSG_ORG.ID.Substring(0, 2));
                    }

                    // Without a reply, the sending and receiving banks are read from the original
                    // record.
                    objTBLCI_LIST = objTBLCI_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.O_CI_ID.Value);
                    txtO_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblO_CI_Name.Text = objTBLCI_LIST.CI_NAME;

                    TBLCI_LIST objTBLCI_LIST1 = objTBLCI_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.R_CI_ID.Value);
                    txtR_CI_Code.Text = objTBLCI_LIST1.CI_CODE.ToString();
                    lblReceivingBank.Text = objTBLCI_LIST1.CI_NAME;
                }
                else
                {

                    // With a reply, only the first match is used, and the banks come from the
                    // reply. Because subSave sets the reply's R_CI_ID to the original's sender,
                    // the receiving bank shown here is the original's sending bank.
                    TBLPRE_AUTH_DEBITX objTBLPRE_AUTH_DEBITX = arrTBLPRE_AUTH_DEBITX[0];

                    objTBLCI_LIST = objTBLCI_LISTModule.GetById(objTBLPRE_AUTH_DEBITX.O_CI_ID.Value);
                    txtO_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblO_CI_Name.Text = objTBLCI_LIST.CI_NAME;

                    TBLCI_LIST objTBLCI_LIST1 = objTBLCI_LISTModule.GetById(objTBLPRE_AUTH_DEBITX.R_CI_ID.Value);
                    txtR_CI_Code.Text = objTBLCI_LIST1.CI_CODE.ToString();
                    lblReceivingBank.Text = objTBLCI_LIST1.CI_NAME;

                    // Keeps the reply's ID in the page. It is cleared again by every INPUT reset.
                    hidMSG_KEY_AUTH.Value = objTBLPRE_AUTH_DEBITX.ID;
                    txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(objTBLPRE_AUTH_DEBITX.ID, "TBLPRE_AUTH_DEBITX");

                    string strService = objTBLPRE_AUTH_DEBITX.ID.Substring(0, 2);
                    // The reply's own prefix sets the radios: HA or LA means accept with the
                    // reason locked, LU or HU means reject with the stored reason loaded. Any
                    // other prefix leaves the radios untouched.
                    switch (strService)
                    {
                        case "HA":
                        case "LA":
                            rdbAccept.Checked = true;
                            rdbReject.Checked = false;
                            txtREJECT_REASON.ReadOnly = true;
                            break;
                        case "LU":
                        case "HU":
                            rdbReject.Checked = true;
                            rdbAccept.Checked = false;
                            txtREJECT_REASON.ReadOnly = false;
                            txtREJECT_REASON.Text = objTBLPRE_AUTH_DEBITX.REJECT_REASON;
                            break;

                    }

                    // Replaces the user chosen from the original: ORIG_ID while the reply is at
                    // PROCESS 3, APPR_ID otherwise.
                    if (objTBLPRE_AUTH_DEBITX.PROCESS.Value == 3)
                    {
                        txtUser_ID.Text = objTBLPRE_AUTH_DEBITX.ORIG_ID;
                    }
                    else
                    {
                        txtUser_ID.Text = objTBLPRE_AUTH_DEBITX.APPR_ID;
                    }

                    // The form stays read-only unless the reply's MAC verifies, its PROCESS is 6
                    // and the current login created it. A reply just saved by subSave has PROCESS
                    // 3, so showing it right after saving lands in READONLY mode.
                    CitadDBAction action = CitadDBAction.READONLY;

                    if (clsCommon.fcnCheckMAC(objTBLPRE_AUTH_DEBITX.ID, objTBLPRE_AUTH_DEBITX.TRX_STATUS, (int)objTBLPRE_AUTH_DEBITX.PROCESS.Value, objTBLPRE_AUTH_DEBITX.MAC, objTBLPRE_AUTH_DEBITX.APPR_IN_ID, objTBLPRE_AUTH_DEBITX.APPR_IN_TIME))
                    {
                        if (objTBLPRE_AUTH_DEBITX.PROCESS.Value == 6 && objTBLPRE_AUTH_DEBITX.ORIG_ID == (String)Session["gstrLoginID"])
                        {
                            action = CitadDBAction.MODIFY;
                        }
                    }

                    // MODIFY is given the original's prefix (HP, PN or PA), not the reply's,
                    // because subUpdateUI maps those prefixes to the allowed reply codes.
                    subUpdateUI(action, objTBLTRANSACTIONMSG_ORG.ID.Substring(0, 2));
                }
            }
            catch (Exception exp)
            {
                // Rethrows to the caller. Each page handler turns any exception into MSG001.
                throw exp;
            }
        }

        /// <summary>
        /// Update Ui by condition
        /// </summary>
        /// <param name="c_action"></param>
        /// <param name="i_strSERV_CODE_ORG">Xac pelroro loai TRX_TYPE cua ban ban GD</param>
        private void subUpdateUI(CitadDBAction c_action, string i_strSERV_CODE_ORG)
        {
            // MODIFY only enables controls and never disables them, so it depends on an earlier
            // INPUT reset having turned everything off. READONLY disables without clearing. INPUT
            // clears every field and shows no position.
            switch (c_action)
            {
                case CitadDBAction.MODIFY:
                    {
                        // The reply codes this login may use under this menu. Each one is tested
                        // below by substring.
                        string arrService = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoTraLoiLenhChuyenNoDen);
                        switch (i_strSERV_CODE_ORG)
                        {
                            // HP and PN originals are answered with HA (accept) or HU (reject). A
                            // PA original is answered with LA or LU. subSave uses the same
                            // mapping.
                            case "HP":
                            case "PN":
                                if (arrService.Contains("HA") == true)
                                {
                                    btnTaoTraLoi.Enabled = true;
                                    rdbAccept.Enabled = true;
                                }
                                if (arrService.Contains("HU") == true)
                                {
                                    btnTaoTraLoi.Enabled = true;
                                    rdbReject.Enabled = true;
                                    // The reason box is editable only while reject is selected.
                                    txtREJECT_REASON.ReadOnly = rdbAccept.Checked;
                                }
                                break;
                            case "PA":
                                if (arrService.Contains("LA") == true)
                                {
                                    btnTaoTraLoi.Enabled = true;
                                    rdbAccept.Enabled = true;
                                }
                                if (arrService.Contains("LU") == true)
                                {
                                    btnTaoTraLoi.Enabled = true;
                                    rdbReject.Enabled = true;
                                    txtREJECT_REASON.ReadOnly = rdbAccept.Checked;
                                }
                                break;
                        }

                    }
                    break;
                case CitadDBAction.READONLY:
                    btnTaoTraLoi.Enabled = false;
                    txtREJECT_REASON.ReadOnly = true;
                    rdbAccept.Enabled = false;
                    rdbReject.Enabled = false;
                    break;
                case CitadDBAction.INPUT:
                    // "0/" marks that no item of the list is current.
                    lblTotal.Text = String.Concat("0/", objCITADSession.Count);
                    btnTaoTraLoi.Enabled = false;
                    txtREJECT_REASON.ReadOnly = true;
                    txtREJECT_REASON.Text = "";
                    rdbAccept.Enabled = false;
                    rdbReject.Enabled = false;
                    txtREJECT_REASON.Text = "";

                    hidMSG_KEY_ORG.Value = "";
                    txtServ_code.Text = "";
                    lblTrxTypeName.Text = "";
                    txtO_CI_Code.Text = "";
                    lblO_CI_Name.Text = "";
                    txtR_CI_Code.Text = "";
                    lblReceivingBank.Text = "";
                    txtAmount.Text = "";
                    txtCurrency.Text = "";
                    txtTrx_Date.Text = "";
                    txtUser_ID.Text = "";
                    txtSerial_No.Text = "";
                    txtSD_Time.Text = "";
                    txtSD_Name.Text = "";
                    txtSD_Code.Text = "";
                    txtSD_Addr.Text = "";
                    txtSD_Accnt.Text = "";
                    txtSD_Identify.Text = "";
                    txtO_Indirect_Code.Text = "";
                    lblO_Indirect_Name.Text = "";
                    txtRV_Name.Text = "";
                    txtRV_Code.Text = "";
                    txtRV_Addr.Text = "";
                    txtRV_Accnt.Text = "";
                    txtRV_Identify.Text = "";
                    txtTax_Code.Text = "";
                    txtR_Indirect_Code.Text = "";
                    lblR_Indirect_Name.Text = "";
                    txtReference.Text = "";
                    txtContent.Text = "";
                    txtEIS_OP1.Text = "";
                    lblEIS_OP1Name.Text = "";
                    txtEIS_OP2.Text = "";
                    lblEIS_OP2Name.Text = "";
                    txtFee_Flag.Text = "";
                    txtFee_CI_Code.Text = "";
                    lblFee_CI_Name.Text = "";
                    txtStatus.Text = "";

                    hidMSG_KEY_AUTH.Value = "";
                    break;
            }
        }

        /// <summary>
        /// Creates a new reply inside one transaction. It reloads the original, rechecks access and
        /// state, builds and saves the reply, signs it with a MAC, audits it, sets the original to
        /// PROCESS 10 with a new MAC, commits, and shows the record again.
        /// </summary>
        private void subSave(string i_strMSG_KEY)
        {
            TBLPRE_AUTH_DEBITXModule objTBLPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
            TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();

            try
            {
                // The transaction is opened on the reply module. Every early return below rolls it
                // back before leaving.
                objTBLPRE_AUTH_DEBITXModule.BeginTransaction();
                TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();

                // The original is read again from the database, not taken from the form, so
                // changes since it was displayed are caught here.
                objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY);
                if (objTBLTRANSACTIONMSG_ORG == null)
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                    subUpdateUI(CitadDBAction.INPUT, "");

                    objTBLPRE_AUTH_DEBITXModule.Rollback();
                    return;
                }

                // Access is checked again at write time, because the list or the user's rights may
                // have changed since display.
                if (!fcnHasServiceAccess(objTBLTRANSACTIONMSG_ORG.ID))
                {
                    objCITADSession.Remove(objTBLTRANSACTIONMSG_ORG.ID);
                    MessageBox1.Show(clsCommon.fcnGetMessage("MORG100"));
                    subUpdateUI(CitadDBAction.INPUT, "");

                    objTBLPRE_AUTH_DEBITXModule.Rollback();
                    return;
                }


                // Saving goes ahead when PROCESS is 7 or the sixth status character is "1".
                // Otherwise the record is shown again in its current state.
                if (objTBLTRANSACTIONMSG_ORG.PROCESS.Value != 7 && objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(5, 1) != "1")
                {
                    ///Function reload current record
                    MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                    // The string overload queries the record again and clears the form itself if
                    // the record has disappeared.
                    subShowRecord(objTBLTRANSACTIONMSG_ORG.ID);

                    objTBLPRE_AUTH_DEBITXModule.Rollback();
                    return;
                }

                TBLSERVICE_LISTModule objTBLSERVICE_LISTModule = new TBLSERVICE_LISTModule();
                TBLPRE_AUTH_DEBITX objTBLPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITX();

                // A 12-character prefix. Each branch below appends three characters, so a PA
                // original answered with accept gets "110000000000100". subUpdate later keeps
                // those last three characters.
                objTBLPRE_AUTH_DEBITX.TRX_STATUS = "110000000000";
                String strTrx_Type = "";

                // Accept maps PA to LA and HP or PN to HA. Reject maps PA to LU and HP or PN to
                // HU. L codes append "100" and H codes append "000".
                if (rdbAccept.Checked == true)
                {
                    string strService = objTBLTRANSACTIONMSG_ORG.ID.Substring(0, 2);
                    switch (strService)
                    {
                        case "PA":
                            strTrx_Type = "LA";
                            objTBLPRE_AUTH_DEBITX.TRX_STATUS += "100";
                            break;
                        case "HP":
                        case "PN":
                            strTrx_Type = "HA";
                            objTBLPRE_AUTH_DEBITX.TRX_STATUS += "000";
                            break;
                    }
                }
                else if (rdbReject.Checked == true)
                {
                    // A reason is stored only on the reject path, after formatting by
                    // fcnFomatContent.
                    objTBLPRE_AUTH_DEBITX.REJECT_REASON = clsCommon.fcnFomatContent(txtREJECT_REASON.Text.Trim());

                    string strService = objTBLTRANSACTIONMSG_ORG.ID.Substring(0, 2);
                    switch (strService)
                    {
                        case "PA":
                            strTrx_Type = "LU";
                            objTBLPRE_AUTH_DEBITX.TRX_STATUS += "100";
                            break;
                        case "HP":
                        case "PN":
                            strTrx_Type = "HU";
                            objTBLPRE_AUTH_DEBITX.TRX_STATUS += "000";
                            break;
                    }
                }

                // TRX_TYPE stores the ID of the service row whose SERV_CODE is the chosen reply
                // code, not the code itself.
                objTBLPRE_AUTH_DEBITX.TRX_TYPE = objTBLSERVICE_LISTModule.GetByUniqueField("SERV_CODE", strTrx_Type).ID;

                // The key starts with the reply code. This is why the two-character prefix checks
                // elsewhere can tell accept from reject. The CI date contributes its characters at
                // positions 2 and 3.
                objTBLPRE_AUTH_DEBITX.ID = clsCommon.fcnCreateKey(strTrx_Type, Application["gstrCI_Date"].ToString().Substring(2, 2));

                objTBLPRE_AUTH_DEBITX.MSG_TYPE = "0200";
                objTBLPRE_AUTH_DEBITX.TRX_DATE = Application["gstrCI_Date"].ToString();
                objTBLPRE_AUTH_DEBITX.SERIAL_NO = clsCommon.fcnCreateSerialNo((String)Application["gstrCI_Date"], (String)Application["gstrTAD_Code"]);
                objTBLPRE_AUTH_DEBITX.INPUT_TYPE = "T";
                // PROCESS 3 is the value subUpdate resets to and the value subShowRecord tests
                // when choosing which user to show.
                objTBLPRE_AUTH_DEBITX.PROCESS = 3;

                // Copies the original's date, sender and serial number into the _ORG fields that
                // the reply lookups match on.
                objTBLPRE_AUTH_DEBITX.TRX_DATE_ORG = objTBLTRANSACTIONMSG_ORG.TRX_DATE;
                objTBLPRE_AUTH_DEBITX.O_CI_ID_ORG = objTBLTRANSACTIONMSG_ORG.O_CI_ID;
                // The local CI from application state is the sender, and the original's sender
                // becomes the receiver.
                objTBLPRE_AUTH_DEBITX.O_CI_ID = Int64.Parse(Application["gstrCI_ID"].ToString());
                objTBLPRE_AUTH_DEBITX.R_CI_ID = objTBLPRE_AUTH_DEBITX.O_CI_ID_ORG;
                objTBLPRE_AUTH_DEBITX.SERIAL_NO_ORG = objTBLTRANSACTIONMSG_ORG.SERIAL_NO;


                objTBLPRE_AUTH_DEBITX.ORIG_ID = (String)Session["gstrLoginID"];
                // CI date followed by the current time as HHmmss.
                objTBLPRE_AUTH_DEBITX.CREATE_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                // The row is saved and flushed before fcnMakeMessage, which is given only the ID,
                // is called. The MAC built from that message is then written by a second Update
                // and Flush.
                objTBLPRE_AUTH_DEBITXModule.Save(objTBLPRE_AUTH_DEBITX);
                objTBLPRE_AUTH_DEBITXModule.Flush();

                String strMessage = clsCommon.fcnMakeMessage(objTBLPRE_AUTH_DEBITX.ID);
                objTBLPRE_AUTH_DEBITX.MAC = clsCommon.fcnCreateMAC(strMessage, objTBLPRE_AUTH_DEBITX.TRX_STATUS, (int)objTBLPRE_AUTH_DEBITX.PROCESS.Value, objTBLPRE_AUTH_DEBITX.APPR_IN_ID, objTBLPRE_AUTH_DEBITX.APPR_IN_TIME);

                objTBLPRE_AUTH_DEBITXModule.Update(objTBLPRE_AUTH_DEBITX);
                objTBLPRE_AUTH_DEBITXModule.Flush();

                // Audit entry for the new reply, with action 1 and flag "F", using the same
                // message the MAC was built from.
                clsCommon.fcnAudit(
                   objTBLPRE_AUTH_DEBITX.ID,
                   objTBLPRE_AUTH_DEBITX.O_CI_ID.Value,
                   Session["gstrLoginID"].ToString(),
                   1,
                   Application["gstrCI_Date"].ToString(),
                   objTBLPRE_AUTH_DEBITX.TRX_STATUS.ToString(),
                   objTBLPRE_AUTH_DEBITX.MAC,
                   strMessage,
                   "",
                   "F",
                   long.Parse(objTBLPRE_AUTH_DEBITX.PROCESS.ToString()),
                   objTBLPRE_AUTH_DEBITX.SERIAL_NO.ToString(),
                   objTBLPRE_AUTH_DEBITX.TRX_DATE.ToString(),
                   objTBLPRE_AUTH_DEBITX.TRX_TYPE.ToString()
               );


                // cap nhat trang thai trx goc
                objTBLTRANSACTIONMSG_ORG.PROCESS = 10;
                // Built after PROCESS is changed. PROCESS is also an input to fcnCreateMAC, so the
                // original's MAC has to be computed again.
                String strOriginMessage = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG);

                objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strOriginMessage, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, (int)objTBLTRANSACTIONMSG_ORG.PROCESS.Value, objTBLTRANSACTIONMSG_ORG.APPR_IN_ID, objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);

                objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);

                // Commit happens only after the reply, the audit call and the original's update
                // have all been issued.
                objTBLPRE_AUTH_DEBITXModule.Commit();

                // Shows the in-memory original, which now has a matching reply, so display follows
                // the reply branch.
                subShowRecord(objTBLTRANSACTIONMSG_ORG);


            }
            catch (Exception exp)
            {
                // Rolls back and rethrows, so btnTaoTraLoi_Click shows MSG001.
                objTBLPRE_AUTH_DEBITXModule.Rollback();
                throw exp;
            }

        }

        /// <summary>
        /// Changes the existing reply for an original. If no reply exists, it hands over to
        /// subSave. The reply must pass its MAC check and fcnIsEdit, and must belong to the current
        /// login. If the selected radio contradicts the reply's kind, the reply is deleted and
        /// subSave creates a new one. Otherwise the reply is updated in place.
        /// </summary>
        private void subUpdate(string i_strMSG_KEY)
        {
            TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            TBLPRE_AUTH_DEBITXModule objPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
            try
            {


                // Every early return below rolls this transaction back. The catch rolls back only
                // if a transaction is still open.
                objPRE_AUTH_DEBITXModule.BeginTransaction();

                TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
                objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY);

                if (objTBLTRANSACTIONMSG_ORG == null)
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                    subUpdateUI(CitadDBAction.INPUT, "");

                    objPRE_AUTH_DEBITXModule.Rollback();
                    return;
                }

                if (!fcnHasServiceAccess(objTBLTRANSACTIONMSG_ORG.ID))
                {
                    objCITADSession.Remove(objTBLTRANSACTIONMSG_ORG.ID);
                    MessageBox1.Show(clsCommon.fcnGetMessage("MORG100"));
                    subUpdateUI(CitadDBAction.INPUT, "");

                    objPRE_AUTH_DEBITXModule.Rollback();
                    return;
                }

                String strQuery = "";
                strQuery += " FROM TBLPRE_AUTH_DEBITX ";
                strQuery += " WHERE TRX_DATE_ORG ='" + objTBLTRANSACTIONMSG_ORG.TRX_DATE + "'";
                strQuery += "   AND O_CI_ID_ORG =" + objTBLTRANSACTIONMSG_ORG.O_CI_ID;
                strQuery += "   AND SERIAL_NO_ORG ='" + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + "'";

                IList<TBLPRE_AUTH_DEBITX> arrTBLPRE_AUTH_DEBITX = objPRE_AUTH_DEBITXModule.GetByQueryString(strQuery);

                if (arrTBLPRE_AUTH_DEBITX.Count == 0)
                {
                    // Rolls back before subSave, which opens and commits its own transaction.
                    objPRE_AUTH_DEBITXModule.Rollback();

                    subSave(objTBLTRANSACTIONMSG_ORG.ID);
                    return;
                }

                ///Checkif the PRE-AUTH trx existed
                TBLPRE_AUTH_DEBITX objTBLPRE_AUTH_DEBITX = arrTBLPRE_AUTH_DEBITX[0];

                // Any of three failures (MAC mismatch, fcnIsEdit refusing the status, or a
                // different creator) aborts and shows the record again as it now is.
                if (!clsCommon.fcnCheckMAC(objTBLPRE_AUTH_DEBITX.ID, objTBLPRE_AUTH_DEBITX.TRX_STATUS, (int)objTBLPRE_AUTH_DEBITX.PROCESS.Value, objTBLPRE_AUTH_DEBITX.MAC, objTBLPRE_AUTH_DEBITX.APPR_IN_ID, objTBLPRE_AUTH_DEBITX.APPR_IN_TIME)
                    || !clsCommon.fcnIsEdit(1, objTBLPRE_AUTH_DEBITX.TRX_STATUS)
                    || objTBLPRE_AUTH_DEBITX.ORIG_ID != (String)Session["gstrLoginID"]
                    )
                {

                    MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                    subShowRecord(objTBLTRANSACTIONMSG_ORG.ID);


                    objPRE_AUTH_DEBITXModule.Rollback();
                    return;
                }


                // Determines it is save or delete
                bool bolIsDelete = false;
                // The reply's prefix tells its kind. For example, an LA reply with reject now
                // selected is deleted, and subSave then creates an LU reply.
                string strService = objTBLPRE_AUTH_DEBITX.ID.Substring(0, 2);
                switch (strService)
                {
                    case "HA":
                    case "LA":
                        if (rdbReject.Checked == true)
                        {
                            bolIsDelete = true;
                        }
                        break;
                    case "LU":
                    case "HU":
                        if (rdbAccept.Checked == true)
                        {
                            bolIsDelete = true;
                        }
                        break;
                }

                if (bolIsDelete)
                {
                    // The deleted row's own fields are still in memory and are used by the audit
                    // call that follows.
                    objPRE_AUTH_DEBITXModule.Delete(objTBLPRE_AUTH_DEBITX);
                    objPRE_AUTH_DEBITXModule.Flush();

                    // Audit action 5 records the deletion. Its message is built from the ID of the
                    // deleted reply.
                    clsCommon.fcnAudit(
                        objTBLPRE_AUTH_DEBITX.ID, objTBLPRE_AUTH_DEBITX.O_CI_ID.Value,
                        (String)Session["gstrLoginID"],
                        5,
                        (String)Application["gstrCI_Date"],
                        objTBLPRE_AUTH_DEBITX.TRX_STATUS,
                        objTBLPRE_AUTH_DEBITX.MAC,
                        clsCommon.fcnMakeMessage(objTBLPRE_AUTH_DEBITX.ID),
                        objTBLPRE_AUTH_DEBITX.MSG_REASON,
                        "F",
                        objTBLPRE_AUTH_DEBITX.PROCESS.Value,
                        objTBLPRE_AUTH_DEBITX.SERIAL_NO,
                        objTBLPRE_AUTH_DEBITX.TRX_DATE,
                        objTBLPRE_AUTH_DEBITX.TRX_TYPE);

                    ///save new trx

                    subSave(objTBLTRANSACTIONMSG_ORG.ID);
                }
                else
                {

                    // Same kind as before: only the reason, PROCESS and the status prefix change.
                    objTBLPRE_AUTH_DEBITX.REJECT_REASON = clsCommon.fcnFomatContent(txtREJECT_REASON.Text.Trim());
                    objTBLPRE_AUTH_DEBITX.PROCESS = 3;
                    // Keeps the three characters at positions 12 to 14 of the old status. For
                    // example, a status ending "100" becomes "110000000000100".
                    objTBLPRE_AUTH_DEBITX.TRX_STATUS = "110000000000" + objTBLPRE_AUTH_DEBITX.TRX_STATUS.Substring(12, 3);

                    // Same save-then-sign order as in subSave: flush, build the message from the
                    // ID, compute the MAC, then update again.
                    objPRE_AUTH_DEBITXModule.Update(objTBLPRE_AUTH_DEBITX);
                    objPRE_AUTH_DEBITXModule.Flush();

                    String strMessage = clsCommon.fcnMakeMessage(objTBLPRE_AUTH_DEBITX.ID);
                    objTBLPRE_AUTH_DEBITX.MAC = clsCommon.fcnCreateMAC(strMessage, objTBLPRE_AUTH_DEBITX.TRX_STATUS, (int)objTBLPRE_AUTH_DEBITX.PROCESS.Value, objTBLPRE_AUTH_DEBITX.APPR_IN_ID, objTBLPRE_AUTH_DEBITX.APPR_IN_TIME);

                    objPRE_AUTH_DEBITXModule.Update(objTBLPRE_AUTH_DEBITX);
                    objPRE_AUTH_DEBITXModule.Flush();

                    // Audit action 2 records the in-place change.
                    clsCommon.fcnAudit(
                        objTBLPRE_AUTH_DEBITX.ID,
                        objTBLPRE_AUTH_DEBITX.O_CI_ID.Value,
                        Session["gstrLoginID"].ToString(),
                        2,
                        Application["gstrCI_Date"].ToString(),
                        objTBLPRE_AUTH_DEBITX.TRX_STATUS.ToString(),
                        objTBLPRE_AUTH_DEBITX.MAC,
                        strMessage,
                        "",
                        "F",
                        long.Parse(objTBLPRE_AUTH_DEBITX.PROCESS.ToString()),
                        objTBLPRE_AUTH_DEBITX.SERIAL_NO.ToString(),
                        objTBLPRE_AUTH_DEBITX.TRX_DATE.ToString(),
                        objTBLPRE_AUTH_DEBITX.TRX_TYPE.ToString()
                    );
                    // cap nhat trang thai trx goc
                    objTBLTRANSACTIONMSG_ORG.PROCESS = 10;
                    // The original is moved to PROCESS 10 and signed again, just as after a new
                    // save.
                    String strOriginMessage = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG);


                    objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strOriginMessage, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, (int)objTBLTRANSACTIONMSG_ORG.PROCESS.Value, objTBLTRANSACTIONMSG_ORG.APPR_IN_ID, objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);

                    objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);

                    objPRE_AUTH_DEBITXModule.Commit();

                    subShowRecord(objTBLTRANSACTIONMSG_ORG);

                }

            }
            catch (Exception exp)
            {
                // Rolls back only when a transaction is still open, since the early returns and
                // the subSave hand-over have already closed theirs.
                if (objPRE_AUTH_DEBITXModule.HaveTransaction())
                {
                    objPRE_AUTH_DEBITXModule.Rollback();
                }
                throw exp;
            }
        }

        /// <summary>
        /// Steps back from the displayed key. When PreviousItem returns an empty string and the
        /// list is not empty, it jumps to the first item. Nothing is shown when the list is empty.
        /// </summary>
        private void subPrevious()
        {
            String strTRX_ID = "";
            try
            {
                strTRX_ID = objCITADSession.PreviousItem(hidMSG_KEY_ORG.Value.Trim());
                if (strTRX_ID.Length == 0 && objCITADSession.Count > 0)
                {
                    strTRX_ID = objCITADSession.Item(0);
                }
                if (strTRX_ID.Length > 0)
                {
                    subShowRecord(strTRX_ID);
                }
            }
            catch (Exception exp)
            {
                throw exp;
            }
        }

        /// <summary>
        /// Steps forward from the displayed key. When NextItem returns an empty string and the list
        /// is not empty, it returns to the first item, so Next wraps around.
        /// </summary>
        private void subNext()
        {
            String strTRX_ID = "";
            try
            {
                strTRX_ID = objCITADSession.NextItem(hidMSG_KEY_ORG.Value.Trim());
                if (strTRX_ID.Length == 0 && objCITADSession.Count > 0)
                {
                    strTRX_ID = objCITADSession.Item(0);
                }
                if (strTRX_ID.Length > 0)
                {
                    subShowRecord(strTRX_ID);
                }
            }
            catch (Exception exp)
            {
                throw exp;
            }
        }

        /// <summary>
        /// The same prefix check as in subShowRecord. subSave and subUpdate call it again at write
        /// time.
        /// </summary>
        private Boolean fcnHasServiceAccess(String i_strMSG_KEY)
        {
            String arrService = clsCommon.fcnGetAccessTRX_TYPE("LA,LU,HA,HU", Session["gstrLoginID"].ToString());
            // Throws when the key is shorter than two characters.
            return arrService.Contains(i_strMSG_KEY.Substring(0, 2));
        }

        /// <summary>
        /// True when a reply row matches the original's date, sender and serial number. A missing
        /// original returns false, which sends the button to subSave, where Trxmsg4 is shown.
        /// </summary>
        private Boolean fcnIsReply(String i_strMSG_KEY)
        {
            try
            {
                TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();

                objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY);

                if (objTBLTRANSACTIONMSG_ORG == null)
                {
                    return false;
                }

                TBLPRE_AUTH_DEBITXModule objTBLPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
                String strQuery = "";
                strQuery += " FROM TBLPRE_AUTH_DEBITX ";
                strQuery += " WHERE TRX_DATE_ORG ='" + objTBLTRANSACTIONMSG_ORG.TRX_DATE + "'";
                strQuery += "   AND O_CI_ID_ORG =" + objTBLTRANSACTIONMSG_ORG.O_CI_ID;
                strQuery += "   AND SERIAL_NO_ORG ='" + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + "'";

                IList<TBLPRE_AUTH_DEBITX> arrTBLPRE_AUTH_DEBITX = objTBLPRE_AUTH_DEBITXModule.GetByQueryString(strQuery);

                // Any number of matches counts as a reply, but subShowRecord and subUpdate use
                // only the first.
                return (arrTBLPRE_AUTH_DEBITX.Count != 0);
            }
            catch (Exception exp)
            {
                throw exp;
            }
        }

        #endregion

        #region Control event handler

        /// <summary>
        /// Connects the message box to the script manager, rebuilds the key list, and shows the
        /// first key only on the first visit. Postbacks rely on control state and hidMSG_KEY_ORG.
        /// Any exception becomes MSG001.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                objCITADSession = new CITADSession(C_ARR_MSG_KEY);

                if (!this.IsPostBack && objCITADSession.Count > 0)
                {
                    subShowRecord(objCITADSession.Item(0));
                }
            }
            catch (Exception)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        /// <summary>
        /// For reject, the reason must be non-blank and must fit the box's MaxLength after
        /// trimming. On failure, focus returns to the reason box. Accept skips both checks.
        /// </summary>
        protected void btnTaoTraLoi_Click(object sender, EventArgs e)
        {
            try
            {
                if (rdbReject.Checked == true)
                {
                    if (txtREJECT_REASON.Text.Trim().Length == 0)
                    {
                        MessageBox1.Show("MSG503: " + clsCommon.fcnGetMessage("MSG503"), MessageBoxType.Error);
                        ScriptManager1.SetFocus(txtREJECT_REASON);
                        return;
                    }

                    if (!clsCommon.fcnCheckLength(txtREJECT_REASON.Text.Trim(), txtREJECT_REASON.MaxLength))
                    {
                        MessageBox1.Show(clsCommon.fcnGetMessage("OVER_LEN"));
                        ScriptManager1.SetFocus(txtREJECT_REASON);
                        return;
                    }
                }



                // hidMSG_KEY_ORG holds the key of the displayed original. An existing reply goes
                // through subUpdate and a missing one through subSave.
                if (fcnIsReply(hidMSG_KEY_ORG.Value.Trim()))
                {
                    subUpdate(hidMSG_KEY_ORG.Value.Trim());
                }
                else
                {
                    subSave(hidMSG_KEY_ORG.Value.Trim());
                }
            }
            catch (Exception)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }

        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            try
            {
                subPrevious();
            }
            catch (Exception)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                subNext();
            }
            catch (Exception)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Disposes the key list before leaving. Redirect with false does not end the response.
            objCITADSession.Dispose();
            Response.Redirect("frmTrx_PAD_C.aspx", false);
        }

        #endregion

        /// <summary>
        /// Looks only at rdbAccept, so it behaves exactly like rdbAccept_CheckedChanged. The reason
        /// is cleared and locked whenever accept is checked.
        /// </summary>
        protected void rdbReject_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbAccept.Checked == true)
            {
                txtREJECT_REASON.Text = "";
                txtREJECT_REASON.ReadOnly = true;
            }
            else
            {
                txtREJECT_REASON.ReadOnly = false;
            }

        }

        protected void rdbAccept_CheckedChanged(object sender, EventArgs e)
        {
            // Clearing the box here means a reason typed before switching to accept is lost.
            if (rdbAccept.Checked == true)
            {
                txtREJECT_REASON.Text = "";
                txtREJECT_REASON.ReadOnly = true;
            }
            else
            {
                txtREJECT_REASON.ReadOnly = false;
            }
        }

        #region Enum

        /// <summary>
        /// Form modes chosen by subShowRecord and applied by subUpdateUI.
        /// </summary>
        private enum CitadDBAction
        {
            INPUT = 0,
            MODIFY = 1,
            READONLY = 2,
        }

        #endregion

        /// <summary>
        /// This code is intend to support multi-language for the browse. This function is executed by the IIS as the first stage in the process
        /// http://msdn.microsoft.com/en-us/library/system.web.ui.page.initializeculture.aspx
        /// </summary>
        protected override void InitializeCulture()
        {
            // Applies the session language to the thread before controls load. This affects
            // culture-dependent formatting, including the date separator that "/" stands for in
            // the dd/MM/yyyy patterns. An unknown culture name throws and is rethrown. With no
            // language set, the defaults are kept.
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo culture = new System.Globalization.CultureInfo(selectedLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
                }
                base.InitializeCulture();
            }
            catch (Exception exp)
            {
                throw exp;
            }
        }
    }
}
