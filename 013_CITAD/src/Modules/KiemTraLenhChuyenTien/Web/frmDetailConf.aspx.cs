/*
 * Displays one funds-transfer record from TBLTRANSACTIONMSG_ORG so the logged-in user can confirm,
 * return or reject it, and enables only the actions the record's state allows. The record keys
 * being worked on live in a CITADSession list that Page_Load rebuilds on every request. Records
 * are reached through that list with Previous and Next, or by typing a relation number.
 * subShowRecord first clears the form through subUpdateUI(INPUT), then fills every field, then
 * works out a CitadDBAction from status, PROCESS, MAC, input type and confirmer, and hands it back
 * to subUpdateUI. Confirm first compares the fields the user had to re-enter (set by the
 * REINPUTITEMS environment value) against the stored record, then passes the work to
 * clsApproveTransaction. Return and reject rewrite the status inside their own database
 * transaction, regenerate the MAC and write an audit entry. Hidden fields carry the key, MAC and
 * looked-up IDs between postbacks.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using System.Globalization;
using System.Threading;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Web;
namespace CITAD.Modules.KiemTraLenhChuyenTien.Web
{
    public partial class frmDetailConf : System.Web.UI.Page
    {
        /// <summary>
        /// Shared data modules used for lookups while a record is displayed; some methods still
        /// create their own local module instances.
        /// </summary>
        private TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
        private TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
        /// <summary>
        /// Used only to find the pre-authorised debit row that belongs to PA and HP transactions.
        /// </summary>
        private TBLPRE_AUTH_DEBITXModule mdlTBLPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITXModule();
        private TBLCI_LISTModule mdlTBLCI_LIST = new TBLCI_LISTModule();
        /// <summary>
        /// Created fresh in Page_Load on each request from the C_arrID key, so every method that
        /// touches it depends on Page_Load having already run during the request.
        /// </summary>
        private CITADSession objCITADSession;

        /// <summary>
        /// Passed as an int to clsCommon.fcnIsReject, both when deciding whether Reject is offered
        /// and again when fcnReject re-checks the record.
        /// </summary>
        private PersonAs pPersonAs = PersonAs.Conf;

        /// <summary>
        /// Name under which CITADSession keeps the list of message keys this page navigates
        /// through.
        /// </summary>
        private const string C_arrID = "arrID_KIEMTRALENHCHUYENTIEN";

        /// <summary>
        /// Screen states that subUpdateUI applies. The first switch sets button state, and INPUT
        /// also clears the form. The second switch sets which re-entry fields are editable.
        /// </summary>
        private enum CitadDBAction
        {
            CONFIRM,
            REJECT,
            READONLY,
            INPUT,
            RETURNED,
        }

        /// <summary>
        /// Runs once on first load. It attaches the client-side handlers for the three CI code
        /// boxes and sets the character sets their filter controls accept.
        /// </summary>
        private void fcnInitClientEvent()
        {
            try
            {
                txtRCI_Code.Attributes.Add("onkeydown", "javascript:fcnShowCIList(this);");
                txtO_Indirect_Code.Attributes.Add("onkeydown", "javascript:fcnShowCIList(this);");
                txtR_Indirect_Code.Attributes.Add("onkeydown", "javascript:fcnShowCIList(this);");
                txtRCI_Code.Attributes.Add("onblur", "javascript:fcnShowCIListOnChange(this);");
                txtO_Indirect_Code.Attributes.Add("onblur", "javascript:fcnShowCIListOnChange(this);");
                txtR_Indirect_Code.Attributes.Add("onblur", "javascript:fcnShowCIListOnChange(this);");

                // Any RELATION_NO_FORMAT value other than "N", including an empty one, allows
                // letters, digits, '-' and '_' in the relation number.
                if (clsCommon.fcnGetENVControl("RELATION_NO_FORMAT") == "N")
                {
                    ftbRelation_No.ValidChars = "0123456789";
                }
                else
                {
                    ftbRelation_No.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ-_";
                }
                // The CI code boxes also accept space, dot, comma and parentheses, because a user
                // may type into them while searching.
                ftbRCI_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbO_Indirect_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbR_Indirect_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.fcnInitClientEvent", ex.Message);
                // Rethrown after logging so that the calling event handler shows its generic
                // MSG001 message.
                throw ex;
            }
        }

        /// <summary>
        /// Fills the service combo with services whose SERV_CODE is one of six fixed codes and
        /// whose TRX_TYPE the login may use under this menu. The value is TRX_TYPE and the text is
        /// "SERV_CODE - name".
        /// </summary>
        private void subLoadCboServ_Code()
        {
            try
            {
                clsDAL objdal = new clsDAL();
                string strTRX_TYPE = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemTraLenhChuyenTien).Replace(",", "','");
                // Only "vi-VN" selects the Vietnamese name column. Any other session language gets
                // NAME_E.
                string NAME = Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
                string strSQL = "";
                // String concatenation uses + on SQL Server and || on every other database type
                // reported by clsDAL.
                if (objdal.DataBaseType == eDataBaseType.MSSQL)
                {
                    strSQL = " SELECT TRX_TYPE, SERV_CODE + ' - ' + " + NAME + " AS SERV_CODE_NAME ";
                }
                else
                {
                    strSQL = " SELECT TRX_TYPE, SERV_CODE || ' - ' || " + NAME + " AS SERV_CODE_NAME ";
                }
                strSQL += " FROM TBLSERVICE_LIST ";
                strSQL += " WHERE SERV_CODE IN ('LF','HF','HP','PA','HN','PN') ";
                strSQL += " AND TRX_TYPE IN ('" + strTRX_TYPE + "') ";
                DataSet dts = objdal.fcnExecQuery(strSQL);
                // Items are cleared before binding so that repeat calls do not add the rows twice.
                cboServ_Code.Items.Clear();
                cboServ_Code.DataSource = dts;
                cboServ_Code.DataValueField = "TRX_TYPE";
                cboServ_Code.DataTextField = "SERV_CODE_NAME";
                cboServ_Code.DataBind();
                // A placeholder with an empty value is put at index 0. The RETURNED branch of
                // subUpdateUI selects index 0 to show this placeholder.
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    cboServ_Code.Items.Insert(0, new ListItem("- chọn loại giao dịch -", ""));
                }
                else
                {
                    cboServ_Code.Items.Insert(0, new ListItem("- chose transaction type -", ""));
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.subLoadCboServ_Code", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Binds cboFee_Flag to every TBLFEE row, using ID as the value and the name in the session
        /// language as the text, and puts a blank item first. subShowRecord selects FEE_FLAG in
        /// this combo.
        /// </summary>
        private void subLoadCboFee_Flag()
        {           
            cboFee_Flag.Items.Clear();

            TBLFEEModule objFEEModule = new TBLFEEModule();
            var fees = objFEEModule.GetAll();
            cboFee_Flag.DataValueField = "ID";
            if (Session["gstrLanguage"].ToString() == "vi-VN")
            {
                cboFee_Flag.DataTextField = "FEE_NAME_V";
            }
            else
            {
                cboFee_Flag.DataTextField = "FEE_NAME_E";
            }
            cboFee_Flag.DataSource = fees;
            cboFee_Flag.DataBind();

            cboFee_Flag.Items.Insert(0, new ListItem("", ""));
        }

        /// <summary>
        /// Value of cboLTH that switches dgvMLNS to its three-column layout.
        /// </summary>
        private const string PHI_LEPHI_BO_NGANH = "02";
        /// <summary>
        /// Applies the column layout of dgvMLNS for the selected cboLTH value and copies that value
        /// into hidLTHCode for the client. It is called again after every DataBind of the grid, and
        /// after INPUT resets cboLTH, because the header row is rebuilt when the grid binds.
        /// </summary>
        private void CBOLTH_SelectedChanged()
        {
            bool isPHI_LEPHI_BO_NGANH = String.Compare(cboLTH.SelectedValue,PHI_LEPHI_BO_NGANH) == 0;

            hidLTHCode.Value = cboLTH.SelectedValue;

            // For "02", columns 3 and 4 are hidden and the first three headers take their text
            // from local resources. For any other code, columns 3 and 4 are shown again and the
            // header texts are left as they are.
            if (isPHI_LEPHI_BO_NGANH)
            {
                dgvMLNS.Columns[3].Visible = false;
                dgvMLNS.Columns[4].Visible = false;
                dgvMLNS.HeaderRow.Cells[0].Text = (string)GetLocalResourceObject("lblTitleSoHoSoResource1.Text");
                dgvMLNS.HeaderRow.Cells[1].Text = (string)GetLocalResourceObject("lblTitleNgayHoSoResource1.Text");
                dgvMLNS.HeaderRow.Cells[2].Text = (string)GetLocalResourceObject("lblTitlePhiResource1.Text");
            }
            else
            {
                dgvMLNS.Columns[3].Visible = true;
                dgvMLNS.Columns[4].Visible = true;
            }
        }
        /// <summary>
        /// Sends the confirmation to clsApproveTransaction. The MAC passed in is the one held in
        /// hidMAC from when the record was displayed, together with the displayed serial number and
        /// the login. The record is always redisplayed afterwards so the new status and button
        /// state show up.
        /// </summary>
        private void fcnConfirm(string i_strMSG_KEY)
        {
            try
            {
                clsApproveTransaction objApproveTransaction = new clsApproveTransaction();
                string strMSG_TRX = "";
                string strMSG_DEADLOCK = "";
                string strMSG1 = "";
                string strMSG2 = "";
                string strMSG3 = "";
                // A false result means the confirmation did not go through. The by-ref strings
                // tell the caller which rule failed, and each one comes back with a prefix to
                // which a fixed Vietnamese explanation is added here.
                if (!objApproveTransaction.fcnConfirmTRANSACTIONMSG_ORG(i_strMSG_KEY, hidMAC.Value,
                    txtSerial_No.Text, (string)Session["gstrLoginID"], out strMSG_TRX, ref strMSG_DEADLOCK, ref strMSG3, ref strMSG2, ref strMSG1))
                {
                    // The deadlock message is shown on its own check, so it can appear along with
                    // the message picked by the chain below, including strMSG_TRX when the other
                    // three are empty.
                    if (!string.IsNullOrEmpty(strMSG_DEADLOCK))
                    {
                        strMSG_DEADLOCK += " : Tài khoản NH phục vụ người nhận thuộc hệ thống KBNN không đúng định dạng: \n      Định dạng (1): “xxxx.x.xxxxxxx” \n      Định dạng (2): “xxxx.x.xxxxxxx.xxxxx”.";
                        MessageBox1.Show(strMSG_DEADLOCK);
                    }
                    // Only the first non-empty one of strMSG3, strMSG1 and strMSG2 is shown, in
                    // that order. The general strMSG_TRX text is shown only when all three are
                    // empty.
                    if (!string.IsNullOrEmpty(strMSG3))
                    {
                        strMSG3 += ": Ngân hàng phục vụ người nhận thuộc KBNN, số tài khoản thuộc hệ thống KBNN : bắt buộc phải nhập thông tin thu NSNN!";
                        MessageBox1.Show(strMSG3);
                    }
                    else if (!string.IsNullOrEmpty(strMSG1))
                    {
                        strMSG1 += " :Giao dịch có thông tin thu NSNN \n Tài khoản NH phục vụ người nhận phải thuộc hệ thống KBNN!";
                        MessageBox1.Show(strMSG1);
                    }
                    else if (!string.IsNullOrEmpty(strMSG2))
                    {
                        strMSG2 += " : GD có thông tin thu NSNN và NH phục vụ người nhận phải thuộc hệ thống KBNN : Số tài khoản phải thuộc hệ thống KBNN";
                        MessageBox1.Show(strMSG2);
                    }
                    else
                    {
                        MessageBox1.Show(strMSG_TRX);
                    }
                }
                // Reloads by key from the database rather than reusing the hidden fields, so the
                // screen reflects whatever clsApproveTransaction stored.
                subShowRecord(i_strMSG_KEY);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.fcnConfirm", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Sends a confirmable record back, inside a database transaction that is rolled back on
        /// every early exit and on any exception. It writes the confirmer, PROCESS 4, the reason
        /// and a rebuilt TRX_STATUS, then regenerates the MAC from the saved data and audits with
        /// action code 6.
        /// </summary>
        private void fcnReturn(string i_strMSG_KEY)
        {
            TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();
            TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
            //Nếu không có record này, thì thông báo lỗi và load lại màn hình
            objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY, true);
            // The record may have been removed since it was shown. Its key is dropped from the
            // navigation list and the form is cleared before rolling back.
            if (objTBLTRANSACTIONMSG_ORG == null)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                subUpdateUI(CitadDBAction.INPUT);
                objTBLTRANSACTIONMSG_ORGModule.Rollback();
                return;
            }
            CitadDBAction citadAction = CitadDBAction.READONLY;
            // Re-checks on the server the same MAC and confirm-status condition that enabled the
            // Return button, so a stale page cannot return a record whose state has changed.
            if (clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG) && clsCommon.fcnIsConfirm(objTBLTRANSACTIONMSG_ORG.TRX_STATUS))
            {
                citadAction = CitadDBAction.CONFIRM;
            }
            if (citadAction != CitadDBAction.CONFIRM)
            {
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                subShowRecord(objTBLTRANSACTIONMSG_ORG);
                objTBLTRANSACTIONMSG_ORGModule.Rollback();
                return;
            }
            try
            {
                objTBLTRANSACTIONMSG_ORG.CONFIRM_ID = (string)Session["gstrLoginID"];
                //TRX_STATUS = kiem soat vien tu choi, kiem soat vien kiem soat lai
                objTBLTRANSACTIONMSG_ORG.PROCESS = 4;
                // The reason comes from hidMsg_Reason, which client script is expected to fill
                // before posting back.
                objTBLTRANSACTIONMSG_ORG.MSG_REASON = clsCommon.fcnFomatContent(hidMsg_Reason.Value);
                // Keeps the first two status characters, then adds "1" and twelve zeros, giving 15
                // characters. For example, "XY" followed by anything becomes "XY1000000000000". A
                // status shorter than two characters throws here and ends in the MORG44 rollback
                // path.
                objTBLTRANSACTIONMSG_ORG.TRX_STATUS = objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(0, 2) + "1" + string.Empty.PadRight(12, '0');
                if (!clsCommon.fcnIsHighServiceByID(objTBLTRANSACTIONMSG_ORG.TRX_TYPE))
                {
                    // For services that fcnIsHighServiceByID does not report as high, the last
                    // three characters become "100". For example, "XY1000000000000" becomes
                    // "XY1000000000100".
                    objTBLTRANSACTIONMSG_ORG.TRX_STATUS = objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(0, 12) + "100";
                }
                // The changed row is flushed inside the open transaction before the message is
                // built. fcnMakeMessage receives only the record ID.
                objTBLTRANSACTIONMSG_ORGModule.SaveOrUpdate(objTBLTRANSACTIONMSG_ORG);
                objTBLTRANSACTIONMSG_ORGModule.Flush();
                //Tạo lại MAC
                string strMessage = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG.ID);
                // The new MAC covers the rebuilt message, the new status and PROCESS, and the
                // original APPR_IN values. Without it, the next fcnCheckMAC on this record would
                // fail.
                objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strMessage, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, (int)objTBLTRANSACTIONMSG_ORG.PROCESS, objTBLTRANSACTIONMSG_ORG.APPR_IN_ID, objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);
                objTBLTRANSACTIONMSG_ORGModule.SaveOrUpdate(objTBLTRANSACTIONMSG_ORG);
                objTBLTRANSACTIONMSG_ORGModule.Flush();
                subShowRecord(objTBLTRANSACTIONMSG_ORG);
                // The audit call is inside the transaction, so if auditing fails the status change
                // is rolled back as well. The action code here is 6. fcnReject passes 7.
                clsCommon.fcnAudit(objTBLTRANSACTIONMSG_ORG.ID, (long)objTBLTRANSACTIONMSG_ORG.O_CI_ID, (string)Session["gstrLoginID"], 6, (string)Application["gstrCI_Date"], objTBLTRANSACTIONMSG_ORG.TRX_STATUS, objTBLTRANSACTIONMSG_ORG.MAC, strMessage, objTBLTRANSACTIONMSG_ORG.MSG_REASON, "F", (long)objTBLTRANSACTIONMSG_ORG.PROCESS, objTBLTRANSACTIONMSG_ORG.SERIAL_NO, objTBLTRANSACTIONMSG_ORG.TRX_DATE, objTBLTRANSACTIONMSG_ORG.TRX_TYPE);
                // Commit happens only after both saves and the audit have succeeded.
                objTBLTRANSACTIONMSG_ORGModule.Commit();
            }
            catch (Exception ex)
            {
                // The exception is not rethrown, so btnReturn_Click does not add its MSG001
                // message on top of MORG44.
                objTBLTRANSACTIONMSG_ORGModule.Rollback();
                MessageBox1.Show("MORG44: " + clsCommon.fcnGetMessage("MORG44"), MessageBoxType.Warning);
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.fcnRejectTrx", ex.Message);
            }
        }
        /// <summary>
        /// Rejects a record inside a database transaction. The data changes, MAC regeneration and
        /// rollback handling match fcnReturn step for step. The differences are the guard condition
        /// and the audit action code, which is 7 here.
        /// </summary>
        private void fcnReject(string i_strMSG_KEY)
        {
            TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();
            TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
            //Nếu không có record này, thì thông báo lỗi và load lại màn hình
            objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY, true);
            if (objTBLTRANSACTIONMSG_ORG == null)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                subUpdateUI(CitadDBAction.INPUT);
                objTBLTRANSACTIONMSG_ORGModule.Rollback();
                return;
            }
            CitadDBAction citadAction = CitadDBAction.READONLY;
            // Reject is allowed only when the MAC is valid, fcnIsReject accepts the status for
            // this PersonAs, and the current login is the record's CONFIRM_ID. This is the same
            // condition subShowRecord uses to enable the Reject button.
            if (clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG) && clsCommon.fcnIsReject((int)pPersonAs, objTBLTRANSACTIONMSG_ORG.TRX_STATUS) && objTBLTRANSACTIONMSG_ORG.CONFIRM_ID == (string)Session["gstrLoginID"])
            {
                citadAction = CitadDBAction.REJECT;
            }
            if (citadAction != CitadDBAction.REJECT)
            {
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                subShowRecord(objTBLTRANSACTIONMSG_ORG);
                objTBLTRANSACTIONMSG_ORGModule.Rollback();
                return;
            }
            try
            {
                objTBLTRANSACTIONMSG_ORG.CONFIRM_ID = (string)Session["gstrLoginID"];
                //TRX_STATUS = kiem soat vien tu choi, kiem soat vien kiem soat lai
                objTBLTRANSACTIONMSG_ORG.PROCESS = 4;
                objTBLTRANSACTIONMSG_ORG.MSG_REASON = clsCommon.fcnFomatContent(hidMsg_Reason.Value);
                // Same 15-character status rebuild as fcnReturn: two kept characters, "1", then
                // twelve zeros, and then "100" as the last three for services that are not high.
                objTBLTRANSACTIONMSG_ORG.TRX_STATUS = objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(0, 2) + "1" + string.Empty.PadRight(12, '0');
                if (!clsCommon.fcnIsHighServiceByID(objTBLTRANSACTIONMSG_ORG.TRX_TYPE))
                {
                    objTBLTRANSACTIONMSG_ORG.TRX_STATUS = objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(0, 12) + "100";
                }
                objTBLTRANSACTIONMSG_ORGModule.SaveOrUpdate(objTBLTRANSACTIONMSG_ORG);
                objTBLTRANSACTIONMSG_ORGModule.Flush();
                //Tạo lại MAC
                string strMessage = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG.ID);
                objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strMessage, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, (int)objTBLTRANSACTIONMSG_ORG.PROCESS, objTBLTRANSACTIONMSG_ORG.APPR_IN_ID, objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);
                objTBLTRANSACTIONMSG_ORGModule.SaveOrUpdate(objTBLTRANSACTIONMSG_ORG);
                objTBLTRANSACTIONMSG_ORGModule.Flush();
                subShowRecord(objTBLTRANSACTIONMSG_ORG);
                // Audit action code 7, recorded with the regenerated MAC and the message it was
                // built from.
                clsCommon.fcnAudit(objTBLTRANSACTIONMSG_ORG.ID, (long)objTBLTRANSACTIONMSG_ORG.O_CI_ID, (string)Session["gstrLoginID"], 7, (string)Application["gstrCI_Date"], objTBLTRANSACTIONMSG_ORG.TRX_STATUS, objTBLTRANSACTIONMSG_ORG.MAC, strMessage, objTBLTRANSACTIONMSG_ORG.MSG_REASON, "F", (long)objTBLTRANSACTIONMSG_ORG.PROCESS, objTBLTRANSACTIONMSG_ORG.SERIAL_NO, objTBLTRANSACTIONMSG_ORG.TRX_DATE, objTBLTRANSACTIONMSG_ORG.TRX_TYPE);
                objTBLTRANSACTIONMSG_ORGModule.Commit();
            }
            catch (Exception ex)
            {
                objTBLTRANSACTIONMSG_ORGModule.Rollback();
                MessageBox1.Show("MORG44: " + clsCommon.fcnGetMessage("MORG44"), MessageBoxType.Warning);
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.fcnRejectTrx", ex.Message);
            }
        }
        /// <summary>
        /// Loads a record by MSG_KEY, doubling any single quotes inside the key. If nothing
        /// matches, the trimmed key is removed from the navigation list and the form is cleared.
        /// </summary>
        private void subShowRecord(string i_strMSG_KEY)
        {
            i_strMSG_KEY = i_strMSG_KEY.Trim();
            TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            var objTBLTRANSACTIONMSG_ORGLst = objTBLTRANSACTIONMSG_ORGModule.GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "' ");
            if (objTBLTRANSACTIONMSG_ORGLst.Count == 0)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                subUpdateUI(CitadDBAction.INPUT);
                return;
            }
            // When more than one row matches, only the first one is shown.
            subShowRecord(objTBLTRANSACTIONMSG_ORGLst[0]);
        }
        /// <summary>
        /// Fills the whole form from one record and then decides the screen state. Every step runs
        /// after an INPUT reset, so fields that the record leaves unset stay blank rather than
        /// keeping values from the previous record.
        /// </summary>
        private void subShowRecord(TBLTRANSACTIONMSG_ORG tbltrx)
        {
            try
            {
                subUpdateUI(CitadDBAction.INPUT);

                // The access test checks whether TRX_TYPE occurs as a substring of the
                // comma-separated list of types the login may use for this menu.
                var isSERVICE_CODE = fcnIsSERVICE_CODE(tbltrx.TRX_TYPE);

                if (!isSERVICE_CODE)
                {
                    // A record the user may not handle is dropped from the navigation list and the
                    // form stays in the cleared INPUT state.
                    objCITADSession.Remove(tbltrx.ID);
                    MessageBox1.Show("MORG100: " + clsCommon.fcnGetMessage("MORG100") + tbltrx.RELATION_NO, MessageBoxType.Error);
                    return;
                }
                // Adding the key here lets records found by relation number take part in Previous
                // and Next navigation and in the counter.
                objCITADSession.Add(tbltrx.ID);
                hidMsg_Key.Value = tbltrx.ID;
                // Appending "" turns a null into "", so this pattern works as a null-or-empty test
                // for strings and for nullable numeric IDs alike.
                if ((tbltrx.TRX_TYPE + "") != "")
                {
                    cboServ_Code.SelectedValue = tbltrx.TRX_TYPE;
                    hidTrx_Type.Value = tbltrx.TRX_TYPE;
                }
                txtRelation_No.Text = tbltrx.RELATION_NO;
                if ((tbltrx.O_CI_ID + "") != "")
                {
                    hidO_CI_ID.Value = tbltrx.O_CI_ID.ToString();
                    // Each CI ID is resolved through TBLCI_LIST so that both the code and the name
                    // can be shown.
                    TBLCI_LIST objTBLCI_LIST = mdlTBLCI_LIST.GetById((long)tbltrx.O_CI_ID);
                    txtOCI_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblOCI_Name.Text = objTBLCI_LIST.CI_NAME;
                }
                if ((tbltrx.TRX_DATE + "") != "")
                {
                    hidTrx_Date.Value = tbltrx.TRX_DATE;
                    txtDate.Text = clsCommon.fcnShortDateExact(tbltrx.TRX_DATE).ToString("dd/MM/yyyy");
                }
                if ((tbltrx.CREATE_TIME + "") != "")
                {
                    txtTime.Text = clsCommon.fcnDateExact(tbltrx.CREATE_TIME).ToString("HH:mm:ss");
                }
                if ((tbltrx.R_CI_ID + "") != "")
                {
                    hidR_CI_ID.Value = tbltrx.R_CI_ID.ToString();
                    TBLCI_LIST objTBLCI_LIST = mdlTBLCI_LIST.GetById((long)tbltrx.R_CI_ID);
                    txtRCI_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblRCI_Name.Text = objTBLCI_LIST.CI_NAME;
                    hidlblRCI_Name.Value = lblRCI_Name.Text;
                }
                txtUser_ID.Text = (string)Session["gstrLoginID"];
                // The user shown depends on PROCESS: 1 or 2 shows the originator, 3 or 4 shows the
                // confirmer, and any other value, including null, shows the approver.
                switch (tbltrx.PROCESS)
                {
                    case 1:
                    case 2:
                        txtUser_ID.Text = tbltrx.ORIG_ID;
                        break;
                    case 3:
                    case 4:
                        txtUser_ID.Text = tbltrx.CONFIRM_ID;
                        break;
                    default:
                        txtUser_ID.Text = tbltrx.APPR_ID;
                        break;
                }
                txtAmount.Text = tbltrx.AMOUNT;
                txtCurrency.Text = tbltrx.CURRENCY;
                txtSerial_No.Text = tbltrx.SERIAL_NO;
                if ((tbltrx.SD_TIME + "") != "")
                {
                    // The raw SD_TIME is kept in a hidden field, and a copy formatted as
                    // dd/MM/yyyy HH:mm:ss is displayed.
                    hidSD_Time.Value = tbltrx.SD_TIME;
                    txtDisplaySDTime.Text = clsCommon.fcnDateExact(tbltrx.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }
                hidTrx_Status.Value = tbltrx.TRX_STATUS;
                // The status text comes from the record ID and the table name, not from the raw
                // TRX_STATUS, which is kept in hidTrx_Status.
                txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(tbltrx.ID, "TBLTRANSACTIONMSG_ORG");
                txtSD_Name.Text = tbltrx.SD_NAME;
                txtSD_Code.Text = tbltrx.SD_CODE;
                txtSD_ADDR.Text = tbltrx.SD_ADDR;
                txtSD_ACCNT.Text = tbltrx.SD_ACCNT;
                if ((tbltrx.O_INDIRECT_ID + "") != "")
                {
                    hidO_Indirect_ID.Value = tbltrx.O_INDIRECT_ID.ToString();
                    TBLCI_LISTModule objTBLCI_LISTModule1 = new TBLCI_LISTModule();
                    TBLCI_LIST objTBLCI_LIST1 = objTBLCI_LISTModule1.GetById((long)tbltrx.O_INDIRECT_ID);
                    txtO_Indirect_Code.Text = objTBLCI_LIST1.CI_CODE;
                    lblO_Indirect_Name.Text = objTBLCI_LIST1.CI_NAME;
                    hidlblO_Indirect_Name.Value = lblO_Indirect_Name.Text;
                }
                txtSD_Indentify.Text = tbltrx.SD_IDENTIFY;
                txtRV_Name.Text = tbltrx.RV_NAME;
                // The RV_CODE is looked up as a CI_CODE. When no row matches, the stored code is
                // shown as it is.
                if (tbltrx.RV_CODE != null)
                {
                    var mdlTBLCI_LIST = new TBLCI_LISTModule();
                    var rvs = mdlTBLCI_LIST.GetByQueryString($"FROM TBLCI_LIST WHERE CI_CODE = '{tbltrx.RV_CODE.Replace("'", "''")}'");
                    if (rvs.Count > 0)
                    {
                        var rv = rvs[0];
                        txtRV_Code.Text = rv.CI_CODE;
                    }
                    else
                    {
                        txtRV_Code.Text = tbltrx.RV_CODE;
                    }
                }
                txtRV_ADDR.Text = tbltrx.RV_ADDR;
                txtRV_ACCNT.Text = tbltrx.RV_ACCNT;
                if ((tbltrx.R_INDIRECT_ID + "") != "")
                {
                    hidR_Indirect_ID.Value = tbltrx.R_INDIRECT_ID.ToString();
                    TBLCI_LISTModule objTBLCI_LISTModule2 = new TBLCI_LISTModule();
                    TBLCI_LIST objTBLCI_LIST2 = objTBLCI_LISTModule2.GetById((long)tbltrx.R_INDIRECT_ID);
                    txtR_Indirect_Code.Text = objTBLCI_LIST2.CI_CODE;
                    lblR_Indirect_Name.Text = objTBLCI_LIST2.CI_NAME;
                    hidlblR_Indirect_Name.Value = lblR_Indirect_Name.Text;
                }
                txtRV_Indentify.Text = tbltrx.RV_IDENTIFY;
                txtTax_Code.Text = tbltrx.TAX_CODE;
                if (string.IsNullOrEmpty(tbltrx.REFERENCE))
                {
                    tbltrx.REFERENCE = "";
                }
                txtReference.Text = tbltrx.REFERENCE;
                hidReference.Value = tbltrx.REFERENCE;
                txtContent.Text = tbltrx.CONTENT;
                // The OPERT1 name is resolved at level 1 by fcnGetOperationName.
                if ((tbltrx.OPERT1 + "") != "")
                {
                    txtOPRT1.Text = tbltrx.OPERT1;
                    lblDisplay_OP1.Text = clsCommon.fcnGetOperationName(tbltrx.OPERT1, 1);
                }
                if ((tbltrx.OPERT2 + "") != "")
                {
                    txtOPRT2.Text = tbltrx.OPERT2;
                    TBLOPERATION2Module objTBLOPERATION2Module = new TBLOPERATION2Module();
                    TBLOPERATION2 objTBLOPERATION2 = objTBLOPERATION2Module.GetById(txtOPRT2.Text.Trim());
                    // An OPERT2 that is not in TBLOPERATION2 is treated as a TBLTRX_TYPE ID, and
                    // REFERENCE is then read as fixed-width fields. The displayed reference is
                    // blanked, and the filled txtTrxType later makes the interbank-market fieldset
                    // visible. REFERENCE must have at least 10 characters, and after any prefix is
                    // skipped, at least 19. Shorter values throw, and the exception is logged and
                    // rethrown.
                    if (objTBLOPERATION2 == null)
                    {
                        txtReference.Text = "";
                        string strNature = tbltrx.REFERENCE;
                        // When the reference starts with VSDGOVBOND, its first 25 characters are
                        // skipped before the fixed fields are read.
                        if (strNature.Substring(0, 10) == "VSDGOVBOND")
                        {
                            strNature = strNature.Substring(25);
                        }
                        string strTemp = strNature.Substring(0, 8);
                        // The first eight characters are read as ddMMyyyy and shown with slashes,
                        // so a prefix "abcdefgh" displays as "ab/cd/efgh".
                        dtpTRX_Date.Text = strTemp.Substring(0, 2) + "/" + strTemp.Substring(2, 2) + "/" + strTemp.Substring(4, 4);

                        TBLTRX_TYPEModule objTBLTRX_TYPEModule = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE objTBLTRX_TYPE = objTBLTRX_TYPEModule.GetById(tbltrx.OPERT2);
                        txtTrxType.Text = objTBLTRX_TYPE.ID;
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblTrxType.Text = objTBLTRX_TYPE.NAME_E;
                        }
                        else
                        {
                            lblTrxType.Text = objTBLTRX_TYPE.NAME_V;
                        }
                        lblDisplay_OP2.Text = lblTrxType.Text;

                        // Characters 8 to 12 (five) fill txtLaiSuat, and characters 13 to 16
                        // (four) fill txtKyHan.
                        txtLaiSuat.Text = strNature.Substring(8, 5);
                        txtKyHan.Text = strNature.Substring(13, 4);

                        TBLCURRENCYModule objTBLCURRENCYModule = new TBLCURRENCYModule();
                        // Characters 17 and 18 are the currency ID looked up in TBLCURRENCY.
                        TBLCURRENCY objTBLCURRENCY = objTBLCURRENCYModule.GetById(strNature.Substring(17, 2));
                        txtCurrency2.Text = objTBLCURRENCY.ID;
                        lblCurrency.Text = objTBLCURRENCY.CURRENCY;
                        // Only for trade type 902, everything from character 19 onward is the
                        // TBLVALUABLE_PAPERS ID.
                        if (objTBLTRX_TYPE.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule objTBLVALUABLE_PAPERSModule = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS objTBLVALUABLE_PAPER = objTBLVALUABLE_PAPERSModule.GetById(strNature.Substring(19, strNature.Length - 19));
                            txtValuablePapers.Text = objTBLVALUABLE_PAPER.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblValuablePapers.Text = objTBLVALUABLE_PAPER.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = objTBLVALUABLE_PAPER.NAME_V;
                            }
                        }
                    }
                    else
                    {
                        lblDisplay_OP2.Text = objTBLOPERATION2.NAME;
                    }
                }
                if ((tbltrx.FEE_FLAG + "") != "")
                {
                    cboFee_Flag.SelectedValue = tbltrx.FEE_FLAG;
                }
                // READONLY is the starting state. Only the checks further down can raise it to
                // CONFIRM, REJECT or RETURNED.
                CitadDBAction citadAction = CitadDBAction.READONLY;
                if ((tbltrx.FEE_CI_ID + "") != "")
                {
                    hidFeeCI_ID.Value = tbltrx.FEE_CI_ID.ToString();
                    TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                    TBLCI_LIST objTBLCI_LIST = objTBLCI_LISTModule.GetById((long)tbltrx.FEE_CI_ID);
                    txtFeeCICode.Text = objTBLCI_LIST.CI_CODE;
                    lblFeeCIName.Text = objTBLCI_LIST.CI_NAME;
                }
                hidTAD_ID.Value = tbltrx.TAD_ID;
                hidMAC.Value = tbltrx.MAC;
                hidMsg_Type.Value = tbltrx.MSG_TYPE;
                hidInput_Type.Value = tbltrx.INPUT_TYPE;
                hidE_Sign.Value = tbltrx.E_SIGN;
                hidProcess.Value = tbltrx.PROCESS.ToString();
                // The first two characters of the selected combo text are the SERV_CODE, because
                // the text is built as "SERV_CODE - name".
                switch (cboServ_Code.SelectedItem.Text.Substring(0, 2))
                {
                    case "PA":
                    case "HP":
                        // For PA and HP, the linked pre-authorised debit row is found through the
                        // original date, serial number and sending CI ID.
                        string strP_SQL = "";
                        strP_SQL += " FROM TBLPRE_AUTH_DEBITX ";
                        strP_SQL += " WHERE TRX_DATE_ORG = '" + tbltrx.TRX_DATE + "' ";
                        strP_SQL += "     AND SERIAL_NO_ORG = '" + tbltrx.SERIAL_NO + "' ";
                        strP_SQL += "     AND O_CI_ID_ORG = " + tbltrx.O_CI_ID;
                        var tblPreAuthDebitL = mdlTBLPRE_AUTH_DEBITX.GetByQueryString(strP_SQL);
                        if (tblPreAuthDebitL.Count != 0)
                        {
                            TBLPRE_AUTH_DEBITX tblPreAuthDebit = tblPreAuthDebitL[0];
                            TBLSERVICE_LIST tblService = mdlTBLSERVICE_LIST.GetById(tblPreAuthDebit.TRX_TYPE);
                            // LU and HU check Reject, LA and HA check Accept. Any other service
                            // code leaves both radio buttons as they were.
                            switch (tblService.SERV_CODE)
                            {
                                case "LU":
                                case "HU":
                                    rdbReject.Checked = true;
                                    rdbAccept.Checked = false;
                                    break;
                                case "LA":
                                case "HA":
                                    rdbAccept.Checked = true;
                                    rdbReject.Checked = false;
                                    break;
                            }
                            txtReject_Reason.Text = tblPreAuthDebit.REJECT_REASON + "";
                            // fdsDebit is shown only when a linked row exists. INPUT hides it
                            // again for the next record.
                            fdsDebit.Visible = true;
                        }
                        break;
                    default:
                        break;
                }
                //Hiển thị tổng số lệnh
                lblTongSo.Text = (objCITADSession.IndexOf(tbltrx.ID) + 1) + "/" + objCITADSession.Count;
                // Records with INPUT_TYPE "C" skip the MAC check. Every other input type must pass
                // fcnCheckMAC, or it stays READONLY and an error is shown.
                const string MAN = "C";
                if (tbltrx.INPUT_TYPE == MAN)
                {
                    // Confirm is offered when the status is confirmable and PROCESS is not 1. When
                    // PROCESS is 6, it is offered only to the user already recorded as CONFIRM_ID.
                    // Confirm is tested before Reject, so it wins when both would apply.
                    if (clsCommon.fcnIsConfirm(tbltrx.TRX_STATUS) && tbltrx.PROCESS.Value != 1 && !((tbltrx.PROCESS == 6) && tbltrx.CONFIRM_ID != (string)Session["gstrLoginID"]))
                    {
                        citadAction = CitadDBAction.CONFIRM;
                    }
                    else if (clsCommon.fcnIsReject((int)pPersonAs, tbltrx.TRX_STATUS) && tbltrx.CONFIRM_ID == (string)Session["gstrLoginID"])
                    {
                        citadAction = CitadDBAction.REJECT;
                    }
                }
                else
                {
                    if (!clsCommon.fcnCheckMAC(tbltrx))
                    {
                        MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                    }
                    else if (clsCommon.fcnIsConfirm(tbltrx.TRX_STATUS) && tbltrx.PROCESS.Value != 1 && !((tbltrx.PROCESS == 6) && tbltrx.CONFIRM_ID != (string)Session["gstrLoginID"]))
                    {
                        citadAction = CitadDBAction.CONFIRM;
                    }
                    else if (clsCommon.fcnIsReject((int)pPersonAs, tbltrx.TRX_STATUS) && tbltrx.CONFIRM_ID == (string)Session["gstrLoginID"])
                    {
                        citadAction = CitadDBAction.REJECT;
                    }
                }
                // PROCESS 4, which fcnReturn and fcnReject write, makes the record RETURNED
                // whatever was decided above.
                if (tbltrx.PROCESS == 4)
                {
                    citadAction = CitadDBAction.RETURNED;
                }
                // This check runs after the RETURNED override, so an amount that is not an integer
                // always makes the record read-only and shows the serial number, MSG100 and the
                // amount. For example, "1000.5" fails.
                if (!CitadRegex.IsInteger(tbltrx.AMOUNT))
                {
                    string strMSG1 = tbltrx.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG100") + ") " + tbltrx.AMOUNT;
                    MessageBox1.Show(strMSG1, MessageBoxType.Error);
                    citadAction = CitadDBAction.READONLY;
                }
                // A REFERENCE of exactly "IBPSVST000" requires XML detail in CONTENT_EX. If it is
                // missing, the record is reported as wrongly structured and becomes read-only.
                if (string.Compare(tbltrx.REFERENCE, "IBPSVST000") == 0)
                {
                    if (string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                    {
                        var strMsg = "Giao dịch không đúng cấu trúc.";
                        MessageBox1.Show(strMsg, MessageBoxType.Error);
                        citadAction = CitadDBAction.READONLY;
                    }
                    else
                    {
                        // The fdsKBNN section replaces the plain reference and tax-code fields,
                        // and the sender tax code field is shown in their place.
                        fdsKBNN.Visible = true;
                        fdsTPCP.Visible = false;
                        lblReference.Visible = false;
                        txtReference.Visible = false;
                        txtSD_TaxCode.Visible = true;
                        lblSD_TaxCode.Visible = true;
                        lblTax_Code.Visible = false;
                        txtTax_Code.Visible = false;

                        // CONTENT_EX is deserialized into a VST object whose fields fill the
                        // fdsKBNN section. A value that cannot be read throws, and the exception
                        // is logged and rethrown.
                        CITAD.Common.VST vstChiTiet = clsCommon.DeserializeXMLToObject(tbltrx.CONTENT_EX);

                        txtSoThamCHieu.Text = vstChiTiet.STC;
                        txtSoCT.Text = vstChiTiet.SCT;
                        txtKyHieuCT.Text = vstChiTiet.KCT;
                        txtNNT.Text = clsCommon.subStringToDate(vstChiTiet.NNT);

                        cboLTH.SelectedValue = vstChiTiet.LTH;
                        txtTNT.Text = vstChiTiet.TNT;
                        txtDNT.Text = vstChiTiet.DNT;

                        txtCQT.Text = vstChiTiet.CQT;
                        txtTenCQT.Text = vstChiTiet.TCQ;
                        txtSD_TaxCode.Text = vstChiTiet.MST;

                        txtMaDBHC.Text = vstChiTiet.MDB;


                        // MDT values "01", "02" and "03" each check one radio button. Any other
                        // non-empty value leaves all three unchecked. An empty MDT leaves the
                        // radio buttons untouched.
                        if (vstChiTiet.MDT != null && vstChiTiet.MDT != "")
                        {
                            rboNopNSNN.Checked = false;
                            rboTKTamThu.Checked = false;
                            rboTKThuHoi.Checked = false;

                            if (vstChiTiet.MDT == "01")
                            {
                                rboNopNSNN.Checked = true;
                            }

                            if (vstChiTiet.MDT == "02")
                            {
                                rboTKTamThu.Checked = true;
                            }

                            if (vstChiTiet.MDT == "03")
                            {
                                rboTKThuHoi.Checked = true;
                            }
                        }

                        // KLN works the same way with four checkboxes, for "01" to "04". A
                        // non-empty value outside that set clears all four.
                        if (!string.IsNullOrEmpty(vstChiTiet.KLN))
                        {
                            chkKiemToanNN.Checked = false;
                            chkThanhTraTC.Checked = false;
                            chkThanhTraCP.Checked = false;
                            chkCQKhac.Checked = false;

                            if (vstChiTiet.KLN == "01")
                            {
                                chkKiemToanNN.Checked = true;
                            }

                            if (vstChiTiet.KLN == "02")
                            {
                                chkThanhTraTC.Checked = true;
                            }

                            if (vstChiTiet.KLN == "03")
                            {
                                chkThanhTraCP.Checked = true;
                            }

                            if (vstChiTiet.KLN == "04")
                            {
                                chkCQKhac.Checked = true;
                            }
                        }

                        // The detail lines become a DataTable whose column names match the grid's
                        // bindings. STN is formatted with fcnFomatAmount. The table is kept in
                        // ViewState so that dgvMLNS_PageIndexChanging can rebind without reading
                        // CONTENT_EX again.
                        if (vstChiTiet.VSTDs != null && vstChiTiet.VSTDs.Count > 0)
                        {
                            DataTable tbl = new DataTable();

                            tbl.Columns.Add(new DataColumn("txtSoThongBao", typeof(string)));
                            tbl.Columns.Add(new DataColumn("txtNgayThongBao", typeof(string)));
                            tbl.Columns.Add(new DataColumn("txtNoiDungVST", typeof(string)));
                            tbl.Columns.Add(new DataColumn("txtSTN", typeof(string)));
                            tbl.Columns.Add(new DataColumn("txtNDKCode", typeof(string)));
                            tbl.Columns.Add(new DataColumn("txtMCHCode", typeof(string)));

                            foreach (var vstD in vstChiTiet.VSTDs)
                            {
                                DataRow dr = tbl.NewRow();
                                dr["txtSoThongBao"] = vstD.STK;
                                dr["txtNgayThongBao"] = vstD.NTK;
                                dr["txtNoiDungVST"] = vstD.NDN;
                                dr["txtNDKCode"] = vstD.MND;
                                dr["txtMCHCode"] = vstD.MCH;
                                var amt = clsCommon.fcnFomatAmount(vstD.STN);
                                dr["txtSTN"] = amt;
                                tbl.Rows.Add(dr);
                            }

                            ViewState["CurrentTable"] = tbl;
                            dgvMLNS.PageIndex = vstChiTiet.VSTDs.Count;
                            dgvMLNS.DataSource = tbl;
                            dgvMLNS.DataBind();

                            // Called after DataBind because binding rebuilds the header row whose
                            // texts CBOLTH_SelectedChanged sets.
                            CBOLTH_SelectedChanged();
                        }
                    }
                }
                else if (tbltrx.REFERENCE.Length > 10)
                {
                    if (tbltrx.REFERENCE.ToString().StartsWith("VSDGOVBOND"))
                    {
                        lblReference.Visible = false;
                        txtReference.Visible = false;
                        fdsKBNN.Visible = false;
                        fdsTPCP.Visible = true;

                        txtGovBonds_Code.Text = tbltrx.REFERENCE.Substring(10,10);
                        lblTax_Code.Visible = true;
                        txtTax_Code.Visible = true;
                    }
                    else
                    {
                        // Any other reference longer than 10 characters must not carry CONTENT_EX.
                        // If it does, the record is flagged as wrongly structured and becomes
                        // read-only.
                        if(!string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                        {
                            var strMsg = "Giao dịch không đúng cấu trúc.";
                            MessageBox1.Show(strMsg, MessageBoxType.Error);
                            citadAction = CitadDBAction.READONLY;
                        }

                        lblReference.Visible = true;
                        txtReference.Visible = true;
                        lblTax_Code.Visible = true;
                        txtTax_Code.Visible = true;

                        fdsKBNN.Visible = false;
                        fdsTPCP.Visible = false;
                    }
                }
                else
                {
                    // The same rule applies to references of 10 characters or fewer, including the
                    // "" that a null becomes.
                    if (!string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                    {
                        var strMsg = "Giao dịch không đúng cấu trúc.";
                        MessageBox1.Show(strMsg, MessageBoxType.Error);
                        citadAction = CitadDBAction.READONLY;
                    }

                    fdsKBNN.Visible = false;
                    lblReference.Visible = true;
                    txtReference.Visible = true;
                    txtSD_TaxCode.Visible = false;
                    lblSD_TaxCode.Visible = false;
                    lblTax_Code.Visible = true;
                    txtTax_Code.Visible = true;

                    fdsTPCP.Visible = false;
                }
                // The final state is applied only after every check above, so a later downgrade to
                // READONLY overrides an earlier CONFIRM.
                subUpdateUI(citadAction);

                // The interbank-market fieldset appears only when the OPERT2 branch filled
                // txtTrxType. The INPUT reset at the start cleared it for every other record.
                if (string.Concat(txtTrxType.Text.Trim(), "") != "")
                {
                    fdsInterbankMarket.Visible = true;
                }
                else
                {
                    fdsInterbankMarket.Visible = false;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.subShowRecord", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Applies a screen state in two passes. The first sets the buttons, and for INPUT it also
        /// empties every field and hidden value. The second controls the five re-entry fields that
        /// the REINPUTITEMS flags select. With fewer than five characters in that setting, the
        /// empty string from fcnGetREINPUTITEMS makes the Substring calls throw. The exception is
        /// logged and rethrown.
        /// </summary>
        private void subUpdateUI(CitadDBAction actionID)
        {
            try
            {
                switch (actionID)
                {
                    // Confirm and Return are offered together. Reject is hidden.
                    case CitadDBAction.CONFIRM:
                        btnConfirm.Enabled = true;
                        btnReturn.Enabled = true;
                        btnReturn.Visible = true;

                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        break;
                    case CitadDBAction.REJECT:
                        btnConfirm.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = false;

                        btnReject.Enabled = true;
                        btnReject.Visible = true;
                        break;
                    // READONLY and RETURNED give the same buttons: everything disabled, with
                    // Return visible but inactive.
                    case CitadDBAction.READONLY:
                        btnConfirm.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = true;

                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        break;
                    case CitadDBAction.RETURNED:
                        btnConfirm.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = true;

                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        break;
                    // INPUT clears the form. Hidden IDs, MAC, key and status are emptied too, so a
                    // later button click with an empty hidMsg_Key does nothing.
                    case CitadDBAction.INPUT:
                        hidTrx_Type.Value = "";
                        hidO_CI_ID.Value = "";
                        txtOCI_Code.Text = "";
                        lblOCI_Name.Text = "";
                        hidTrx_Date.Value = "";
                        txtDate.Text = "";
                        txtTime.Text = "";
                        hidR_CI_ID.Value = "";
                        txtRCI_Code.Text = "";
                        lblRCI_Name.Text = "";
                        hidlblRCI_Name.Value = lblRCI_Name.Text;

                        txtAmount.Text = "";
                        txtCurrency.Text = "";
                        txtSerial_No.Text = "";

                        hidSD_Time.Value = "";
                        txtDisplaySDTime.Text = "";
                        hidTrx_Status.Value = "";
                        txtStatus.Text = "";
                        txtSD_Name.Text = "";
                        txtSD_ADDR.Text = "";
                        txtSD_ACCNT.Text = "";
                        hidO_Indirect_ID.Value = "";
                        txtO_Indirect_Code.Text = "";
                        lblO_Indirect_Name.Text = "";
                        hidlblO_Indirect_Name.Value = "";

                        txtSD_Indentify.Text = "";
                        txtRV_Code.Text = "";
                        txtRV_Name.Text = "";
                        txtRV_ADDR.Text = "";
                        txtRV_ACCNT.Text = "";
                        hidR_Indirect_ID.Value = "";
                        txtR_Indirect_Code.Text = "";
                        lblR_Indirect_Name.Text = "";
                        hidlblR_Indirect_Name.Value = "";

                        txtRV_Indentify.Text = "";
                        txtTax_Code.Text = "";
                        txtReference.Text = "";
                        txtContent.Text = "";
                        hidFeeCI_ID.Value = "";
                        txtFeeCICode.Text = "";
                        lblFeeCIName.Text = "";
                        txtOPRT1.Text = "";
                        lblDisplay_OP1.Text = "";
                        txtOPRT2.Text = "";
                        lblDisplay_OP2.Text = "";
               
                        hidMsg_Key.Value = "";
                        hidTAD_ID.Value = "";
                        hidMAC.Value = "";
                        hidMsg_Type.Value = "";
                        hidInput_Type.Value = "";
                        hidE_Sign.Value = "";
                        hidProcess.Value = "";

                        // cboLTH goes back to its first item and the grid layout is applied again
                        // to match. This assumes SubLoadCboTax has already filled the combo.
                        cboLTH.SelectedIndex = 0;
                        txtTNT.Text = "";
                        txtDNT.Text = "";
                        CBOLTH_SelectedChanged();
                        txtCQT.Text = "";
                        txtTenCQT.Text = "";
                        txtSD_TaxCode.Text = "";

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

                        fdsDebit.Visible = false;
                        // No record is selected, so the position is 0 while the total stays the
                        // list size, for example "0/5".
                        lblTongSo.Text = "0" + "/" + objCITADSession.Count;
                        btnConfirm.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        break;
                }
                switch (actionID)
                {
                    // Each flag set to "1" in REINPUTITEMS empties that field and makes it
                    // editable, so the confirmer has to type it again. Tab order starts at 2 in
                    // flag order and focus goes to the first such field. For example, "10100"
                    // leaves only the service combo (tab 2) and the amount (tab 3) to re-enter.
                    case CitadDBAction.CONFIRM:
                        short Tab = 2;
                        string strgstrREINPUTITEMS = fcnGetREINPUTITEMS();
                        string firstcontrolname = "";
                        if (strgstrREINPUTITEMS.Substring(0, 1) == "1")
                        {
                            cboServ_Code.Enabled = true;
                            // The selection is cleared so the stored TRX_TYPE is not shown and has
                            // to be chosen again. fcnCheckInputItem compares the choice with the
                            // record.
                            cboServ_Code.SelectedIndex = -1;
                            cboServ_Code.TabIndex = Tab++;
                            firstcontrolname = cboServ_Code.ClientID;
                        }
                        if (strgstrREINPUTITEMS.Substring(1, 1) == "1")
                        {
                            txtRCI_Code.Text = "";
                            lblRCI_Name.Text = "";
                            hidR_CI_ID.Value = "";
                            txtRCI_Code.TabIndex = Tab++;
                            txtRCI_Code.ReadOnly = false;
                            if (firstcontrolname == "")
                            {
                                firstcontrolname = txtRCI_Code.ClientID;
                            }
                        }
                        if (strgstrREINPUTITEMS.Substring(2, 1) == "1")
                        {
                            txtAmount.Text = "";
                            txtAmount.ReadOnly = false;
                            txtAmount.TabIndex = Tab++;
                            if (firstcontrolname == "")
                            {
                                firstcontrolname = txtAmount.ClientID;
                            }
                        }
                        if (strgstrREINPUTITEMS.Substring(3, 1) == "1")
                        {
                            txtO_Indirect_Code.Text = "";
                            lblO_Indirect_Name.Text = "";
                            hidO_Indirect_ID.Value = "";
                            txtO_Indirect_Code.TabIndex = Tab++;
                            txtO_Indirect_Code.ReadOnly = false;
                            if (firstcontrolname == "")
                            {
                                firstcontrolname = txtO_Indirect_Code.ClientID;
                            }
                        }
                        if (strgstrREINPUTITEMS.Substring(4, 1) == "1")
                        {
                            txtR_Indirect_Code.Text = "";
                            lblR_Indirect_Name.Text = "";
                            hidR_Indirect_ID.Value = "";
                            txtR_Indirect_Code.TabIndex = Tab++;
                            txtR_Indirect_Code.ReadOnly = false;
                            if (firstcontrolname == "")
                            {
                                firstcontrolname = txtR_Indirect_Code.ClientID;
                            }
                        }
                        if (firstcontrolname != "")
                        {
                            ScriptManager1.SetFocus(firstcontrolname);
                        }
                        break;
                    // For a returned record, the flagged fields are emptied and locked, and the
                    // service combo goes back to its placeholder and is disabled.
                    case CitadDBAction.RETURNED:
                        strgstrREINPUTITEMS = fcnGetREINPUTITEMS();
                        if (strgstrREINPUTITEMS.Substring(0, 1) == "1")
                        {
                            cboServ_Code.Enabled = false;
                            cboServ_Code.SelectedIndex = 0;
                        }
                        if (strgstrREINPUTITEMS.Substring(1, 1) == "1")
                        {
                            txtRCI_Code.Text = "";
                            lblRCI_Name.Text = "";
                            hidR_CI_ID.Value = "";
                            txtRCI_Code.ReadOnly = true;
                        }
                        if (strgstrREINPUTITEMS.Substring(2, 1) == "1")
                        {
                            txtAmount.Text = "";
                            txtAmount.ReadOnly = true;
                        }
                        if (strgstrREINPUTITEMS.Substring(3, 1) == "1")
                        {
                            txtO_Indirect_Code.Text = "";
                            lblO_Indirect_Name.Text = "";
                            hidO_Indirect_ID.Value = "";
                            txtO_Indirect_Code.ReadOnly = true;
                        }
                        if (strgstrREINPUTITEMS.Substring(4, 1) == "1")
                        {
                            txtR_Indirect_Code.Text = "";
                            lblR_Indirect_Name.Text = "";
                            hidR_Indirect_ID.Value = "";
                            txtR_Indirect_Code.ReadOnly = true;
                        }
                        break;
                    // Reject and read-only lock all five re-entry fields and take them out of the
                    // tab order, whatever the flags say.
                    case CitadDBAction.REJECT:
                    case CitadDBAction.READONLY:
                        cboServ_Code.Enabled = false;
                        cboServ_Code.TabIndex = -1;
                        txtRCI_Code.ReadOnly = true;
                        txtRCI_Code.TabIndex = -1;
                        txtAmount.ReadOnly = true;
                        txtAmount.TabIndex = -1;
                        txtR_Indirect_Code.ReadOnly = true;
                        txtR_Indirect_Code.TabIndex = -1;
                        txtO_Indirect_Code.ReadOnly = true;
                        txtO_Indirect_Code.TabIndex = -1;
                        ScriptManager1.SetFocus(txtRelation_No);
                        break;
                    // INPUT also clears the service selection, so a blank form shows no service.
                    case CitadDBAction.INPUT:
                        cboServ_Code.Enabled = false;
                        cboServ_Code.SelectedIndex = -1;
                        cboServ_Code.TabIndex = -1;
                        txtRCI_Code.ReadOnly = true;
                        txtRCI_Code.TabIndex = -1;
                        txtAmount.ReadOnly = true;
                        txtAmount.TabIndex = -1;
                        txtR_Indirect_Code.ReadOnly = true;
                        txtR_Indirect_Code.TabIndex = -1;
                        txtO_Indirect_Code.ReadOnly = true;
                        txtO_Indirect_Code.TabIndex = -1;
                        ScriptManager1.SetFocus(txtRelation_No);
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.subUpdateUI", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Finds a transaction by relation number, limited to the bank's own CI ID and the current
        /// CI date held in Application state. Quotes in the typed number are doubled, and only the
        /// first match is shown.
        /// </summary>
        private void subGetTrxByRELATION_NO(string i_strRELATION_NO)
        {
            try
            {
                i_strRELATION_NO = i_strRELATION_NO.Trim();
                if (i_strRELATION_NO == "")
                {
                    return;
                }
                //Lấy ra Transaction có RELATION_NO = txtRELATION_NO.Text
                TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                string strSQL = " FROM TBLTRANSACTIONMSG_ORG ";
                strSQL += " WHERE O_CI_ID = " + (string)Application["gstrCI_ID"];
                strSQL += "   AND TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                strSQL += "   AND RELATION_NO = '" + i_strRELATION_NO.Replace("'", "''") + "' ";
                var objTBLTRANSACTIONMSG_ORGLst = objTBLTRANSACTIONMSG_ORGModule.GetByQueryString(strSQL);
                //Nếu có giao dịch, hiển thị ra màn hình
                if (objTBLTRANSACTIONMSG_ORGLst.Count > 0)
                {
                    subShowRecord(objTBLTRANSACTIONMSG_ORGLst[0]);
                    // Focus goes to the service combo only when the CONFIRM state enabled it for
                    // re-entry.
                    if (cboServ_Code.Enabled)
                    {
                        ScriptManager1.SetFocus(cboServ_Code);
                    }
                }
                else
                {
                    // The form is cleared only when a record is currently shown. Then the typed
                    // number is put back, trimmed, and VMSG4 is reported.
                    if (hidMsg_Key.Value.Length != 0)
                    {
                        subUpdateUI(CitadDBAction.INPUT);
                    }
                    txtRelation_No.Text = i_strRELATION_NO;
                    MessageBox1.Show("VMSG4: " + clsCommon.fcnGetMessage("VMSG4"), MessageBoxType.Error);
                    ScriptManager1.SetFocus(txtRelation_No);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.subGetTrxByRELATION_NO", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Returns the first five characters of the REINPUTITEMS setting, or "" when the setting is
        /// shorter. The positions flag, in order, the service, the receiving CI, the amount, the
        /// sending indirect CI and the receiving indirect CI.
        /// </summary>
        private static string fcnGetREINPUTITEMS()
        {
            try
            {
                string strREINPUTITEMS = "";
                string rst = clsCommon.fcnGetENVControl("REINPUTITEMS");
                if (rst.Length >= 5)
                {
                    strREINPUTITEMS = rst.Substring(0, 5);
                }
                return strREINPUTITEMS;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.fcnGetREINPUTITEMS", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Validates a confirmation before it is sent. It returns "" when every check passes, or
        /// the message for the first failure, and it stores in hidFocusControlName the client ID of
        /// the field to fix. The stored record is reloaded from the database rather than taken from
        /// the hidden fields.
        /// </summary>
        private string fcnCheckInputItem(string i_strMSG_KEY)
        {
            try
            {
                hidFocusControlName.Value = "";
                TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                var objTBLTRANSACTIONMSG_ORGLst = objTBLTRANSACTIONMSG_ORGModule.GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "' ");
                //Nếu có Order này chỉ ra mới thì => thong bao loi
                if (objTBLTRANSACTIONMSG_ORGLst.Count == 0)
                {
                    objCITADSession.Remove(i_strMSG_KEY);
                    subUpdateUI(CitadDBAction.INPUT);
                    return clsCommon.fcnGetMessage("Trxmsg4");
                }
                TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGLst[0];
                // OPERT1, OPERT2 and FEE_CI_ID must be filled on the stored record whatever the
                // re-entry flags are, and they are checked in that order.
                if ((objTBLTRANSACTIONMSG_ORG.OPERT1 + "").Trim() == "")
                {
                    return clsCommon.fcnGetMessage("MSG501");
                }
                if ((objTBLTRANSACTIONMSG_ORG.OPERT2 + "").Trim() == "")
                {
                    return clsCommon.fcnGetMessage("MSG502");
                }
                if ((objTBLTRANSACTIONMSG_ORG.FEE_CI_ID + "").Trim() == "")
                {
                    return clsCommon.fcnGetMessage("MORG81");
                }

                string strgstrREINPUTITEMS = fcnGetREINPUTITEMS();
                // A flagged service must match exactly. The empty placeholder never matches a
                // stored TRX_TYPE.
                if ((strgstrREINPUTITEMS.Substring(0, 1) == "1") && (("" + objTBLTRANSACTIONMSG_ORG.TRX_TYPE) != cboServ_Code.SelectedValue))
                {
                    hidFocusControlName.Value = cboServ_Code.ClientID;
                    return clsCommon.fcnGetMessage("MORG70");
                }
                if ((strgstrREINPUTITEMS.Substring(1, 1) == "1"))
                {
                    long lngCheck;
                    // The comparison uses the hidden ID that the TextChanged handler or fcnGetCI
                    // filled, not the typed code. An empty or unknown code leaves the ID empty,
                    // TryParse fails, and MORG71 is returned.
                    if ((long.TryParse(hidR_CI_ID.Value.Trim(), out lngCheck)) && (objTBLTRANSACTIONMSG_ORG.R_CI_ID == lngCheck))
                    {
                    }
                    else
                    {
                        hidFocusControlName.Value = txtRCI_Code.ClientID;
                        return clsCommon.fcnGetMessage("MORG71");
                    }
                }
                if (strgstrREINPUTITEMS.Substring(2, 1) == "1")
                {
                    // Commas and dots are removed and the rest is parsed as a decimal, which also
                    // drops leading zeros. For example, "001,500" becomes "001500", then 1500, and
                    // that is compared with the stored AMOUNT "1500". When parsing fails, the
                    // separator-stripped text is compared as it is.
                    string strAmountNoPoint = txtAmount.Text.Trim().Replace(",", "").Replace(".", "");
                    decimal decAmount = 0;
                    bool blChk = decimal.TryParse(strAmountNoPoint, out decAmount);
                    if (blChk)
                    {
                        txtAmount.Text = decAmount.ToString();
                    }
                    if (objTBLTRANSACTIONMSG_ORG.AMOUNT + "" != (txtAmount.Text.Trim().Replace(".", "").Replace(",", "")))
                    {
                        hidFocusControlName.Value = txtAmount.ClientID;
                        return clsCommon.fcnGetMessage("MORG72");
                    }
                }
                if ((strgstrREINPUTITEMS.Substring(3, 1) == "1"))
                {
                    long lngCheck;
                    // Same rule for the sending indirect CI. A null O_INDIRECT_ID on the record
                    // never equals a parsed value, so it always fails when the flag is set.
                    if ((long.TryParse(hidO_Indirect_ID.Value.Trim(), out lngCheck)) && (objTBLTRANSACTIONMSG_ORG.O_INDIRECT_ID == lngCheck))
                    {
                    }
                    else
                    {
                        hidFocusControlName.Value = txtO_Indirect_Code.ClientID;
                        return clsCommon.fcnGetMessage("MORG73");
                    }
                }
                if ((strgstrREINPUTITEMS.Substring(4, 1) == "1"))
                {
                    long lngCheck;
                    if ((long.TryParse(hidR_Indirect_ID.Value.Trim(), out lngCheck)) && (objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID == lngCheck))
                    {
                    }
                    else
                    {
                        hidFocusControlName.Value = txtR_Indirect_Code.ClientID;
                        return clsCommon.fcnGetMessage("MORG74");
                    }
                }
                // An empty string is the success signal that btnConfirm_Click tests for before
                // calling fcnConfirm.
                return "";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.fcnCheckInputItem", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Returns whether TRX_TYPE occurs as a substring of the login's comma-separated list of
        /// permitted types for this menu.
        /// </summary>
        private bool fcnIsSERVICE_CODE(string i_strTRX_TYPE)
        {
            try
            {
                string strTrxTypeAccess = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemTraLenhChuyenTien);
                return strTrxTypeAccess.Contains(i_strTRX_TYPE);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.fcnIsSERVICE_CODE", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Moves to the key after the one shown. When NextItem returns an empty string and the list
        /// is not empty, the first key is shown instead. An empty list leaves the screen unchanged.
        /// </summary>
        private void subNext()
        {
            try
            {
                string strItem = objCITADSession.NextItem(hidMsg_Key.Value.Trim());
                if ((strItem.Length == 0) && (objCITADSession.Count > 0))
                {
                    strItem = objCITADSession.Item(0);
                }
                if (strItem.Length > 0)
                {
                    subShowRecord(strItem);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.subNext", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Same as subNext but moving backwards. The fallback is also the first key, not the last
        /// one.
        /// </summary>
        private void subPrev()
        {
            try
            {
                string strItem = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim());
                if ((strItem.Length == 0) && (objCITADSession.Count > 0))
                {
                    strItem = objCITADSession.Item(0);
                }
                if (strItem.Length > 0)
                {
                    subShowRecord(strItem);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.subPrev", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Fills cboLTH from the rows of TBLVST_TAX marked USED = 'U', ordered by code, with text
        /// "CODE - name" built in the session language and joined with the concatenation operator
        /// for the database type.
        /// </summary>
        private void SubLoadCboTax()
        {
            try
            {
                cboLTH.Items.Clear();

                var objdal = new clsDAL();

                //Ngon ngu
                var NAME = Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
                var strSQL = "";

                //Database type
                if (objdal.DataBaseType == eDataBaseType.MSSQL)
                {
                    strSQL = $" SELECT CODE, CODE + ' - ' + {NAME} AS TAX_CODE_NAME ";
                }
                else
                {
                    strSQL = $" SELECT CODE, CODE || ' - ' || {NAME} AS TAX_CODE_NAME ";
                }

                //Query
                strSQL += $" FROM TBLVST_TAX ";
                strSQL += $" WHERE USED = 'U'";
                strSQL += $" ORDER BY CODE ASC ";

                //Check connection
                objdal.fcnCheckConnection();

                //Fetch data
                var dtsLTH = objdal.fcnExecQuery(strSQL);

                //Neu ko co du lieu thi exit
                if (dtsLTH.Tables[0] == null)
                {
                    return;
                }

                //Bind
                cboLTH.DataSource = dtsLTH.Tables[0];
                cboLTH.DataValueField = "CODE";
                cboLTH.DataTextField = "TAX_CODE_NAME";
                cboLTH.DataBind();
            }
            catch (Exception ex)
            {
                // Errors are only logged here and not rethrown, so the page still loads, with an
                // empty tax combo.
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.SubLoadCboTax", ex.Message);
            }
        }

        #region "Events"
        /// <summary>
        /// Runs on every request. It connects MessageBox1 to the script manager and rebuilds the
        /// key list from session state. On first load it fills the combos before showing the first
        /// key, because subShowRecord and subUpdateUI select values in cboServ_Code and cboLTH.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                MessageBox1.OnOKScript = "onMBoxOK_Click()";
                // A page instance lasts only one request, so the key list has to be re-attached
                // each time before any event handler uses it.
                objCITADSession = new CITADSession(C_arrID);
                if (!this.Page.IsPostBack)
                {
                    hidCIDate.Value = Application["gstrCI_Date"].ToString();
                    hidVersionDate.Value = clsCommon.fcnGetVER_DATE();
                    subLoadCboServ_Code();
                    fcnInitClientEvent();
                    SubLoadCboTax();
                    //Hiển thị thông tin lệnh đầu tiên trên Session
                    if (objCITADSession.Count > 0)
                    {
                        // The first key of the list is loaded through GetById rather than the
                        // MSG_KEY query used by the string overload of subShowRecord.
                        TBLTRANSACTIONMSG_ORG tbltrx = mdlTBLTRANSACTIONMSG_ORG.GetById(objCITADSession.Item(0));
                        subShowRecord(tbltrx);
                    }
                    else
                    {
                        subUpdateUI(CitadDBAction.INPUT);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.Page_Load", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        #endregion
        #region "Events - Buttons"
        /// <summary>
        /// Sends the user to Default.aspx unless the login's menu access list contains this menu's
        /// ID, and also on any error. The list is wrapped in commas so only whole entries match:
        /// ",5,12," contains ",12," but not ",2,".
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intMenuID = (int)CitadMenuID.KiemTraLenhChuyenTien;
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strMenuAccess.Contains("," + intMenuID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }
        }
        /// <summary>
        /// The key shown must still be in the navigation list, since other paths may have removed
        /// it. An empty key does nothing. The re-entered fields are validated before fcnConfirm
        /// runs.
        /// </summary>
        protected void btnConfirm_Click(object sender, EventArgs e)
        {
            try
            {
                string strMsg_Key = hidMsg_Key.Value.Trim();
                if (strMsg_Key.Length > 0 && objCITADSession.IndexOf(strMsg_Key) < 0)
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                    return;
                }
                if (strMsg_Key.Length > 0)
                {
                    string strCheckInput = fcnCheckInputItem(strMsg_Key);
                    if (strCheckInput == "")
                    {
                        fcnConfirm(strMsg_Key);
                    }
                    else
                    {
                        {
                            MessageBox1.Show(strCheckInput);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.btnConfirm_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// Same key check as Confirm. All remaining checks on the record are done inside fcnReturn.
        /// </summary>
        protected void btnReturn_Click(object sender, EventArgs e)
        {
            try
            {
                string strMsg_Key = hidMsg_Key.Value.Trim();
                if (strMsg_Key.Length > 0 && objCITADSession.IndexOf(strMsg_Key) < 0)
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                    return;
                }
                if (strMsg_Key.Length > 0)
                {
                    fcnReturn(strMsg_Key);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.btnReturn_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// Same key check as Confirm. fcnReject re-checks that the status and the confirmer still
        /// allow a reject.
        /// </summary>
        protected void btnReject_Click(object sender, EventArgs e)
        {
            try
            {
                string strMsg_Key = hidMsg_Key.Value.Trim();
                if (strMsg_Key.Length > 0 && objCITADSession.IndexOf(strMsg_Key) < 0)
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                    return;
                }
                if (strMsg_Key.Length > 0)
                {
                    fcnReject(strMsg_Key);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.btnReject_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            try
            {
                subPrev();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.btnPrevios_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        protected void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                subNext();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.btnNext_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// The key list is disposed before going back to the list page. Passing false to Redirect
        /// keeps the request from being aborted in the middle of the handler.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            try
            {
                objCITADSession.Dispose();
                Response.Redirect("frmConf.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.btnClose_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Rebinds the detail grid from the table kept in ViewState, then applies the column layout
        /// again, because binding rebuilds the header.
        /// </summary>
        protected void dgvMLNS_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            dgvMLNS.PageIndex = e.NewPageIndex;
            dgvMLNS.DataSource = (DataTable)ViewState["CurrentTable"];
            dgvMLNS.DataBind();
            CBOLTH_SelectedChanged();
        }

        #endregion
        #region "Events - OnchangeText"

        /// <summary>
        /// Looks up the typed receiving CI code on the server. A match fills the name and the
        /// hidden ID and moves focus to the amount if it is editable. An unknown code shows
        /// IMPmsg11 and clears the ID, which makes fcnCheckInputItem report MORG71.
        /// </summary>
        protected void txtRCI_Code_TextChanged(object sender, EventArgs e)
        {
            try
            {
                Label lblR_CI_Name = lblRCI_Name;
                TextBox txtR_CI_Code = txtRCI_Code;
                HiddenField hdfR_CI_ID = hidR_CI_ID;
                if (txtR_CI_Code.Text.Trim().Length == 0)
                {
                    lblR_CI_Name.Text = "";
                    hdfR_CI_ID.Value = "";
                    return;
                }
                lblR_CI_Name.Text = "";
                TBLCI_LIST objTBLCI_LIST = mdlTBLCI_LIST.GetByUniqueField("CI_CODE", txtR_CI_Code.Text.Trim());
                if (objTBLCI_LIST != null)
                {
                    lblR_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                    hdfR_CI_ID.Value = objTBLCI_LIST.ID.ToString();
                    if (!txtAmount.ReadOnly)
                    {
                        ScriptManager1.SetFocus(txtAmount);
                    }
                }
                else
                {
                    lblR_CI_Name.Text = clsCommon.fcnGetMessage("IMPmsg11");
                    hdfR_CI_ID.Value = "";
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.txtRCI_Code_TextChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// Same lookup for the sending indirect CI. A match moves focus to the receiving indirect
        /// code when that box is editable.
        /// </summary>
        protected void txtO_Indirect_Code_TextChanged(object sender, EventArgs e)
        {
            try
            {
                Label lblO_Indirect_Name = this.lblO_Indirect_Name;
                TextBox txtO_Indirect_Code = this.txtO_Indirect_Code;
                HiddenField hdfO_Indirect_ID = this.hidO_Indirect_ID;
                lblO_Indirect_Name.Text = "";
                if (txtO_Indirect_Code.Text.Trim().Length == 0)
                {
                    lblO_Indirect_Name.Text = "";
                    hdfO_Indirect_ID.Value = "";
                    return;
                }
                TBLCI_LIST objTBLCI_LIST = mdlTBLCI_LIST.GetByUniqueField("CI_CODE", txtO_Indirect_Code.Text.Trim());
                if (objTBLCI_LIST != null)
                {
                    lblO_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;
                    hdfO_Indirect_ID.Value = objTBLCI_LIST.ID.ToString();
                    if (!txtR_Indirect_Code.ReadOnly)
                    {
                        ScriptManager1.SetFocus(txtR_Indirect_Code);
                    }
                }
                else
                {
                    lblO_Indirect_Name.Text = clsCommon.fcnGetMessage("IMPmsg11");
                    hdfO_Indirect_ID.Value = "";
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.txtO_Indirect_Code_TextChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// Same lookup for the receiving indirect CI, without any focus change.
        /// </summary>
        protected void txtR_Indirect_Code_TextChanged(object sender, EventArgs e)
        {
            try
            {
                Label lblR_Indirect_Name = this.lblR_Indirect_Name;
                TextBox txtR_Indirect_Code = this.txtR_Indirect_Code;
                HiddenField hdfR_Indirect_ID = this.hidR_Indirect_ID;
                lblR_Indirect_Name.Text = "";
                if (txtR_Indirect_Code.Text.Trim().Length == 0)
                {
                    lblR_Indirect_Name.Text = "";
                    hdfR_Indirect_ID.Value = "";
                    return;
                }
                TBLCI_LIST objTBLCI_LIST = mdlTBLCI_LIST.GetByUniqueField("CI_CODE", txtR_Indirect_Code.Text.Trim());
                if (objTBLCI_LIST != null)
                {
                    lblR_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;
                    hdfR_Indirect_ID.Value = objTBLCI_LIST.ID.ToString();
                }
                else
                {
                    lblR_Indirect_Name.Text = clsCommon.fcnGetMessage("IMPmsg11");
                    hdfR_Indirect_ID.Value = "";
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.txtR_Indirect_Code_TextChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// A non-empty relation number triggers a search. An empty one clears the form.
        /// </summary>
        protected void txtRelation_No_TextChanged(object sender, EventArgs e)
        {
            try
            {
                string strRelationNo = txtRelation_No.Text.Trim();
                if (strRelationNo.Length > 0)
                {
                    subGetTrxByRELATION_NO(strRelationNo);
                }
                else
                {
                    subUpdateUI(CitadDBAction.INPUT);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.txtRelation_No_TextChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        #endregion
        #region "Web Services Method"
        /// <summary>
        /// Page method called from client script to resolve a CI code. It returns {ID, name}, or
        /// {"", message}: MSG512 when a direct CI is required ("1") but DIRECT_TYPE is not "1",
        /// MSG510 when no CI in use has that code, and {"", ""} for a blank code. It is static, so
        /// the language is read from HttpContext.Current.Session. Every error becomes a generic
        /// MSG001 exception.
        /// </summary>
        [System.Web.Services.WebMethod]
        public static string[] fcnGetCI(string i_strCI_Code, string i_strDirect)
        {
            try
            {
                string[] strRS = new string[] { "", "" };
                if (i_strCI_Code.Trim().Length > 0)
                {
                    TBLCI_LISTModule tblCIModule = new TBLCI_LISTModule();
                    string strP_SQL = " FROM TBLCI_LIST WHERE USED = 'U' ";
                    strP_SQL += " AND CI_CODE ='" + i_strCI_Code.Trim().Replace("'", "''") + "'";
                    var TBLCILst = tblCIModule.GetByQueryString(strP_SQL);
                    if (TBLCILst.Count > 0)
                    {
                        var tblCI = TBLCILst[0];
                        if (i_strDirect == "1" && tblCI.DIRECT_TYPE != "1")
                        {
                            strRS[1] = clsCommon.fcnGetMessage("MSG512", (string)System.Web.HttpContext.Current.Session["gstrLanguage"]);
                        }
                        else
                        {
                            strRS[0] = tblCI.ID.ToString();
                            strRS[1] = tblCI.CI_NAME;
                        }
                    }
                    else
                    {
                        strRS[1] = clsCommon.fcnGetMessage("MSG510",(string) System.Web.HttpContext.Current.Session["gstrLanguage"]);
                    }
                }
                return strRS;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetCI", ex.Message);
                throw new Exception(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        #endregion
        /// <summary>
        /// Sets the thread culture and UI culture from the session language before the controls are
        /// built, so that local resources and formatting follow it. With no language in session,
        /// the default culture stays. An unknown culture name throws and is rethrown with the same
        /// message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string selectedLanguage = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(selectedLanguage);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
