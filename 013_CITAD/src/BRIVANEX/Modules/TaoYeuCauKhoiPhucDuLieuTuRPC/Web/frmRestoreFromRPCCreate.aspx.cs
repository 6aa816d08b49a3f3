/*
 * Lets a user create, modify, delete and browse recovery requests stored in TBLRECOVERY. Each
 * request marks which of ten fixed file names it asks for. The grid lists those file names, and
 * the checked rows are packed into the ten-character RESPOND_FILE flag string on save, then
 * unpacked back into checkboxes when a record is shown. The hidden field hidMSG_KEY carries the
 * current record ID across postbacks: empty means a new request, so Save goes to fcnSave,
 * otherwise to fcnUpdate. A CITADSession list opened under C_arrID holds the IDs shown so far and
 * drives previous/next navigation and the "n/total" label. Saves and updates run in one
 * transaction that writes the row, stores a MAC and an audit entry, then commits; subShowRecord
 * then picks the UI mode through subUpdateUI.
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
using System.Collections;
using System.Globalization;
using System.Threading;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

namespace BRIVANEX.Modules.TaoYeuCauKhoiPhucDuLieuTuRPC.Web
{
    public partial class frmRestoreFromRPCCreate : System.Web.UI.Page
    {
        #region Declaring
        /// <summary>
        /// Data module shared by every read and write on this page, so the transaction begun in
        /// fcnSave, fcnUpdate or subDelete is the one committed or rolled back there.
        /// </summary>
        private CITAD.Data.TBLRECOVERYModule mdlTBLRECOVERY = new CITAD.Data.TBLRECOVERYModule();
        /// <summary>
        /// Role passed to fcnIsEdit in subShowRecord when deciding whether the shown record may be
        /// changed.
        /// </summary>
        private CITAD.Common.PersonAs pPersonAs = CITAD.Common.PersonAs.Orign;
        /// <summary>
        /// Login ID and current CI date, copied from Session and Application at the start of every
        /// request in Page_Load so the handlers that run after it can use them.
        /// </summary>
        private string _strUserID;
        private string _strCIDate;
        private CITAD.Common.CITADSession objBRIVANEXSession;
        /// <summary>
        /// Running row counter for the grid numbering; it starts at zero on each new page instance,
        /// so each bind numbers rows from 1.
        /// </summary>
        private int m_intGridIndex;
        #endregion

        #region Constants
        /// <summary>
        /// Key under which the CITADSession list of visited record IDs is opened; reopening it with
        /// the same key on each request is what lets navigation survive postbacks.
        /// </summary>
        private const string C_arrID = "arrID_frmRestoreFromRPC";
        #endregion

        #region Enums
        /// <summary>
        /// UI modes applied by subUpdateUI: INPUT clears the form for a new request, MODIFY enables
        /// Save and Delete, DELETE enables only Delete and locks the checkboxes, READONLY disables
        /// both buttons and the checkboxes.
        /// </summary>
        private enum DBAction
        {
            INPUT,
            MODIFY,
            DELETE,
            READONLY
        }
        #endregion
        #region Functions
        /// <summary>
        /// Binds the grid with one row per distinct file name from the fixed list of ten. The
        /// description column is chosen by the session language, so only "vi-VN" gets
        /// DESCRIPTION_V. The GROUP BY collapses file names that appear under several transaction
        /// types.
        /// </summary>
        private void fcnInitGrvDataRequire()
        {
            try
            {
                CITAD.Data.clsDAL clsDAL = new CITAD.Data.clsDAL();
                string strField = "";
                // strField is only ever one of two fixed column names, so concatenating it into
                // the SQL below depends on nothing the user types.
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    strField = "DESCRIPTION_V";
                }
                else
                {
                    strField = "DESCRIPTION_E";
                }
                string strSQL = "";
                strSQL = strSQL + " SELECT FILE_NAME, " + strField + " AS DESCRIPTION ";
                strSQL = strSQL + " FROM TBLFILE_INFO ";
                strSQL = strSQL + " WHERE FILE_NAME IN ('RHV120','RLV120','RHV520','RLV520','RHV620','RLV620','RHV920','RLV920','RHV126','RLV126') ";
                strSQL = strSQL + " AND TRX_TYPE != 501001 ";
                strSQL = strSQL + " GROUP BY FILE_NAME, " + strField;

                DataSet dsData = clsDAL.fcnExecQuery(strSQL);
                grvDataRequire.DataSource = dsData;
                grvDataRequire.DataBind();
                // HeaderRow is used right after binding; subUpdateUI relies on it too, through the
                // chkCheckAll checkbox.
                ScriptManager1.SetFocus(grvDataRequire.HeaderRow.Cells[0]);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.fcnInitGrvDataRequire", ex.Message);
                throw ex;
            }
        }

        private void fcnInitClientEvent()
        {
            // The confirm dialog returns false when the user cancels, which stops the Delete
            // postback in the browser.
            btnDelete.Attributes.Add("onclick", "javascript:return confirm('" + CITAD.Common.clsCommon.fcnGetMessage("MSRPC1") + "');");
        }

        /// <summary>
        /// Loads a record by ID and shows it. When no row matches any more, the ID is dropped from
        /// the navigation list so previous/next stop landing on it.
        /// </summary>
        private void subShowRecord(string i_strMSG_KEY)
        {
            // Single quotes are doubled so an ID containing a quote stays inside the string
            // literal; a null key becomes an empty string.
            string strQuery = "FROM TBLRECOVERY WHERE MSG_KEY = '" + (i_strMSG_KEY ?? "").Replace("'", "''") + "'";
            IList<TBLRECOVERY> lstTBLRECOVERY = mdlTBLRECOVERY.GetByQueryString(strQuery);
            if (lstTBLRECOVERY.Count > 0)
            {
                subShowRecord(lstTBLRECOVERY[0]);
            }
            else
            {
                objBRIVANEXSession.Remove(i_strMSG_KEY);
            }
        }

        /// <summary>
        /// Fills the form from one record. It first resets everything to INPUT mode, then sets the
        /// fields and checkboxes, and finally narrows the mode to MODIFY, DELETE or READONLY
        /// depending on the MAC, the edit rule, the originator and the date.
        /// </summary>
        private void subShowRecord(TBLRECOVERY objTBLRECOVERY)
        {
            try
            {
                // Must run first: INPUT clears the checkboxes, status cells and hidMSG_KEY, so a
                // previously shown record leaves nothing behind. For the same reason, hidMSG_KEY
                // can only be set after this call.
                subUpdateUI(DBAction.INPUT);

                objBRIVANEXSession.Add(objTBLRECOVERY.ID);
                hidMSG_KEY.Value = objTBLRECOVERY.ID;

                // Appending "" turns a null value into an empty string, so each field is filled
                // only when the record has a value.
                if ((objTBLRECOVERY.SERIAL_NO + "") != "")
                {
                    this.txtSerial_No.Text = objTBLRECOVERY.SERIAL_NO;
                }

                if ((objTBLRECOVERY.CREATE_TIME + "") != "")
                {
                    this.txtCreate_Time.Text = clsCommon.fcnDateExact(objTBLRECOVERY.CREATE_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }

                if ((objTBLRECOVERY.SD_TIME + "") != "")
                {
                    this.txtSD_Time.Text = clsCommon.fcnDateExact(objTBLRECOVERY.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }

                if ((objTBLRECOVERY.TRX_DATE + "") != "")
                {
                    this.txtTrx_Date.Text = clsCommon.fcnShortDateExact(objTBLRECOVERY.TRX_DATE).ToString("dd/MM/yyyy");
                }

                // PROCESS 3 is what fcnSave and fcnUpdate store. For such records the originator
                // is shown as teller; for any other PROCESS value, the approver is shown.
                if (objTBLRECOVERY.PROCESS == 3)
                {
                    this.txtTellerID.Text = objTBLRECOVERY.ORIG_ID;
                }
                else
                {
                    this.txtTellerID.Text = objTBLRECOVERY.APPR_ID;
                }

                string strReturn = "";
                // A four-character code whose last three characters are "000" shows STMSG8. For
                // example, "1000" passes, while "????", the value stored by fcnSave, fails, so the
                // status falls back to fcnGetStatus_S_Trx.
                if (objTBLRECOVERY.RESPONSE_CODE.Length == 4 && objTBLRECOVERY.RESPONSE_CODE.Substring(1, 3) == "000")
                {
                    strReturn = clsCommon.fcnGetMessage("STMSG8");
                }
                if (strReturn.Length == 0)
                {
                    strReturn = clsCommon.fcnGetStatus_S_Trx(objTBLRECOVERY.ID, "TBLRECOVERY");
                }
                this.txtTrx_Status.Text = strReturn;

                foreach (GridViewRow tmpGridViewRow in grvDataRequire.Rows)
                {
                    int position = 0;
                    // Maps each file name to its 1-based character in RESPOND_FILE, in the order
                    // of the WHERE list in fcnInitGrvDataRequire. Any other name leaves position
                    // at 0 and the row is skipped.
                    switch (grvDataRequire.DataKeys[tmpGridViewRow.RowIndex]["FILE_NAME"].ToString())
                    {
                        case "RHV120":
                            position = 1;
                            break;
                        case "RLV120":
                            position = 2;
                            break;
                        case "RHV520":
                            position = 3;
                            break;
                        case "RLV520":
                            position = 4;
                            break;
                        case "RHV620":
                            position = 5;
                            break;
                        case "RLV620":
                            position = 6;
                            break;
                        case "RHV920":
                            position = 7;
                            break;
                        case "RLV920":
                            position = 8;
                            break;
                        case "RHV126":
                            position = 9;
                            break;
                        case "RLV126":
                            position = 10;
                            break;
                    }

                    if (position != 0)
                    {
                        // A '1', '2' or '3' at that position writes the matching message into the
                        // status column. Any other non-'0' character only ticks the box.
                        switch (objTBLRECOVERY.RESPOND_FILE.Substring(position - 1, 1))
                        {
                            case "1":
                                tmpGridViewRow.Cells[3].Text = clsCommon.fcnGetMessage("MORG107");
                                break;
                            case "2":
                                tmpGridViewRow.Cells[3].Text = clsCommon.fcnGetMessage("MORG108");
                                break;
                            case "3":
                                tmpGridViewRow.Cells[3].Text = clsCommon.fcnGetMessage("MORG109");
                                break;
                        }
                        // Any non-'0' flag ticks the box. For example, RESPOND_FILE "0001000000"
                        // ticks only the RLV520 row, at position 4.
                        if (objTBLRECOVERY.RESPOND_FILE.Substring(position - 1, 1) != "0")
                        {
                            ((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Checked = true;
                        }
                    }
                }

                // Shows the record's place in the navigation list. For example, the third of five
                // IDs gives "3/5".
                lblTongSo.Text = (objBRIVANEXSession.IndexOf(objTBLRECOVERY.ID) + 1).ToString() + "/" + objBRIVANEXSession.Count;
                // Starts from READONLY, so a failed MAC check or a record the user may not edit
                // leaves every control locked.
                DBAction strDBInput = DBAction.READONLY;
                if (!clsCommon.fcnCheckMAC(objTBLRECOVERY.ID, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.MAC))
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                }
                else
                {
                    //2. Kiểm tra trạng thái dòng
                    if (clsCommon.fcnIsEdit((int)pPersonAs, objTBLRECOVERY.TRX_STATUS) && objTBLRECOVERY.ORIG_ID == _strUserID)
                    {
                        // The originator may edit the status, so at least Delete is allowed.
                        // Modify is granted only when the record's date equals the current CI
                        // date, so requests from an earlier date can be deleted but not changed.
                        strDBInput = DBAction.DELETE;
                        if (objTBLRECOVERY.TRX_DATE == Application["gstrCI_Date"].ToString())
                        {
                            strDBInput = DBAction.MODIFY;
                        }
                    }
                }
                subUpdateUI(strDBInput);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.subShowRecord", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Sets button and checkbox states for a mode. Only INPUT also clears the form and fills
        /// the defaults for a new request: login teller, status from fcnGetStatus(1), and the CI
        /// date.
        /// </summary>
        private void subUpdateUI(DBAction i_DBAction)
        {
            try
            {
                switch (i_DBAction)
                {
                    case DBAction.INPUT:
                        foreach (GridViewRow tmpGridViewRow in grvDataRequire.Rows)
                        {
                            ((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Disabled = false;
                            ((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Checked = false;

                            tmpGridViewRow.Cells[3].Text = "";
                        }
                        ((CheckBox)grvDataRequire.HeaderRow.FindControl("chkCheckAll")).Enabled = true;
                        ((CheckBox)grvDataRequire.HeaderRow.FindControl("chkCheckAll")).Checked = false;

                        hidMSG_KEY.Value = "";
                        txtCreate_Time.Text = "";
                        txtSD_Time.Text = "";
                        txtSerial_No.Text = "";
                        txtTellerID.Text = (string)Session["gstrLoginID"];
                        txtTrx_Status.Text = clsCommon.fcnGetStatus(1);
                        txtTrx_Date.Text = CITAD.Common.clsCommon.fcnShortDateExact((string)Application["gstrCI_Date"]).ToString("dd/MM/yyyy");
                        btnSave.Enabled = true;
                        btnDelete.Enabled = false;
                        // Temporary counter text; subShowRecord replaces it with the record's
                        // position when it shows a record after this reset.
                        lblTongSo.Text = "0" + "/" + objBRIVANEXSession.Count;
                        break;

                    case DBAction.MODIFY:
                        btnSave.Enabled = true;
                        btnDelete.Enabled = true;

                        foreach (GridViewRow tmpGridViewRow in grvDataRequire.Rows)
                        {
                            ((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Disabled = false;
                        }
                        ((CheckBox)grvDataRequire.HeaderRow.FindControl("chkCheckAll")).Enabled = true;
                        break;

                    case DBAction.DELETE:
                        btnSave.Enabled = false;
                        btnDelete.Enabled = true;

                        foreach (GridViewRow tmpGridViewRow in grvDataRequire.Rows)
                        {
                            ((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Disabled = true;
                        }
                        ((CheckBox)grvDataRequire.HeaderRow.FindControl("chkCheckAll")).Enabled = false;
                        break;

                    case DBAction.READONLY:
                        btnSave.Enabled = false;
                        btnDelete.Enabled = false;

                        foreach (GridViewRow tmpGridViewRow in grvDataRequire.Rows)
                        {
                            ((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Disabled = true;
                        }
                        ((CheckBox)grvDataRequire.HeaderRow.FindControl("chkCheckAll")).Enabled = false;
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.subUpdateUI", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Creates a new request in one transaction. It fills the fixed fields, builds RESPOND_FILE
        /// from the ticked rows, saves and flushes, then computes the MAC, saves again, writes the
        /// audit entry, commits, and shows the new record. Any exception rolls back the open
        /// transaction and is rethrown.
        /// </summary>
        private void fcnSave()
        {
            try
            {
                mdlTBLRECOVERY.BeginTransaction();

                TBLRECOVERY objTBLRECOVERY = new TBLRECOVERY();

                //Create information for TBLRECOVERY                
                objTBLRECOVERY.O_CI_ID = long.Parse(Application["gstrCI_ID"].ToString());
                objTBLRECOVERY.MSG_TYPE = "0200";
                objTBLRECOVERY.ORIG_ID = _strUserID;
                objTBLRECOVERY.TRX_DATE = _strCIDate;
                // Same status and PROCESS values that fcnUpdate writes back, so a new and an
                // updated request start from the same state.
                objTBLRECOVERY.TRX_STATUS = "110000000000000";
                objTBLRECOVERY.RESPONSE_CODE = "????";
                objTBLRECOVERY.PROCESS = 3;

                TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
                // The transaction type is the ID of the service-list row whose SERV_CODE is "RC".
                objTBLRECOVERY.TRX_TYPE = ((TBLSERVICE_LIST)mdlTBLSERVICE_LIST.GetByUniqueField("SERV_CODE", "RC")).ID;

                // CI date string followed by the current wall-clock HHmmss.
                objTBLRECOVERY.CREATE_TIME = _strCIDate + DateTime.Now.ToString("HHmmss");
                objTBLRECOVERY.SERIAL_NO = clsCommon.fcnCreateSerialNo(_strCIDate, (string)Application["gstrTAD_Code"]);
                // Key built from "RC" and the last two digits of the current year.
                objTBLRECOVERY.ID = CITAD.Common.clsCommon.fcnCreateKey("RC", DateTime.Now.Year.ToString().Substring(2, 2));

                // Starts with all ten flags at '0'; only ticked rows become '1', so unticked rows
                // stay '0'.
                objTBLRECOVERY.RESPOND_FILE = "0000000000";
                foreach (GridViewRow tmpGridViewRow in grvDataRequire.Rows)
                {
                    int position = 0;
                    // Header and footer rows have no data key, so only data rows get a position.
                    if (tmpGridViewRow.RowType == DataControlRowType.DataRow)
                    {
                        switch (grvDataRequire.DataKeys[tmpGridViewRow.RowIndex]["FILE_NAME"].ToString())
                        {
                            case "RHV120":
                                position = 1;
                                break;
                            case "RLV120":
                                position = 2;
                                break;
                            case "RHV520":
                                position = 3;
                                break;
                            case "RLV520":
                                position = 4;
                                break;
                            case "RHV620":
                                position = 5;
                                break;
                            case "RLV620":
                                position = 6;
                                break;
                            case "RHV920":
                                position = 7;
                                break;
                            case "RLV920":
                                position = 8;
                                break;
                            case "RHV126":
                                position = 9;
                                break;
                            case "RLV126":
                                position = 10;
                                break;
                        }
                    }

                    if (position != 0)
                    {
                        if (((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Checked)
                        {
                            // Replaces one character. For example, with position 4: "000" + "1" +
                            // "000000" gives "0001000000".
                            objTBLRECOVERY.RESPOND_FILE = objTBLRECOVERY.RESPOND_FILE.Substring(0, position - 1) + "1" + objTBLRECOVERY.RESPOND_FILE.Substring(position, objTBLRECOVERY.RESPOND_FILE.Length - position);
                        }
                    }
                }
                // The row is written and flushed before fcnMakeMessage is called with only the ID.
                // The MAC therefore comes after the first flush, and a second save stores it.
                mdlTBLRECOVERY.Save(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();

                //Create information for Log
                string strMessage = clsCommon.fcnMakeMessage(objTBLRECOVERY.ID);
                objTBLRECOVERY.MAC = clsCommon.fcnCreateMAC(strMessage, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS);

                mdlTBLRECOVERY.Save(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();

                //Write log information
                clsCommon.fcnAudit(objTBLRECOVERY.ID, (long)objTBLRECOVERY.O_CI_ID, _strUserID, 1, _strCIDate, objTBLRECOVERY.TRX_STATUS, objTBLRECOVERY.MAC, strMessage, "", "F", (long)objTBLRECOVERY.PROCESS, objTBLRECOVERY.SERIAL_NO, objTBLRECOVERY.TRX_DATE, objTBLRECOVERY.TRX_TYPE);

                // The audit entry, both saves and the MAC all commit together. If any step throws,
                // the catch below rolls them back as one unit.
                mdlTBLRECOVERY.Commit();

                // Reloading through subShowRecord adds the new ID to the navigation list and sets
                // hidMSG_KEY, so the next Save becomes an update.
                subShowRecord(objTBLRECOVERY);
            }
            catch (Exception ex)
            {
                // Rollback is attempted only while a transaction is still open, because the
                // failure may happen after the commit.
                if (mdlTBLRECOVERY.HaveTransaction())
                {
                    mdlTBLRECOVERY.Rollback();
                }
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.fcnSave", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Rewrites the flags of an existing request inside a transaction. A missing record resets
        /// the page to input mode. A record failing the MAC, edit-status or originator check is
        /// rolled back and redisplayed with an error. Otherwise it saves, re-MACs, audits and
        /// commits like fcnSave.
        /// </summary>
        private void fcnUpdate(string i_strMSG_KEY)
        {
            try
            {
                mdlTBLRECOVERY.BeginTransaction();

                TBLRECOVERY objTBLRECOVERY = new TBLRECOVERY();

                //Create information for TBLRECOVERY  
                objTBLRECOVERY = mdlTBLRECOVERY.GetById(i_strMSG_KEY, true);

                if (objTBLRECOVERY == null)
                {
                    mdlTBLRECOVERY.Rollback();
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    // The ID no longer matches a row, so it is dropped from the navigation list.
                    objBRIVANEXSession.Remove(i_strMSG_KEY);

                    subUpdateUI(DBAction.INPUT);
                    return;
                }

                //Check MAC message, transaction status and created by
                //Kiem tra MAC message, trạng thái giao dịch
                if (!clsCommon.fcnCheckMAC(objTBLRECOVERY.ID, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.MAC)
                  || !clsCommon.fcnIsEdit(1, objTBLRECOVERY.TRX_STATUS) || objTBLRECOVERY.ORIG_ID != (string)Session["gstrLoginID"])
                {
                    mdlTBLRECOVERY.Rollback();
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    subShowRecord(objTBLRECOVERY.ID);
                    return;
                }

                //Update information for TBLRECOVERY
                objTBLRECOVERY.TRX_STATUS = "110000000000000";
                objTBLRECOVERY.PROCESS = 3;
                // RESPOND_FILE is rebuilt from scratch, so boxes the user unticked go back to '0'.
                objTBLRECOVERY.RESPOND_FILE = "0000000000";
                foreach (GridViewRow tmpGridViewRow in grvDataRequire.Rows)
                {
                    int position = 0;
                    if (tmpGridViewRow.RowType == DataControlRowType.DataRow)
                    {
                        switch (grvDataRequire.DataKeys[tmpGridViewRow.RowIndex]["FILE_NAME"].ToString())
                        {
                            case "RHV120":
                                position = 1;
                                break;
                            case "RLV120":
                                position = 2;
                                break;
                            case "RHV520":
                                position = 3;
                                break;
                            case "RLV520":
                                position = 4;
                                break;
                            case "RHV620":
                                position = 5;
                                break;
                            case "RLV620":
                                position = 6;
                                break;
                            case "RHV920":
                                position = 7;
                                break;
                            case "RLV920":
                                position = 8;
                                break;
                            case "RHV126":
                                position = 9;
                                break;
                            case "RLV126":
                                position = 10;
                                break;
                        }
                    }

                    if (position != 0)
                    {
                        if (((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Checked)
                        {
                            objTBLRECOVERY.RESPOND_FILE = objTBLRECOVERY.RESPOND_FILE.Substring(0, position - 1) + "1" + objTBLRECOVERY.RESPOND_FILE.Substring(position, objTBLRECOVERY.RESPOND_FILE.Length - position);
                        }
                    }
                }
                mdlTBLRECOVERY.Update(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();

                //Create information for Log
                string strMessage = clsCommon.fcnMakeMessage(objTBLRECOVERY.ID);
                objTBLRECOVERY.MAC = clsCommon.fcnCreateMAC(strMessage, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS);

                mdlTBLRECOVERY.Update(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();

                //Write log information
                clsCommon.fcnAudit(objTBLRECOVERY.ID, (long)objTBLRECOVERY.O_CI_ID, (string)Session["gstrLoginID"], 2, (string)Application["gstrCI_Date"], objTBLRECOVERY.TRX_STATUS, objTBLRECOVERY.MAC, strMessage, objTBLRECOVERY.MSG_REASON, "F", (long)objTBLRECOVERY.PROCESS, objTBLRECOVERY.SERIAL_NO, objTBLRECOVERY.TRX_DATE, objTBLRECOVERY.TRX_TYPE);

                mdlTBLRECOVERY.Commit();
                subShowRecord(objTBLRECOVERY);
            }
            catch (Exception ex)
            {
                if (mdlTBLRECOVERY.HaveTransaction())
                {
                    mdlTBLRECOVERY.Rollback();
                }
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.fcnUpdate", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Deletes the current request after the same existence, MAC, edit-status and originator
        /// checks as fcnUpdate. It audits and commits, then moves to the next ID in the list,
        /// wrapping to the first, or falls back to input mode when the list is empty.
        /// </summary>
        private void subDelete(string i_strMSG_KEY)
        {
            try
            {
                mdlTBLRECOVERY.BeginTransaction();

                TBLRECOVERY objTBLRECOVERY = new TBLRECOVERY();

                //Create information for TBLRECOVERY  
                objTBLRECOVERY = mdlTBLRECOVERY.GetById(i_strMSG_KEY, true);

                if (objTBLRECOVERY == null)
                {
                    mdlTBLRECOVERY.Rollback();
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    objBRIVANEXSession.Remove(i_strMSG_KEY);

                    subUpdateUI(DBAction.INPUT);
                    return;
                }

                //Check MAC message, transaction status and created by
                //Kiem tra MAC message, trạng thái giao dịch
                if (!clsCommon.fcnCheckMAC(objTBLRECOVERY.ID, objTBLRECOVERY.TRX_STATUS, (int)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.MAC)
                  || !clsCommon.fcnIsEdit(1, objTBLRECOVERY.TRX_STATUS) || objTBLRECOVERY.ORIG_ID != (string)Session["gstrLoginID"])
                {
                    mdlTBLRECOVERY.Rollback();
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                    subShowRecord(objTBLRECOVERY.ID);
                    return;
                }
                // The object stays usable after Delete; its fields still feed the audit call
                // below.
                mdlTBLRECOVERY.Delete(objTBLRECOVERY);
                mdlTBLRECOVERY.Flush();

                //Write log information
                clsCommon.fcnAudit(objTBLRECOVERY.ID, (long)objTBLRECOVERY.O_CI_ID, (string)Session["gstrLoginID"], 5, (string)Application["gstrCI_Date"], objTBLRECOVERY.TRX_STATUS, objTBLRECOVERY.MAC, clsCommon.fcnMakeMessage(objTBLRECOVERY.ID), objTBLRECOVERY.MSG_REASON, "T", (long)objTBLRECOVERY.PROCESS, objTBLRECOVERY.SERIAL_NO, objTBLRECOVERY.TRX_DATE, objTBLRECOVERY.TRX_TYPE);

                mdlTBLRECOVERY.Commit();

                // The neighbour is looked up before the ID is removed, because after removal the
                // current ID can no longer be found in the list.
                string nexItem = objBRIVANEXSession.NextItem(objTBLRECOVERY.ID);
                objBRIVANEXSession.Remove(objTBLRECOVERY.ID);
                if (objBRIVANEXSession.Count > 0)
                {
                    // An empty result means nothing follows the deleted ID, so the list wraps to
                    // its first item.
                    if (nexItem.Length == 0)
                    {
                        nexItem = objBRIVANEXSession.Item(0);
                    }
                    subShowRecord(mdlTBLRECOVERY.GetById(nexItem));
                }
                else
                {
                    subUpdateUI(DBAction.INPUT);
                }
            }
            catch (Exception ex)
            {
                if (mdlTBLRECOVERY.HaveTransaction())
                {
                    mdlTBLRECOVERY.Rollback();
                }
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.subDelete", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Moves to the ID before the current one. When no ID comes back, for example while
        /// hidMSG_KEY is empty in input mode, it falls back to the first listed ID; with an empty
        /// list nothing changes.
        /// </summary>
        private void subPrevious()
        {
            try
            {
                string tmpID = objBRIVANEXSession.PreviousItem(hidMSG_KEY.Value.Trim());
                if (tmpID.Length == 0 && objBRIVANEXSession.Count > 0)
                {
                    tmpID = objBRIVANEXSession.Item(0);
                }
                if (tmpID.Length > 0)
                {
                    subShowRecord(tmpID);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.subPrevious", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Moves to the ID after the current one, with the same fallback to the first listed ID as
        /// subPrevious when no neighbour comes back.
        /// </summary>
        private void subNext()
        {
            try
            {
                string tmpID = objBRIVANEXSession.NextItem(hidMSG_KEY.Value.Trim());
                if (tmpID.Length == 0 && objBRIVANEXSession.Count > 0)
                {
                    tmpID = objBRIVANEXSession.Item(0);
                }
                if (tmpID.Length > 0)
                {
                    subShowRecord(tmpID);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.subNext", ex.Message);
                throw ex;
            }
        }
        #endregion

        /// <summary>
        /// Runs on every request. It wires the message box, reopens the navigation list and
        /// captures the user and CI date before any click handler runs. Only the first load binds
        /// the grid and shows the first listed record, if there is one.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;

                objBRIVANEXSession = new CITAD.Common.CITADSession(C_arrID);
                _strUserID = (string)Session["gstrLoginID"];
                _strCIDate = (string)Application["gstrCI_Date"];
                if (!this.Page.IsPostBack)
                {
                    fcnInitClientEvent();
                    fcnInitGrvDataRequire();
                    subUpdateUI(DBAction.INPUT);
                    if (objBRIVANEXSession.Count > 0)
                    {
                        // Shows the first listed ID, so reopening the page returns to a record
                        // already in the navigation list.
                        subShowRecord(objBRIVANEXSession.Item(0));
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and shown as MSG001 instead of being rethrown, so the page
                // still renders.
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate.Page_Load", ex.Message);
                MessageBox1.Show("MSG001: " + CITAD.Common.clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        protected void btnNew_Click(object sender, EventArgs e)
        {
            try
            {
                subUpdateUI(DBAction.INPUT);
            }
            catch (Exception)
            {
                MessageBox1.Show("MSG001: " + CITAD.Common.clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Refuses to save with no file ticked (MORG116). Otherwise hidMSG_KEY decides between
        /// updating the shown record and creating a new one.
        /// </summary>
        protected void btnSave_Click(object sender, EventArgs e)
        {
            try
            {
                bool isChecked = false;
                foreach (GridViewRow tmpGridViewRow in grvDataRequire.Rows)
                {
                    if (((HtmlInputCheckBox)tmpGridViewRow.FindControl("chkOne")).Checked)
                    {
                        isChecked = true;
                        break;
                    }
                }

                if (isChecked)
                {
                    if (hidMSG_KEY.Value.Trim().Length > 0)
                    {
                        fcnUpdate(hidMSG_KEY.Value.Trim());
                    }
                    else
                    {
                        fcnSave();
                    }
                }
                else
                {
                    MessageBox1.Show("MORG116: " + clsCommon.fcnGetMessage("MORG116"), CITAD.Common.MessageBoxType.Error);
                }
            }
            catch (Exception)
            {
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        protected void btnDelete_Click(object sender, EventArgs e)
        {
            try
            {
                // In input mode hidMSG_KEY is empty, so Delete does nothing.
                if (hidMSG_KEY.Value.Trim().Length > 0)
                {
                    subDelete(hidMSG_KEY.Value.Trim());
                }
            }
            catch (Exception)
            {
                MessageBox1.Show("MSG001: " + CITAD.Common.clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            try
            {
                subPrevious();
            }
            catch (Exception)
            {
                MessageBox1.Show("MSG001: " + CITAD.Common.clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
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
                MessageBox1.Show("MSG001: " + CITAD.Common.clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // The navigation list is disposed before leaving, so returning to this page starts
            // from whatever the list holds after disposal. Passing false to Redirect lets the
            // request finish without aborting the thread.
            objBRIVANEXSession.Dispose();
            Response.Redirect("frmRestoreFromRPCCreate_List.aspx", false);
        }

        #region control event
        protected void grvDataRequire_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // The counter is incremented inside the expression, and the page offset is added.
                // For example, the third row on page 0 shows 3, and with PageSize 10 the first row
                // on page 1 shows 11.
                e.Row.Cells[1].Text = ((grvDataRequire.PageIndex * grvDataRequire.PageSize) + (m_intGridIndex = m_intGridIndex + 1)).ToString();
                //-->Thiết lập hiệu ứng lúc rê mounse
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                // Calls a client-side row_ChangeBackColor function to change the row colour on
                // hover.
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }
        }
        #endregion

        #region khong duoc sua
        /// <summary>
        /// Ngôn ngữ hiển thị lên BRIVANEXControl
        /// </summary>
        protected override void InitializeCulture()
        {
            // Applies the session language to both the formatting culture and the UI culture
            // before the base class runs. Without a language set, the thread culture is left as it
            // is.
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string TempCultureString = (string)Session["gstrLanguage"];
                    CultureInfo strCulture = new CultureInfo(TempCultureString);
                    Thread.CurrentThread.CurrentCulture = strCulture;
                    Thread.CurrentThread.CurrentUICulture = strCulture;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                // Only the message is kept in the new exception.
                throw new Exception(ex.Message);
            }
        }
        #endregion
    }
}
