/*
 * Runs a single-record screen where an approver checks a TBLRECOVERY request to restore data from
 * RPC files, then approves, returns or rejects it. The keys of the records to go through sit in a
 * CITADSession list, and the page steps over that list with Previous and Next. subShowRecord loads
 * one record, fills the fields and the per-file grid, verifies its MAC and picks which buttons
 * subUpdateUI enables. Each action re-reads the record inside a TBLRECOVERYModule transaction and
 * checks MAC and status again. It then stamps the approver fields, rewrites TRX_STATUS and the
 * MAC, writes an audit entry and commits before showing the record again. When the USE_ESIGN
 * control is on, approval also needs a client-side signature posted back in a hidden field.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using CITAD.Core.Domain;
using CITAD.Data;
using NHibernate;

using CITAD.Common;

namespace CITAD.Modules.KiemSoatYeuCauKhoiPhucDuLieuTuRPC.Web
{
    public class frmRestoreFromRPCApprove : System.Web.UI.Page
    {
        #region Member Variables

        /// <summary>
        /// Name under which CITADSession stores the list of record keys this page steps through;
        /// Page_Load rebuilds the list wrapper from it on every request.
        /// </summary>
        private const string C_arrID =      "arrID_frmRestoreFromRPC";

        /// <summary>
        /// Button states applied by subUpdateUI; INPUT also clears the form and the grid marks.
        /// </summary>
        private enum DBAction { INPUT, APPROVE, RETURN, REJECT, READONLY }
        /// <summary>
        /// Read from the USE_ESIGN environment control on every request in Page_Load, so both
        /// subShowRecord and subApprove see the current setting.
        /// </summary>
        private bool USE_ESIGN;
        private string _strUserID;
        private string _strCIDate;
        /// <summary>
        /// Ordered list of record keys; subShowRecord adds the key it shows, and lookups that find
        /// no record remove it.
        /// </summary>
        private CITADSession objCITADSession;
        /// <summary>
        /// Running count of data rows bound in grvDataRequire_RowDataBound; it starts at zero with
        /// each page instance and is only incremented.
        /// </summary>
        private int m_intGridIndex;

        protected System.Web.UI.ScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Label lblTrx_Date;
        protected System.Web.UI.WebControls.TextBox txtTrx_Date;
        protected System.Web.UI.WebControls.Label lblSerial_No;
        protected System.Web.UI.WebControls.TextBox txtSerial_No;
        protected System.Web.UI.WebControls.Label lblCreate_Time;
        protected System.Web.UI.WebControls.TextBox txtCreate_Time;
        protected System.Web.UI.WebControls.Label Label5;
        protected System.Web.UI.WebControls.TextBox txtTellerID;
        protected System.Web.UI.WebControls.Label lblSD_Time;
        protected System.Web.UI.WebControls.TextBox txtSD_Time;
        protected System.Web.UI.WebControls.Label lblTrx_Status;
        protected System.Web.UI.WebControls.TextBox txtTrx_Status;
        protected System.Web.UI.WebControls.GridView grvDataRequire;
        protected System.Web.UI.WebControls.Button btnApprove;
        protected System.Web.UI.WebControls.Button btnReturn;
        protected System.Web.UI.WebControls.Button btnReject;
        protected System.Web.UI.WebControls.Button btnPrevios;
        protected System.Web.UI.WebControls.Button btnNext;
        protected System.Web.UI.WebControls.Button btnClose;
        protected System.Web.UI.WebControls.Label lblCount;
        protected System.Web.UI.WebControls.Label lblTongSo;
        /// <summary>
        /// Key of the record on screen; while it is empty the Approve, Return and Reject handlers
        /// do nothing.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidMSG_KEY;
        /// <summary>
        /// Reason text posted by the client, formatted into MSG_REASON by return and reject.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidMsg_Reason;
        /// <summary>
        /// Filled by subShowRecord with the content to sign; the registered signing script gets
        /// this field's client ID.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidESIGN_MESSAGE;
        /// <summary>
        /// Signature posted back by the client; subApprove refuses to approve when this is empty
        /// and e-signing is on.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidESIGN_CONTENT;
        protected CITAD.Controls.MessageBox MessageBox1;

        #endregion Member Variables

        #region Public Functions

        /// <summary>
        /// Binds grvDataRequire with the RPC file names from TBLFILE_INFO. It uses DESCRIPTION_V
        /// when gstrLanguage is vi-VN and DESCRIPTION_E otherwise. The ten names in the query are
        /// the same ten that subShowRecord maps to positions in RESPOND_FILE.
        /// </summary>
        private void fcnInitGrvDataRequire()
        {
            try
            {
                clsDAL objDAL = new clsDAL();
                string strFIELD_LANGUAGE = "";
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                { strFIELD_LANGUAGE = "DESCRIPTION_V"; }
                else { strFIELD_LANGUAGE = "DESCRIPTION_E"; }

                string strSql = "";

                // Rows with TRX_TYPE 501001 are dropped first, then GROUP BY on name and
                // description merges rows that share both, so duplicates across transaction types
                // show once.
                strSql = "" +
                            " SELECT FILE_NAME, " + strFIELD_LANGUAGE + " AS DESCRIPTION " +
                            " FROM TBLFILE_INFO " +
                            " WHERE FILE_NAME IN ('RHV120','RLV120','RHV520','RLV520','RHV620','RLV620','RHV920','RLV920','RHV126','RLV126') " +
                            " AND TRX_TYPE != 501001 " +
                            " GROUP BY FILE_NAME, " + strFIELD_LANGUAGE +
                        "";

                DataSet ds = objDAL.fcnExecQuery(strSql);

                grvDataRequire.DataSource = ds;
                grvDataRequire.DataBind();
            }
            catch (Exception ex)
            {
                // Errors are logged under this method's name and rethrown to the caller; the other
                // methods follow the same pattern.
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.fcnInitGrvDataRequire", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Approves the record with key i_strMSG_KEY in one transaction. The steps are fetch, guard
        /// checks, field updates, flush, MAC rebuild, flush, queue message, audit and commit. Any
        /// exception rolls back if a transaction is still open, then logs and rethrows.
        /// </summary>
        private void subApprove(string i_strMSG_KEY)
        {
            try
            {
                mdlTBLRECOVERY.BeginTransaction();
                TBLRECOVERY objTBLRECOVERY = new TBLRECOVERY();
                objTBLRECOVERY = mdlTBLRECOVERY.GetById(i_strMSG_KEY);
                // Record no longer exists: the key is dropped from the session list and the form
                // is cleared before rollback.
                if (objTBLRECOVERY == null)
                {
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error); ;
                    objCITADSession.Remove(i_strMSG_KEY);
                    subUpdateUI(DBAction.INPUT);
                    mdlTBLRECOVERY.Rollback();
                    return;
                }
                // The stored MAC must still match ID, TRX_STATUS and PROCESS, and the status must
                // be approvable. Otherwise the record is reloaded with subShowRecord so the
                // buttons follow its current state.
                if (
                    (!clsCommon.fcnCheckMAC(objTBLRECOVERY.ID, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.MAC))
                    || (!clsCommon.fcnIsApproval(objTBLRECOVERY.TRX_STATUS))
                )
                {
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error); ;
                    subShowRecord(objTBLRECOVERY.ID);
                    mdlTBLRECOVERY.Rollback();
                    return;
                }
                string e_sign = hidESIGN_CONTENT.Value;
                string certId = "";
                // With e-signing on, an empty hidESIGN_CONTENT stops approval with warning MSG262,
                // and the certificate ID of the login user for this CI is looked up.
                if (USE_ESIGN)
                {
                    if (e_sign.Length == 0)
                    {
                        MessageBox1.Show("MSG262: " + clsCommon.fcnGetMessage("MSG262"), MessageBoxType.Warning);
                        return;
                    }
                    certId = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString()).ID;
                }
                // E_SIGN becomes the posted signature followed by the CI date, the current time as
                // HHmmss and the certificate ID. Without e-signing, both signature and certificate
                // ID are empty, so it holds only the date and time.
                e_sign += Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss") + certId;

                objTBLRECOVERY.APPR_ID = (string)Session["gstrLoginID"];
                objTBLRECOVERY.PROCESS = (Int16)5;
                objTBLRECOVERY.APPR_TIME = (string)Application["gstrCI_Date"] + System.DateTime.Now.ToString("HHmmss");
                // Sets the character at index 3 of TRX_STATUS to "1" and keeps the 11 characters
                // from index 4, so the status must be at least 15 characters long. For example,
                // "000000000000000" becomes "000100000000000".
                objTBLRECOVERY.TRX_STATUS = (objTBLRECOVERY.TRX_STATUS).Substring(0, 3) + "1" + (objTBLRECOVERY.TRX_STATUS).Substring(4, 11);
                objTBLRECOVERY.E_SIGN = e_sign;
                mdlTBLRECOVERY.Update(objTBLRECOVERY);
                // Flushed before the MAC is rebuilt. The new MAC covers the updated TRX_STATUS and
                // PROCESS, so later fcnCheckMAC calls on this record compare against the new
                // values.
                mdlTBLRECOVERY.Flush();

                string i_strMac = clsCommon.fcnMakeMessage(objTBLRECOVERY.ID);
                objTBLRECOVERY.MAC = clsCommon.fcnCreateMAC(i_strMac, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value);
                mdlTBLRECOVERY.Update(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();
                // Only approval puts the record onto the message queue, keyed by its ID, with the
                // same MAC message and a CI date plus HHmmss timestamp.
                clsCommon.fcnPutMessageToQueue("TBLRECOVERY", objTBLRECOVERY.ID, i_strMac, (string)Application["gstrCI_Date"] + System.DateTime.Now.ToString("HHmmss"));
                // Approval audits with action code 4; subReturn uses 6 and subReject 7.
                clsCommon.fcnAudit(objTBLRECOVERY.ID, objTBLRECOVERY.O_CI_ID.Value, (string)Session["gstrLoginID"], long.Parse("4"), (string)Application["gstrCI_Date"], objTBLRECOVERY.TRX_STATUS, objTBLRECOVERY.MAC, i_strMac, "", "F", (long)objTBLRECOVERY.PROCESS.Value,objTBLRECOVERY.SERIAL_NO, objTBLRECOVERY.TRX_DATE, objTBLRECOVERY.TRX_TYPE);
                mdlTBLRECOVERY.Commit();

                // Shows the updated record again, which re-runs the MAC and status checks so the
                // buttons follow the new status.
                subShowRecord(objTBLRECOVERY);
            }
            catch (Exception ex)
            {
                if (mdlTBLRECOVERY.HaveTransaction())
                { mdlTBLRECOVERY.Rollback(); }
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.subApprove", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Returns the record with the same guards as subApprove, but no signature is needed.
        /// PROCESS becomes 6, the reason from hidMsg_Reason is stored, and nothing is queued.
        /// </summary>
        private void subReturn(string i_strMSG_KEY)
        {
            try
            {
                mdlTBLRECOVERY.BeginTransaction();
                TBLRECOVERY objTBLRECOVERY = new TBLRECOVERY();
                objTBLRECOVERY = mdlTBLRECOVERY.GetById(i_strMSG_KEY);
                if (objTBLRECOVERY == null)
                {
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error); ;
                    objCITADSession.Remove(i_strMSG_KEY);
                    subUpdateUI(DBAction.INPUT);
                    mdlTBLRECOVERY.Rollback();
                    return;
                }
                if (
                    (!clsCommon.fcnCheckMAC(objTBLRECOVERY.ID, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.MAC))
                    || (!clsCommon.fcnIsApproval(objTBLRECOVERY.TRX_STATUS))
                )
                {
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error); ;
                    subShowRecord(objTBLRECOVERY.ID);
                    mdlTBLRECOVERY.Rollback();
                    return;
                }
                objTBLRECOVERY.APPR_ID = (string)Session["gstrLoginID"];
                objTBLRECOVERY.APPR_TIME = (string)Application["gstrCI_Date"] + System.DateTime.Now.ToString("HHmmss");
                objTBLRECOVERY.PROCESS = (Int16)6;
                // Sets the character at index 4 to "1" and keeps 10 characters from index 5, again
                // giving 15 characters; "000000000000000" becomes "000010000000000".
                objTBLRECOVERY.TRX_STATUS = (objTBLRECOVERY.TRX_STATUS).Substring(0, 4) + "1" + (objTBLRECOVERY.TRX_STATUS).Substring(5, 10);
                objTBLRECOVERY.MSG_REASON = clsCommon.fcnFomatContent(hidMsg_Reason.Value);
                mdlTBLRECOVERY.Update(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();

                string i_strMac = clsCommon.fcnMakeMessage(objTBLRECOVERY.ID);
                objTBLRECOVERY.MAC = clsCommon.fcnCreateMAC(i_strMac, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value);
                mdlTBLRECOVERY.Update(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();
                clsCommon.fcnAudit(objTBLRECOVERY.ID, objTBLRECOVERY.O_CI_ID.Value, (string)Session["gstrLoginID"], long.Parse("6"), (string)Application["gstrCI_Date"], objTBLRECOVERY.TRX_STATUS, objTBLRECOVERY.MAC, i_strMac, objTBLRECOVERY.MSG_REASON, "F", (long)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.SERIAL_NO, objTBLRECOVERY.TRX_DATE, objTBLRECOVERY.TRX_TYPE);
                mdlTBLRECOVERY.Commit();

                subShowRecord(objTBLRECOVERY);
            }
            catch (Exception ex)
            {
                if (mdlTBLRECOVERY.HaveTransaction())
                { mdlTBLRECOVERY.Rollback(); }
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.subReturn", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Rejects the record, allowed only when fcnIsReject accepts the status for PersonAs.Conf.
        /// It updates the record as subReturn does, then deletes TBLMESSAGE_QUEUE rows whose
        /// MSG_KEY is the record ID before the audit and commit.
        /// </summary>
        private void subReject(string i_strMSG_KEY)
        {
            try
            {
                mdlTBLRECOVERY.BeginTransaction();
                TBLRECOVERY objTBLRECOVERY = new TBLRECOVERY();
                objTBLRECOVERY = mdlTBLRECOVERY.GetById(i_strMSG_KEY);
                if (objTBLRECOVERY == null)
                {
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error); ;
                    objCITADSession.Remove(i_strMSG_KEY);
                    subUpdateUI(DBAction.INPUT);
                    mdlTBLRECOVERY.Rollback();
                    return;
                }
                if (
                     (!clsCommon.fcnCheckMAC(objTBLRECOVERY.ID, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.MAC))
                     || (!clsCommon.fcnIsReject((int)PersonAs.Conf, objTBLRECOVERY.TRX_STATUS))
                 )
                {
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error); ;
                    subShowRecord(objTBLRECOVERY.ID);
                    mdlTBLRECOVERY.Rollback();
                    return;
                }
                objTBLRECOVERY.APPR_ID = (string)Session["gstrLoginID"];
                objTBLRECOVERY.APPR_TIME = (string)Application["gstrCI_Date"] + System.DateTime.Now.ToString("HHmmss");
                objTBLRECOVERY.PROCESS = (Int16)6;
                objTBLRECOVERY.MSG_REASON = clsCommon.fcnFomatContent(hidMsg_Reason.Value);
                // Same index-4 rewrite of TRX_STATUS as in subReturn.
                objTBLRECOVERY.TRX_STATUS = (objTBLRECOVERY.TRX_STATUS).Substring(0, 4) + "1" + (objTBLRECOVERY.TRX_STATUS).Substring(5, 10);
                mdlTBLRECOVERY.Update(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();
                string i_strMac = clsCommon.fcnMakeMessage(objTBLRECOVERY.ID);
                objTBLRECOVERY.MAC = clsCommon.fcnCreateMAC(i_strMac, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value);
                mdlTBLRECOVERY.Update(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();
                NHibernateSessionManager.Instance.GetSession().Delete("FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = ? ", objTBLRECOVERY.ID, NHibernateUtil.String);
                clsCommon.fcnAudit(objTBLRECOVERY.ID, objTBLRECOVERY.O_CI_ID.Value, (string)Session["gstrLoginID"], long.Parse("7"), (string)Application["gstrCI_Date"], objTBLRECOVERY.TRX_STATUS, objTBLRECOVERY.MAC, i_strMac, objTBLRECOVERY.MSG_REASON, "F", (long)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.SERIAL_NO, objTBLRECOVERY.TRX_DATE, objTBLRECOVERY.TRX_TYPE);
                mdlTBLRECOVERY.Commit();

                subShowRecord(objTBLRECOVERY);
            }
            catch (Exception ex)
            {
                if (mdlTBLRECOVERY.HaveTransaction())
                { mdlTBLRECOVERY.Rollback(); }
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.subReject", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Sets the action buttons for one state. APPROVE enables Approve and Return and hides
        /// Reject. RETURN enables only Return. REJECT shows only Reject and hides Return. READONLY
        /// disables everything and hides Reject.
        /// </summary>
        private void subUpdateUI(DBAction i_DBAction)
        {
            try
            {
                DBAction v_Action = i_DBAction;
                switch (v_Action)
                {
                    case DBAction.INPUT:
                        // Only ticked rows got a status text from subShowRecord, so only those
                        // rows have column 3 cleared and their box unticked.
                        for (int i = 0; i < grvDataRequire.Rows.Count; i++)
                        {
                            if (((HtmlInputCheckBox)grvDataRequire.Rows[i].FindControl("chkOne")).Checked == true)
                            {
                                grvDataRequire.Rows[i].Cells[3].Text = "";
                                ((HtmlInputCheckBox)grvDataRequire.Rows[i].FindControl("chkOne")).Checked = false;
                            }
                        }
                        hidMSG_KEY.Value = "";
                        txtCreate_Time.Text = "";
                        txtSD_Time.Text = "";
                        txtSerial_No.Text = "";
                        txtTellerID.Text = (string)Session["gstrLoginID"];
                        txtTrx_Status.Text = "";
                        // The transaction date shows the application CI date until a record is
                        // loaded.
                        txtTrx_Date.Text = clsCommon.fcnShortDateExact((string)Application["gstrCI_Date"]).ToString("dd/MM/yyyy");
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = true;
                        // The counter shows zero of the list size while nothing is selected, e.g.
                        // "0/5".
                        lblTongSo.Text = "0/" + objCITADSession.Count;
                        break;
                    case DBAction.APPROVE:
                        btnApprove.Enabled = true;
                        btnReturn.Enabled = true;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        break;
                    case DBAction.RETURN:
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = true;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        break;
                    case DBAction.REJECT:
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = false;
                        btnReject.Enabled = true;
                        btnReject.Visible = true;
                        break;
                    case DBAction.READONLY:
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.subUpdateUI", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Reloads a record by key through HQL, doubling any single quotes in the key. When no row
        /// matches, the key is removed from the session list and the screen is left as it was.
        /// </summary>
        private void subShowRecord(string i_strMSG_KEY)
        {
            string strHQL = "FROM TBLRECOVERY WHERE MSG_KEY = '" + (i_strMSG_KEY + "").Replace("'", "''") + "'";
            List<TBLRECOVERY> objDS = mdlTBLRECOVERY.GetByQueryString(strHQL);
            if (objDS.Count > 0)
            {
                subShowRecord(objDS[0]);
                return;
            }
            objCITADSession.Remove(i_strMSG_KEY);
        }
        /// <summary>
        /// Shows a record: clears the form, registers its key, fills the fields, marks the per-file
        /// rows, updates the position counter and chooses the action state.
        /// </summary>
        private void subShowRecord(TBLRECOVERY objTBLRECOVERY)
        {
            try
            {
                subUpdateUI(DBAction.INPUT);
                // Adding the key makes the counter and Previous/Next navigation include this
                // record.
                objCITADSession.Add(objTBLRECOVERY.ID);
                hidMSG_KEY.Value = objTBLRECOVERY.ID;
                if (objTBLRECOVERY.SERIAL_NO + "" != "")
                {
                    txtSerial_No.Text = objTBLRECOVERY.SERIAL_NO;
                }
                if (objTBLRECOVERY.CREATE_TIME + "" != "")
                {
                    txtCreate_Time.Text = clsCommon.fcnDateExact(objTBLRECOVERY.CREATE_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }
                if (objTBLRECOVERY.SD_TIME + "" != "")
                {
                    txtSD_Time.Text = clsCommon.fcnDateExact(objTBLRECOVERY.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }
                if (objTBLRECOVERY.TRX_DATE + "" != "")
                {
                    txtTrx_Date.Text = clsCommon.fcnShortDateExact(objTBLRECOVERY.TRX_DATE).ToString("dd/MM/yyyy");
                }
                // When PROCESS is 3 the teller shown is the originator ORIG_ID; otherwise it is
                // the approver APPR_ID.
                if (objTBLRECOVERY.PROCESS == 3)
                {
                    txtTellerID.Text = objTBLRECOVERY.ORIG_ID;
                }
                else
                {
                    txtTellerID.Text = objTBLRECOVERY.APPR_ID;
                }
                string v_Message = "";
                // A 4-character RESPONSE_CODE whose last three characters are "000" (e.g. "A000")
                // gives message STMSG8; any other code falls back to fcnGetStatus_S_Trx.
                if (objTBLRECOVERY.RESPONSE_CODE.Length == 4 && objTBLRECOVERY.RESPONSE_CODE.Substring(1, 3) == "000")
                { v_Message = clsCommon.fcnGetMessage("STMSG8"); }
                if (v_Message.Length == 0)
                { v_Message = clsCommon.fcnGetStatus_S_Trx(objTBLRECOVERY.ID, "TBLRECOVERY"); }
                txtTrx_Status.Text = v_Message;
                //Purpose: Checked detail status
                int RPC_NO;
                for (int i = 0; i < grvDataRequire.Rows.Count; i++)
                {
                    RPC_NO = 0;
                    // Maps each file name to its 1-based position in RESPOND_FILE. Names outside
                    // the list keep 0 and are skipped, and RESPOND_FILE needs at least 10
                    // characters for RLV126.
                    switch (grvDataRequire.DataKeys[i]["FILE_NAME"].ToString())
                    {
                        case "RHV120": RPC_NO = 1; break;
                        case "RLV120": RPC_NO = 2; break;
                        case "RHV520": RPC_NO = 3; break;
                        case "RLV520": RPC_NO = 4; break;
                        case "RHV620": RPC_NO = 5; break;
                        case "RLV620": RPC_NO = 6; break;
                        case "RHV920": RPC_NO = 7; break;
                        case "RLV920": RPC_NO = 8; break;
                        case "RHV126": RPC_NO = 9; break;
                        case "RLV126": RPC_NO = 10; break;
                    }
                    if (RPC_NO != 0)
                    {
                        // The character at that position picks the row's text: "0" leaves the row
                        // blank and unticked, while "1", "2" and "3" show MORG107, MORG108 or
                        // MORG109. Any character other than "0" ticks the row, even one with no
                        // text. For example, RLV520 maps to 4, so index 3 is read, and a "2" there
                        // shows MORG108.
                        switch (objTBLRECOVERY.RESPOND_FILE.Substring(RPC_NO - 1, 1))
                        {
                            case "0":
                                break;
                            case "1":
                                grvDataRequire.Rows[i].Cells[3].Text = clsCommon.fcnGetMessage("MORG107");
                                break;
                            case "2":
                                grvDataRequire.Rows[i].Cells[3].Text = clsCommon.fcnGetMessage("MORG108");
                                break;
                            case "3":
                                grvDataRequire.Rows[i].Cells[3].Text = clsCommon.fcnGetMessage("MORG109");
                                break;
                        }
                        if (objTBLRECOVERY.RESPOND_FILE.Substring(RPC_NO - 1, 1) != "0")
                        { ((HtmlInputCheckBox)grvDataRequire.Rows[i].FindControl("chkOne")).Checked = true; }
                    }
                }
                //End

                lblTongSo.Text = (objCITADSession.IndexOf(objTBLRECOVERY.ID) + 1) + "/" + objCITADSession.Count;
                // The counter above is the 1-based list position, e.g. the third key of five gives
                // "3/5". READONLY is the default: it stays when the MAC check fails, with an error
                // shown, and when the status is neither approvable nor rejectable here.
                DBAction v_DBAction = DBAction.READONLY;
                if (!clsCommon.fcnCheckMAC(objTBLRECOVERY.ID, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.MAC))
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error); ;
                }
                else if (clsCommon.fcnIsApproval(objTBLRECOVERY.TRX_STATUS))
                {
                    if (USE_ESIGN)
                    {
                        // Session["ESIGN_IS_APPROVE"] holds the integer cached by
                        // fcnInitESIGN_FUNCTION. Only 1 lets this user approve, and then the
                        // content to sign is put in hidESIGN_MESSAGE; other values still allow
                        // Return.
                        if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                        {
                            v_DBAction = DBAction.APPROVE;
                            hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(objTBLRECOVERY.ID);
                        }
                        else
                        {
                            v_DBAction = DBAction.RETURN;
                        }
                    }
                    else
                    {
                        v_DBAction = DBAction.APPROVE;
                    }
                }
                else if (clsCommon.fcnIsReject((int)pPersonAs, objTBLRECOVERY.TRX_STATUS) && objTBLRECOVERY.APPR_ID == (string)Session["gstrLoginID"])
                { v_DBAction = DBAction.REJECT; }
                // Reject is offered only when fcnIsReject accepts the status for pPersonAs and the
                // current login is the recorded approver APPR_ID.
                subUpdateUI(v_DBAction);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.subShowRecord", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Moves to the key before the current one. When PreviousItem gives an empty key and the
        /// list is not empty, it falls back to the first key; with an empty list nothing happens.
        /// </summary>
        private void subPrevious()
        {
            try
            {
                string v_MSG_KEY = objCITADSession.PreviousItem(hidMSG_KEY.Value.Trim());
                if (v_MSG_KEY.Length == 0 && objCITADSession.Count > 0)
                { v_MSG_KEY = objCITADSession.Item(0); }
                if (v_MSG_KEY.Length > 0)
                { subShowRecord(v_MSG_KEY); }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.subPrevious", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Works like subPrevious but forward with NextItem; an empty result also falls back to the
        /// first key.
        /// </summary>
        private void subNext()
        {
            try
            {
                string v_MSG_KEY = objCITADSession.NextItem(hidMSG_KEY.Value.Trim());
                if (v_MSG_KEY.Length == 0 && objCITADSession.Count > 0)
                { v_MSG_KEY = objCITADSession.Item(0); }
                if (v_MSG_KEY.Length > 0)
                { subShowRecord(v_MSG_KEY); }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.subNext", ex.Message);
                throw ex;
            }
        }

        #endregion Public Functions

        #region Private Function

        /// <summary>
        /// On every request, wires the message box to the script manager, reads the e-sign switch
        /// and rebuilds the session key list. On the first load only, it sets up e-signing, binds
        /// the file grid, clears the form and shows the first key, if there is one.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";

                objCITADSession = new CITADSession(C_arrID);
                _strUserID = (string)Session["gstrLoginID"];
                // User and CI date are cached from session and application state for this request.
                _strCIDate = (string)Application["gstrCI_Date"];
                if (!Page.IsPostBack)
                {
                    if (USE_ESIGN)
                    {
                        fcnInitESIGN_FUNCTION();
                    }

                    fcnInitGrvDataRequire();
                    subUpdateUI(DBAction.INPUT);
                    if (objCITADSession.Count > 0)
                    {
                        subShowRecord(objCITADSession.Item(0));
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCApprove.Page_Load", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Each action button acts only when a record key is loaded in hidMSG_KEY.
        /// </summary>
        protected void btnApprove_Click(object sender, EventArgs e)
        {
            if (hidMSG_KEY.Value.Trim().Length > 0)
            { subApprove(hidMSG_KEY.Value.Trim()); }
        }
        protected void btnReturn_Click(object sender, EventArgs e)
        {
            if (hidMSG_KEY.Value.Trim().Length > 0)
            { subReturn(hidMSG_KEY.Value.Trim()); }
        }

        protected void btnReject_Click(object sender, EventArgs e)
        {
            if (hidMSG_KEY.Value.Trim().Length > 0)
            { subReject(hidMSG_KEY.Value.Trim()); }
        }
        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            subPrevious();
        }
        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
        }
        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Disposes the key list before going back to the list page; passing false to Redirect
            // lets the current request finish instead of aborting it.
            objCITADSession.Dispose();
            Response.Redirect("frmRestoreFromRPCApprove_List.aspx", false);
        }
        protected void grvDataRequire_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Numbering continues across grid pages as page index times page size plus the
                // running row count. For example, PageIndex 2 with PageSize 10 gives 21 for the
                // first row.
                e.Row.Cells[1].Text = ((grvDataRequire.PageIndex * grvDataRequire.PageSize) + ++m_intGridIndex).ToString();

                // Set background color when mouse hover a line in grid
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }
        }
        
        /// <summary>
        /// Sets the thread culture and UI culture from gstrLanguage before the controls are built;
        /// without a language the defaults stay. The "/" in the dd/MM/yyyy formats used elsewhere
        /// is the culture's date separator, so this choice shapes them. Any error is rethrown as a
        /// new Exception that carries only the message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string strLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo culture = new System.Globalization.CultureInfo(strLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Sets up client-side signing on the first load. The approval right from
        /// fcnIsApprove_ESIGN is cached in Session["ESIGN_IS_APPROVE"], so later loads reuse it.
        /// Codes -1 to -5 show warnings MSG275, MSG276, MSG271, MSG272 and MSG273.
        /// </summary>
        private void fcnInitESIGN_FUNCTION()
        {
            string USER_ID = (string)Session["gstrLoginID"];
            string CI_ID = (string)Application["gstrCI_ID"];
            string CI_Date = (string)Application["gstrCI_Date"];

            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int result = clsCommon.fcnIsApprove_ESIGN(USER_ID, CI_ID);
                Session["ESIGN_IS_APPROVE"] = result;
            }
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Warning);
                    break;
                case -2:
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Warning);
                    break;
                case -3:
                    MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), MessageBoxType.Warning);
                    break;
                case -4:
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Warning);
                    break;
                case -5:
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Warning);
                    break;
            }

            // Any value other than 1 makes the Approve button's client click return false, so it
            // does not post back; subShowRecord also withholds APPROVE in that case.
            if ((int)Session["ESIGN_IS_APPROVE"] != 1)
            {
                btnApprove.Attributes.Add("onclick", "return false");
                return;
            }
            // Registers the key object script and points Approve at fcnSign(), whose return value
            // decides whether the postback happens. It also registers the signing function with
            // the client IDs of hidESIGN_MESSAGE and hidESIGN_CONTENT.
            ClientScript.RegisterStartupScript(typeof(System.Web.UI.Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
            
            btnApprove.Attributes.Add("onclick", "return fcnSign();");
            bool isCheckRegister = false;
            string js_function = clsCommon.fcnRegisterFunctionSIGN(USER_ID, CI_ID, CI_Date, hidESIGN_MESSAGE.ClientID, hidESIGN_CONTENT.ClientID, isCheckRegister);
            ClientScript.RegisterStartupScript(typeof(System.Web.UI.Page), "JS_function", js_function);
        }

        /// <summary>
        /// Data module whose transaction each action opens, commits or rolls back; a new one is
        /// created with each page instance.
        /// </summary>
        TBLRECOVERYModule mdlTBLRECOVERY = new TBLRECOVERYModule();
        /// <summary>
        /// Role passed to fcnIsReject when subShowRecord decides whether to offer Reject.
        /// </summary>
        PersonAs pPersonAs = PersonAs.Conf;
        #endregion Private Function

    }
}
