/*
 * Code-behind for a page that lists one day's balance-warning registrations, each holding three
 * strictly descending thresholds, and lets the user page through them, create, edit and delete
 * them. The session entry "txtMsg_key" is the state these methods share: subShowRegWarningData
 * sets it to the shown record's ID, ClearForm removes it, and fcnExecSave inserts when it is null
 * and updates otherwise. Page fields are rebuilt on every request, so each navigation, save or
 * delete reloads the day's list through GetListOfRegWarning and finds the current record by that
 * key. Insert and update save the entity and recompute its MAC; delete removes it. Each of these
 * writes an audit row through fcnAudit and commits inside one module transaction, and rolls back
 * on an exception. Editing is offered only when the MAC checks out, the user is the record's
 * ORIG_ID and PROCESS is 3 or 6, and fcnIsSaveAndDelete re-checks this on the server before any
 * write.
 */
using System;
using System.Data;
using System.Configuration;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Core.Domain;
using CITAD.Common;
using System.Globalization;
namespace CITAD.Modules.TaoLenhDangKyCanhBao.Web
{
    public partial class frmRegWarning : System.Web.UI.Page
    {
        /// <summary>
        /// Fourteen-digit timestamp layout, the same one CitadString2Date parses;
        /// subShowRegWarningData uses it to format the current time when a record has no usable
        /// CREATE_TIME.
        /// </summary>
        private const string CitadDateFormat = "yyyyMMddHHmmss";
        /// <summary>
        /// These defaults apply only when the matching Session or Application key is missing;
        /// Page_Load overwrites them on each request, because a new page instance is built per
        /// request.
        /// </summary>
        string pstrLogin_ID = "admin";
        string pstrCI_ID = "1";
        string pstrCI_Code = "50101020";
        string pstrGlobal_Trx_Date = "20070825";
        string pstrTAD_ID = "2";
        /// <summary>
        /// sProcess and sTrx_Status are the values given to every new record; update resets a
        /// record to the same pair.
        /// </summary>
        string sProcess = "3";
        string sTrx_Status = "110000000000000";
        clsCommon comm = new clsCommon();
        CITAD.Data.clsDAL dal = new CITAD.Data.clsDAL();
        CITAD.Common.PersonAs pPersonAs;
        string sConfirmDeleteText;
        string sDeleteOKText;
        string sSaveOKText;
        string sAddNewOKText;
        string sLimit1NotValidateText;
        string sLimit2NotValidateText;
        string sLimit3NotValidateText;
        string sNoRegWarningDataText;


        /// <summary>
        /// Runs before any button handler, so the login, institution and date fields below are
        /// already refreshed when a click event reads them.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (Session["gstrLoginID"] != null)
            {
                pstrLogin_ID = Session["gstrLoginID"].ToString();
            }

            if (Application["gstrCI_ID"] != null)
            {
                pstrCI_ID = Application["gstrCI_ID"].ToString();
            }

            if (Application["gstrCI_Code"] != null)
            {
                pstrCI_Code = Application["gstrCI_Code"].ToString();
            }

            if (Application["gstrCI_Date"] != null)
            {
                pstrGlobal_Trx_Date = Application["gstrCI_Date"].ToString();
            }

            if (Application["gstrTAD_Code"] != null)
            {
                pstrTAD_ID = Application["gstrTAD_Code"].ToString();
            }

            // Hands the page's script manager to the message box before any handler calls Show
            // during this request.
            MessageBox1.ScriptManager1 = ScriptManager1;

            // Only the first GET loads data; on postbacks the handlers decide what to show. The
            // onclick attribute is kept in view state, and when the browser confirm returns false
            // the delete postback is cancelled.
            if (IsPostBack == false)
            {
                // Add Js Event
                btnDelete.Attributes.Add("onclick", "javascript:return confirm('" + clsCommon.fcnGetMessage("MSRPC1") + "');");

                fcnGetWarning();
                subShowCurrentRegWarning();
            }

        }

        #region [ LoadPage ]

        /// <summary>
        /// Access gate: the user's menu list is wrapped in commas so that menu 37 matches only as a
        /// whole entry, for example ",12,37," contains ",37," but ",137,370," does not. Any
        /// exception, such as a missing login in the session, also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                Int32 intMenu = 37;
                String sMnu = "," + clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";
                if (!sMnu.Contains("," + intMenu + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }

            }
            catch (Exception ex)
            {
                Response.Redirect("~/Default.aspx");
            }
        }

        #endregion

        protected void btnNew_Click(object sender, EventArgs e)
        {
            // subUpdateUI removes the current key, so the next Save takes the insert path; the
            // old-threshold boxes that ClearForm blanked are then filled again.
            subUpdateUI();
            subShowCurrentRegWarning();
            // Overrides subUpdateUI's enabling, because nothing has been saved yet; fcnDelete with
            // no key would only blank the amount boxes.
            btnDelete.Enabled = false;
        }

        protected void btnSave_Click(object sender, EventArgs e)
        {
            fcnExecSave();
        }

        protected void btnDelete_Click(object sender, EventArgs e)
        {
            fcnDelete();
        }

        protected void btnPrev_Click(object sender, EventArgs e)
        {
            subPrev();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
        }

        protected void btnQuery_Click(object sender, EventArgs e)
        {
            fcnGetWarning();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Passing false lets the request finish normally instead of ending the response at
            // this call.
            Response.Redirect("~/Default.aspx", false);
        }

        #region [ PAGE_FUNCTIONS ]

        /// <summary>
        /// Server-side guard used by both update and delete, with the record re-read inside the
        /// write transaction. It returns true only if the record exists, its MAC verifies, its STP
        /// flag is not set, the login matches ORIG_ID and PROCESS is 3 or 6. The checks run in that
        /// order, and the first one that fails decides the message.
        /// </summary>
        private bool fcnIsSaveAndDelete(CITAD.Core.Domain.TBLREG_WARNING_BALANCE obj, out String strErr)
        {

            strErr = "";
            try
            {
                if (obj == null)
                {
                    strErr = clsCommon.fcnGetMessage("IGB00R3");
                    return false;
                }
                //check mac
                if (clsCommon.fcnCheckMAC(obj.ID, obj.TRX_STATUS, int.Parse(obj.PROCESS.ToString()), obj.MAC) == false)
                {
                    strErr = clsCommon.fcnGetMessage("Trxmsg4");
                    return false;
                }
                //check STP
                if (obj.TRX_STATUS.Substring(13, 1) == "1")
                {
                    // TRX_STATUS must have at least 14 characters; Substring(13,1) reads the 14th,
                    // and a shorter string throws and ends in the catch below.
                    strErr = clsCommon.fcnGetMessage("Trxmsg60");
                    return false;
                }
                //check ORIG_ID
                if (obj.ORIG_ID.ToString().ToUpper() != Session["gstrLoginID"].ToString().ToUpper())
                {
                    // ORIG_ID is compared with the login ignoring case here, while
                    // subShowRegWarningData compares them exactly when it decides whether to
                    // unlock the form.
                    strErr = clsCommon.fcnGetMessage("Trxmsg4");
                    return false;
                }
                //check status 
                if (obj.PROCESS.ToString() != "3" && obj.PROCESS.ToString() != "6")
                {
                    strErr = clsCommon.fcnGetMessage("Trxmsg4");
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                // strErr is still empty on this path, so callers disable the buttons but show no
                // message.
                return false;
            }
        }

        private void ClearForm()
        {
            try
            {

                // Removing the session key marks the form as showing no stored record; Save, Next,
                // Prev and Delete all branch on this entry, not on the hidden txtMsg_key field.
                Session.Remove("txtMsg_key");

                txtSerial_No.Text = "";
                txtDate.Text = "";
                txtTime.Text = "";
                txtUser_ID.Text = "";
                txtStatus.Text = "";
                txtFinish_Reg_Time.Text = "";
                txtWarn_AMT_1.Text = "";
                txtWarn_AMT_2.Text = "";
                txtWarn_AMT_3.Text = "";

                txtOldWarn_AMT_1.Text = "";
                txtOldWarn_AMT_2.Text = "";
                txtOldWarn_AMT_3.Text = "";

                txtMsg_key.Value = "";
                txtTrx_Status.Value = "";
                txtO_CI_ID.Value = "";
                txtTrx_Date.Value = "";
                txtTrx_Status.Value = "";
                txtProcess.Value = "";

                // Both write buttons stay off until a caller decides the form may be edited.
                btnDelete.Enabled = false;
                btnSave.Enabled = false;
            }
            catch (Exception ex)
            {
                throw new Exception("ClearForm() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Prepares an empty form for a new registration. The hidden fields get the new-record
        /// process, status, institution and date, the serial number is generated from the global
        /// date and TAD id, and the amount boxes are unlocked. Navigation is switched off because
        /// no stored record is selected.
        /// </summary>
        private void subUpdateUI()
        {
            ClearForm();

            txtProcess.Value = sProcess;
            txtTrx_Status.Value = sTrx_Status;
            txtO_CI_ID.Value = pstrCI_ID;
            txtTrx_Date.Value = pstrGlobal_Trx_Date;

            txtSerial_No.Text = clsCommon.fcnCreateSerialNo(pstrGlobal_Trx_Date, pstrTAD_ID);
            DateTime dt = CitadString2Date(pstrGlobal_Trx_Date);
            // The "/" in the format is replaced by the current culture's date separator, which
            // InitializeCulture sets from the session language.
            txtDate.Text = dt.ToString("dd/MM/yyyy");
            txtTime.Text = System.DateTime.Now.ToString("HH:mm:ss");

            txtUser_ID.Text = pstrLogin_ID;
            txtStatus.Text = clsCommon.fcnGetMessage("bMsg07");

            SetReadOnly(txtWarn_AMT_1, false);
            SetReadOnly(txtWarn_AMT_2, false);
            SetReadOnly(txtWarn_AMT_3, false);

            btnSave.Enabled = true;
            btnDelete.Enabled = true;
            btnNext.Enabled = false;
            btnPrev.Enabled = false;
        }

        private void subNext()
        {
            try
            {

                // With no current record, for example after New or on an empty day, Next and Prev
                // simply reload and show the first record.
                if (Session["txtMsg_key"] == null)
                {
                    fcnGetWarning();
                    return;
                }

                int iIndex;
                string sMSG_Key;

                // The list is reloaded on every click, and the position is found again by key,
                // because no index is kept between requests.
                List<TBLREG_WARNING_BALANCE> lstWarning = GetListOfRegWarning();

                sMSG_Key = Session["txtMsg_key"].ToString();
                iIndex = GetNextObjectIndex(lstWarning, sMSG_Key);

                // -1 means the key is not in the list or is already at the end, so the form is
                // left unchanged.
                if (iIndex == -1) return;
                TBLREG_WARNING_BALANCE tblWarn = lstWarning[iIndex];
                int i = iIndex + 1;
                // Display is 1-based: with 3 records, moving from index 0 to 1 shows "2/3",
                // enables Prev (1 > 0) and enables Next (1 < 2).
                lblcount.Text = i.ToString() + "/" + lstWarning.Count.ToString();
                subShowRegWarningData(tblWarn);
                subShowCurrentRegWarning();
                btnPrev.Enabled = iIndex > 0;
                btnNext.Enabled = iIndex < lstWarning.Count - 1;
            }
            catch (Exception ex)
            {
                throw new Exception("subNext() -> " + ex.Message);
            }

        }

        private void subPrev()
        {
            try
            {

                if (Session["txtMsg_key"] == null)
                {
                    fcnGetWarning();
                    return;
                }

                int iIndex;
                string sMSG_Key;

                List<TBLREG_WARNING_BALANCE> lstWarning = GetListOfRegWarning();

                sMSG_Key = Session["txtMsg_key"].ToString();
                iIndex = GetPrevObjectIndex(lstWarning, sMSG_Key);

                // -1 means the key is missing or the record is already first; the form stays as it
                // is.
                if (iIndex == -1) return;
                TBLREG_WARNING_BALANCE tblWarr = lstWarning[iIndex];
                int i = iIndex + 1;
                lblcount.Text = i.ToString() + "/" + lstWarning.Count.ToString();
                subShowRegWarningData(tblWarr);
                subShowCurrentRegWarning();

                btnPrev.Enabled = iIndex > 0;
                btnNext.Enabled = iIndex < lstWarning.Count - 1;
            }
            catch (Exception ex)
            {
                throw new Exception("subPrev() -> " + ex.Message);
            }

        }

        /// <summary>
        /// Shows the first record of the day's list with "1/n", Prev off and Next on only when
        /// there are at least 2 records. An empty list clears the form and sets the counter to "0".
        /// </summary>
        private void fcnGetWarning()
        {
            try
            {

                List<TBLREG_WARNING_BALANCE> lstWarning = GetListOfRegWarning();

                if (lstWarning.Count == 0)
                {
                    // No record
                    ClearForm();
                    btnNext.Enabled = false;
                    btnPrev.Enabled = false;
                    lblcount.Text = "0";
                    return;
                }

                TBLREG_WARNING_BALANCE tblWarn = lstWarning[0];
                lblcount.Text = "1/" + lstWarning.Count.ToString();
                subShowRegWarningData(tblWarn);
                subShowCurrentRegWarning();
                btnPrev.Enabled = false;
                btnNext.Enabled = lstWarning.Count > 1;
                // Message no data
                if (lstWarning.Count <= 0)
                    MessageBox1.Show(sNoRegWarningDataText);
                    

            }
            catch (Exception ex)
            {
                throw new Exception("fcnGetWarning() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Deletes the current record, then shows a neighbour. The day's list is loaded before the
        /// delete, so indexes below refer to the list as it was, with the deleted record still in
        /// it.
        /// </summary>
        private void fcnDelete()
        {
            try
            {
                int iIndex;
                string sMsgKey;
                const int iFuncID = 5;


                CITAD.Data.TBLREG_WARNING_BALANCEModule mdlWarning = new CITAD.Data.TBLREG_WARNING_BALANCEModule();

                List<TBLREG_WARNING_BALANCE> lstWarning = GetListOfRegWarning();

                // No key means an unsaved New form, so only the typed amounts are discarded.
                if (Session["txtMsg_key"] == null)
                {
                    txtWarn_AMT_1.Text = "";
                    txtWarn_AMT_2.Text = "";
                    txtWarn_AMT_3.Text = "";

                    return;
                }

                sMsgKey = Session["txtMsg_key"].ToString();

                iIndex = lstWarning.FindIndex(delegate(TBLREG_WARNING_BALANCE obj) { return obj.ID == sMsgKey; });
                // The record is not in today's list, for example after the date changed, so
                // nothing is deleted.
                if (iIndex == -1) return;

                mdlWarning.BeginTransaction();
                try
                {
                    // Re-read inside the transaction so that fcnIsSaveAndDelete judges the stored
                    // state, not what the form shows.
                    TBLREG_WARNING_BALANCE tblWarn = mdlWarning.GetById(sMsgKey, true);

                    string strErrMsg = "";
                    bool bIsSaveAndDelete = fcnIsSaveAndDelete(tblWarn, out strErrMsg);
                    if (bIsSaveAndDelete == false)
                    {
                        btnDelete.Enabled = false;
                        btnSave.Enabled = false;
                        if (strErrMsg != "")
                            MessageBox1.Show(strErrMsg, MessageBoxType.Info);
                        return;
                    }

                    // Values for the audit row are taken before Delete. The audit is written in
                    // the same transaction, so a failing audit rolls the delete back.
                    string sSTR_TRX_STATUS = tblWarn.TRX_STATUS;
                    string sMSG_REASON = tblWarn.MSG_REASON;
                    string sMAC = tblWarn.MAC;
                    string sTRX_DATE = tblWarn.TRX_DATE.Substring(0, 8);
                    string sMessage = CITAD.Common.clsCommon.fcnMakeMessage(sMsgKey);
                    string sTime = System.DateTime.Now.ToString("HHmmss");
                    // Delete audits with response code "T" and function id 5; insert passes a null
                    // code with id 1.
                    string sResponse_Code = "T";
                    long lProcess = System.Convert.ToInt64(tblWarn.PROCESS);
                    string sSerial_no = tblWarn.SERIAL_NO;
                    string sTrx_type = tblWarn.TRX_TYPE;

                    mdlWarning.Delete(tblWarn);

                    CITAD.Common.clsCommon.fcnAudit(sMsgKey, Int64.Parse(pstrCI_ID), pstrLogin_ID, iFuncID, sTime, sSTR_TRX_STATUS, sMAC, sMessage, sMSG_REASON, sResponse_Code, lProcess, sSerial_no, sTRX_DATE, sTrx_type);
                    mdlWarning.Commit();
                }
                catch (Exception ex)
                {
                    mdlWarning.Rollback();
                    MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
                    return;
                }




                // Neighbour choice, e.g. 3 records and index 1 deleted: the old index 2 is shown
                // as "2/2". If the last of 3 (index 2) is deleted, old index 1 is shown as "2/2".
                // A single record leaves an empty form.
                int newCount = lstWarning.Count - 1;
                if (newCount == 0)
                {
                    lblcount.Text = "0";
                    ClearForm();
                    btnNext.Enabled = false;
                    btnPrev.Enabled = false;
                }

                if (iIndex < lstWarning.Count - 1)
                {
                    int newIndex = iIndex + 1;
                    lblcount.Text = newIndex.ToString() + "/" + newCount.ToString();

                    subShowRegWarningData(lstWarning[iIndex + 1]);
                    subShowCurrentRegWarning();
                }
                else if (iIndex > 0)
                {
                    lblcount.Text = iIndex.ToString() + "/" + newCount.ToString();

                    subShowRegWarningData(lstWarning[iIndex - 1]);
                    subShowCurrentRegWarning();
                }
                else
                {
                    ClearForm();
                    btnNext.Enabled = false;
                    btnPrev.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                // Errors that escape the inner rollback handler are only logged, with no message
                // to the user.
                clsCommon.fcnWriteLogFile("TaoLenhDangKyCanhBao.frmRegWarning.aspx", ex.Message);
            }
        }


        /// <summary>
        /// Fills the "old" threshold boxes from the newest row by SD_TIME whose RESPONSE_CODE has
        /// "000" at characters 2–4, across all dates, not just today's list. Null columns leave the
        /// box as it was.
        /// </summary>
        private void subShowCurrentRegWarning()
        {
            // This local DAL hides the dal field and is the one asked which SQL dialect to build.
            CITAD.Data.clsDAL dal = new CITAD.Data.clsDAL();
            DataSet dtResult = new DataSet();
            string strSql = "";
            if (dal.DataBaseType == CITAD.Data.eDataBaseType.ORACLE)
            {
                // In Oracle, rownum is applied before ORDER BY, so the rows are sorted in an inner
                // query and rownum then keeps the latest SD_TIME.
                strSql = "SELECT * FROM (SELECT  * FROM TBLREG_WARNING_BALANCE " +
                        "where SUBSTR(RESPONSE_CODE,2,3)='000' " +   // CheckStatus's success
                        "ORDER BY SD_TIME DESC) " +
                        "where rownum <=1 ";
            }
            else
            {
                strSql = "SELECT TOP 1 * FROM TBLREG_WARNING_BALANCE " +
                        "where SUBSTRING(RESPONSE_CODE,2,3)='000' " +   // CheckStatus's success
                        "ORDER BY SD_TIME DESC ";
            }

            dtResult = dal.fcnExecQuery(strSql);
            if (dtResult.Tables[0] != null && dtResult.Tables[0].Rows.Count>0)
            {
                DataRow row = dtResult.Tables[0].Rows[0];
                if (row["WARN_AMT_1"] != DBNull.Value)
                    txtOldWarn_AMT_1.Text = clsCommon.fcnFomatAmount(row["WARN_AMT_1"]);
                if (row["WARN_AMT_2"] != DBNull.Value)
                    txtOldWarn_AMT_2.Text = clsCommon.fcnFomatAmount(row["WARN_AMT_2"]);
                if (row["WARN_AMT_3"] != DBNull.Value)
                    txtOldWarn_AMT_3.Text = clsCommon.fcnFomatAmount(row["WARN_AMT_3"]);
            }

        }
        /// <summary>
        /// Validates the three amounts, then inserts when no current key is in the session and
        /// updates the current record otherwise. Both paths save, recompute the MAC, audit and
        /// commit inside one transaction, and roll back and show MSG001 on failure.
        /// </summary>
        private void fcnExecSave()
        {
            try
            {

                if (ValidateData() == false)
                    return;

                const int iFuncID = 1;

                CITAD.Data.TBLREG_WARNING_BALANCEModule mdlWarning = new CITAD.Data.TBLREG_WARNING_BALANCEModule();

                TBLREG_WARNING_BALANCE objWarn;

                string sMSGKey;

                // A null key means the form came from New (or from an empty day), so this is an
                // insert.
                if (Session["txtMsg_key"] == null)
                {
                    //No ID -> Insert
                    mdlWarning.BeginTransaction();
                    try
                    {
                        // The new key goes into the session first, because
                        // GetRegWarningObjectFromForm takes the record ID from this entry.
                        Session["txtMsg_key"] = CITAD.Common.clsCommon.fcnCreateKey("WR", pstrGlobal_Trx_Date.Substring(2, 2));

                        objWarn = GetRegWarningObjectFromForm();

                        string sMSG_Key = objWarn.ID;
                        string sTRX_STATUS = objWarn.TRX_STATUS;
                        string sMSG_REASON = objWarn.MSG_REASON;
                        string sTRX_DATE = objWarn.TRX_DATE.Substring(0, 8);
                        string sTime = System.DateTime.Now.ToString("HHmmss");
                        string sResponse_Code = null;
                        long lProcess = System.Convert.ToInt64(objWarn.PROCESS);
                        string sSerial_no = objWarn.SERIAL_NO;
                        string sTrx_type = objWarn.TRX_TYPE;

                        mdlWarning.Save(objWarn);
                        // Flush sends the insert to the database before fcnMakeMessage builds the
                        // message for the MAC; it receives only the key.
                        mdlWarning.Flush();

                        String sMessage = clsCommon.fcnMakeMessage(sMSG_Key);
                        String sMAC = CITAD.Common.clsCommon.fcnCreateMAC(sMessage, objWarn.TRX_STATUS, Int32.Parse(objWarn.PROCESS.ToString()));
                        objWarn.MAC = sMAC;
                        // The second SaveOrUpdate stores the MAC, which could only be computed
                        // once the record had been written.
                        mdlWarning.SaveOrUpdate(objWarn);


                        CITAD.Common.clsCommon.fcnAudit(sMSG_Key, Int64.Parse(pstrCI_ID), pstrLogin_ID, iFuncID, sTime, sTRX_STATUS, sMAC, sMessage, sMSG_REASON, sResponse_Code, lProcess, sSerial_no, sTRX_DATE, sTrx_type);
                        mdlWarning.Commit();
                        // Neu save ok thi hien thi muc moi nhat, nhu vay nguoi dung khong the chuyen sang muc cu hon
                        MessageBox1.Show("MORG126: " + CITAD.Common.clsCommon.fcnGetMessage("MORG126"), MessageBoxType.Info);
                        List<TBLREG_WARNING_BALANCE> lstWarning = GetListOfRegWarning();

                        // After commit the last entry of the reloaded list is shown, with the
                        // counter "n/n".
                        TBLREG_WARNING_BALANCE tblWarn = lstWarning[lstWarning.Count - 1];                        
                        subShowRegWarningData(tblWarn);
                        lblcount.Text = lstWarning.Count.ToString() + "/" + lstWarning.Count.ToString();

                        subShowCurrentRegWarning();

                        // With a single record, Next and Prev stay as subUpdateUI left them,
                        // disabled.
                        if (lstWarning.Count > 1)
                        {
                            btnNext.Enabled = false;
                            btnPrev.Enabled = true;
                        }

                        return;

                    }
                    catch (Exception ex)
                    {
                        mdlWarning.Rollback();
                        // Dropping the key means a retry is treated as a fresh insert with a newly
                        // created key.
                        Session.Remove("txtMsg_key");
                        CITAD.Common.clsCommon.fcnWriteLogFile("TaoLenhDangKyCanhBao.frmRegWarning.aspx", ex.Message);
                        MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
                        return;
                    }
                }

                //Update
                sMSGKey = Session["txtMsg_key"].ToString();

                string strErrMsg = "";

                mdlWarning.BeginTransaction();
                try
                {

                    // Loaded inside the transaction and checked again, so a record changed or
                    // approved since it was displayed is refused.
                    TBLREG_WARNING_BALANCE theRegWarningForUpdate = mdlWarning.GetById(sMSGKey, true);

                    bool bIsSaveAndDelete = fcnIsSaveAndDelete(theRegWarningForUpdate, out strErrMsg);
                    if (bIsSaveAndDelete == false)
                    {
                        btnDelete.Enabled = false;
                        btnSave.Enabled = false;
                        if (strErrMsg != "")
                            MessageBox1.Show(strErrMsg, MessageBoxType.Info);
                        return;
                    }
                    // Thousand separators are stripped the same way as on insert, e.g. "1.250.000"
                    // is stored as "1250000".
                    theRegWarningForUpdate.WARN_AMT_1 = txtWarn_AMT_1.Text.Replace(".", "").Replace(",", "");
                    theRegWarningForUpdate.WARN_AMT_2 = txtWarn_AMT_2.Text.Replace(".", "").Replace(",", "");
                    theRegWarningForUpdate.WARN_AMT_3 = txtWarn_AMT_3.Text.Replace(".", "").Replace(",", "");
                    // An edited record is reset to the same process and status a new record gets,
                    // so it returns to its initial state.
                    theRegWarningForUpdate.PROCESS =3;
                    theRegWarningForUpdate.TRX_STATUS = "110000000000000";
                    theRegWarningForUpdate.CREATE_TIME = Application["gstrCI_Date"].ToString()+System.DateTime.Now.ToString("HHmmss");
                    mdlWarning.SaveOrUpdate(theRegWarningForUpdate);
                    mdlWarning.Flush();
                    // Audit trail
                    int iStatus = 2;

                    

                    string sTRX_STATUS = theRegWarningForUpdate.TRX_STATUS;
                    string sMSG_REASON = theRegWarningForUpdate.MSG_REASON;
                    // sMAC is read before the MAC is recomputed below, and this earlier value is
                    // what fcnAudit receives.
                    string sMAC = theRegWarningForUpdate.MAC;
                    string sTRX_DATE = theRegWarningForUpdate.TRX_DATE.Substring(0, 8);
                    string sTime = System.DateTime.Now.ToString("HHmmss");
                    string sResponse_Code = null;
                    long lProcess = System.Convert.ToInt64(theRegWarningForUpdate.PROCESS);
                    string sSerial_no = theRegWarningForUpdate.SERIAL_NO;
                    string sTrx_type = theRegWarningForUpdate.TRX_TYPE;

                    String sMessage = clsCommon.fcnMakeMessage(theRegWarningForUpdate.ID);
                    // The MAC is rebuilt from the updated process and status, otherwise the next
                    // fcnCheckMAC on this record would fail.
                    String sNewMAC = CITAD.Common.clsCommon.fcnCreateMAC(sMessage, theRegWarningForUpdate.TRX_STATUS, Int32.Parse(theRegWarningForUpdate.PROCESS.ToString()));
                    theRegWarningForUpdate.MAC = sNewMAC;
                    mdlWarning.SaveOrUpdate(theRegWarningForUpdate);

                    // iStatus (2) fills the function-id argument; insert passes 1 and delete
                    // passes 5.
                    CITAD.Common.clsCommon.fcnAudit(sMSGKey, Int64.Parse(pstrCI_ID), pstrLogin_ID, iStatus, sTime, sTRX_STATUS, sMAC, sMessage, sMSG_REASON, sResponse_Code, lProcess, sSerial_no, sTRX_DATE, sTrx_type);
                    mdlWarning.Commit();

                    // Update label user_id and status
                    txtUser_ID.Text = theRegWarningForUpdate.ORIG_ID;
                    txtStatus.Text = CITAD.Common.clsCommon.fcnGetStatus_S_Trx(theRegWarningForUpdate.ID, "TBLREG_WARNING_BALANCE");

                }
                catch (Exception ex)
                {
                    mdlWarning.Rollback();
                    CITAD.Common.clsCommon.fcnWriteLogFile("TaoLenhDangKyCanhBao.frmRegWarning.aspx", ex.Message);
                    MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
                }
            }
            catch (Exception ex)
            {
                // Any error that reaches this handler also clears the current key, so the
                // following Save takes the insert path.
                Session.Remove("txtMsg_key");
                CITAD.Common.clsCommon.fcnWriteLogFile("TaoLenhDangKyCanhBao.frmRegWarning.aspx", ex.Message);
            }
        }

        /// <summary>
        /// Loads one record into the form and makes it the current one by storing its ID in the
        /// session. The form starts read-only, and the amounts and both write buttons are unlocked
        /// only when the MAC verifies, the login equals ORIG_ID exactly and PROCESS is 3 or 6.
        /// </summary>
        private void subShowRegWarningData(TBLREG_WARNING_BALANCE warning)
        {
            try
            {
                // ClearForm removes the session key; it is set again further down to this record's
                // ID.
                ClearForm();

                txtSerial_No.Text = warning.SERIAL_NO;

                DateTime dt = CitadString2Date(warning.TRX_DATE);
                
                // CREATE_TIME is normalised to 14 digits. Null or any length other than 8 or 14
                // becomes the current time. "20071012" becomes "20071012" plus the current HHmmss,
                // and a 14-digit value is kept. Only the time part is shown.
                string strDateCreate =warning.CREATE_TIME +"";
                // 20071012132617
                if (strDateCreate.Trim().Length != 14 && strDateCreate.Trim().Length != 8)
                {
                    strDateCreate = "";
                }
                if (strDateCreate.Trim().Length == 0)
                {
                    strDateCreate = System.DateTime.Now.ToString(CitadDateFormat);
                }
                else if (strDateCreate.Trim().Length == 8)
                {
                    strDateCreate = strDateCreate + System.DateTime.Now.ToString("HHmmss");
                }
                DateTime dtCreateDate = CITAD.Common.clsCommon.fcnDateExact(strDateCreate);
                

                txtDate.Text = dt.ToString("dd/MM/yyyy");
                txtTime.Text = dtCreateDate.ToString("HH:mm:ss");

                // ORIG_ID is the default user shown. For processes other than 3, 5, 6, 7 and 8 it
                // is replaced only when APPR_ID is set.
                txtUser_ID.Text = warning.ORIG_ID;
                txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(warning.ID, "TBLREG_WARNING_BALANCE");

                // FINISH_RESG_TIME is shown only when it has the 8- or 14-digit layout that
                // CitadString2Date accepts; otherwise the box stays blank.
                if (warning.FINISH_RESG_TIME != null)
                {
                    if (warning.FINISH_RESG_TIME.Length == 8 || warning.FINISH_RESG_TIME.Length == 14)
                    {
                        dt = CitadString2Date(warning.FINISH_RESG_TIME);
                        txtFinish_Reg_Time.Text = dt.ToString("dd/MM/yyyy HH:mm:ss");
                    }
                }

                txtWarn_AMT_1.Text = clsCommon.fcnFomatAmount(warning.WARN_AMT_1);
                txtWarn_AMT_2.Text = clsCommon.fcnFomatAmount(warning.WARN_AMT_2);
                txtWarn_AMT_3.Text = clsCommon.fcnFomatAmount(warning.WARN_AMT_3);

                // From here Save updates this record and Delete targets it.
                Session["txtMsg_key"] = warning.ID;

                txtTrx_Status.Value = warning.TRX_STATUS;
                txtO_CI_ID.Value = warning.O_CI_ID.ToString();
                txtTrx_Date.Value = warning.TRX_DATE;
                txtTrx_Status.Value = warning.TRX_STATUS;
                txtProcess.Value = warning.PROCESS.ToString();

                // Show USER ID
                if (warning.PROCESS.ToString() == "3")
                {
                    txtUser_ID.Text = warning.ORIG_ID;
                }
                else if (warning.PROCESS.ToString() == "5" || warning.PROCESS.ToString() == "6")
                {
                    txtUser_ID.Text = warning.APPR_ID;
                }

                    // Process =7,8
                else if (warning.PROCESS.ToString() == "7" || warning.PROCESS.ToString() == "8")
                {
                    if (warning.APPR_ID != null)
                    {
                        txtUser_ID.Text = warning.APPR_ID;
                    }
                    else
                    {
                        txtUser_ID.Text = warning.ORIG_ID;
                    }

                }
                else
                {
                    if (warning.APPR_ID != null)
                    {
                        txtUser_ID.Text = warning.APPR_ID;
                    }
                }
                // Locked by default; the checks below are the only place that unlocks the form.
                SetReadOnly(txtWarn_AMT_1, true);
                SetReadOnly(txtWarn_AMT_2, true);
                SetReadOnly(txtWarn_AMT_3, true);

                btnSave.Enabled = false;
                btnDelete.Enabled = false;

                if (clsCommon.fcnCheckMAC(warning.ID, warning.TRX_STATUS, int.Parse(warning.PROCESS.ToString()), warning.MAC) == false)
                {   // Trxmsg4 = Transaction has been tempered
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Warning);
                    return;
                }

                // Exact, case-sensitive match with the login; fcnIsSaveAndDelete repeats the
                // ownership and process checks when a write is attempted.
                if (warning.ORIG_ID == Session["gstrLoginID"].ToString())
                {
                    if (warning.PROCESS.ToString() == "3" || warning.PROCESS.ToString() == "6")
                    {
                        SetReadOnly(txtWarn_AMT_1, false);
                        SetReadOnly(txtWarn_AMT_2, false);
                        SetReadOnly(txtWarn_AMT_3, false);

                        btnSave.Enabled = true;
                        btnDelete.Enabled = true;
                    }
                }

            }
            catch (Exception ex)
            {
                throw new Exception("subShowRegWarningData() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Builds a new registration entity from the form and page state. The ID must already be in
        /// the session, and the amounts have '.' and ',' removed. The type id is looked up through
        /// the service code "WR", and CREATE_TIME is the application date followed by the current
        /// HHmmss.
        /// </summary>
        private TBLREG_WARNING_BALANCE GetRegWarningObjectFromForm()
        {
            string MSGKey = Session["txtMsg_key"].ToString();
            TBLREG_WARNING_BALANCE theWarning = new TBLREG_WARNING_BALANCE(MSGKey);

            try
            {
                theWarning.SERIAL_NO = txtSerial_No.Text;
                theWarning.TRX_DATE = pstrGlobal_Trx_Date.Substring(0, 8);
                theWarning.ORIG_ID = txtUser_ID.Text;
                theWarning.TRX_STATUS = sTrx_Status;
                theWarning.WARN_AMT_1 = txtWarn_AMT_1.Text.Replace(".", "").Replace(",", "");
                theWarning.WARN_AMT_2 = txtWarn_AMT_2.Text.Replace(".", "").Replace(",", "");
                theWarning.WARN_AMT_3 = txtWarn_AMT_3.Text.Replace(".", "").Replace(",", "");

                theWarning.O_CI_ID = long.Parse(pstrCI_ID);
                theWarning.PROCESS = short.Parse(sProcess);
                theWarning.CREATE_TIME = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                theWarning.MSG_TYPE = "0200";
                TBLSERVICE_LIST objSvrCode = GetServiceListByCode("WR");
                theWarning.TRX_TYPE = objSvrCode.ID;
            }
            catch (Exception ex)
            {
                throw new Exception("GetRegWarningObjectFromForm() -> " + ex.Message);
            }

            return theWarning;
        }
        #region [ DataBase ]

        /// <summary>
        /// Returns every registration whose TRX_DATE is the first 8 characters of the global date.
        /// Every row shares that date, so the order clause does not rank them, and the positions
        /// used by Next, Prev and Delete follow the order the query returns.
        /// </summary>
        private List<TBLREG_WARNING_BALANCE> GetListOfRegWarning()
        {
            try
            {

                string strQS;

                CITAD.Data.TBLREG_WARNING_BALANCEModule mdlWarning = new CITAD.Data.TBLREG_WARNING_BALANCEModule();

                strQS = "from TBLREG_WARNING_BALANCE where TRX_DATE='" + pstrGlobal_Trx_Date.Substring(0, 8) + "' order by TRX_DATE ";

                List<TBLREG_WARNING_BALANCE> lstWarning = mdlWarning.GetByQueryString(strQS);
                
                    return lstWarning;
                
            }
            catch (Exception ex)
            {
                throw new Exception("GetListOfRegWarning() -> " + ex.Message);
            }

        }

        
        #endregion

        /// <summary>
        /// Returns the index after the record with the given key, or -1 when the key is missing or
        /// already last. With 3 records, index 1 gives 2, and index 2 or not found gives -1.
        /// </summary>
        private int GetNextObjectIndex(List<TBLREG_WARNING_BALANCE> lstWarning, string CurrentMSG_Key)
        {
            try
            {

                int iIndex;

                iIndex = lstWarning.FindIndex(delegate(TBLREG_WARNING_BALANCE obj) { return obj.ID == CurrentMSG_Key; });

                if (lstWarning.Count - 1 > iIndex && iIndex >= 0)
                {
                    iIndex = iIndex + 1;
                }
                else
                {
                    iIndex = -1;
                }
                return iIndex;
            }
            catch (Exception ex)
            {
                throw new Exception("GetNextObjectIndex() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the index before the record with the given key, or -1 when it is first or
        /// missing. Index 2 gives 1; index 0 or not found gives -1.
        /// </summary>
        private int GetPrevObjectIndex(List<TBLREG_WARNING_BALANCE> lstWarning, string CurrentMSG_Key)
        {
            try
            {
                int iIndex = lstWarning.FindIndex(delegate(TBLREG_WARNING_BALANCE obj) { return obj.ID == CurrentMSG_Key; });
                if (lstWarning.Count > iIndex && iIndex > 0)
                {
                    iIndex = iIndex - 1;
                }
                else
                {
                    iIndex = -1;
                }
                return iIndex;
            }
            catch (Exception ex)
            {
                throw new Exception("GetPrevObjectIndex() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Parses "yyyyMMdd" or "yyyyMMddHHmmss"; 8 digits are padded with zeros, e.g. "20070825"
        /// becomes 2007-08-25 00:00:00. Other lengths or non-digits fail and are rethrown with this
        /// method's name.
        /// </summary>
        private DateTime CitadString2Date(string CitadString)
        {
            try
            {
                DateTime dt;
                string tmp = CitadString;
                if (CitadString.Length == 8) tmp = CitadString + "000000";

                dt = new DateTime(int.Parse(tmp.Substring(0, 4)), int.Parse(tmp.Substring(4, 2)), int.Parse(tmp.Substring(6, 2)), int.Parse(tmp.Substring(8, 2)), int.Parse(tmp.Substring(10, 2)), int.Parse(tmp.Substring(12, 2)));

                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception("CitadString2Date() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Parses "dd/MM/yyyy HH:mm:ss" after removing spaces, e.g. "25/08/2007 13:26:17" becomes
        /// "25/08/200713:26:17". The day is read at 0, the month at 3, the year at 6–9, then hours
        /// at 10, minutes at 13 and seconds at 16.
        /// </summary>
        private DateTime PresentString2Date(string PresentString)
        {
            DateTime dt;
            string strDateTime = PresentString.Replace(" ", "");

            try
            {
                dt = new DateTime(int.Parse(strDateTime.Substring(6, 4)), int.Parse(strDateTime.Substring(3, 2)), int.Parse(strDateTime.Substring(0, 2)), int.Parse(strDateTime.Substring(10, 2)), int.Parse(strDateTime.Substring(13, 2)), int.Parse(strDateTime.Substring(16, 2)));

                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception("PresentString2Date() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Same positions as PresentString2Date, but it rebuilds the 14-digit layout: "25/08/2007
        /// 13:26:17" gives "20070825132617". Input that is not 18 characters once spaces are
        /// removed gives "".
        /// </summary>
        private string PresentString2CitadString(string PresentString)
        {
            string strDateTime = PresentString.Replace(" ", "");

            try
            {
                if (strDateTime.Length != 18) return "";

                string CitadString = strDateTime.Substring(6, 4) + strDateTime.Substring(3, 2) + strDateTime.Substring(0, 2) + strDateTime.Substring(10, 2) + strDateTime.Substring(13, 2) + strDateTime.Substring(16, 2);

                return CitadString;
            }
            catch (Exception ex)
            {
                throw new Exception("PresentString2CitadString() -> " + ex.Message);
            }
        }

        private CITAD.Core.Domain.TBLSERVICE_LIST GetServiceListByCode(string ServiceCode)
        {
            try
            {

                CITAD.Core.Domain.TBLSERVICE_LIST objRet;

                CITAD.Data.TBLSERVICE_LISTModule mdlSvrCode = new CITAD.Data.TBLSERVICE_LISTModule();

                // Looks the service up by its SERV_CODE column; GetRegWarningObjectFromForm uses
                // its ID as TRX_TYPE.
                objRet = mdlSvrCode.GetByUniqueField("SERV_CODE", ServiceCode);

                return objRet;
            }
            catch (Exception ex)
            {
                throw new Exception("GetServiceListByCode() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Each amount, with '.' and ',' removed, must parse as a decimal above zero, and the three
        /// must strictly descend. For example 300, 200, 100 passes, while 200, 200, 100 stops at
        /// WLM01. Parsing uses the thread culture set in InitializeCulture.
        /// </summary>
        private bool ValidateData()
        {
            try
            {
                Decimal dblDummy = 0;

                if (Decimal.TryParse(txtWarn_AMT_1.Text.Replace(".", "").Replace(",", ""), out dblDummy) == false || dblDummy <= 0)
                {
                    MessageBox1.Show("MORG142: " + clsCommon.fcnGetMessage("MORG142"), MessageBoxType.Warning);
                    return false;
                }

                if (Decimal.TryParse(txtWarn_AMT_2.Text.Replace(".", "").Replace(",", ""), out dblDummy) == false || dblDummy <= 0)
                {
                    // A failure on the second or third amount loads its message into the matching
                    // text field and passes it to ShowInputErr together with the first amount box.
                    sLimit2NotValidateText = clsCommon.fcnGetMessage("WLM002");
                    ShowInputErr(sLimit2NotValidateText, txtWarn_AMT_1);
                    return false;
                }

                if (Decimal.TryParse(txtWarn_AMT_3.Text.Replace(".", "").Replace(",", ""), out dblDummy) == false || dblDummy <= 0)
                {
                    sLimit3NotValidateText = clsCommon.fcnGetMessage("WLM003");
                    ShowInputErr(sLimit3NotValidateText, txtWarn_AMT_1);
                    return false;
                }

                // The Parse calls cannot fail here, since the TryParse checks above already
                // accepted the same stripped strings.
                if (Decimal.Parse(txtWarn_AMT_1.Text.Replace(".", "").Replace(",", "")) <= Decimal.Parse(txtWarn_AMT_2.Text.Replace(".", "").Replace(",", "")))
                {
                    // Limit 1 <= Limit 2
                    MessageBox1.Show("WLM01: " + clsCommon.fcnGetMessage("WLM01"), MessageBoxType.Warning);
                    return false;
                }

                if (Decimal.Parse(txtWarn_AMT_2.Text.Replace(".", "").Replace(",", "")) <= Decimal.Parse(txtWarn_AMT_3.Text.Replace(".", "").Replace(",", "")))
                {
                    // Limit 2 <= Limit 3
                    MessageBox1.Show("WLM02: " + clsCommon.fcnGetMessage("WLM02"), MessageBoxType.Warning);
                    return false;
                }

                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("ValidateData() -> " + ex.Message);
            }
        }

        private void ShowInputErr(string strErrMsg, WebControl control)
        {
            try
            {

                string scriptstr = "<script language ='javascript' type ='text/javascript'>";
                scriptstr = scriptstr + " alert('" + strErrMsg + "'); ";
                // ClientID is used because the rendered element id of a server control can differ
                // from its server ID inside naming containers.
                scriptstr = scriptstr + "  document.getElementById('" + control.ClientID + "').focus(); ";
                scriptstr = scriptstr + "</script>";
            }
            catch (Exception ex)
            {
                throw new Exception("ShowInputErr() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Locking also switches the CSS class, so read-only boxes look different from editable
        /// ones.
        /// </summary>
        private void SetReadOnly(TextBox txt, bool status)
        {
            try
            {
                txt.ReadOnly = status;
                if (status)
                {
                    txt.CssClass = "citad-txtReadonly";
                }
                else
                {
                    txt.CssClass = "citad-txt";
                }
            }
            catch (Exception ex)
            {
                throw new Exception("SetReadOnly() -> " + ex.Message);
            }
        }
        /// <summary>
        /// Set culture selected for UI
        /// </summary>
        protected override void InitializeCulture()
        {
            // ASP.NET calls this early in the page life cycle, before controls are initialised, so
            // the session language governs all date and number formatting and parsing in this
            // request.
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String strCultureName = (String)Session["gstrLanguage"];
                    // An unknown culture name throws here, and the exception is rethrown to the
                    // caller.
                    CultureInfo culture = new CultureInfo(strCultureName);

                    // Setting of the CurrentCulture and CurrentUICulture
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
    }
}
