/*
 * Code-behind of a Web Forms page that shows fund-return records (TBLFUND_RETURN) one at a time
 * and lets the user answer each one with an accepting or rejecting reply record (TBLFUND_RETURNX).
 * prcLoadFund_Return fills the controls from the record at a chosen index of the
 * Session["arrFR_ID"] list and decides whether Reply and Print are enabled. It leaves the record's
 * ID in hidFR_ID and any existing reply's ID in hidFRX_ID. On postback, prcAddOrUpdate reads those
 * hidden fields to insert or rewrite the reply, recompute MACs for both records and write an audit
 * entry inside one transaction. subPrint passes report parameters through Session to the report
 * viewer page.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Common;
using NumberToChar;

namespace CITAD.Modules.TaoTraLoiYeuCauHoanChuyenDen.Web
{
    public partial class frmFR_Create : System.Web.UI.Page
    {
        #region convert date
        /// <summary>
        /// Turns a compact timestamp into display form by slicing fixed positions. A 14-character
        /// value read as yyyyMMddHHmmss gives "dd/MM/yyyy HH:mm:ss", and an 8-character value read
        /// as yyyyMMdd gives "dd/MM/yyyy". Null and every other length give an empty string, so
        /// callers can pass a missing field straight into a text box.
        /// </summary>
        private string strConvertDateTime(string strDate)
        {
            if (strDate != null)
            {
                if (strDate.Length == 14)
                {
                    // Characters 0-3 are the year, 4-5 the month and 6-7 the day, then 8-9, 10-11
                    // and 12-13 are the hour, minute and second. For example, "12345678901234"
                    // becomes "78/56/1234 90:12:34", and the 8-character "12345678" below becomes
                    // "78/56/1234".
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4) + " " +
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
        #endregion
        #region functions & Procedures

        /// <summary>
        /// Decides whether the user may create or update a reply, and returns the message text in
        /// strERR when not (empty on success). With frxInfo null it runs the create check, which
        /// validates the fund return. With a reply given it runs the update check, which looks only
        /// at the reply and ignores objTBLFUND_RETURN. prcAddOrUpdate calls it after reading both
        /// records with GetById inside its transaction.
        /// </summary>
        private bool fcnIsAction(TBLFUND_RETURN objTBLFUND_RETURN, TBLFUND_RETURNX frxInfo, out string strERR)
        {
            if (frxInfo == null)
            {
                // A missing fund return is reported through a message instead of letting the field
                // reads below throw.
                if (objTBLFUND_RETURN == null)
                {
                    strERR = clsCommon.fcnGetMessage("IGB00R3");
                    return false;
                }
                // The MAC is checked against ID, TRX_STATUS, PROCESS, APPR_IN_ID and APPR_IN_TIME,
                // the same inputs prcAddOrUpdate passes to fcnCreateMAC. A record whose fields
                // changed after its MAC was written therefore fails here.
                if (clsCommon.fcnCheckMAC(objTBLFUND_RETURN.ID, objTBLFUND_RETURN.TRX_STATUS, int.Parse(objTBLFUND_RETURN.PROCESS.ToString()), objTBLFUND_RETURN.MAC, objTBLFUND_RETURN.APPR_IN_ID, objTBLFUND_RETURN.APPR_IN_TIME) == false)
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg4");
                    return false;
                }
                // TRX_STATUS is read by character position: "1" at index 13 blocks the action, and
                // index 5 must be "1" to allow it. A TRX_STATUS shorter than 14 characters makes
                // Substring throw ArgumentOutOfRangeException, which prcAddOrUpdate's catch turns
                // into a rollback.
                if (objTBLFUND_RETURN.TRX_STATUS.Substring(13, 1) == "1")
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg60");
                    return false;
                }
                if (objTBLFUND_RETURN.TRX_STATUS.Substring(5, 1) != "1")
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg55");
                    return false;
                }
            }
            else
            {
                // Update check: the existing reply must still carry a valid MAC and must not have
                // "1" at status index 13. Replies built by prcAddOrUpdate have '0' there, since
                // their TRX_STATUS is padded with zeros after index 12.
                if (clsCommon.fcnCheckMAC(frxInfo.ID, frxInfo.TRX_STATUS, int.Parse(frxInfo.PROCESS.ToString()), frxInfo.MAC, frxInfo.APPR_IN_ID, frxInfo.APPR_IN_TIME) == false)
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg4");
                    return false;
                }
                if (frxInfo.TRX_STATUS.Substring(13, 1) == "1")
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg60");
                    return false;
                }
                // A reply may be rewritten only while its PROCESS is 6 or 3 and its ORIG_ID
                // matches the login ID ignoring case. A PROCESS 3 reply created by the same user
                // passes; a PROCESS 10 reply, or another user's reply, falls through to Trxmsg60.
                if(frxInfo.PROCESS.ToString()=="6" && frxInfo.ORIG_ID.ToUpper() == Session["gstrLoginID"].ToString().ToUpper())
                {
                    strERR = "";
                    return true;
                }

                if (frxInfo.PROCESS.ToString() == "3" && frxInfo.ORIG_ID.ToUpper() == Session["gstrLoginID"].ToString().ToUpper())
                {
                    strERR = "";
                    return true;
                }
                strERR = clsCommon.fcnGetMessage("Trxmsg60");
                return false;
            }
            // Reached only by the create check, after all four of its tests have passed.
            strERR = "";
            return true;
        }

        /// <summary>
        /// Fills the page from the fund return at position index of the Session["arrFR_ID"] list,
        /// after clearing every control with prcResetValueofControl. Besides display values, it
        /// sets state that later handlers rely on: hidIndex for Next/Previous, hidFR_ID and
        /// hidFRX_ID for prcAddOrUpdate and subPrint, and the enabled state of Reply, Print and the
        /// two radio buttons. Every exception, including an index outside the list, is logged and
        /// swallowed, so the page stays filled only up to the failing step.
        /// </summary>
        private void prcLoadFund_Return(int index)
        {
            try
            {
                prcResetValueofControl();

                // Without a list in session, for example after btnReturnList_Click or the
                // single-ID overload has cleared it, the page stays blank, with Reply and
                // navigation disabled by the reset.
                if (Session["arrFR_ID"] == null)
                {
                    return;
                }

                ArrayList arrPK = new ArrayList();
                arrPK = (ArrayList)Session["arrFR_ID"];
                if (arrPK.Count == 0)
                {
                    return;
                }

                // Next is enabled only when a later item exists. With 3 IDs, index 1 gives 3 > 2,
                // so Next is on; index 2 gives 3 > 3, so it is off. Previous is on for every index
                // except 0.
                if (arrPK.Count > index + 1)
                {
                    btnNext.Enabled = true;
                }
                else
                {
                    btnNext.Enabled = false;
                }
                if (index != 0)
                {
                    btnPrevious.Enabled = true;
                }
                else
                {
                    btnPrevious.Enabled = false;
                }

                hidIndex.Value = index.ToString();
                // Shown as position over total; index 1 of 3 IDs reads "2/3".
                lblCount.Text = (index + 1) + "/" + arrPK.Count;

                string strID = arrPK[index].ToString();
                TBLFUND_RETURNModule d = new TBLFUND_RETURNModule();
                TBLFUND_RETURN objTBLFUND_RETURN = new TBLFUND_RETURN();
                // The result of GetById is not null-checked, so a missing record throws on the
                // first field read and ends up in the catch at the end of the method.
                objTBLFUND_RETURN = d.GetById(strID);

                //Get UserID
                switch (objTBLFUND_RETURN.PROCESS)
                {
                    // Only PROCESS 7 shows APPR_IN_ID; 8, 9 and every other value show APPR_ID. A
                    // null ID leaves the box empty, because the reset has already cleared the
                    // login ID that Page_Load put there.
                    case 7:
                        if (objTBLFUND_RETURN.APPR_IN_ID != null)
                        {
                            txtUser_ID.Text = objTBLFUND_RETURN.APPR_IN_ID;
                        }
                        break;
                    case 8:
                        if (objTBLFUND_RETURN.APPR_ID != null)
                        {
                            txtUser_ID.Text = objTBLFUND_RETURN.APPR_ID;
                        }
                        break;
                    case 9:
                        if (objTBLFUND_RETURN.APPR_ID != null)
                        {
                            txtUser_ID.Text = objTBLFUND_RETURN.APPR_ID;
                        }
                        break;
                    default:
                        if (objTBLFUND_RETURN.APPR_ID != null)
                        {
                            txtUser_ID.Text = objTBLFUND_RETURN.APPR_ID;
                        }
                        break;
                }

                //Hien thi trang thai giao dich
                txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(objTBLFUND_RETURN.ID, "TBLFUND_RETURN");
                //Convert String To Date
                if (objTBLFUND_RETURN.SD_TIME_ORG != null)
                {
                    // Each date is converted only when present, and strConvertDateTime returns ""
                    // for null or for lengths other than 8 or 14. SD_TIME is compared with
                    // string.Empty rather than null, but a null value still yields an empty box
                    // through strConvertDateTime.
                    txtSD_TIME_ORG.Text = strConvertDateTime(objTBLFUND_RETURN.SD_TIME_ORG);
                }
                if (objTBLFUND_RETURN.SD_TIME != string.Empty)
                {
                    txtSendingTime.Text = strConvertDateTime(objTBLFUND_RETURN.SD_TIME);
                }
                if (objTBLFUND_RETURN.TRX_DATE != null)
                {
                    txtTrx_Date.Text = strConvertDateTime(objTBLFUND_RETURN.TRX_DATE);
                }

                txtSerial_No_ORG.Text = objTBLFUND_RETURN.SERIAL_NO_ORG;
                //------------------------------------------------------------
                TBLCI_LISTModule ctci = new TBLCI_LISTModule();
                TBLCI_LIST objTBLCI_LIST = new TBLCI_LIST();
                // CI IDs are parsed from their ToString form and looked up in TBLCI_LIST. When a
                // reply exists, the originator and receiver shown here are replaced further down
                // by the reply's own CI IDs.
                objTBLCI_LIST = ctci.GetById(int.Parse(objTBLFUND_RETURN.O_CI_ID.ToString()));
                txtO_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                lblO_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                //----------------------------------------------------------
                objTBLCI_LIST = ctci.GetById(int.Parse(objTBLFUND_RETURN.R_CI_ID.ToString()));
                txtR_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                lblR_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                //------------------------------------------------------------
                objTBLCI_LIST = ctci.GetById(int.Parse(objTBLFUND_RETURN.O_CI_ID_ORG.ToString()));
                txtSD_CI_CODE_ORG.Text = objTBLCI_LIST.CI_CODE;
                lblSD_CI_ORG_Name.Text = objTBLCI_LIST.CI_NAME;

                objTBLCI_LIST = null;
                //----------------------------------------------------------
                objTBLCI_LIST = ctci.GetById(int.Parse(objTBLFUND_RETURN.R_CI_ID_ORG.ToString()));
                lblRV_CI_ORG_Name.Text = objTBLCI_LIST.CI_NAME;
                txtRV_CI_Code_ORG.Text = objTBLCI_LIST.CI_CODE;

                //so tien
                txtAmount.Text = clsCommon.fcnFomatAmount(objTBLFUND_RETURN.AMOUNT_ORG);

                TBLSERVICE_LISTModule clModule = new TBLSERVICE_LISTModule();
                TBLSERVICE_LIST objegServList = new TBLSERVICE_LIST();
                objegServList = clModule.GetById(objTBLFUND_RETURN.TRX_TYPE);

                // Print starts enabled and is switched off by a failed MAC check; the reply and
                // no-reply branches further down may change it again.
                btnPrint.Enabled = true;
                if (clsCommon.fcnCheckMAC(
                    objTBLFUND_RETURN.ID,
                    objTBLFUND_RETURN.TRX_STATUS,
                    int.Parse(objTBLFUND_RETURN.PROCESS.ToString()),
                    objTBLFUND_RETURN.MAC,
                    objTBLFUND_RETURN.APPR_IN_ID,
                    objTBLFUND_RETURN.APPR_IN_TIME) == false)
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    btnPrint.Enabled = false;
                }

                // fcnGetTRX_TYPE_Access supplies the TRX_TYPE values this login may use for this
                // menu. Its result is placed inside the IN clause as it stands, so it must already
                // be a list the query accepts.
                string arrServ = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoTraLoiYeuCauHoanChuyenDen);
                TBLSERVICE_LISTModule objService = new TBLSERVICE_LISTModule();
                IList<TBLSERVICE_LIST> lstServ = objService.GetByQueryString("FROM TBLSERVICE_LIST WHERE TRX_TYPE IN (" + arrServ + ")");
                // The radios and Reply start locked, and the loop unlocks a radio for each
                // matching service the user holds. The ID prefix must agree: HT and HE count only
                // for IDs starting with "HR", and LT and LE only for IDs starting with "LR".
                rdbAccept.Enabled = false;
                rdbReject.Enabled = false;
                btnReply.Enabled = false;
                foreach (TBLSERVICE_LIST item in lstServ)
                {
                    // The & operator evaluates both operands, so ID.Substring(0, 2) runs for every
                    // service and needs an ID of at least two characters. When the user holds both
                    // the reject code and the accept code for a prefix, both radios are enabled,
                    // and the one matched last in list order stays checked.
                    if ((item.SERV_CODE.ToUpper() == "HT") & (objTBLFUND_RETURN.ID.Substring(0, 2) == "HR"))
                    {
                        rdbReject.Enabled = true;
                        if (rdbAccept.Checked)
                            rdbAccept.Checked = false;
                        rdbReject.Checked = true;
                        // Only the reject branches open the reason box; the accept branches leave
                        // it disabled, as the reset left it.
                        txtReject_Reason.ReadOnly = false;
                        txtReject_Reason.Enabled = true;
                    }
                    if ((item.SERV_CODE.ToUpper() == "HE") & (objTBLFUND_RETURN.ID.Substring(0, 2) == "HR"))
                    {
                        rdbAccept.Enabled = true;
                        if (rdbReject.Checked)
                            rdbReject.Checked = false;
                        rdbAccept.Checked = true;
                    }
                    //-------------------
                    if ((item.SERV_CODE.ToUpper() == "LT") & (objTBLFUND_RETURN.ID.Substring(0, 2) == "LR"))
                    {
                        rdbReject.Enabled = true;
                        if (rdbAccept.Checked)
                            rdbAccept.Checked = false;
                        rdbReject.Checked = true;
                        txtReject_Reason.ReadOnly = false;
                        txtReject_Reason.Enabled = true;
                    }
                    if ((item.SERV_CODE.ToUpper() == "LE") & (objTBLFUND_RETURN.ID.Substring(0, 2) == "LR"))
                    {
                        rdbAccept.Enabled = true;
                        if (rdbReject.Checked)
                            rdbReject.Checked = false;
                        rdbAccept.Checked = true;
                    }
                }

                TBLFUND_RETURNXModule tfxl = new TBLFUND_RETURNXModule();
                TBLFUND_RETURNX objtbfxl = new TBLFUND_RETURNX();
                // A reply is found by its four RET_ fields, which prcAddOrUpdate copies from the
                // fund return's TRX_TYPE, TRX_DATE, O_CI_ID and SERIAL_NO when it creates the
                // reply. Changing either side breaks the link. The values are joined into the
                // query text as quoted strings.
                string strWhereClause = "From TBLFUND_RETURNX WHERE RET_TRX_TYPE ='" + objTBLFUND_RETURN.TRX_TYPE + "'"
                + " AND RET_TRX_DATE = '" + objTBLFUND_RETURN.TRX_DATE + "'"
                + " AND RET_O_CI_ID = '" + objTBLFUND_RETURN.O_CI_ID + "'"
                + " AND RET_SERIAL_NO = '" + objTBLFUND_RETURN.SERIAL_NO + "'";

               
                IList<TBLFUND_RETURNX> lstObj = tfxl.GetByQueryString(strWhereClause);
                // Only the first match is used. Setting hidFRX_ID sends a later Reply down
                // prcAddOrUpdate's update path instead of creating a second reply.
                if (lstObj.Count > 0)
                {
                    objtbfxl = lstObj[0];
                    hidFRX_ID.Value = objtbfxl.ID;
                    if (objtbfxl.O_CI_ID != null)
                    {
                        // The reply runs in the opposite direction to the fund return, so its
                        // O_CI_ID and R_CI_ID replace the codes shown earlier.
                        objTBLCI_LIST = ctci.GetById(int.Parse(objtbfxl.O_CI_ID.ToString()));
                        txtO_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                        lblO_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                    }
                    if (objtbfxl.R_CI_ID != null)
                    {
                        objTBLCI_LIST = ctci.GetById(int.Parse(objtbfxl.R_CI_ID.ToString()));
                        txtR_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                        lblR_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                    }
                    // CREATE_TIME is written as the CI date plus HHmmss, so it converts with both
                    // date and time.
                    txtTrx_DateX.Text = strConvertDateTime(objtbfxl.CREATE_TIME);
                    if (objtbfxl.SD_TIME != null)
                    {
                        txtSD_TIMEX.Text = strConvertDateTime(objtbfxl.SD_TIME);
                    }

                    // The user shown follows the reply's PROCESS: 3 shows ORIG_ID, 5 or 6 shows
                    // APPR_ID, and any other value keeps what was set from the fund return.
                    if (objtbfxl.PROCESS.ToString() == "3")
                    {
                        txtUser_ID.Text = objtbfxl.ORIG_ID;
                    }
                    else if (objtbfxl.PROCESS.ToString() == "5" || objtbfxl.PROCESS.ToString() == "6")
                    {
                        txtUser_ID.Text = objtbfxl.APPR_ID;
                    }

                    if (objtbfxl.REJECT_REASON != string.Empty)
                    {
                        txtReject_Reason.Text = objtbfxl.REJECT_REASON;
                    }

                    //get serv_code
                    objegServList = null;
                    // This query only tests that a service with the reply's TRX_TYPE exists; the
                    // record actually used is read again by its ID just below.
                    string strQry_egList = "From TBLSERVICE_LIST WHERE TRX_TYPE='" + objtbfxl.TRX_TYPE + "'";
                    IList<TBLSERVICE_LIST> lstobjService = clModule.GetByQueryString(strQry_egList);
                    if (lstobjService.Count > 0)
                    {
                        objegServList = lstobjService[0];

                        objegServList = clModule.GetByUniqueField("ID", objtbfxl.TRX_TYPE);
                        // The second character of SERV_CODE picks the radio that reflects the
                        // saved answer, overriding the defaults set in the loop. "LE" or "HE" give
                        // "E" and check Accept; "LT" or "HT" give "T" and check Reject; any other
                        // character changes nothing. A SERV_CODE shorter than two characters
                        // throws and ends the load in the catch.
                        switch (objegServList.SERV_CODE.Substring(1, 1).ToUpper())
                        {
                            case "E":
                                rdbAccept.Checked = true;
                                rdbReject.Checked = false;
                                break;
                            case "T":
                                rdbReject.Checked = true;
                                rdbAccept.Checked = false;
                                break;
                            default:
                                break;
                        }
                    }

                    //Hien thi trang thai giao dich
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_S_Trx(objtbfxl.ID, "TBLFUND_RETURNX");

                    // A reply with an invalid MAC keeps Print off and Reply locked.
                    if (!clsCommon.fcnCheckMAC(
                        objtbfxl.ID, objtbfxl.TRX_STATUS, int.Parse(objtbfxl.PROCESS.ToString()), objtbfxl.MAC, objtbfxl.APPR_IN_ID, objtbfxl.APPR_IN_TIME))
                    {
                        MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                        btnPrint.Enabled = false;
                    }
                    else
                    {
                        // Reply reopens here only for the reply's originator and only while
                        // PROCESS is 6 or 3, matching the update rules in fcnIsAction. In this
                        // test ORIG_ID must equal the login ID exactly. For PROCESS 6 with Reject
                        // checked, the reason box is opened again as well.
                        if (objtbfxl.PROCESS.ToString() == "6" && objtbfxl.ORIG_ID == Session["gstrLoginID"].ToString())
                        {
                            btnReply.Enabled = true;
                            if (rdbReject.Checked)
                            {
                                txtReject_Reason.Enabled = true;
                                rdbAccept.Checked = false;
                            }
                        }
                        else  if (objtbfxl.PROCESS.ToString() == "3" && objtbfxl.ORIG_ID == Session["gstrLoginID"].ToString())
                        {
                            btnReply.Enabled = true;
                        }
                       
                    }
                }
                else
                {
                    // No reply exists yet, so Print stays off. Reply opens only when the MAC is
                    // valid, status index 5 is "1" and PROCESS is 7. These are the conditions
                    // prcAddOrUpdate's create path demands through fcnIsAction and its own PROCESS
                    // test; that path also refuses "1" at index 13.
                    btnPrint.Enabled = false;
                    if (!clsCommon.fcnCheckMAC(
                        objTBLFUND_RETURN.ID,
                        objTBLFUND_RETURN.TRX_STATUS,
                        int.Parse(objTBLFUND_RETURN.PROCESS.ToString()),
                        objTBLFUND_RETURN.MAC,
                        objTBLFUND_RETURN.APPR_IN_ID,
                        objTBLFUND_RETURN.APPR_IN_TIME))
                    {
                        MessageBox1.Show("TRXMSG4: FUND RETURN " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    }
                    else
                    {
                        if (objTBLFUND_RETURN.TRX_STATUS.Substring(5, 1) == "1")
                        {
                            if(objTBLFUND_RETURN.PROCESS==7)
                            {
                                btnReply.Enabled = true;
                                btnPrint.Enabled = true;
                            }
                            
                        }
                    }
                }

                // Whatever the service loop enabled, the radios are locked again whenever Reply
                // stays disabled, so an answer can be chosen only for a record that may be replied
                // to.
                if (!btnReply.Enabled)
                {
                    rdbAccept.Enabled = false;
                    rdbReject.Enabled = false;
                }
                txtReturn_Reason.Text = objTBLFUND_RETURN.RETURN_REASON;
                txtSD_Name.Text = objTBLFUND_RETURN.SD_NAME_ORG;
                txtSD_Accnt.Text = objTBLFUND_RETURN.SD_ACCNT_ORG;
                txtSD_Code.Text = objTBLFUND_RETURN.SD_CODE_ORG;
                txtRV_Accnt.Text = objTBLFUND_RETURN.RV_ACCNT_ORG;
                txtRV_Name.Text = objTBLFUND_RETURN.RV_NAME_ORG;

                // Appending "" turns null into an empty string, so a null code and an empty code
                // both skip the lookup.
                if (objTBLFUND_RETURN.RV_CODE_ORG + "" != "")
                {
                    TBLCI_LISTModule tblciModule = new TBLCI_LISTModule();

                    // An RV code with no TBLCI_LIST row is still shown, with a blank name.
                    IList<TBLCI_LIST> lstTblci = tblciModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + objTBLFUND_RETURN.RV_CODE_ORG + "'");
                    if (lstTblci.Count > 0)
                    {
                        objTBLCI_LIST = lstTblci[0];
                        txtRV_Code.Text = objTBLCI_LIST.CI_CODE;
                        lblRV_Code_Name.Text = objTBLCI_LIST.CI_NAME;
                    }
                    else
                    {
                        txtRV_Code.Text = objTBLFUND_RETURN.RV_CODE_ORG;
                        lblRV_Code_Name.Text = "";
                    }

                }

                //Hidden Value
                hidFR_ID.Value = objTBLFUND_RETURN.ID;

                // Of the hidden fields set in this block, the methods in this file read back only
                // hidFR_ID, which prcAddOrUpdate and the print methods use on postback.
                hidTrx_Type.Value = objTBLFUND_RETURN.TRX_TYPE;
                hidTrx_Status.Value = objTBLFUND_RETURN.TRX_STATUS;

                hidR_Indirect_ID.Value = objTBLFUND_RETURN.R_INDIRECT_ORG.ToString();
                hidR_CI_ID.Value = objTBLFUND_RETURN.R_CI_ID.ToString();
                hidO_Indirect_ID.Value = objTBLFUND_RETURN.O_INDIRECT_ORG.ToString();
                hidO_CI_ID.Value = objTBLFUND_RETURN.O_CI_ID.ToString();
                hidMAC.Value = objTBLFUND_RETURN.MAC;

                // The indirect participants are shown in these controls, and subPrint later reads
                // their codes and names straight from the controls instead of querying again.
                objTBLCI_LIST = ctci.GetById(int.Parse(objTBLFUND_RETURN.O_INDIRECT_ORG.ToString()));
                txtO_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                lblO_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;

                objTBLCI_LIST = ctci.GetById(int.Parse(objTBLFUND_RETURN.R_INDIRECT_ORG.ToString()));
                txtR_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                lblR_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;
                txtSerial_NO.Text = objTBLFUND_RETURN.SERIAL_NO;
                txtSerial_No_ORG.Text = objTBLFUND_RETURN.SERIAL_NO_ORG;

                //get original transaction info
                TBLTRANSACTIONMSG_ORGModule basecolec = new TBLTRANSACTIONMSG_ORGModule();
                TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
                // The original transfer is found by the type, date, serial number and originating
                // CI recorded on the fund return. The print methods run a similar query without
                // TRX_TYPE.
                strWhereClause = "FROM TBLTRANSACTIONMSG_ORG where " +
                    " TRX_TYPE = '" + objTBLFUND_RETURN.TRX_TYPE_ORG + "'" +
                    " AND TRX_DATE = '" + objTBLFUND_RETURN.TRX_DATE_ORG + "'" +
                    " AND SERIAL_NO='" + objTBLFUND_RETURN.SERIAL_NO_ORG + "'" +
                    " AND O_CI_ID='" + objTBLFUND_RETURN.O_CI_ID_ORG + "'";
                IList<TBLTRANSACTIONMSG_ORG> lst = basecolec.GetByQueryString(strWhereClause);

                if (lst.Count > 0)
                {
                    // Only the first matching original transfer is used.
                    objTBLTRANSACTIONMSG_ORG = lst[0];
                    objegServList = clModule.GetById(objTBLTRANSACTIONMSG_ORG.TRX_TYPE);
                    txtTrx_Type.Text = objegServList.SERV_CODE;

                    // Any language other than "vi-VN" shows the English name here. The interbank
                    // block below tests for "en-US" and otherwise falls back to Vietnamese, so for
                    // a language that is neither, this label is English and the interbank labels
                    // are Vietnamese.
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        lblTrx_TypeName.Text = objegServList.NAME_V;
                    }
                    else
                    {
                        lblTrx_TypeName.Text = objegServList.NAME_E;
                    }

                    // The interbank block is filled only when OPERT2 is set and no TBLOPERATION2
                    // row has that ID; otherwise it is hidden. When OPERT2 is empty, the block
                    // stays hidden as the reset left it.
                    if (objTBLTRANSACTIONMSG_ORG.OPERT2 + "" != "")
                    {
                        TBLOPERATION2 objTblOpert2 = new TBLOPERATION2Module().GetById(objTBLTRANSACTIONMSG_ORG.OPERT2.ToString());

                        if (objTblOpert2 == null)
                        {
                            // REFERENCE is read by fixed positions. Characters 0-7 give the date
                            // split 2/2/4, so "12345678" becomes "12/34/5678"; 8-12 go to
                            // txtLaiSuat, 13-16 to txtKyHan, and 17-18 are the currency ID. For
                            // type "902", characters 19 to the end are the valuable-papers ID. A
                            // REFERENCE shorter than 19 characters throws, and the catch logs it.
                            string temp = objTBLTRANSACTIONMSG_ORG.REFERENCE;
                            string newDate = temp.Substring(0, 8);
                            //tra loi lenh tra loi opert1 la ngay tronh 4 byte dau cua reference 
                            dtpTRX_Date.Text = newDate.Substring(0, 2) + "/" + newDate.Substring(2, 2) + "/" + newDate.Substring(4, 4);
                            //tra loi lenh tra loi opert2 la loai giao dich trong 3 byte tiep cua reference
                            TBLTRX_TYPEModule objTrxType = new TBLTRX_TYPEModule();
                            // The transaction type is looked up from OPERT2 in TBLTRX_TYPE, not
                            // parsed from REFERENCE; a missing row throws when typeInfo.ID is
                            // read.
                            TBLTRX_TYPE typeInfo = objTrxType.GetById(objTBLTRANSACTIONMSG_ORG.OPERT2.ToString());
                            txtTrxType.Text = typeInfo.ID;

                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTrxTypeName.Text = typeInfo.NAME_E;
                            }
                            else
                            {
                                lblTrxTypeName.Text = typeInfo.NAME_V;
                            }

                            //pass Lai suat
                            txtLaiSuat.Text = temp.Substring(8, 5);
                            //Pass Ky Han
                            txtKyHan.Text = temp.Substring(13, 4);
                            //currency
                            TBLCURRENCYModule objCurrency = new TBLCURRENCYModule();
                            // The currency is looked up by the two characters at positions 17-18;
                            // a missing row throws when currencyInfo.ID is read.
                            TBLCURRENCY currencyInfo = objCurrency.GetById(temp.Substring(17, 2));
                            txtCurrency2.Text = currencyInfo.ID;

                            lblCurrency.Text = currencyInfo.CURRENCY;

                            //muc dich sd tien gui
                            if (typeInfo.ID.Equals("902"))
                            {
                                TBLVALUABLE_PAPERSModule objValuable = new TBLVALUABLE_PAPERSModule();
                                TBLVALUABLE_PAPERS valuableInfo = objValuable.GetById(temp.Substring(19, temp.Length - 19));

                                txtValuablePapers.Text = valuableInfo.ID;
                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblValuablePapers.Text = valuableInfo.NAME_E;
                                }
                                else
                                {
                                    lblValuablePapers.Text = valuableInfo.NAME_V;
                                }
                            }

                            // The block becomes visible only after all of its fields have been
                            // filled without an exception.
                            fdsInterbankMarket.Visible = true;
                        }
                        else
                        {
                            fdsInterbankMarket.Visible = false;
                        }
                    }
                }

                //------------------------------
            }

            catch (Exception ex)
            {
                // Only the exception message is logged. The user sees no error, and the page keeps
                // whatever was filled before the failure; Reply stays disabled if the failure came
                // before it was enabled.
                clsCommon.fcnWriteLogFile("TaoTraLoiYeuCauHoanChuyen.frmFR_Create.prcLoadFund_Return", ex.Message);
            }
        }
        /// <summary>
        /// Loads one fund return given by ID: it places the ID in a one-element session list and
        /// loads index 0, so Next and Previous stay disabled. The list is cleared afterwards, so
        /// the session does not keep this single ID for later navigation.
        /// </summary>
        private void prcLoadFund_Return(string strId)
        {
            ArrayList arr = new ArrayList();
            arr.Add(strId);
            Session["arrFR_ID"] = arr;
            prcLoadFund_Return(0);
            Session["arrFR_ID"] = null;
        }
       
        //Reset Gia tri cua cac control
        private void prcResetValueofControl()
        {
            try
            {
                txtSD_TIMEX.Text = "";
                txtSendingTime.Text = "";
                txtSD_CI_CODE_ORG.Text = "";
                txtRV_CI_Code_ORG.Text = "";

                // Clearing hidFRX_ID matters: a stale value would send the next Reply down the
                // update path against a reply that belongs to another record.
                hidFRX_ID.Value = "";
                hidFR_ID.Value = "";
                hidTrx_Type.Value = "";
                hidTrx_Status.Value = "";

                hidR_Indirect_ID.Value = "";
                hidR_CI_ID.Value = "";
                hidO_Indirect_ID.Value = "";
                hidO_CI_ID.Value = "";

                txtTrx_Type.Text = "";
                lblTrx_TypeName.Text = "";
                txtO_CI_Code.Text = "";
                lblO_CI_Name.Text = "";

                txtR_CI_Code.Text = "";
                lblR_CI_Name.Text = "";
                txtO_Indirect_Code.Text = "";
                lblO_Indirect_Name.Text = "";

                txtR_Indirect_Code.Text = "";
                lblR_Indirect_Name.Text = "";
                txtSerial_NO.Text = "";
                txtTrx_DateX.Text = "";

                txtTrx_Date.Text = "";
                txtUser_ID.Text = "";
                txtTrxStatus.Text = "";
                txtSerial_No_ORG.Text = "";

                txtSD_TIME_ORG.Text = "";
                txtAmount.Text = "";
                txtReturn_Reason.Text = "";
                txtSD_Name.Text = "";

                txtSD_Accnt.Text = ("");
                txtSD_Code.Text = "";
                txtRV_Accnt.Text = "";
                txtRV_Name.Text = "";

                txtRV_Code.Text = "";
                lblRV_Code_Name.Text = "";
                // Hiding the interbank block here means it appears only when a load fills it.
                fdsInterbankMarket.Visible = false;
                dtpTRX_Date.Text = "";
                txtTrxType.Text = "";

                lblTrxTypeName.Text = "";
                txtLaiSuat.Text = "";
                txtKyHan.Text = "";
                txtCurrency2.Text = "";

                lblCurrency.Text = "";
                txtValuablePapers.Text = "";
                lblValuablePapers.Text = "";
                hidFRX_ID.Value = "";

                // Reply, Next and Previous start disabled; prcLoadFund_Return turns them on only
                // after its own checks pass.
                btnReply.Enabled = false;
                btnNext.Enabled = false;
                btnPrevious.Enabled = false;

                txtReject_Reason.Text = "";
                txtReject_Reason.Enabled = false;
                rdbReject.Checked = false;
                rdbAccept.Checked = false;
            }
            catch (Exception ex)
            {
                Response.Redirect("warning.aspx");
            }
        }
        /// <summary>
        /// Saves the user's answer for the fund return held in hidFR_ID. With hidFRX_ID empty it
        /// creates a reply; otherwise it rewrites the existing one. Both paths recheck permission
        /// with fcnIsAction on records read inside the transaction, set the fund return's PROCESS
        /// to 10, recompute both MACs and write an audit entry, committing only when fcnAudit
        /// succeeds. The transaction is opened, committed and rolled back through moduleFRX, and
        /// the TBLFUND_RETURN writes through moduleFR happen between those calls.
        /// </summary>
        private void prcAddOrUpdate()
        {
            TBLFUND_RETURNModule moduleFR = new TBLFUND_RETURNModule();
            TBLFUND_RETURN objFund_Return = new TBLFUND_RETURN();
            TBLFUND_RETURNXModule moduleFRX = new TBLFUND_RETURNXModule();
            TBLFUND_RETURNX objFundRX = new TBLFUND_RETURNX();

            // A rejection needs a non-empty reason that fits the text box's MaxLength.
            // btnReply_Click already tests the length, and this method repeats both tests.
            if (rdbReject.Checked)
            {
                if (txtReject_Reason.Text.Trim() == "")
                {
                    MessageBox1.Show("VMSG22: " + clsCommon.fcnGetMessage("Vmsg22"), CITAD.Common.MessageBoxType.Error);
                    return;
                }
                else if (!clsCommon.fcnCheckLength(txtReject_Reason.Text.Trim(), txtReject_Reason.MaxLength))
                {
                    // hidFocusControlName carries the reason box's client ID so the page can move
                    // focus back to it after the message.
                    hidFocusControlName.Value = txtReject_Reason.ClientID;
                    txtReject_Reason.Text = "";
                    MessageBox1.Show("OVER_LEN: " + clsCommon.fcnGetMessage("OVER_LEN"), CITAD.Common.MessageBoxType.Error);
                    return;
                }
            }
            // With no fund return loaded, nothing is saved and no message is shown.
            if (hidFR_ID.Value != "")
            {
                TBLSERVICE_LIST objegServList = new TBLSERVICE_LIST();
                TBLSERVICE_LISTModule syscModule = new TBLSERVICE_LISTModule();
                //Create New Record
                if (hidFRX_ID.Value == "")
                {
                    // Create path, reached when prcLoadFund_Return found no reply for this fund
                    // return.
                    moduleFRX.BeginTransaction();
                    try
                    {
                        objFund_Return = moduleFR.GetById(hidFR_ID.Value, true);

                        //Check Action
                        string strErr = "";
                        // Beyond fcnIsAction's create checks, creating a reply also needs the fund
                        // return at PROCESS 7, the same state in which prcLoadFund_Return enabled
                        // Reply.
                        bool bResult = fcnIsAction(objFund_Return, null, out strErr);
                        if (bResult && objFund_Return.PROCESS != 7)
                        {
                            strErr = clsCommon.fcnGetMessage("Trxmsg60");
                            bResult = false;
                        }
                        if (!bResult)
                        {
                            // Nothing has been written yet, so the transaction is closed with
                            // Commit. Reply is disabled so the user cannot retry from this page.
                            moduleFRX.Commit();
                            btnReply.Enabled = false;
                            MessageBox1.Show(strErr);
                            return;
                        }

                        //Get TRX_TYPE
                        string strMT = objFund_Return.ID.Substring(0, 2);
                        string strReply = "0";
                        string strTrx_Type = "";

                        if (strMT == "LR")
                        {
                            strReply = "1";
                            if (rdbAccept.Checked)
                            {
                                strTrx_Type = "LE";

                                // TRX_TYPE stores the TBLSERVICE_LIST ID of the service whose
                                // SERV_CODE is the chosen code. If no such service exists,
                                // TRX_TYPE is left unset.
                                objegServList = syscModule.GetByUniqueField("SERV_CODE", "LE");
                                if (objegServList != null)
                                {
                                    objFundRX.TRX_TYPE = objegServList.ID;
                                }
                            }
                            else
                            {
                                strTrx_Type = "LT";
                                objegServList = syscModule.GetByUniqueField("SERV_CODE", "LT");
                                if (objegServList != null)
                                {
                                    objFundRX.TRX_TYPE = objegServList.ID;
                                }
                            }
                        }
                        if (strMT == "HR")
                        {
                            strReply = "0";
                            if (rdbAccept.Checked)
                            {
                                strTrx_Type = "HE";
                                objegServList = syscModule.GetByUniqueField("SERV_CODE", "HE");
                                if (objegServList != null)
                                {
                                    objFundRX.TRX_TYPE = objegServList.ID;
                                }
                            }
                            else
                            {
                                strTrx_Type = "HT";
                                objegServList = syscModule.GetByUniqueField("SERV_CODE", "HT");
                                if (objegServList != null)
                                {
                                    objFundRX.TRX_TYPE = objegServList.ID;
                                }
                            }
                        }
                        //--------------------------------------------
                        objFundRX.MSG_TYPE = "0200";
                        ///------------FR INFORMATION------------------
                        objFundRX.RET_TRX_TYPE = objFund_Return.TRX_TYPE;
                        objFundRX.RET_TRX_DATE = objFund_Return.TRX_DATE;
                        objFundRX.RET_SERIAL_NO = objFund_Return.SERIAL_NO;
                        objFundRX.RET_O_CI_ID = objFund_Return.O_CI_ID;

                        // ORIG_ID records the creating user; later loads and fcnIsAction allow an
                        // update only when it matches the login ID.
                        objFundRX.ORIG_ID = Session["gstrLoginID"].ToString();
                        if (rdbReject.Checked)
                        {
                            // The create path formats the reason with fcnFomatString and then
                            // fcnFomatContent, while the update path applies only fcnFomatContent.
                            // An accepted reply stores null.
                            objFundRX.REJECT_REASON = clsCommon.fcnFomatContent(clsCommon.fcnFomatString(txtReject_Reason.Text.Trim()));
                        }
                        else
                        {
                            objFundRX.REJECT_REASON = null;
                        }
                        // Application["gstrCI_Date"] supplies the business date for TRX_DATE,
                        // CREATE_TIME and the key. CREATE_TIME appends HHmmss to it, giving 14
                        // characters for an 8-character date, which is the form strConvertDateTime
                        // and subPrint expect.
                        objFundRX.TRX_DATE = Application["gstrCI_Date"].ToString();
                        // TRX_STATUS is built to 15 characters: "11" is padded with '0' to 12,
                        // strReply is appended at index 12, and the result is padded to 15. For an
                        // "LR" fund return that gives "110000000000100", and for "HR" it gives
                        // "110000000000000". Index 13 is '0', which fcnIsAction requires for later
                        // updates.
                        objFundRX.TRX_STATUS = "11";
                        objFundRX.TRX_STATUS = objFundRX.TRX_STATUS.PadRight(12, "0".ToString().ToCharArray()[0]);
                        objFundRX.TRX_STATUS += strReply;
                        objFundRX.TRX_STATUS = objFundRX.TRX_STATUS.PadRight(15, "0".ToString().ToCharArray()[0]);
                        // APPR_IN_ID and APPR_IN_TIME are copied from the fund return because they
                        // are MAC inputs that are checked again whenever the reply is loaded.
                        objFundRX.APPR_IN_ID = objFund_Return.APPR_IN_ID;
                        objFundRX.APPR_IN_TIME = objFund_Return.APPR_IN_TIME;
                        // Originator and receiver are swapped, so the reply goes from the fund
                        // return's receiving CI back to its originating CI. Reading .Value on a
                        // null CI ID throws, and the catch rolls back.
                        objFundRX.O_CI_ID = objFund_Return.R_CI_ID.Value;
                        objFundRX.R_CI_ID = objFund_Return.O_CI_ID.Value;
                        // PROCESS 3 is one of the two states in which the originator may still
                        // change the reply.
                        objFundRX.PROCESS = 3;
                        objFundRX.CREATE_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                        // The key is built from the chosen code and characters 2-3 of the CI date.
                        // The update path compares the key's first two characters with the newly
                        // chosen code to decide whether to re-key.
                        objFundRX.ID = clsCommon.fcnCreateKey(strTrx_Type, Application["gstrCI_Date"].ToString().Substring(2, 2));
                        objFundRX.SERIAL_NO = clsCommon.fcnCreateSerialNo(Application["gstrCI_Date"].ToString(),
                            Application["gstrTAD_Code"].ToString());
                        // The reply is inserted, and the fund return then leaves PROCESS 7, which
                        // the create check requires. Flush writes the pending rows before the MACs
                        // are computed from the final field values.
                        moduleFRX.Save(objFundRX);
                        //HT ID + Status
                        objFund_Return.PROCESS = 10;
                        moduleFR.SaveOrUpdate(objFund_Return);
                        moduleFRX.Flush();

                        //Tao MAC
                        //1. TBLFUND_RETURN
                        string strMessage = clsCommon.fcnMakeMessage(objFund_Return.ID);
                        string strHostMAC = clsCommon.fcnCreateMAC(strMessage,
                            objFund_Return.TRX_STATUS,
                            (int)objFund_Return.PROCESS.Value,
                            objFund_Return.APPR_IN_ID,
                            objFund_Return.APPR_IN_TIME);
                        objFund_Return.MAC = strHostMAC;
                        moduleFR.SaveOrUpdate(objFund_Return);

                        //2. TBLFUND_RETURNX
                        string strMessagex = clsCommon.fcnMakeMessage(objFundRX.ID);
                        string strHostMACx = clsCommon.fcnCreateMAC(strMessagex,
                            objFundRX.TRX_STATUS, (int)objFundRX.PROCESS.Value,
                            objFundRX.APPR_IN_ID,
                            objFundRX.APPR_IN_TIME);
                        objFundRX.MAC = strHostMACx;
                        moduleFRX.SaveOrUpdate(objFundRX);

                        //Save Audit
                        bool bAuditSucceed = clsCommon.fcnAudit(objFundRX.ID,
                            objFundRX.O_CI_ID.Value, //CI_ID dang nhap 
                            Session["gstrLoginID"].ToString(),  // ID nguoi dang nhap
                            1,
                            Application["gstrCI_Date"].ToString(),
                            objFundRX.TRX_STATUS,
                            strHostMACx,
                            strMessagex,
                            "",
                            "F",
                            3,
                                objFundRX.SERIAL_NO,
                                objFundRX.TRX_DATE,
                                objFundRX.TRX_TYPE);
                        // On success the page is refreshed in place: Reply is locked and Print is
                        // opened. hidFRX_ID is not set here, so the record must be loaded again
                        // before it can be updated.
                        if (bAuditSucceed)
                        {
                            moduleFRX.Commit();
                            //refresh page
                            btnReply.Enabled = false;

                            btnPrint.Enabled = true;
                            txtTrx_DateX.Text = strConvertDateTime(objFundRX.CREATE_TIME);
                            hidMAC.Value = strHostMACx;
                            txtTrxStatus.Text = clsCommon.fcnGetStatus_S_Trx(objFundRX.ID, "TBLFUND_RETURNX");
                            txtUser_ID.Text = objFundRX.ORIG_ID;
                            TBLCI_LISTModule tbcModule = new TBLCI_LISTModule();

                            TBLCI_LIST tblCList = new TBLCI_LIST();
                            // Shows the new reply's CI codes, which are the fund return's pair
                            // reversed.
                            if (objFundRX.O_CI_ID != null)
                            {
                                tblCList = tbcModule.GetById(long.Parse(objFundRX.O_CI_ID.ToString()));
                                txtO_CI_Code.Text = tblCList.CI_CODE;
                                lblO_CI_Name.Text = tblCList.CI_NAME;
                            }
                            if (objFundRX.R_CI_ID != null)
                            {
                                tblCList = tbcModule.GetById(long.Parse(objFundRX.R_CI_ID.ToString()));
                                txtR_CI_Code.Text = tblCList.CI_CODE;
                                lblR_CI_Name.Text = tblCList.CI_NAME;
                            }
                        }
                        else
                        {
                            // A failed audit rolls back the transaction and shows the generic
                            // error message.
                            moduleFRX.Rollback();
                            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any exception inside the create path, such as a failed read or key
                        // creation, is rolled back, logged and reported to the user.
                        moduleFRX.Rollback();
                        clsCommon.fcnWriteLogFile("TaoTraLoiYeuCauHoanChuyen.frmFR_Create.prcAddOrUpdate", ex.Message);
                        MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
                    }
                }
                else//Update
                {
                    // Update path: both records are read after the transaction starts, the reply
                    // by hidFRX_ID and the fund return by hidFR_ID.
                    moduleFRX.BeginTransaction();
                    objFundRX = moduleFRX.GetById(hidFRX_ID.Value, true);
                    objFund_Return = moduleFR.GetById(hidFR_ID.Value, true);
                    //Thuc hien theo lenh user
                    try
                    {
                        //Check Action
                        string strErr = "";

                        // Permission now depends on the reply alone: a valid MAC, no "1" at status
                        // index 13, PROCESS 6 or 3, and the same originator.
                        bool bResult = fcnIsAction(objFund_Return, objFundRX, out strErr);
                        if (!bResult)
                        {
                            moduleFRX.Commit();
                            btnReply.Enabled = false;
                            MessageBox1.Show(strErr);
                            return;
                        }

                        //Get TRX_TYPE
                        string strMT = objFundRX.ID.Substring(0, 1);
                        string strTrx_Type = "";
                        string strReply = "0";

                        if (strMT == "L")
                        {
                            strReply = "1";
                            if (rdbAccept.Checked)
                            {
                                objegServList = syscModule.GetByUniqueField("SERV_CODE", "LE");
                                strTrx_Type = "LE";
                                if (objegServList != null)
                                {
                                    objFundRX.TRX_TYPE = objegServList.ID;
                                }
                            }
                            else
                            {
                                objegServList = syscModule.GetByUniqueField("SERV_CODE", "LT");
                                strTrx_Type = "LT";
                                if (objegServList != null)
                                {
                                    objFundRX.TRX_TYPE = objegServList.ID;
                                }
                            }
                        }
                        if (strMT == "H")
                        {
                            strReply = "0";
                            if (rdbAccept.Checked)
                            {
                                objegServList = syscModule.GetByUniqueField("SERV_CODE", "HE");
                                strTrx_Type = "HE";
                                if (objegServList != null)
                                {
                                    objFundRX.TRX_TYPE = objegServList.ID;
                                }
                            }
                            else
                            {
                                objegServList = syscModule.GetByUniqueField("SERV_CODE", "HT");
                                strTrx_Type = "HT";
                                if (objegServList != null)
                                {
                                    objFundRX.TRX_TYPE = objegServList.ID;
                                }
                            }
                        }
                        //if serv_code <> Fund ID then delete and save new
                        bool bSaveStatus = false;
                        // When the user changes the answer, the reply's ID no longer starts with
                        // the new code; an "LE" reply that is now rejected needs "LT". The old row
                        // is then deleted and the object gets a fresh key while keeping its serial
                        // number. bSaveStatus makes the save an insert with Save instead of
                        // SaveOrUpdate.
                        if (objFundRX.ID.Substring(0, 2).ToUpper() != strTrx_Type)
                        {
                            string strOldSerial = objFundRX.SERIAL_NO;
                            moduleFRX.Delete(objFundRX);
                            objFundRX.ID = clsCommon.fcnCreateKey(strTrx_Type, Application["gstrCI_Date"].ToString().Substring(2, 2));
                            objFundRX.SERIAL_NO = strOldSerial;
                            bSaveStatus = true;
                        }

                            if (rdbReject.Checked)
                            {
                                // The reason is stored only for a rejection; switching to Accept
                                // clears a previously saved reason to null.
                                objFundRX.REJECT_REASON = clsCommon.fcnFomatContent(txtReject_Reason.Text.Trim());
                            }
                            else
                            {
                                objFundRX.REJECT_REASON = null;
                            }
                            // Status, CREATE_TIME and PROCESS are reset exactly as on creation, so
                            // the MAC below covers the same layout.
                            objFundRX.TRX_STATUS = "11";
                            objFundRX.TRX_STATUS = objFundRX.TRX_STATUS.PadRight(12, "0".ToString().ToCharArray()[0]);
                            objFundRX.TRX_STATUS += strReply;
                            objFundRX.TRX_STATUS = objFundRX.TRX_STATUS.PadRight(15, "0".ToString().ToCharArray()[0]);
                            objFundRX.CREATE_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                            objFundRX.PROCESS = 3;
                            if (bSaveStatus)
                            {
                                moduleFRX.Save(objFundRX);
                            }
                            else
                            {
                                moduleFRX.SaveOrUpdate(objFundRX);
                            }
                        
                        // The fund return is set to PROCESS 10 again and its MAC recomputed, in
                        // the same order as on the create path.
                        objFund_Return.PROCESS = 10;
                        moduleFR.SaveOrUpdate(objFund_Return);
                        moduleFRX.Flush();

                        //Tao MAC
                        //1. TBLFUND_RETURN
                        string strMessage = clsCommon.fcnMakeMessage(objFund_Return.ID);
                        string strHostMAC = clsCommon.fcnCreateMAC(strMessage, objFund_Return.TRX_STATUS,
                            (int)objFund_Return.PROCESS.Value,
                            objFund_Return.APPR_IN_ID,
                            objFund_Return.APPR_IN_TIME);
                        objFund_Return.MAC = strHostMAC;
                        moduleFR.SaveOrUpdate(objFund_Return);

                        //2. TBLFUND_RETURNX
                        string strMessagex = clsCommon.fcnMakeMessage(objFundRX.ID);
                        string strHostMACx = clsCommon.fcnCreateMAC(strMessagex,
                            objFundRX.TRX_STATUS,
                            (int)objFundRX.PROCESS.Value,
                            objFundRX.APPR_IN_ID,
                            objFundRX.APPR_IN_TIME);
                        objFundRX.MAC = strHostMACx;
                        moduleFRX.SaveOrUpdate(objFundRX);

                        //Save Audit
                        bool bAuditSucceed = clsCommon.fcnAudit(objFundRX.ID,
                            objFund_Return.O_CI_ID.Value, //CI_ID dang nhap 
                            Session["gstrLoginID"].ToString(),  // ID nguoi dang nhap
                            2,
                            Application["gstrCI_Date"].ToString(),
                            objFundRX.TRX_STATUS,
                            strHostMACx,
                            strMessagex,
                            "",
                            "F",
                            3,
                            objFundRX.SERIAL_NO,
                            objFundRX.TRX_DATE,
                            objFundRX.TRX_TYPE);
                        // After commit, the answer controls are locked, so the saved reply cannot
                        // be changed from this page without reloading.
                        if (bAuditSucceed)
                        {
                            moduleFRX.Commit();
                            //refresh page
                            hidMAC.Value = strHostMACx;
                            btnReply.Enabled = false;
                            rdbAccept.Enabled = false;
                            rdbReject.Enabled = false;
                            txtReject_Reason.Enabled = false;
                            btnPrint.Enabled = true;

                            txtTrx_DateX.Text = strConvertDateTime(objFundRX.CREATE_TIME);
                            txtTrxStatus.Text = clsCommon.fcnGetStatus_S_Trx(objFundRX.ID, "TBLFUND_RETURNX");
                            txtUser_ID.Text = objFundRX.ORIG_ID;

                        }
                        else
                        {
                            // A failed audit rolls back the transaction, which also covers a
                            // deleted and re-keyed reply.
                            moduleFRX.Rollback();
                            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any exception inside the update path is rolled back, logged and reported
                        // with the generic message.
                        moduleFRX.Rollback();
                        clsCommon.fcnWriteLogFile("TaoTraLoiYeuCauHoanChuyen.frmFR_Create.prcAddOrUpdate", ex.Message);
                        MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the parameter list for the rptHoanChuyen.rpt report, covering the fund return in
        /// hidFR_ID and its original transfer, then hands it to the report viewer through Session.
        /// Names and values are two parallel arrays of 56 entries, where index i of one pairs with
        /// index i of the other, so both must change together.
        /// </summary>
        private void fcnPrintFUND_RETURN()
        {
            string[] strPara = new string[56];
            string[] strPara_Value = new string[56];

            //Ten parameter                                                
            strPara[0] = "prThanhToanDienTuLienNganHang";
            strPara[1] = "prSoHieuGiaoDich";
            strPara[2] = "prNgayLap";
            strPara[3] = "prGioLap";
            strPara[4] = "prNganHangGuiLenh";
            strPara[5] = "prLyDo";
            strPara[6] = "prCacThongTinGiaoDichGoc";
            strPara[7] = "prSoHieuGiaoDich_Goc";
            strPara[8] = "prNganHangGui_Goc";
            strPara[9] = "prNganHangNhan_Goc";

            strPara[10] = "prNguoiPhatLenh_Goc";
            strPara[11] = "prNguoiPhatLenh_CMND";
            strPara[12] = "prNguoiPhatLenh_TaiKhoan";
            strPara[13] = "prNguoiNhanLenh_Goc";
            strPara[14] = "prNguoiNhanLenh_CMND";
            strPara[15] = "prNguoiNhanLenh_TaiKhoan";
            strPara[16] = "prSoTienBangSo";
            strPara[17] = "prSoTienBangChu";
            strPara[18] = "prNgayLap_Goc";
            strPara[19] = "prGioLap_Goc";
            strPara[20] = "prNguoiPhatLenh_NganHang";
            strPara[21] = "prNguoiNhanLenh_NganHang";
            strPara[22] = "prKeToan";
            strPara[23] = "prTPKeToan";
            strPara[24] = "prChuTaiKhoan";

            //Separate
            strPara[25] = "prvSoHieuGiaoDich";
            strPara[26] = "prvNgayLap";
            strPara[27] = "prvGioLap";
            strPara[28] = "prvNganHangGuiLenh";
            strPara[29] = "prvLyDo";

            strPara[30] = "prvSoHieuGiaoDich_Goc";
            strPara[31] = "prvNganHangGui_Goc";
            strPara[32] = "prvNganHangNhan_Goc";
            strPara[33] = "prvNguoiPhatLenh_Goc";
            strPara[34] = "prvNguoiPhatLenh_CMND";
            strPara[35] = "prvNguoiPhatLenh_TaiKhoan";
            strPara[36] = "prvNguoiNhanLenh_Goc";
            strPara[37] = "prvNguoiNhanLenh_CMND";
            strPara[38] = "prvNguoiNhanLenh_TaiKhoan";
            strPara[39] = "prvSoTienBangSo";

            strPara[40] = "prvSoTienBangChu";
            strPara[41] = "prvNgayLap_Goc";
            strPara[42] = "prvGioLap_Goc";
            strPara[43] = "prvNguoiPhatLenh_NganHang";
            strPara[44] = "prvNguoiNhanLenh_NganHang";
            strPara[45] = "prvKeToan";
            strPara[46] = "prvTPKeToan";
            strPara[47] = "prvChuTaiKhoan";

            strPara[48] = "prLenhYeuCauHoanChuyen";
            strPara[49] = "prCoTraLoi";
            strPara[50] = "prTitleTraLoi";
            strPara[51] = "prLyDoTuChoi";
            strPara[52] = "prlblLyDoTuChoi";
            strPara[53] = "prlblNoiDungYeuCau";
            strPara[54] = "prNgayLapTL";
            strPara[55] = "prGioLapTL";

            //get FR information
            TBLFUND_RETURNModule fModule = new TBLFUND_RETURNModule();
            TBLFUND_RETURN objFr = new TBLFUND_RETURN();
            objFr = fModule.GetById(hidFR_ID.Value.Trim());
            // A missing fund return stops the report with a message that includes the ID.
            if (objFr == null)
            {
                MessageBox1.Show("Không tồn tại lệnh hoàn chuyển : id " + hidFR_ID.Value.Trim());
                return;
            }

            //get original transaction info
            TBLTRANSACTIONMSG_ORGModule fmelgolrg = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG objfmg = new TBLTRANSACTIONMSG_ORG();
            // The original transfer is matched on date, originating CI and serial number only.
            string strWhereClause = "FROM TBLTRANSACTIONMSG_ORG WHERE " +
                " TRX_DATE = '" + objFr.TRX_DATE_ORG + "'"
                + " AND O_CI_ID = '" + objFr.O_CI_ID_ORG + "'"
                + " AND SERIAL_NO = '" + objFr.SERIAL_NO_ORG + "'";

            IList<TBLTRANSACTIONMSG_ORG> lstObj = fmelgolrg.GetByQueryString(strWhereClause);

            // Without an original transfer nothing is printed; the message includes the original
            // serial number.
            if (lstObj.Count == 0)
            {
                MessageBox1.Show("Khong ton tai lenh chuyen tien goc SERIAL_NO " + objFr.SERIAL_NO_ORG);
                return;
            }

            objfmg = lstObj[0];
            //---------------------------
            strPara_Value[0] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
            strPara_Value[1] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
            strPara_Value[2] = clsCommon.fcnGetMessage("rptNgayLap");
            strPara_Value[3] = clsCommon.fcnGetMessage("rptGioLap");
            strPara_Value[4] = clsCommon.fcnGetMessage("rptNganHangGui");
            // A null message text for this label becomes an empty string.
            if (clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc") != null)
            {
                strPara_Value[6] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");
            }
            else
            {
                strPara_Value[6] = "";
            }
            strPara_Value[7] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
            strPara_Value[8] = clsCommon.fcnGetMessage("rptNganHangGui");
            strPara_Value[9] = clsCommon.fcnGetMessage("rptNganHangNhan");
            //
            strPara_Value[10] = clsCommon.fcnGetMessage("rptNguoiPhatLenh");
            strPara_Value[11] = clsCommon.fcnGetMessage("rptDiaChi");
            strPara_Value[12] = clsCommon.fcnGetMessage("rptTaiKhoan");
            strPara_Value[13] = clsCommon.fcnGetMessage("rptNguoiNhanLenh");
            strPara_Value[14] = clsCommon.fcnGetMessage("rptDiaChi");
            strPara_Value[15] = clsCommon.fcnGetMessage("rptTaiKhoan");
            strPara_Value[16] = clsCommon.fcnGetMessage("rptSoTienBangSo");
            strPara_Value[17] = clsCommon.fcnGetMessage("rptSoTienBangChu");
            strPara_Value[18] = clsCommon.fcnGetMessage("rptNgayLap");
            strPara_Value[19] = clsCommon.fcnGetMessage("rptGioLap");
            strPara_Value[20] = clsCommon.fcnGetMessage("rptTaiNganHang");
            strPara_Value[21] = clsCommon.fcnGetMessage("rptTaiNganHang");
            strPara_Value[22] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
            strPara_Value[24] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();
            strPara_Value[5] = clsCommon.fcnGetMessage("rptLyDo");
            strPara_Value[23] = clsCommon.fcnGetMessage("rptTruongPhongKeToan").ToUpper();
            //------------------------------
            strPara_Value[48] = clsCommon.fcnGetMessage("rptYeuCauHoanChuyen");


            strPara_Value[25] = objFr.SERIAL_NO;
            // The date comes from the fund return's TRX_DATE, but the time is the current clock
            // time when the report is built.
            strPara_Value[26] = clsCommon.fcnShortDateExact(objFr.TRX_DATE).ToString("dd/MM/yyyy"); ;
            strPara_Value[27] = DateTime.Now.ToString("HH:mm:ss");
            // fcnGetCICodeCIName_ByID supplies the code and name text for each CI ID used in the
            // report.
            strPara_Value[28] = clsCommon.fcnGetCICodeCIName_ByID(objFr.O_CI_ID.ToString());
            strPara_Value[29] = objFr.RETURN_REASON;

            strPara_Value[30] = objFr.SERIAL_NO_ORG;
            strPara_Value[31] = clsCommon.fcnGetCICodeCIName_ByID(objFr.O_CI_ID_ORG.ToString());
            strPara_Value[32] = clsCommon.fcnGetCICodeCIName_ByID(objFr.R_CI_ID_ORG.ToString());
            strPara_Value[33] = objFr.SD_NAME_ORG;
            strPara_Value[34] = objfmg.SD_ADDR;
            strPara_Value[35] = objFr.SD_ACCNT_ORG;
            strPara_Value[36] = objFr.RV_NAME_ORG;
            strPara_Value[37] = objfmg.RV_ADDR;
            strPara_Value[38] = objFr.RV_ACCNT_ORG;
            strPara_Value[39] = clsCommon.fcnFomatAmount(objFr.AMOUNT_ORG);
            // Amount in words: Vietnamese wording followed by " đồng" for "vi-VN", and English
            // wording followed by " VNĐ" for any other language.
            if (Session["gstrlanguage"].ToString() == "vi-VN")
            {
                strPara_Value[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(objFr.AMOUNT_ORG)) + " đồng";
            }
            else
            {
                strPara_Value[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(objFr.AMOUNT_ORG, "ENGLISH")) + " VNĐ";
            }
            strPara_Value[41] = clsCommon.fcnShortDateExact(objFr.TRX_DATE_ORG).ToString("dd/MM/yyyy");
            // An empty or null CREATE_TIME on the original gives a blank time instead of calling
            // fcnDateExact.
            if(objfmg.CREATE_TIME + "" != "")
            {
                strPara_Value[42] = clsCommon.fcnDateExact(objfmg.CREATE_TIME).ToString("HH:mm:ss");
            }
            else
            {
                strPara_Value[42] = "";
            }
                
            //---------------------------------------------
            strPara_Value[43] = clsCommon.fcnGetCICodeCIName_ByID(objfmg.O_INDIRECT_ID.ToString());
            strPara_Value[44] = clsCommon.fcnGetCICodeCIName_ByID(objfmg.R_INDIRECT_ID.ToString());
            // The signature fields and the reply fields are sent blank, so the report shows no
            // reply content.
            strPara_Value[45] = "";
            strPara_Value[46] = "";
            strPara_Value[47] = "";
            strPara_Value[49] = "";
            strPara_Value[50] = "";
            strPara_Value[51] = "";
            strPara_Value[54] = "";
            strPara_Value[55] = "";
            strPara_Value[52] = clsCommon.fcnGetMessage("rptLyDoTuChoi");
            strPara_Value[53] = clsCommon.fcnGetMessage("rptNoiDungYeuCau");

            //exception Null
            int i;
            // Any entry still null, such as a message key without text or a null record field,
            // becomes an empty string, so the viewer receives a value for each name.
            for (i = 0; i < strPara_Value.Length; i++) 
            {
                if (strPara_Value[i] == null)
                {                                        
                    strPara_Value[i] = "";
                }
            }
            // The viewer page reads the report file name, the parameter names and values, and the
            // return URL from these session keys; all four must be set before the redirect.
            Session["TenBaoCao"] = "rptHoanChuyen.rpt";
            Session["TenPara"] = strPara;
            Session["GiaTriPara"] = strPara_Value;
            Session["BACKURL"] = Request.Url.AbsoluteUri;

            // The one-argument Redirect ends the response, so no code after it runs.
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");

          
        }

        /// <summary>
        /// Builds the reply report rptTraLoiHoanChuyen.rpt for the loaded fund return. It finds the
        /// reply through the same RET_ keys used on load, finds the original transfer, fills 58
        /// parallel name/value entries (the 56 of the fund-return report plus two form codes) and
        /// redirects to the report viewer. Nothing happens when no fund return is loaded or when it
        /// has no reply; a missing original shows a message.
        /// </summary>
        private void subPrint()
        {
            try
            {
                if (hidFR_ID.Value.Trim() == "")
                {
                    return;
                }
                string strFR_ID = hidFR_ID.Value.Trim();
                TBLFUND_RETURNModule moduleFR = new TBLFUND_RETURNModule();
                TBLFUND_RETURN objFR = new TBLFUND_RETURN();
                objFR = moduleFR.GetById(strFR_ID);

                TBLFUND_RETURNX objFRX = new TBLFUND_RETURNX();
                TBLFUND_RETURNXModule modFRX = new TBLFUND_RETURNXModule();
                string strSql = "FROM TBLFUND_RETURNX WHERE RET_TRX_TYPE ='" + objFR.TRX_TYPE + "'"
                    + " AND RET_TRX_DATE = '" + objFR.TRX_DATE + "'"
                    + " AND RET_O_CI_ID = " + objFR.O_CI_ID
                    + " AND RET_SERIAL_NO = '" + objFR.SERIAL_NO + "'";

                // Only the first matching reply is printed.
                IList<TBLFUND_RETURNX> lst = modFRX.GetByQueryString(strSql);
                if (lst.Count == 0)
                {
                    return;
                }

                objFRX = lst[0];
                //get original transaction info
                TBLTRANSACTIONMSG_ORGModule fmelgolrg = new TBLTRANSACTIONMSG_ORGModule();
                string strWhereClause = "FROM TBLTRANSACTIONMSG_ORG " +
                    " WHERE  TRX_DATE = '" + objFR.TRX_DATE_ORG + "'"
                    + " AND O_CI_ID = " + objFR.O_CI_ID_ORG
                    + " AND SERIAL_NO = '" + objFR.SERIAL_NO_ORG + "'";

                IList<TBLTRANSACTIONMSG_ORG> lstObj = fmelgolrg.GetByQueryString(strWhereClause);

                if (lstObj.Count == 0)
                {
                    MessageBox1.Show("Khong ton tai lenh chuyen tien goc");
                    return;
                }

                TBLTRANSACTIONMSG_ORG objfmg = lstObj[0];

                // The arrays hold 58 entries because two form-code pairs are appended after the
                // shared 56.
                string[] strPara = new string[58];
                string[] strPara_Value = new string[58];

                //Ten parameter                                                
                strPara[0] = "prThanhToanDienTuLienNganHang";
                strPara[1] = "prSoHieuGiaoDich";
                strPara[2] = "prNgayLap";
                strPara[3] = "prGioLap";
                strPara[4] = "prNganHangGuiLenh";
                strPara[5] = "prLyDo";
                strPara[6] = "prCacThongTinGiaoDichGoc";
                strPara[7] = "prSoHieuGiaoDich_Goc";
                strPara[8] = "prNganHangGui_Goc";
                strPara[9] = "prNganHangNhan_Goc";

                strPara[10] = "prNguoiPhatLenh_Goc";
                strPara[11] = "prNguoiPhatLenh_CMND";
                strPara[12] = "prNguoiPhatLenh_TaiKhoan";
                strPara[13] = "prNguoiNhanLenh_Goc";
                strPara[14] = "prNguoiNhanLenh_CMND";
                strPara[15] = "prNguoiNhanLenh_TaiKhoan";
                strPara[16] = "prSoTienBangSo";
                strPara[17] = "prSoTienBangChu";
                strPara[18] = "prNgayLap_Goc";
                strPara[19] = "prGioLap_Goc";
                strPara[20] = "prNguoiPhatLenh_NganHang";
                strPara[21] = "prNguoiNhanLenh_NganHang";
                strPara[22] = "prKeToan";
                strPara[23] = "prTPKeToan";
                strPara[24] = "prChuTaiKhoan";

                //Separate
                strPara[25] = "prvSoHieuGiaoDich";
                strPara[26] = "prvNgayLap";
                strPara[27] = "prvGioLap";
                strPara[28] = "prvNganHangGuiLenh";
                strPara[29] = "prvLyDo";

                strPara[30] = "prvSoHieuGiaoDich_Goc";
                strPara[31] = "prvNganHangGui_Goc";
                strPara[32] = "prvNganHangNhan_Goc";
                strPara[33] = "prvNguoiPhatLenh_Goc";
                strPara[34] = "prvNguoiPhatLenh_CMND";
                strPara[35] = "prvNguoiPhatLenh_TaiKhoan";
                strPara[36] = "prvNguoiNhanLenh_Goc";
                strPara[37] = "prvNguoiNhanLenh_CMND";
                strPara[38] = "prvNguoiNhanLenh_TaiKhoan";
                strPara[39] = "prvSoTienBangSo";

                strPara[40] = "prvSoTienBangChu";
                strPara[41] = "prvNgayLap_Goc";
                strPara[42] = "prvGioLap_Goc";
                strPara[43] = "prvNguoiPhatLenh_NganHang";
                strPara[44] = "prvNguoiNhanLenh_NganHang";
                strPara[45] = "prvKeToan";
                strPara[46] = "prvTPKeToan";
                strPara[47] = "prvChuTaiKhoan";

                strPara[48] = "prLenhYeuCauHoanChuyen";
                strPara[49] = "prCoTraLoi";
                strPara[50] = "prTitleTraLoi";
                strPara[51] = "prLyDoTuChoi";
                strPara[52] = "prlblLyDoTuChoi";
                strPara[53] = "prlblNoiDungYeuCau";
                strPara[54] = "prNgayLapTL";
                strPara[55] = "prGioLapTL";

                //------------------gan gia tri
                strPara_Value[0] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
                strPara_Value[1] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
                strPara_Value[2] = clsCommon.fcnGetMessage("rptNgayGioLap");
                strPara_Value[3] = clsCommon.fcnGetMessage("rptGioLap");
                strPara_Value[4] = clsCommon.fcnGetMessage("rptNganHangGui");
                strPara_Value[5] = clsCommon.fcnGetMessage("rptLyDo");
                if (clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc") != null)
                {
                    strPara_Value[6] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");
                }
                else
                {
                    strPara_Value[6] = "";
                }
                strPara_Value[7] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
                strPara_Value[8] = clsCommon.fcnGetMessage("rptNganHangGui");
                strPara_Value[9] = clsCommon.fcnGetMessage("rptNganHangNhan");

                strPara_Value[10] = clsCommon.fcnGetMessage("rptNguoiPhatLenh");
                strPara_Value[11] = clsCommon.fcnGetMessage("rptDiaChi");
                strPara_Value[12] = clsCommon.fcnGetMessage("rptTaiKhoan");
                strPara_Value[13] = clsCommon.fcnGetMessage("rptNguoiNhanLenh");
                strPara_Value[14] = clsCommon.fcnGetMessage("rptDiaChi");
                strPara_Value[15] = clsCommon.fcnGetMessage("rptTaiKhoan");
                strPara_Value[16] = clsCommon.fcnGetMessage("rptSoTienBangSo");
                strPara_Value[17] = clsCommon.fcnGetMessage("rptSoTienBangChu");
                strPara_Value[18] = clsCommon.fcnGetMessage("rptThoiDiemTrungTamXL");
                strPara_Value[19] = clsCommon.fcnGetMessage("rptNgayGioLap");
                strPara_Value[20] = clsCommon.fcnGetMessage("rptTaiNganHang");
                strPara_Value[21] = clsCommon.fcnGetMessage("rptTaiNganHang");
                strPara_Value[22] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
                strPara_Value[23] = clsCommon.fcnGetMessage("rptTruongPhongKeToan").ToUpper();
                strPara_Value[24] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();

                strPara_Value[25] = objFRX.SERIAL_NO.ToString();
                // The reply's CREATE_TIME is split into date and time the same way
                // strConvertDateTime does; "12345678901234" gives "78/56/1234" and "90:12:34".
                // Other lengths give blanks.
                string strDate = objFRX.CREATE_TIME.ToString();
                if (strDate.Length == 14)
                {
                    strPara_Value[26] = strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);
                    strPara_Value[27] = strDate.Substring(8, 2) + ":" + strDate.Substring(10, 2) + ":" + strDate.Substring(12, 2);
                }
                else
                {
                    strPara_Value[26] = "";
                    strPara_Value[27] = "";
                }

                // Unlike the other CI entries, this one is the reply's raw numeric O_CI_ID, not a
                // code and name.
                strPara_Value[28] = objFRX.O_CI_ID.ToString();
                // RETURN_REASON and the _ORG fields below are read with ToString, so a null one
                // throws; the catch logs it and rethrows.
                strPara_Value[29] = objFR.RETURN_REASON.ToString();

                strPara_Value[30] = objFR.SERIAL_NO_ORG.ToString();
                // Each original participant is shown as "code - name", built from two separate
                // lookups.
                strPara_Value[31] = clsCommon.fcnGetCICode_ByCI_ID(objFR.O_CI_ID_ORG.ToString()) + " - "
                    + clsCommon.fcnGetCIName_ByCI_ID(objFR.O_CI_ID_ORG.ToString());
                strPara_Value[32] = clsCommon.fcnGetCICode_ByCI_ID(objFR.R_CI_ID_ORG.ToString()) + " - "
                    + clsCommon.fcnGetCIName_ByCI_ID(objFR.R_CI_ID_ORG.ToString());
                strPara_Value[33] = objFR.SD_NAME_ORG.ToString();
                strPara_Value[34] = objfmg.SD_ADDR;
                strPara_Value[35] = objFR.SD_ACCNT_ORG.ToString();
                strPara_Value[36] = objFR.RV_NAME_ORG.ToString();
                strPara_Value[37] = objfmg.RV_ADDR;
                strPara_Value[38] = objFR.RV_ACCNT_ORG.ToString();
                strPara_Value[39] = clsCommon.fcnFomatAmount(objFR.AMOUNT_ORG);
                if (Session["gstrlanguage"].ToString() == "vi-VN")
                {
                    // The amount is converted to decimal before being turned into words, with the
                    // currency word chosen by language as in the fund-return report.
                    strPara_Value[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Convert.ToDecimal(objFR.AMOUNT_ORG))) + " " + "đồng";
                }
                else
                {
                    strPara_Value[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Convert.ToDecimal(objFR.AMOUNT_ORG), "ENGLISH")) + " " + "VNĐ";
                }
                // Entries 41 and 42 both come from the original transfer's CREATE_TIME: the first
                // as a date, the second as date and time.
                DateTime dtime = clsCommon.fcnDateExact(objfmg.CREATE_TIME);
                strPara_Value[41] = dtime.ToString("dd/MM/yyyy");
                strPara_Value[42] = dtime.ToString("dd/MM/yyyy HH:mm:ss");
                // The indirect participants are taken from the page controls that
                // prcLoadFund_Return filled, so they reflect the record currently displayed.
                strPara_Value[43] = txtO_Indirect_Code.Text.Trim() + " - " + lblO_Indirect_Name.Text.Trim();
                strPara_Value[44] = txtR_Indirect_Code.Text.Trim() + " - " + lblR_Indirect_Name.Text.Trim();
                strPara_Value[45] = "";
                strPara_Value[46] = "";
                strPara_Value[47] = "";

                strPara_Value[48] = clsCommon.fcnGetMessage("rptYeuCauHoanChuyen");
                strPara_Value[49] = "COTRALOI";
                // The title and reason follow the radio buttons as they currently stand on the
                // page. With neither checked, both stay null and become empty strings below.
                if (rdbAccept.Checked)
                {
                    strPara_Value[50] = clsCommon.fcnGetMessage("rptChapNhan").ToUpper();
                    strPara_Value[51] = "";
                }
                else if (rdbReject.Checked)
                {
                    strPara_Value[50] = clsCommon.fcnGetMessage("rptTuChoi").ToUpper();
                    strPara_Value[51] = txtReject_Reason.Text.Trim();
                }

                strPara_Value[52] = clsCommon.fcnGetMessage("rptLyDoTuChoi");
                strPara_Value[53] = clsCommon.fcnGetMessage("rptNoiDungYeuCau");
                // For a 14-character CREATE_TIME only index 54 is filled, holding date and time
                // together; 55 stays null and is blanked below.
                strDate=objFRX.CREATE_TIME.ToString();
                if (strDate.Length == 14)
                {
                    strPara_Value[54] = clsCommon.fcnDateExact(strDate).ToString("dd/MM/yyyy HH:mm:ss");
                }
                else
                {
                    strPara_Value[54] = "";
                    strPara_Value[55] = "";
                }
                // The two extra pairs are appended at indexes 56 and 57.
                strPara[56] = "prMau06";
                strPara[57] = "prMau07";
                strPara_Value[56] = "TTLNH-06";
                strPara_Value[57] = "TTLNH-07";

                //exception Null
                int i;
                // Any entry still null becomes an empty string, so each of the 58 names reaches
                // the viewer with a value.
                for (i = 0; i < strPara_Value.Length; i++)
                {
                    if (strPara_Value[i] == null)
                    {
                        strPara_Value[i] = "";
                    }
                }           

                Session["TenPara"] = strPara;
                Session["GiaTriPara"] = strPara_Value;
                Session["TenBaoCao"] = "rptTraLoiHoanChuyen.rpt";
                Session["BACKURL"] = Request.Url.AbsoluteUri;

                // Redirect with endResponse false lets the rest of the page lifecycle finish
                // instead of ending the response, so no thread-abort exception reaches the catch
                // below.
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception ex)
            {
                // Logs the message, then rethrows a new Exception that carries only that message
                // to the button handler.
                clsCommon.fcnWriteLogFile("CITAD.Modules.TaoTraLoiYeuCauHoanChuyenDen.TaoTraLoiYeuCauHoanChuyenDen.btnPrint", ex.Message);
                throw new Exception(ex.Message);
            }
        }
        #endregion
        #region event
        /// <summary>
        /// Wires the message box to the script manager on every request. On the first request only,
        /// it records the login ID and then loads either the single fund return named by the strId
        /// query value or the first item of the session list. Postbacks leave loading to the button
        /// handlers.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            //Attaching MessageBox with script manager
            MessageBox1.ScriptManager1 = ScriptManager1;

            if (!Page.IsPostBack)
            {
                MessageBox1.OnOKScript = "onMBoxOK_Click()";

                // Session["gstrLoginID"] must be present, or ToString throws. The value put into
                // txtUser_ID is cleared again by the load's reset and replaced from the record.
                hidUser_ID.Value = Session["gstrLoginID"].ToString();
                txtUser_ID.Text = hidUser_ID.Value;

                if (Request.QueryString["strId"] != null)
                {
                    string fundStrId = Request.QueryString["strId"].Trim();
                    prcLoadFund_Return(fundStrId);
                }
                else
                {
                    prcLoadFund_Return(0);
                }
            }
        }
        /// <summary>
        /// Steps back one item: hidIndex is parsed as a short, decremented and passed to
        /// prcLoadFund_Return, which stores the index again. Because prcLoadFund_Return logs its
        /// own failures, this catch mostly handles an unreadable hidIndex by redirecting to
        /// warning.aspx.
        /// </summary>
        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            try
            {
                int index = short.Parse(hidIndex.Value) - 1;
                hidIndex.Value = index.ToString();
                prcLoadFund_Return(index);
            }
            catch (Exception ex)
            {
                Response.Redirect("warning.aspx");
            }
        }
        /// <summary>
        /// Steps forward one item. Next is disabled on the last item, so the index normally stays
        /// within the list.
        /// </summary>
        protected void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                int index = short.Parse(hidIndex.Value) + 1;
                hidIndex.Value = index.ToString();
                prcLoadFund_Return(index);
            }
            catch (Exception ex)
            {
                Response.Redirect("warning.aspx");
            }
        }
        /// <summary>
        /// The length test runs before prcAddOrUpdate, which checks emptiness and length again. An
        /// over-long reason is cleared and focus is sent back to the box.
        /// </summary>
        protected void btnReply_Click(object sender, EventArgs e)
        {
            if (rdbReject.Checked && !clsCommon.fcnCheckLength(txtReject_Reason.Text.Trim(), txtReject_Reason.MaxLength))
            {
                hidFocusControlName.Value = txtReject_Reason.ClientID;
                txtReject_Reason.Text = "";
                MessageBox1.Show("OVER_LEN: " + clsCommon.fcnGetMessage("OVER_LEN"), CITAD.Common.MessageBoxType.Error);
                return;
            }

            prcAddOrUpdate();
        }
        /// <summary>
        /// Clears the ID list so a later load of this page without strId finds no list, then
        /// returns to frmTrx_FR_C.aspx.
        /// </summary>
        protected void btnReturnList_Click(object sender, EventArgs e)
        {
            Session["arrFR_ID"] = null;
            Response.Redirect("frmTrx_FR_C.aspx");
        }
        #endregion
        /// <summary>
        /// Choosing Reject opens the reason box, unchecks Accept and moves focus to the box through
        /// the script manager; unchecking Reject does nothing.
        /// </summary>
        protected void rdbReject_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbReject.Checked)
            {
                txtReject_Reason.ReadOnly = false;
                txtReject_Reason.Enabled = true;
                rdbAccept.Checked = false;
                ScriptManager1.SetFocus(txtReject_Reason.ClientID);
            }
        }

        /// <summary>
        /// Choosing Accept clears and locks the reason box, unchecks Reject and moves focus to
        /// Reply. prcAddOrUpdate stores null as the reason for an accepted reply in any case.
        /// </summary>
        protected void rdbAccept_CheckedChanged(object sender, EventArgs e)
        {
            if (rdbAccept.Checked)
            {
                txtReject_Reason.Text = "";
                txtReject_Reason.ReadOnly = true;
                txtReject_Reason.Enabled = false;
                rdbReject.Checked = false;
                ScriptManager1.SetFocus(btnReply.ClientID);

            }
        }

        /// <summary>
        /// Printing always produces the reply report through subPrint.
        /// </summary>
        protected void btnPrint_Click(object sender, EventArgs e)
        {
            subPrint();
        }

        /// <summary>
        /// Runs early in the page lifecycle, before Page_Load, and sets both the culture and the UI
        /// culture of the request thread from Session["gstrLanguage"], so formatting and resource
        /// lookups follow the user's language. Without a language in session, the defaults stay. An
        /// unknown culture name throws, and the catch rethrows it as a plain Exception with the
        /// same message.
        /// </summary>
        protected override void InitializeCulture()
        {

            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string gstrLang = (String)Session["gstrLanguage"];
                    System.Globalization.CultureInfo newCulture = new System.Globalization.CultureInfo(gstrLang);
                    System.Threading.Thread.CurrentThread.CurrentCulture = newCulture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = newCulture;
                };
                base.InitializeCulture();

            }
            catch (Exception sysEx)
            {
                throw new Exception(sysEx.Message);
            }

        }
    }
}
