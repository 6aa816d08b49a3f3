/*
 * Lists transactions from TBLTRANSACTIONMSG_ORG in three tabbed grids and turns the selected LV
 * transactions into HV ones by rewriting their key, type and status in place. Tab 0 shows rows
 * with no ERR_STATUS yet, tab 1 shows rows marked '0001' after a failed rewrite, and tab 2 shows
 * rows marked '1000' that have a matching copy in TBLLV2HV. Each grid is filled by a query built
 * from the same date, status, relation-number, CI-code and permitted-type filters, and the sort
 * state in ViewState is shared by all three grids. Selected message keys reach the detail form
 * through a CITADSession list, and printing hands a DataSet and report parameters to the report
 * viewer through Session. Page_Load has to run before the menu and grid handlers, because it
 * creates that session list; ASP.NET runs Load before postback events.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using CITAD.Common;
using CITAD.Web;
using System.Collections;
using System.Threading;
using CITAD.Core;
using CITAD.Core.Domain;
using CITAD.Data;
/// <summary>
/// Danh sach cac giao dich tra ve LV
/// </summary> 

namespace CITAD.Modules.ChuyenDoiTuLVSangHV.Web
{
    public partial class frmConvertLVtoHV: System.Web.UI.Page
    {
        #region "Phần Private Methods & Functions"

        /// <summary>
        /// Looks the session up again through the NHibernateSessionManager singleton on every read,
        /// so the page never keeps its own reference.
        /// </summary>
        private static NHibernate.ISession NHibernateSession
        {
            get
            {
                return CITAD.Data.NHibernateSessionManager.Instance.GetSession();
            }
        }
        
        /// <summary>
        /// Key given to CITADSession for the list of selected message keys. The menu and row-select
        /// handlers fill this list before they redirect to _strDetailForm.
        /// </summary>
        private const string C_arrID = "arrID_CHUYENDOILV2HV";
        /// <summary>
        /// Relative URL of the detail form. Every redirect to it passes endResponse false, so the
        /// rest of the calling handler still runs after Response.Redirect.
        /// </summary>
        private string _strDetailForm = "frmConvertLVtoHV_Detail.aspx";
        /// <summary>
        /// Page_Load creates this anew on every request, before the IsPostBack check, so the
        /// postback event handlers find it already set.
        /// </summary>
        private CITADSession objCITADSession;
        /// <summary>
        /// Running row counters for the sequence-number column, one for each grid. They start at
        /// zero on each request because ASP.NET builds a new page object per request.
        /// </summary>
        int m_intGridIndex, m_intGridErrIndex, m_intGridSuccIndex;
        
        /// <summary>
        /// Hàm này xử lý nạp dữ liệu cho trạng thái trả về
        /// </summary>
        private void subLoadCboTrx_Satus()
        {
            // Clearing first keeps a second call from doubling the items. Only the values 15, 2, 3
            // and 8 are offered, each with its text looked up by message key. The first item, 15,
            // is preselected, and it drives the status branch of every list query until the user
            // changes it.
            try
            {
                cboTrx_Status.Items.Clear();
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG1"), "2"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "3"));
                cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG24"), "8"));
                cboTrx_Status.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subLoadCboTrx_Satus", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Kiem tra bieu thuc sap xep co thuoc cac cot cua luoi
        /// </summary>
        private static bool fcnIsGridSortExpression(GridView grv, string strSortExpression)
        {
            // Walks the grid's declared columns and returns true on the first column whose
            // non-empty SortExpression equals the requested one exactly (a case-sensitive
            // comparison). The sorting handlers use this to cancel any expression that no column
            // declares.
            foreach (DataControlField objField in grv.Columns)
            {
                if (!string.IsNullOrEmpty(objField.SortExpression) && objField.SortExpression == strSortExpression)
                    return true;
            }
            // Also reached when the grid has no columns, or when the requested expression is null
            // or empty, since no declared non-empty expression can equal it.
            return false;
        }

        /// <summary>
        /// Chuyen đổi giao dịch LV thành HV
        /// nghĩa là xử lý giao dịch msg_key mới
        /// xóa giao dịch msg_key cũ
        /// </summary>
        private void subConfirmListTrx(ArrayList arrMSG_KEY, ArrayList arrOldMAC, ArrayList arrSERIAL_NO, out ArrayList listRelation_No)
        {
            // Confirms each message key through clsApproveTransaction and pairs the three input
            // lists by index, so arrOldMAC and arrSERIAL_NO must hold at least as many entries as
            // arrMSG_KEY. A shorter list throws, and the catch block logs and rethrows. The new
            // message ID is added to listRelation_No only when the confirmation returns false.
            try
            {
                clsApproveTransaction objApprove = new clsApproveTransaction();
                listRelation_No = new ArrayList();

                // These four values are passed by ref and are not reset inside the loop, so
                // whatever one confirmation writes into them is what the next confirmation
                // receives. strMSG_ID_NEW is an out value and is rewritten on every call.
                string strMSG_ID_NEW = "", strLIMIT_CODE = "", strTRX_TYPE="", strAUTH_OFR_ID="", strAUTH_FROM_ID="";

                for (int i = 0; i < arrMSG_KEY.Count; i++)
                {
                    // Each ArrayList item is turned into a string with ToString, so a null entry
                    // throws here. The login ID comes from Session["gstrLoginID"] by a direct
                    // cast.
                    if (!objApprove.fcnConfirmTRANSACTIONMSG_ORG(arrMSG_KEY[i].ToString(),arrOldMAC[i].ToString(), arrSERIAL_NO[i].ToString(), (string)Session["gstrLoginID"], out strMSG_ID_NEW,ref strLIMIT_CODE ,ref strTRX_TYPE ,ref strAUTH_OFR_ID,ref strAUTH_FROM_ID))
                    {
                        listRelation_No.Add(strMSG_ID_NEW);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subConfirmListTrx", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Tự động đổi mã giao dịch
        /// </summary>
        private bool subConvertLV2HV()
        {
            // Converts the rows checked in grvListTrx. It first copies them into TBLLV2HV, then,
            // for each row, rewrites its key, type and status in TBLTRANSACTIONMSG_ORG, re-signs
            // it with a new MAC and writes an audit record. It returns true only when the copy
            // inserted rows and no row's key update reported zero affected rows. Every other
            // outcome shows a message box and returns false.
            clsDAL objDAL = new clsDAL();
            ArrayList alID = new ArrayList();
            TBLTRANSACTIONMSG_ORGModule objTRANMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG objTRANSMSG_ORGItem;
            string limitCode;
            string strWHERE = "";
            string strID = "";
            string strMSG_KEY_NEW = "";
            string strTRX_TYPE = "";
            string strTRX_DATE="";
            string strErrorSERIAL_NO = "";
            string strSQL = "";
            DataSet dsData = new DataSet();
            HtmlInputCheckBox chkFeeRow;
            try
            {
                // Selection is read from each row's chkOne check box. The key comes from DataKeys
                // rather than from a cell, and the list query aliases MSG_KEY as ID.
                foreach (GridViewRow obj in this.grvListTrx.Rows)
                {
                    chkFeeRow = (HtmlInputCheckBox)obj.FindControl("chkOne");
                    if (chkFeeRow.Checked == true)
                    {
                        strID = this.grvListTrx.DataKeys[obj.RowIndex]["ID"].ToString();
                        // Builds a quoted list that starts with a comma. For example, keys K1 and
                        // K2 give ",'K1','K2'", and the leading comma is removed after the loop.
                        strWHERE = strWHERE + ",'" + strID + "'";
                        alID.Add(strID);
                    }
                }

                // An empty list means no box was checked, so the user gets MORG114 and nothing is
                // written to the database.
                if (strWHERE.Length == 0)
                {
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Info);
                    return false;
                }

                // Drops the leading comma, so ",'K1','K2'" becomes "'K1','K2'" for both IN lists
                // below.
                strWHERE = strWHERE.Substring(1);
                // Copies every selected row unchanged into TBLLV2HV before any key is rewritten.
                // An INSERT with SELECT * needs TBLLV2HV to have the same columns, in the same
                // order, as TBLTRANSACTIONMSG_ORG. The success tab later finds converted rows by
                // joining on this copy's TRX_DATE and RELATION_NO.
                strSQL = strSQL = "INSERT INTO TBLLV2HV ";
                strSQL = strSQL + "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE Msg_Key IN (" + strWHERE + ")";
                // If the insert affects no rows (none of the selected keys was found), the else
                // branch reports an error and logs the statement. The copies made here stay in
                // place for every row, including rows whose rewrite fails further down.
                if (objDAL.ExecuteNonQuery(strSQL) > 0)
                {
                    // Reads the selected rows back by their original keys. This runs after the
                    // copy and before any key changes, so every selected row still matches.
                    strSQL = "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE Msg_Key IN (" + strWHERE + ")";
                    dsData = objDAL.fcnExecQuery(strSQL);

                    foreach (DataRow dr in dsData.Tables[0].Rows)
                    {
                        // Loads the mapped entity by its old key only to read its TRX_TYPE.
                        objTRANSMSG_ORGItem = objTRANMSG_ORG.GetById(dr["MSG_KEY"].ToString());
                        // The new type keeps every character but the first and sets the first to
                        // '2'; for example, "X23" becomes "223". A null or empty TRX_TYPE throws
                        // here, which sends control to the catch block and leaves the remaining
                        // rows unprocessed.
                        strTRX_TYPE = "2" + objTRANSMSG_ORGItem.TRX_TYPE.Substring(1);
                        limitCode = "";

                        // Looks up the service code for the new type. If several rows match, the
                        // last one read wins. If none matches, limitCode stays empty and is still
                        // passed to fcnCreateKey.
                        strSQL = "SELECT SERV_CODE FROM TBLSERVICE_LIST WHERE TRX_TYPE='" + strTRX_TYPE + "'";
                        foreach (DataRow drItem in objDAL.fcnExecQuery(strSQL).Tables[0].Rows)
                        {
                            limitCode = drItem["SERV_CODE"].ToString();
                        }

                        strTRX_DATE = dr["TRX_DATE"].ToString();
                        // The new key is built from the service code and characters 2 and 3 of the
                        // row's TRX_DATE. A TRX_DATE shorter than four characters throws here.
                        strMSG_KEY_NEW = clsCommon.fcnCreateKey(limitCode, strTRX_DATE.Substring(2, 2));

                        string strUserConfirmID = (string)Session["gstrLoginID"];
                        // Builds a fifteen-character status: "11" followed by thirteen zeros,
                        // which gives "110000000000000".
                        string strTRX_STATUS = "11" + "".PadRight(13, '0');
                        string strMSG_REASON = "";
                        // Rewrites the key in place and resets the status, the type and PROCESS.
                        // It also blanks RESPONSE_CODE and E_SIGN. Every later step for this row
                        // addresses it by strMSG_KEY_NEW, because the old key no longer exists
                        // once this update succeeds.
                        strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MSG_KEY='" + strMSG_KEY_NEW + "',TRX_STATUS='" + strTRX_STATUS + "',TRX_TYPE='" + strTRX_TYPE + "', PROCESS='3',RESPONSE_CODE='',E_SIGN='' ";
                        strSQL = strSQL + "WHERE MSG_KEY='" + dr["MSG_KEY"].ToString() + "'";

                        // A positive affected-row count counts as success. Zero affected rows is
                        // handled by the else branch as a duplicate-key failure.
                        if (objDAL.ExecuteNonQuery(strSQL) > 0)
                        {
                            strMSG_REASON = "Chuyển đổi LV sang HV thành công";
                            // Flags the converted row with ERR_STATUS '1000', which is the value
                            // the success tab filters on. It also clears APPR_ID and APPR_TIME and
                            // stores the success reason text.
                            strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET ERR_STATUS='1000',APPR_ID='',APPR_TIME='' , MSG_REASON='" + strMSG_REASON + "' ";
                            strSQL = strSQL + "WHERE MSG_KEY='" + strMSG_KEY_NEW + "'";
                            objDAL.ExecuteNonQuery(strSQL);

                            // Reloads the row by its new key after the SQL updates, so
                            // fcnMakeMessage and fcnCreateMAC work from the rewritten key, type,
                            // status and process values.
                            objTRANSMSG_ORGItem = objTRANMSG_ORG.GetById(strMSG_KEY_NEW);
                            string strBODY = clsCommon.fcnMakeMessage(objTRANSMSG_ORGItem);
                            objTRANSMSG_ORGItem.MAC = clsCommon.fcnCreateMAC(strBODY, objTRANSMSG_ORGItem.TRX_STATUS, objTRANSMSG_ORGItem.PROCESS.Value, objTRANSMSG_ORGItem.APPR_IN_ID, objTRANSMSG_ORGItem.APPR_IN_TIME);
                            // Persists the new MAC through the module's Save rather than through
                            // SQL.
                            objTRANMSG_ORG.Save(objTRANSMSG_ORGItem);

                            // Creates a new audit ID and then reloads the saved row again. The
                            // audit is written with action code 11, the confirming user's login ID
                            // and the row's current values.
                            string strAuditID = clsCommon.fcnCreateID("TBLTRANSACTIONMSG_AUDIT");
                            bool bResult = false;
                            objTRANSMSG_ORGItem = objTRANMSG_ORG.GetById(strMSG_KEY_NEW);
                            bResult = clsCommon.fcnAudit(long.Parse(strAuditID), objTRANSMSG_ORGItem.ID, objTRANSMSG_ORGItem.O_CI_ID.Value, strUserConfirmID, long.Parse("11"), objTRANSMSG_ORGItem.TRX_DATE, objTRANSMSG_ORGItem.TRX_STATUS, objTRANSMSG_ORGItem.MAC, objTRANSMSG_ORGItem.CONTENT, objTRANSMSG_ORGItem.MSG_REASON, "", objTRANSMSG_ORGItem.PROCESS.Value, objTRANSMSG_ORGItem.SERIAL_NO, objTRANSMSG_ORGItem.TRX_DATE, objTRANSMSG_ORGItem.TRX_TYPE);
                            // An audit failure is only logged, with the serial number and the
                            // MSG800 text. The row still counts as converted and the user sees no
                            // error for it.
                            if (!bResult)
                            {
                                clsCommon.fcnWriteLogFileBankCode("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subConvertLV2HV", objTRANSMSG_ORGItem.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                            }
                        }
                        else
                        {
                            // Collects the serial numbers of failed rows in the same ",'x'" form
                            // used for the keys, ready for the summary message.
                            strErrorSERIAL_NO = strErrorSERIAL_NO + ",'" + dr["SERIAL_NO"].ToString() + "'";
                            // At this point strSQL still holds the key update that failed, so the
                            // log entry records that exact statement.
                            strMSG_REASON = "Lỗi trùng MSG_KEY: " + strSQL;
                            // Marks the row, still under its old key, with ERR_STATUS '0001' so
                            // that it moves to the error tab. APPR_ID becomes the current login,
                            // and APPR_TIME becomes the row's TRX_DATE followed by the current
                            // time as HHmmss.
                            strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET ERR_STATUS='0001',APPR_ID='" + (string)Session["gstrLoginID"] + "',APPR_TIME='" + strTRX_DATE + DateTime.Now.ToString("HHmmss") + "', MSG_REASON='Lỗi trùng MSG_KEY' ";
                            strSQL = strSQL + "WHERE MSG_KEY='" + dr["MSG_KEY"].ToString() + "'";
                            objDAL.ExecuteNonQuery(strSQL);
                            clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnConvert", strMSG_REASON);
                        }
                    }

                }
                else
                {
                    // Reached only when the copy into TBLLV2HV inserted nothing. The failed INSERT
                    // text is logged and no transaction row is changed.
                    MessageBox1.Show("Có lỗi trong quá trình xử lý dữ liệu");
                    clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subConvertLV2HV", strSQL);
                    return false;
                }

                // Any failed row makes the call return false, even though the other rows have
                // already been converted and stay converted.
                if (strErrorSERIAL_NO.Length > 0)
                {
                    MessageBox1.Show("Có lỗi khi chuyển LV sang HV đối với các giao dịch: " + strErrorSERIAL_NO.Substring(1));
                    return false;
                }

                MessageBox1.Show("Chuyển đổi dữ liệu từ LV sang HV thành công.");
                return true;
            }
            catch (Exception ex)
            {
                // Exceptions are logged and reported as MSG001 instead of propagating, so
                // Menu1_MenuItemClick still reloads the grid afterwards.
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subConvertLV2HV", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Info);
                return false;
            }

        }
        /// <summary>
        /// Retries the rows checked in grvListTrxError, which carry ERR_STATUS '0001'. It follows
        /// subConvertLV2HV step for step, with three differences: it makes no copy into TBLLV2HV,
        /// it leaves TRX_STATUS, RESPONSE_CODE and E_SIGN unchanged, and on success it records the
        /// current user and time in APPR_ID and APPR_TIME.
        /// </summary>
        private bool subConvertLVErr2HV()
        {
            clsDAL objDAL = new clsDAL();
            ArrayList alID = new ArrayList();
            TBLTRANSACTIONMSG_ORGModule objTRANMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG objTRANSMSG_ORGItem;
            string limitCode;
            string strWHERE = "";
            string strID = "";
            string strMSG_KEY_NEW = "";
            string strTRX_TYPE = "";
            string strTRX_DATE = "";
            string strErrorSERIAL_NO = "";
            string strSQL = "";
            DataSet dsData = new DataSet();
            HtmlInputCheckBox chkFeeRow;
            try
            {
                foreach (GridViewRow obj in this.grvListTrxError.Rows)
                {
                    chkFeeRow = (HtmlInputCheckBox)obj.FindControl("chkOne");
                    if (chkFeeRow.Checked == true)
                    {
                        strID = this.grvListTrxError.DataKeys[obj.RowIndex]["ID"].ToString();
                        strWHERE = strWHERE + ",'" + strID + "'";
                        alID.Add(strID);
                    }
                }

                // With no box checked the user gets MORG114 and nothing is read or written.
                if (strWHERE.Length == 0)
                {
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Info);
                    return false;
                }

                strWHERE = strWHERE.Substring(1);
                // Reads the selected rows straight away. Unlike the tab-0 conversion, no TBLLV2HV
                // copy is made before the rewrite.
                strSQL = "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE Msg_Key IN (" + strWHERE + ")";
                dsData = objDAL.fcnExecQuery(strSQL);

                foreach (DataRow dr in dsData.Tables[0].Rows)
                {
                    objTRANSMSG_ORGItem = objTRANMSG_ORG.GetById(dr["MSG_KEY"].ToString());
                    // The same type rewrite as on tab 0: the first character becomes '2' and the
                    // rest is kept.
                    strTRX_TYPE = "2" + objTRANSMSG_ORGItem.TRX_TYPE.Substring(1);
                    limitCode = "";

                    strSQL = "SELECT SERV_CODE FROM TBLSERVICE_LIST WHERE TRX_TYPE='" + strTRX_TYPE + "'";
                    foreach (DataRow drItem in objDAL.fcnExecQuery(strSQL).Tables[0].Rows)
                    {
                        limitCode = drItem["SERV_CODE"].ToString();
                    }

                    strTRX_DATE = dr["TRX_DATE"].ToString();
                    strMSG_KEY_NEW = clsCommon.fcnCreateKey(limitCode, strTRX_DATE.Substring(2, 2));

                    string strUserConfirmID = (string)Session["gstrLoginID"];
                    string strMSG_REASON = "";
                    // Only the key, the type and PROCESS change here. A retried row keeps its
                    // previous TRX_STATUS, and that status goes into the new MAC and the audit
                    // record.
                    strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MSG_KEY='" + strMSG_KEY_NEW + "',TRX_TYPE='" + strTRX_TYPE + "' , PROCESS='3' ";
                    strSQL = strSQL + "WHERE MSG_KEY='" + dr["MSG_KEY"].ToString() + "'";

                    if (objDAL.ExecuteNonQuery(strSQL) > 0)
                    {
                        strMSG_REASON = "Chuyển đổi LV sang HV thành công";
                        // On success ERR_STATUS moves from '0001' to '1000', which takes the row
                        // off the error tab. APPR_TIME is set to TRX_DATE followed by the current
                        // HHmmss.
                        strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET ERR_STATUS='1000',APPR_ID='" + (string)Session["gstrLoginID"] + "',APPR_TIME='" + strTRX_DATE + DateTime.Now.ToString("HHmmss") + "' , MSG_REASON='" + strMSG_REASON + "' ";
                        strSQL = strSQL + "WHERE MSG_KEY='" + strMSG_KEY_NEW + "'";
                        objDAL.ExecuteNonQuery(strSQL);

                        objTRANSMSG_ORGItem = objTRANMSG_ORG.GetById(strMSG_KEY_NEW);
                        string strBODY = clsCommon.fcnMakeMessage(objTRANSMSG_ORGItem);
                        objTRANSMSG_ORGItem.MAC = clsCommon.fcnCreateMAC(strBODY, objTRANSMSG_ORGItem.TRX_STATUS, objTRANSMSG_ORGItem.PROCESS.Value, objTRANSMSG_ORGItem.APPR_IN_ID, objTRANSMSG_ORGItem.APPR_IN_TIME);
                        objTRANMSG_ORG.Save(objTRANSMSG_ORGItem);

                        string strAuditID = clsCommon.fcnCreateID("TBLTRANSACTIONMSG_AUDIT");
                        bool bResult = false;
                        objTRANSMSG_ORGItem = objTRANMSG_ORG.GetById(strMSG_KEY_NEW);
                        // The audit uses the same action code 11 and field order as the tab-0
                        // conversion, taken from a reload after the MAC was saved.
                        bResult = clsCommon.fcnAudit(long.Parse(strAuditID), objTRANSMSG_ORGItem.ID, objTRANSMSG_ORGItem.O_CI_ID.Value, strUserConfirmID, long.Parse("11"), objTRANSMSG_ORGItem.TRX_DATE, objTRANSMSG_ORGItem.TRX_STATUS, objTRANSMSG_ORGItem.MAC, objTRANSMSG_ORGItem.CONTENT, objTRANSMSG_ORGItem.MSG_REASON, "", objTRANSMSG_ORGItem.PROCESS.Value, objTRANSMSG_ORGItem.SERIAL_NO, objTRANSMSG_ORGItem.TRX_DATE, objTRANSMSG_ORGItem.TRX_TYPE);
                        if (!bResult)
                        {
                            clsCommon.fcnWriteLogFileBankCode("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subConvertLV2HV", objTRANSMSG_ORGItem.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                        }
                    }
                    else
                    {
                        // A second failure leaves the row at '0001' under its old key, with a
                        // refreshed approver and time, so it stays on the error tab.
                        strErrorSERIAL_NO = strErrorSERIAL_NO + ",'" + dr["SERIAL_NO"].ToString() + "'";
                        strMSG_REASON = "Lỗi trùng MSG_KEY: " + strSQL;
                        strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET ERR_STATUS='0001',APPR_ID='" + (string)Session["gstrLoginID"] + "',APPR_TIME='" + strTRX_DATE + DateTime.Now.ToString("HHmmss") + "', MSG_REASON='Lỗi trùng MSG_KEY' ";
                        strSQL = strSQL + "WHERE MSG_KEY='" + dr["MSG_KEY"].ToString() + "'";
                        objDAL.ExecuteNonQuery(strSQL);
                        clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnConvert", strMSG_REASON);
                    }
                }

                if (strErrorSERIAL_NO.Length > 0)
                {
                    MessageBox1.Show("Có lỗi khi chuyển LV sang HV đối với các giao dịch: " + strErrorSERIAL_NO.Substring(1));
                    return false;
                }

                MessageBox1.Show("Chuyển đổi dữ liệu từ LV sang HV thành công.");
                return true;
            }
            catch (Exception ex)
            {
                // Errors are logged and shown as MSG001. The menu handler reloads the error grid
                // whatever this returns.
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subConvertLVErr2HV", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Info);
                return false;
            }

        }

        /// <summary>
        /// Hàm này xử lý nạp dữ liệu cho lưới giao dịch tra ve LV
        /// </summary>
        private void subGetListTrx(int i_intPageIndex)
        {
            // Builds and runs the tab-0 query. It selects rows with no ERR_STATUS, service
            // category '1' and O_CI_ID equal to Application["gstrCI_ID"], then narrows them by the
            // date, status, relation-number, CI-code and permitted-type filters. It binds page
            // i_intPageIndex of grvListTrx and sets the menu state and the total count.
            try
            {
                string strFROM_DATE = "";
                string strTO_DATE = "";
                string strSQL = "";
                strSQL += " SELECT tbltrx.MSG_KEY AS ID, tbltrx.MAC, tbltrx.RELATION_NO, tbltrx.SERIAL_NO,tbltrx.TRX_DATE , tbltrx.AMOUNT, tbltrx.PROCESS,tbltrx.TRX_STATUS, tblci.CI_CODE";
                strSQL += " FROM TBLTRANSACTIONMSG_ORG tbltrx INNER JOIN";
                strSQL += " TBLSERVICE_LIST tblserv ON tbltrx.TRX_TYPE = tblserv.TRX_TYPE INNER JOIN";
                strSQL += " TBLCI_LIST tblci ON tbltrx.R_CI_ID = tblci.CI_ID";
                // The WHERE clause ends with AND. Each of the four check-box combinations below
                // appends exactly one date condition, so the clause is always completed.
                strSQL += " WHERE tbltrx.ERR_STATUS is NULL AND ";


                // With neither box checked, the list is limited to the single business date held
                // in Application["gstrCI_Date"].
                if (!chkTuNgay.Checked && !chkDenNgay.Checked)
                {
                    strSQL = strSQL + " tbltrx.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                }
                else if (chkTuNgay.Checked && !chkDenNgay.Checked)
                {
                    // An invalid date shows VMSG20 and returns before any query runs, so the grid
                    // keeps whatever it showed before.
                    if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    // The text is parsed strictly as dd/MM/yyyy and converted by
                    // fcnDateToShortDateString to the form compared as text against TRX_DATE. With
                    // only the from-date checked, the upper bound is the business date.
                    strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + (string)Application["gstrCI_Date"] + "' ";
                }
                else if (!chkTuNgay.Checked && chkDenNgay.Checked)
                {
                    if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    // A to-date on its own has no lower bound, so every earlier date is included.
                    strSQL = strSQL + " tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                }
                else if (chkTuNgay.Checked && chkDenNgay.Checked)
                {
                    if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    // Both bounds are inclusive. A from-date later than the to-date is not
                    // rejected and simply matches nothing.
                    strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                }

                // Only types whose service entry has CAT_ID '1' are listed here. The success tab
                // filters on CAT_ID '2' instead.
                strSQL += " and tblserv.CAT_ID = '1' ";

                //Xu ly trong truong hop CI nhan tra ve
                strSQL = strSQL + " AND tbltrx.O_CI_ID = " + (string)Application["gstrCI_ID"] + " ";

                // A negative index means nothing is selected. It is reset to the first item, so
                // the switch below works with that item's value.
                if (cboTrx_Status.SelectedIndex < 0)
                    cboTrx_Status.SelectedIndex = 0;

                // Of these cases, only 15, 2, 3 and 8 match items added by subLoadCboTrx_Satus,
                // and 2 and 3 filter PROCESS directly. In LIKE, '_' matches any single character,
                // so '_307%' matches a RESPONSE_CODE whose second to fourth characters are 307,
                // such as 'X307AB'. Value 15 combines PROCESS 2 or 3 with the same three
                // response-code patterns.
                switch (cboTrx_Status.SelectedValue)
                {
                    case "1":
                    case "2":
                    case "3":
                    case "4":
                    case "5":
                    case "6":
                    case "7":
                        strSQL = strSQL + " AND tbltrx.PROCESS = " + cboTrx_Status.SelectedValue + " ";
                        break;
                    case "9":
                        strSQL += " AND tbltrx.PROCESS IN (9,14) ";
                        break;
                    case "8":
                        strSQL += " AND  (tbltrx.RESPONSE_CODE LIKE '_307%' OR tbltrx.RESPONSE_CODE LIKE '_209%' OR tbltrx.RESPONSE_CODE LIKE '_202%') ";
                        break;
                    case "15":
                        strSQL += " AND (tbltrx.PROCESS IN (2,3) or tbltrx.RESPONSE_CODE LIKE '_307%' or tbltrx.RESPONSE_CODE LIKE '_209%' or tbltrx.RESPONSE_CODE LIKE '_202%')  ";
                        break;
                }


                if (txtRelation_No.Text.Trim().Length > 0)
                {
                    // Doubling each quote keeps a typed apostrophe inside the string literal. The
                    // typed text can match anywhere within RELATION_NO.
                    strSQL = strSQL + " AND tbltrx.RELATION_NO LIKE '%" + txtRelation_No.Text.Trim().Replace("'", "''") + "%' ";
                }

                if (txtRCICode.Text.Trim().Length > 0)
                {
                    strSQL = strSQL + " AND tblci.CI_CODE LIKE '%" + txtRCICode.Text.Trim().Replace("'", "''") + "%' ";
                }

                // fcnGetTRX_TYPE_Access returns a comma-separated list of permitted types.
                // Replacing each comma with ',' and wrapping the result in (' ') turns "A,B" into
                // ('A','B'). An empty list adds no type filter at all.
                string strTUT_ID_LIST = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemTraLenhChuyenTien).Replace(",", "','"); // func_Id 27: chuyen doi LV sang HV
                if (strTUT_ID_LIST.Length > 0)
                    strSQL = strSQL + " and tblserv.TRX_TYPE IN ('" + strTUT_ID_LIST + "') ";



                clsDAL objDAL = new clsDAL();

                // OrderString is given ViewState, where the three sorting handlers store the
                // shared _SortExpression, _SortDirection and _ConvertToNumber values. An empty
                // result leaves the query without ORDER BY.
                string sortExpression = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                if (sortExpression != "")
                {
                    strSQL = strSQL + " ORDER BY " + sortExpression;
                }

                DataSet ds = objDAL.fcnExecQuery(strSQL);
                //Kiem tra ngay giao dich
                if (ds.Tables[0] != null)
                {
                    // TRX_DATE values exactly eight characters long are rewritten in the DataTable
                    // to display form by subStringToDate. Nulls and other lengths are shown as
                    // stored.
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        if (dr["TRX_DATE"] != System.DBNull.Value && dr["TRX_DATE"].ToString().Length == 8)
                        {
                            dr["TRX_DATE"] = clsCommon.subStringToDate(dr["TRX_DATE"].ToString());
                        }
                    }
                }

                // GRID_SIZE is read through fcnGetENVControl. An empty value means 10 rows per
                // page, and a non-numeric value makes int.Parse throw into the catch block.
                string strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (strGridSize == "")
                {
                    grvListTrx.PageSize = 10;
                }
                else
                {
                    grvListTrx.PageSize = int.Parse(strGridSize);
                }

                // The whole result is bound and the GridView pages it itself, so PageIndex is set
                // before DataBind. lblCount below shows the total across all pages, not the
                // current page.
                grvListTrx.DataSource = ds.Tables[0];
                grvListTrx.PageIndex = i_intPageIndex;
                grvListTrx.DataBind();

                // Menu items 1 and 2 are enabled only when the current page has rows. Item 4 is
                // always disabled on this tab, while the other two tabs enable it when they have
                // rows.
                Menu1.Items[1].Enabled = ((this.grvListTrx.Rows.Count > 0) ? true : false);
                Menu1.Items[2].Enabled = ((this.grvListTrx.Rows.Count > 0) ? true : false);
                Menu1.Items[4].Enabled = false;
                ScriptManager1.SetFocus(txtRelation_No);
                lblCount.Text = ds.Tables[0].Rows.Count.ToString();
            }
            catch (Exception ex)
            {
                // Logged and rethrown, so callers such as Page_Load, the tab handler and the
                // paging handler receive the exception.
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subGetListTrx", ex.Message);
                throw ex;
            }
        }

        private void subGetListTrxError(int i_intPageIndex)
        {
            // Uses the same query and binding as subGetListTrx but fills grvListTrxError and keeps
            // only rows with ERR_STATUS '0001'. Here status 8 means a RESPONSE_CODE matching
            // '_000', which is exactly four characters ending in 000, and status 15 means PROCESS
            // 2 or 3 only, with no response-code test.
            try
            {
                string strFROM_DATE = "";
                string strTO_DATE = "";
                string strSQL = "";
                strSQL += " SELECT tbltrx.MSG_KEY AS ID, tbltrx.MAC, tbltrx.RELATION_NO, tbltrx.SERIAL_NO,tbltrx.TRX_DATE , tbltrx.AMOUNT, tbltrx.PROCESS,tbltrx.TRX_STATUS, tblci.CI_CODE";
                strSQL += " FROM TBLTRANSACTIONMSG_ORG tbltrx INNER JOIN";
                strSQL += " TBLSERVICE_LIST tblserv ON tbltrx.TRX_TYPE = tblserv.TRX_TYPE INNER JOIN";
                strSQL += " TBLCI_LIST tblci ON tbltrx.R_CI_ID = tblci.CI_ID";
                strSQL += " WHERE tbltrx.ERR_STATUS ='0001' AND ";


                if (!chkTuNgay.Checked && !chkDenNgay.Checked)
                {
                    strSQL = strSQL + " tbltrx.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                }
                else if (chkTuNgay.Checked && !chkDenNgay.Checked)
                {
                    if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + (string)Application["gstrCI_Date"] + "' ";
                }
                else if (!chkTuNgay.Checked && chkDenNgay.Checked)
                {
                    if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strSQL = strSQL + " tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                }
                else if (chkTuNgay.Checked && chkDenNgay.Checked)
                {
                    if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                }

                // Same category filter as tab 0, since failed rows are still listed under their
                // original type.
                strSQL += " and tblserv.CAT_ID = '1' ";

                //Xu ly trong truong hop CI nhan tra ve
                strSQL = strSQL + " AND tbltrx.O_CI_ID = " + (string)Application["gstrCI_ID"] + " ";

                if (cboTrx_Status.SelectedIndex < 0)
                    cboTrx_Status.SelectedIndex = 0;

                switch (cboTrx_Status.SelectedValue)
                {
                    case "1":
                    case "2":
                    case "3":
                    case "4":
                    case "5":
                    case "6":
                    case "7":
                        strSQL = strSQL + " AND tbltrx.PROCESS = " + cboTrx_Status.SelectedValue + " ";
                        break;
                    case "9":
                        strSQL += " AND tbltrx.PROCESS IN (9,14) ";
                        break;
                    case "8":
                        strSQL += " AND tbltrx.RESPONSE_CODE LIKE '_000' ";
                        break;
                    case "15":
                        strSQL += " AND tbltrx.PROCESS IN (2,3) ";
                        break;
                }

                if (txtRelation_No.Text.Trim().Length > 0)
                {
                    strSQL = strSQL + " AND tbltrx.RELATION_NO LIKE '%" + txtRelation_No.Text.Trim().Replace("'", "''") + "%' ";
                }

                if (txtRCICode.Text.Trim().Length > 0)
                {
                    strSQL = strSQL + " AND tblci.CI_CODE LIKE '%" + txtRCICode.Text.Trim().Replace("'", "''") + "%' ";
                }

                string strTUT_ID_LIST = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemTraLenhChuyenTien).Replace(",", "','"); // func_Id 27: chuyen doi LV sang HV
                if (strTUT_ID_LIST.Length > 0)
                    strSQL = strSQL + " and tblserv.TRX_TYPE IN ('" + strTUT_ID_LIST + "') ";



                clsDAL objDAL = new clsDAL();

                string sortExpression = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                if (sortExpression != "")
                {
                    strSQL = strSQL + " ORDER BY " + sortExpression;
                }

                DataSet ds = objDAL.fcnExecQuery(strSQL);
                //Kiem tra ngay giao dich
                if (ds.Tables[0] != null)
                {
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        if (dr["TRX_DATE"] != System.DBNull.Value && dr["TRX_DATE"].ToString().Length == 8)
                        {
                            dr["TRX_DATE"] = clsCommon.subStringToDate(dr["TRX_DATE"].ToString());
                        }
                    }
                }

                string strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (strGridSize == "")
                {
                    grvListTrxError.PageSize = 10;
                }
                else
                {
                    grvListTrxError.PageSize = int.Parse(strGridSize);
                }

                grvListTrxError.DataSource = ds.Tables[0];
                grvListTrxError.PageIndex = i_intPageIndex;
                grvListTrxError.DataBind();

                Menu1.Items[1].Enabled = ((this.grvListTrxError.Rows.Count > 0) ? true : false);
                Menu1.Items[2].Enabled = ((this.grvListTrxError.Rows.Count > 0) ? true : false);
                // Unlike tab 0, item 4 is enabled together with items 1 and 2 whenever this grid
                // has rows.
                Menu1.Items[4].Enabled = ((this.grvListTrxError.Rows.Count > 0) ? true : false);
                ScriptManager1.SetFocus(txtRelation_No);
                lblCount.Text = ds.Tables[0].Rows.Count.ToString();
            }
            catch (Exception ex)
            {
                // The log entry is tagged subGetListTrx even though this method loads the error
                // tab.
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subGetListTrx", ex.Message);
                throw ex;
            }
        }
        private void subGetListTrxSuccess(int i_intPageIndex)
        {
            // Lists converted rows in grvListTrxSuccess: ERR_STATUS '1000', service category '2',
            // and an inner join to TBLLV2HV on TRX_DATE and RELATION_NO. A row appears only if a
            // copy with the same date and relation number exists, and it appears once for each
            // such copy. The filters, sorting and paging otherwise follow subGetListTrxError.
            try
            {
                string strFROM_DATE = "";
                string strTO_DATE = "";
                string strSQL = "";
                strSQL += " SELECT tbltrx.MSG_KEY AS ID, tbltrx.MAC, tbltrx.RELATION_NO, tbltrx.SERIAL_NO,tbltrx.TRX_DATE , tbltrx.AMOUNT, tbltrx.PROCESS,tbltrx.TRX_STATUS, tblci.CI_CODE";
                strSQL += " FROM TBLTRANSACTIONMSG_ORG tbltrx ";
                strSQL += " INNER JOIN TBLLV2HV tbllv ON  tbltrx.TRX_DATE= tbllv.TRX_DATE AND tbltrx.RELATION_NO=tbllv.RELATION_NO ";
                strSQL += " INNER JOIN TBLSERVICE_LIST tblserv ON tbltrx.TRX_TYPE = tblserv.TRX_TYPE INNER JOIN";
                strSQL += " TBLCI_LIST tblci ON tbltrx.R_CI_ID = tblci.CI_ID";
                strSQL += " WHERE tbltrx.ERR_STATUS ='1000' AND ";


                if (!chkTuNgay.Checked && !chkDenNgay.Checked)
                {
                    strSQL = strSQL + " tbltrx.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                }
                else if (chkTuNgay.Checked && !chkDenNgay.Checked)
                {
                    if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + (string)Application["gstrCI_Date"] + "' ";
                }
                else if (!chkTuNgay.Checked && chkDenNgay.Checked)
                {
                    if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strSQL = strSQL + " tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                }
                else if (chkTuNgay.Checked && chkDenNgay.Checked)
                {
                    if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                    strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                    strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                }
                // Category '2' here, whereas the other two tabs filter on '1'.
                strSQL += " and tblserv.CAT_ID = '2' ";

                //Xu ly trong truong hop CI nhan tra ve
                strSQL = strSQL + " AND tbltrx.O_CI_ID = " + (string)Application["gstrCI_ID"] + " ";

                if (cboTrx_Status.SelectedIndex < 0)
                    cboTrx_Status.SelectedIndex = 0;

                switch (cboTrx_Status.SelectedValue)
                {
                    case "1":
                    case "2":
                    case "3":
                    case "4":
                    case "5":
                    case "6":
                    case "7":
                        strSQL = strSQL + " AND tbltrx.PROCESS = " + cboTrx_Status.SelectedValue + " ";
                        break;
                    case "9":
                        strSQL += " AND tbltrx.PROCESS IN (9,14) ";
                        break;
                    case "8":
                        strSQL += " AND tbltrx.RESPONSE_CODE LIKE '_000' ";
                        break;
                    case "15":
                        strSQL += " AND tbltrx.PROCESS IN (2,3) ";
                        break;
                }

                if (txtRelation_No.Text.Trim().Length > 0)
                {
                    strSQL = strSQL + " AND tbltrx.RELATION_NO LIKE '%" + txtRelation_No.Text.Trim().Replace("'", "''") + "%' ";
                }

                if (txtRCICode.Text.Trim().Length > 0)
                {
                    strSQL = strSQL + " AND tblci.CI_CODE LIKE '%" + txtRCICode.Text.Trim().Replace("'", "''") + "%' ";
                }

                string strTUT_ID_LIST = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemTraLenhChuyenTien).Replace(",", "','"); // func_Id 27: chuyen doi LV sang HV
                if (strTUT_ID_LIST.Length > 0)
                    strSQL = strSQL + " and tblserv.TRX_TYPE IN ('" + strTUT_ID_LIST + "') ";



                clsDAL objDAL = new clsDAL();

                string sortExpression = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                if (sortExpression != "")
                {
                    strSQL = strSQL + " ORDER BY " + sortExpression;
                }

                DataSet ds = objDAL.fcnExecQuery(strSQL);
                //Kiem tra ngay giao dich
                if (ds.Tables[0] != null)
                {
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        if (dr["TRX_DATE"] != System.DBNull.Value && dr["TRX_DATE"].ToString().Length == 8)
                        {
                            dr["TRX_DATE"] = clsCommon.subStringToDate(dr["TRX_DATE"].ToString());
                        }
                    }
                }

                string strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (strGridSize == "")
                {
                    grvListTrxSuccess.PageSize = 10;
                }
                else
                {
                    grvListTrxSuccess.PageSize = int.Parse(strGridSize);
                }

                grvListTrxSuccess.DataSource = ds.Tables[0];
                grvListTrxSuccess.PageIndex = i_intPageIndex;
                grvListTrxSuccess.DataBind();

                Menu1.Items[1].Enabled = ((this.grvListTrxSuccess.Rows.Count > 0) ? true : false);
                Menu1.Items[2].Enabled = ((this.grvListTrxSuccess.Rows.Count > 0) ? true : false);
                // Items 1, 2 and 4 follow whether this grid has rows, as on the error tab.
                Menu1.Items[4].Enabled = ((this.grvListTrxSuccess.Rows.Count > 0) ? true : false);
                ScriptManager1.SetFocus(txtRelation_No);
                lblCount.Text = ds.Tables[0].Rows.Count.ToString();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subGetListTrxSuccess", ex.Message);
                throw ex;
            }
        }
        private void subPrint()
        {
            // Builds a report query for the active tab, fills and reformats its DataSet, and hands
            // it, together with four report parameters, to the report viewer through Session. The
            // tab-1 branch repeats the error-tab filters and the tab-2 branch repeats the
            // success-tab filters, with the TBLLV2HV join, so the printed rows match what those
            // grids list.
            try
            {
                string strSQL = "";
                string strFROM_DATE = "";
                string strTO_DATE = "";
                clsDAL objDAL = new clsDAL();
                DataSet objDataSet = new DataSet();

                if (TabContainer1.ActiveTabIndex == 1)
                {
                    // Oracle uses To_Char and To_Number; other databases use CONVERT. O_CI_ID and
                    // R_CI_ID come back as text columns, which can hold the CI codes the loop
                    // below writes into A4 and A5.
                    if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                    {
                        strSQL += " SELECT tbltrx.TRX_DATE A1, tbltrx.SERIAL_NO A2, tbltrx.RELATION_NO A3,To_Char(tbltrx.O_CI_ID) A4, To_Char(tbltrx.R_CI_ID) A5, To_Number(tbltrx.AMOUNT) C1 ";
                    }
                    else
                    {
                        strSQL += " SELECT tbltrx.TRX_DATE A1, tbltrx.SERIAL_NO A2, tbltrx.RELATION_NO A3,CONVERT(VARCHAR,tbltrx.O_CI_ID) A4, CONVERT(VARCHAR,tbltrx.R_CI_ID) A5, CONVERT(NUMERIC(22,0),tbltrx.AMOUNT) C1 ";
                    }
                    strSQL += " FROM TBLTRANSACTIONMSG_ORG tbltrx INNER JOIN";
                    strSQL += " TBLSERVICE_LIST tblserv ON tbltrx.TRX_TYPE = tblserv.TRX_TYPE INNER JOIN";
                    strSQL += " TBLCI_LIST tblci ON tbltrx.R_CI_ID = tblci.CI_ID";
                    strSQL += " WHERE tbltrx.ERR_STATUS ='0001' AND ";

                    if (!chkTuNgay.Checked && !chkDenNgay.Checked)
                    {
                        strSQL = strSQL + " tbltrx.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                    }
                    else if (chkTuNgay.Checked && !chkDenNgay.Checked)
                    {
                        if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                        {
                            MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                            return;
                        }
                        strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                        strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + (string)Application["gstrCI_Date"] + "' ";
                    }
                    else if (!chkTuNgay.Checked && chkDenNgay.Checked)
                    {
                        if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                        {
                            MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                            return;
                        }
                        strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                        strSQL = strSQL + " tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                    }
                    else if (chkTuNgay.Checked && chkDenNgay.Checked)
                    {
                        if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                        {
                            MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                            return;
                        }
                        if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                        {
                            MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                            return;
                        }
                        strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                        strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                        strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                    }
                    // Same category and O_CI_ID filters as subGetListTrxError, so the report
                    // covers the error grid's rows.
                    strSQL += " and tblserv.CAT_ID = '1' ";

                    //Xu ly trong truong hop CI nhan tra ve
                    strSQL = strSQL + " AND tbltrx.O_CI_ID = " + (string)Application["gstrCI_ID"] + " ";

                    if (cboTrx_Status.SelectedIndex < 0)
                        cboTrx_Status.SelectedIndex = 0;

                    // The status mapping here matches subGetListTrxError, where 8 means a
                    // four-character code ending in 000, not the tab-0 response-code patterns.
                    switch (cboTrx_Status.SelectedValue)
                    {
                        case "1":
                        case "2":
                        case "3":
                        case "4":
                        case "5":
                        case "6":
                        case "7":
                            strSQL = strSQL + " AND tbltrx.PROCESS = " + cboTrx_Status.SelectedValue + " ";
                            break;
                        case "9":
                            strSQL += " AND tbltrx.PROCESS IN (9,14) ";
                            break;
                        case "8":
                            strSQL += " AND tbltrx.RESPONSE_CODE LIKE '_000' ";
                            break;
                        case "15":
                            strSQL += " AND tbltrx.PROCESS IN (2,3) ";
                            break;
                    }


                    if (txtRelation_No.Text.Trim().Length > 0)
                    {
                        strSQL = strSQL + " AND tbltrx.RELATION_NO LIKE '%" + txtRelation_No.Text.Trim().Replace("'", "''") + "%' ";
                    }

                    if (txtRCICode.Text.Trim().Length > 0)
                    {
                        strSQL = strSQL + " AND tblci.CI_CODE LIKE '%" + txtRCICode.Text.Trim().Replace("'", "''") + "%' ";
                    }

                    string strTUT_ID_LIST = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemTraLenhChuyenTien).Replace(",", "','"); // func_Id 27: chuyen doi LV sang HV
                    if (strTUT_ID_LIST.Length > 0)
                        strSQL = strSQL + " and tblserv.TRX_TYPE IN ('" + strTUT_ID_LIST + "') ";



                    // The printed rows follow the same shared sort order from ViewState as the
                    // grids.
                    string sortExpression = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                    if (sortExpression != "")
                    {
                        strSQL = strSQL + " ORDER BY " + sortExpression;
                    }
                }
                else if (TabContainer1.ActiveTabIndex == 2)
                {
                    if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                    {
                        strSQL += " SELECT tbltrx.TRX_DATE A1, tbltrx.SERIAL_NO A2, tbltrx.RELATION_NO A3,To_Char(tbltrx.O_CI_ID) A4, To_Char(tbltrx.R_CI_ID) A5, To_Number(tbltrx.AMOUNT) C1 ";
                    }
                    else
                    {
                        strSQL += " SELECT tbltrx.TRX_DATE A1, tbltrx.SERIAL_NO A2, tbltrx.RELATION_NO A3,CONVERT(VARCHAR,tbltrx.O_CI_ID) A4, CONVERT(VARCHAR,tbltrx.R_CI_ID) A5, CONVERT(NUMERIC(22,0),tbltrx.AMOUNT) C1 ";
                    }
                    strSQL += " FROM TBLTRANSACTIONMSG_ORG tbltrx ";
                    strSQL += " INNER JOIN TBLLV2HV tbllv ON  tbltrx.TRX_DATE= tbllv.TRX_DATE AND tbltrx.RELATION_NO=tbllv.RELATION_NO ";
                    strSQL += " INNER JOIN TBLSERVICE_LIST tblserv ON tbltrx.TRX_TYPE = tblserv.TRX_TYPE INNER JOIN";
                    strSQL += " TBLCI_LIST tblci ON tbltrx.R_CI_ID = tblci.CI_ID";
                    strSQL += " WHERE tbltrx.ERR_STATUS ='1000' AND ";

                    if (!chkTuNgay.Checked && !chkDenNgay.Checked)
                    {
                        strSQL = strSQL + " tbltrx.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";
                    }
                    else if (chkTuNgay.Checked && !chkDenNgay.Checked)
                    {
                        if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                        {
                            MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                            return;
                        }
                        strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                        strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + (string)Application["gstrCI_Date"] + "' ";
                    }
                    else if (!chkTuNgay.Checked && chkDenNgay.Checked)
                    {
                        if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                        {
                            MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                            return;
                        }
                        strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                        strSQL = strSQL + " tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                    }
                    else if (chkTuNgay.Checked && chkDenNgay.Checked)
                    {
                        if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
                        {
                            MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                            return;
                        }
                        if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
                        {
                            MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                            return;
                        }
                        strFROM_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                        strTO_DATE = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo()));
                        strSQL = strSQL + " tbltrx.TRX_DATE >='" + strFROM_DATE + "' AND tbltrx.TRX_DATE<='" + strTO_DATE + "' ";
                    }
                    strSQL += " and tblserv.CAT_ID = '2' ";

                    //Xu ly trong truong hop CI nhan tra ve
                    strSQL = strSQL + " AND tbltrx.O_CI_ID = " + (string)Application["gstrCI_ID"] + " ";

                    if (cboTrx_Status.SelectedIndex < 0)
                        cboTrx_Status.SelectedIndex = 0;

                    switch (cboTrx_Status.SelectedValue)
                    {
                        case "1":
                        case "2":
                        case "3":
                        case "4":
                        case "5":
                        case "6":
                        case "7":
                            strSQL = strSQL + " AND tbltrx.PROCESS = " + cboTrx_Status.SelectedValue + " ";
                            break;
                        case "9":
                            strSQL += " AND tbltrx.PROCESS IN (9,14) ";
                            break;
                        case "8":
                            strSQL += " AND tbltrx.RESPONSE_CODE LIKE '_000' ";
                            break;
                        case "15":
                            strSQL += " AND tbltrx.PROCESS IN (2,3) ";
                            break;
                    }


                    if (txtRelation_No.Text.Trim().Length > 0)
                    {
                        strSQL = strSQL + " AND tbltrx.RELATION_NO LIKE '%" + txtRelation_No.Text.Trim().Replace("'", "''") + "%' ";
                    }

                    if (txtRCICode.Text.Trim().Length > 0)
                    {
                        strSQL = strSQL + " AND tblci.CI_CODE LIKE '%" + txtRCICode.Text.Trim().Replace("'", "''") + "%' ";
                    }

                    string strTUT_ID_LIST = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemTraLenhChuyenTien).Replace(",", "','"); // func_Id 27: chuyen doi LV sang HV
                    if (strTUT_ID_LIST.Length > 0)
                        strSQL = strSQL + " and tblserv.TRX_TYPE IN ('" + strTUT_ID_LIST + "') ";



                    string sortExpression = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                    if (sortExpression != "")
                    {
                        strSQL = strSQL + " ORDER BY " + sortExpression;
                    }
                }

                // Runs whichever query the active tab's branch built.
                objDataSet = objDAL.fcnExecQuery(strSQL);

                string strFromDate = "";
                string strToDate = "";
                // Tracks the smallest and largest raw A1 values by string comparison to give the
                // report's date range. This has to read A1 before it is rewritten to display form
                // a few steps later.
                foreach (DataRow dr in objDataSet.Tables[0].Rows)
                {
                    if (string.IsNullOrEmpty(strFromDate))
                    {
                        strFromDate = dr["A1"].ToString();
                    }
                    else
                    {
                        if (strFromDate.CompareTo(dr["A1"].ToString()) > 0)
                            strFromDate = dr["A1"].ToString();
                    }
                    if (string.IsNullOrEmpty(strToDate))
                    {
                        strToDate = dr["A1"].ToString();
                    }
                    else
                    {
                        if (strToDate.CompareTo(dr["A1"].ToString()) < 0)
                            strToDate = dr["A1"].ToString();
                    }

                    // After these steps A1 holds the display date, A4 and A5 hold CI codes looked
                    // up from the stored IDs, and C1 holds the amount as formatted by
                    // fcnFomatAmount.
                    dr["A1"] = clsCommon.subStringToDate(dr["A1"].ToString());    

                    dr["A4"] = clsCommon.fcnGetCICode_ByCI_ID(dr["A4"].ToString());
                    dr["A5"] = clsCommon.fcnGetCICode_ByCI_ID(dr["A5"].ToString());
                    dr["C1"] = clsCommon.fcnFomatAmount(dr["C1"].ToString());
                }

                // Parameter names and values are paired by index: title, from-date, to-date and
                // the CI name for Application["gstrCI_ID"].
                string[] arrPara = new string[4];
                arrPara[0] = "lblTieuDe";
                arrPara[1] = "lblTuNgay";
                arrPara[2] = "lblDenNgay";
                arrPara[3] = "lblR_CI_NAME";

                string[] arrValue = new string[4];

                if (TabContainer1.ActiveTabIndex == 1)
                {
                    arrValue[0] = "BÁO CÁO GIAO DỊCH LV CHUYỂN SANG HV LỖI";
                }
                else if (TabContainer1.ActiveTabIndex == 2)
                {
                    arrValue[0] = "BÁO CÁO GIAO DỊCH LV CHUYỂN SANG HV ";
                }
                // With no rows, both dates stay empty and are passed to subStringToDate as empty
                // strings.
                arrValue[1] = clsCommon.subStringToDate(strFromDate);
                arrValue[2] = clsCommon.subStringToDate(strToDate);

                arrValue[3] = clsCommon.fcnGetCIName_ByCI_ID((string)Application["gstrCI_ID"]);

                // AcceptChanges marks the edited rows as unchanged before the DataSet is placed in
                // Session for the viewer.
                objDataSet.Tables[0].AcceptChanges();
                Session["Data"] = objDataSet;
                Session["TenBaoCao"] = "rptBCGiaoDichLV2HV.rpt";

                Session["TenPara"] = arrPara;
                Session["GiaTriPara"] = arrValue;
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                // With endResponse false the request finishes normally instead of aborting the
                // thread. The Session entries set above are all that is carried to XemBaoCao.aspx,
                // and BACKURL holds this page's full URL.
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception ex)
            {
                // Logged through fcnWriteLogFileBankCode and rethrown to Menu1_MenuItemClick,
                // which shows MSG001.
                clsCommon.fcnWriteLogFileBankCode("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.subPrint ", ex.Message);
                throw ex;
            }
        }

        #endregion

        #region "Phần Events"
        protected void Page_Load(object sender, System.EventArgs e)
        {
            // Runs on every request. It links the message box to the script manager, allows async
            // postbacks up to 600 seconds and creates the selection session list. Only a first,
            // non-postback load fills the status combo, restores the tab and sets the default
            // dates.
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                ScriptManager1.AsyncPostBackTimeout = 600;
                objCITADSession = new CITADSession(C_arrID);
                if (!this.Page.IsPostBack)
                {
                    subLoadCboTrx_Satus();
                    // Session["intSelectedTab"] is written by TabContainer1_ActiveTabChanged1, so
                    // a later fresh load of this page reopens the tab shown last.
                    if (Session["intSelectedTab"] != null)
                    {
                        TabContainer1.ActiveTabIndex = int.Parse(Session["intSelectedTab"].ToString());
                    }
                    else
                    {
                        TabContainer1.ActiveTabIndex = 0;
                    }
                    // The grid is loaded here, before the check boxes are cleared and the date
                    // texts are set below, so this first query uses the check states and texts
                    // given in the markup.
                    TabContainer1_ActiveTabChanged1(sender, e);
                    chkTuNgay.Checked = false;
                    chkDenNgay.Checked = false;
                    dtpTuNgay.Enabled = false;
                    dtpDenNgay.Enabled = false;
                    // Application["gstrCI_Date"] is read as yyyyMMdd. Characters 6–7, 4–5 and 0–3
                    // are rearranged into the dd/MM/yyyy text that ParseExact in the list queries
                    // expects, and a shorter value throws.
                    dtpTuNgay.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);
                    dtpDenNgay.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.Page_Load", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Xử lý sự kiện khi chọn nút đóng hoặc xác nhận chi trả
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, System.Web.UI.WebControls.MenuEventArgs e)
        {
            // Dispatches on the clicked item's Value. Exceptions from any branch, including those
            // rethrown by the list loaders and subPrint, are logged and shown as MSG001 rather
            // than propagated.
            try
            {
                switch (e.Item.Value)
                {
                    case "mnuClose":
                        // Disposes the selection list before leaving for the site root two levels
                        // up.
                        objCITADSession.Dispose();
                        Response.Redirect("../../", false);
                        break;

                    case "mnuConvert":
                        // Empties the selection list. The conversion itself works from the grid's
                        // check boxes, not from this list.
                        objCITADSession.Clear();
                        if (TabContainer1.ActiveTabIndex == 0)
                        {
                            // The conversion's result is not checked, and the grid is reloaded at
                            // page 0 either way. Processed rows drop off tab 0 because they now
                            // carry an ERR_STATUS. Tab 2 has no conversion branch.
                            subConvertLV2HV();
                            subGetListTrx(0);
                        }
                        else if (TabContainer1.ActiveTabIndex == 1)
                        {
                            // Retried rows that succeed leave the error grid on this reload; rows
                            // that fail again stay on it.
                            subConvertLVErr2HV();
                            subGetListTrxError(0);
                        }
                        break;
                    case "mnuDetail":
                        objCITADSession.Clear();
                        // Collects every checked key from the active tab's grid into the session
                        // list, replacing anything stored earlier.
                        if (TabContainer1.ActiveTabIndex == 0)
                        {
                            foreach (GridViewRow obj in grvListTrx.Rows)
                            {
                                if (((HtmlInputCheckBox)obj.FindControl("chkOne")).Checked == true)
                                {
                                    objCITADSession.Add(grvListTrx.DataKeys[obj.RowIndex]["ID"].ToString());
                                }
                            }
                        }
                        else if (TabContainer1.ActiveTabIndex == 1)
                        {
                            foreach (GridViewRow obj in grvListTrxError.Rows)
                            {
                                if (((HtmlInputCheckBox)obj.FindControl("chkOne")).Checked == true)
                                {
                                    objCITADSession.Add(grvListTrxError.DataKeys[obj.RowIndex]["ID"].ToString());
                                }
                            }
                        }
                        else if (TabContainer1.ActiveTabIndex == 2)
                        {
                            foreach (GridViewRow obj in grvListTrxSuccess.Rows)
                            {
                                if (((HtmlInputCheckBox)obj.FindControl("chkOne")).Checked == true)
                                {
                                    objCITADSession.Add(grvListTrxSuccess.DataKeys[obj.RowIndex]["ID"].ToString());
                                }
                            }
                        }
                        // With nothing checked the user sees MORG114 and stays on the page, with
                        // no redirect.
                        if (objCITADSession.Count == 0)
                        {
                            MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Info);
                            return;
                        }
                        Response.Redirect(_strDetailForm, false);

                        break;
                    case "mnuQuery":
                        // Query reruns the tab loader, which reads the current filters and returns
                        // to page 0.
                        TabContainer1_ActiveTabChanged1(sender, e);
                        break;
                    case "mnuPrint":
                        this.subPrint();
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.Menu1_MenuItemClick", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Info);
            }
        }

        protected void grvListTrx_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                // The grid is bound manually, so paging has to rerun the full query with the
                // current filters and bind the requested page.
                subGetListTrx(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.grvListTrx_PageIndexChanging", ex.Message);
                throw ex;
            }
        }

        protected void grvListTrx_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                // Only data rows are changed; header, footer and pager rows pass through
                // untouched.
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // The counter grows by one per bound data row and is capped at Rows.Count + 1.
                    // The shown number is the page offset plus the counter; for example, the third
                    // row of page index 1 with 10 rows per page shows 1 * 10 + 3 = 13.
                    m_intGridIndex += 1;
                    if (m_intGridIndex > grvListTrx.Rows.Count)
                        m_intGridIndex = grvListTrx.Rows.Count + 1;

                    e.Row.Cells[1].Text = (grvListTrx.PageIndex * grvListTrx.PageSize + m_intGridIndex).ToString();

                    //ID: 2 ky tu dau tien la ma giao dich
                    string strID = DataBinder.Eval(e.Row.DataItem, "ID").ToString().Substring(0, 2);
                    // Membership is tested by a substring search on the comma-joined text. A code
                    // found in neither list leaves Cells[4] as bound. Cells[5] gets the Trxmsg57
                    // text for any code outside PA, HP and PN.
                    if ("PA,LF,LN".Contains(strID))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg47"); // Chi
                    }
                    else if ("HF,HP,PN,HN".Contains(strID))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg48"); // Thu
                    }

                    if ("PA,HP,PN".Contains(strID))
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg56"); // Port A
                    }
                    else
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg57"); // Port F
                    }


                    string strAmount = DataBinder.Eval(e.Row.DataItem, "Amount").ToString();
                    // The amount cell shows fcnFomatAmount's text instead of the raw bound value.
                    e.Row.Cells[6].Text = clsCommon.fcnFomatAmount(strAmount);

                    //Trang thai
                    e.Row.Cells[7].Text = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLTRANSACTIONMSG_ORG");

                    // The row's HTML id is its message key. The mouse handlers call
                    // row_ChangeBackColor, which must exist in the page's client script.
                    e.Row.Attributes.Add("id", (string)DataBinder.Eval(e.Row.DataItem, "ID").ToString());
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.grvListTrx_RowDataBound", ex.Message);
                throw ex;
            }

        }

        /// <summary>
        /// Selecting a single row replaces the stored list with that key alone and opens the detail
        /// form. Failures are shown as MSG001, not rethrown.
        /// </summary>
        protected void grvListTrx_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                objCITADSession.Clear();
                objCITADSession.Add(grvListTrx.SelectedDataKey["ID"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.grvListTrx_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Info);
            }

        }

        protected void grvListTrx_Sorting(object sender, GridViewSortEventArgs e)
        {
            // An expression that no column declares is cancelled before ViewState is touched or
            // the query reruns.
            if (!fcnIsGridSortExpression(grvListTrx, e.SortExpression))
            {
                e.Cancel = true;
                return;
            }

            // The cast of _SortDirection is reached only when the expression equals the stored
            // one, which means an earlier sort stored both values. Repeating an ascending sort on
            // the same column switches to descending; otherwise the direction supplied by the grid
            // is kept.
            if (e.SortExpression == (string)ViewState["_SortExpression"] &&
                (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
            {
                e.SortDirection = SortDirection.Descending;
            }

            // _ConvertToNumber is true only for AMOUNT and is stored with the other sort keys that
            // CitadSortGrid.OrderString receives.
            ViewState["_ConvertToNumber"] = false;
            if (e.SortExpression == "AMOUNT")
            {
                ViewState["_ConvertToNumber"] = true;
            }


            ViewState["_SortDirection"] = e.SortDirection;
            ViewState["_SortExpression"] = e.SortExpression;
            // Re-queries on the current page index with the new order. Since ViewState is shared,
            // the order also applies to the other tabs.
            subGetListTrx(grvListTrx.PageIndex);
        }

        protected void chkTuNgay_CheckedChanged(object sender, EventArgs e)
        {
            // Enables the date box only while its check box is checked. The list queries read the
            // check box itself to decide whether the date applies.
            if (chkTuNgay.Checked)
            {
                dtpTuNgay.Enabled = true;
            }
            else
            {
                dtpTuNgay.Enabled = false;
            }
        }

        protected void chkDenNgay_CheckedChanged(object sender, EventArgs e)
        {
            if (chkDenNgay.Checked)
            {
                dtpDenNgay.Enabled = true;
            }
            else
            {
                dtpDenNgay.Enabled = false;
            }
        }
        #endregion

        protected override void InitializeCulture()
        {
            // Applies the culture name in Session["gstrLanguage"] to the current thread before the
            // base call, so parsing and resource lookups for this request use it. An unknown
            // culture name throws, and the exception is rethrown as a plain Exception carrying
            // only the message.
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string strCultureName = (string)Session["gstrLanguage"];
                    CultureInfo ci = new System.Globalization.CultureInfo(strCultureName);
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


        protected void TabContainer1_ActiveTabChanged1(object sender, EventArgs e)
        {
            try
            {
                 // Called on tab change, from Page_Load and for the Query menu item. It records
                 // the active tab in Session so Page_Load can restore it, then loads that tab's
                 // grid from page 0. Any other index loads nothing.
                 int intIndex = TabContainer1.ActiveTabIndex;
                
                switch (intIndex)
                {
                    case 0:
                        Session["intSelectedTab"] = 0;
                        subGetListTrx(0);
                        break;
                    case 1:
                        Session["intSelectedTab"] = 1;
                        subGetListTrxError(0);
                        break;
                    case 2:
                        Session["intSelectedTab"] = 2;
                        subGetListTrxSuccess(0);
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.TabContainer1_ActiveTabChanged1", ex.Message);
                throw ex;
            }
        }

        protected void dgvListTrxError_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                // Error-tab paging reruns the full error query for the requested page.
                subGetListTrxError(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.dgvListTrxError_PageIndexChanging", ex.Message);
                throw ex;
            }
        }

        protected void dgvListTrxError_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // Numbers rows the same way as grvListTrx_RowDataBound but with its own
                    // counter, so each grid counts independently within a request.
                    m_intGridErrIndex += 1;
                    if (m_intGridErrIndex > grvListTrxError.Rows.Count)
                        m_intGridErrIndex = grvListTrxError.Rows.Count + 1;

                    e.Row.Cells[1].Text = (grvListTrxError.PageIndex * grvListTrxError.PageSize + m_intGridErrIndex).ToString();

                    //ID: 2 ky tu dau tien la ma giao dich
                    string strID = DataBinder.Eval(e.Row.DataItem, "ID").ToString().Substring(0, 2);
                    // Same direction and port texts by the first two characters of the key; an ID
                    // shorter than two characters throws in the Substring above.
                    if ("PA,LF,LN".Contains(strID))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg47");
                    }
                    else if ("HF,HP,PN,HN".Contains(strID))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg48");
                    }

                    if ("PA,HP,PN".Contains(strID))
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg56"); // Port A
                    }
                    else
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg57"); // Port F
                    }


                    string strAmount = DataBinder.Eval(e.Row.DataItem, "Amount").ToString();
                    e.Row.Cells[6].Text = clsCommon.fcnFomatAmount(strAmount);

                    //Trang thai
                    e.Row.Cells[7].Text = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLTRANSACTIONMSG_ORG");

                    e.Row.Attributes.Add("id", (string)DataBinder.Eval(e.Row.DataItem, "ID").ToString());
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.dgvListTrxError_RowDataBound", ex.Message);
                throw ex;
            }
        }


        protected void dgvListTrxError_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Opens the detail form for the one selected error row, replacing any stored
                // selection.
                objCITADSession.Clear();
                objCITADSession.Add(grvListTrxError.SelectedDataKey["ID"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmConf.dgvListTrxError_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Info);
            }
        }


        protected void dgvListTrxError_Sorting(object sender, GridViewSortEventArgs e)
        {
            try
            {
                // Same sort rule as grvListTrx_Sorting and the same ViewState keys, but here
                // errors are logged and rethrown.
                if (!fcnIsGridSortExpression(grvListTrxError, e.SortExpression))
                {
                    e.Cancel = true;
                    return;
                }
                if (e.SortExpression == (string)ViewState["_SortExpression"] &&
                (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
                {
                    e.SortDirection = SortDirection.Descending;
                }

                ViewState["_ConvertToNumber"] = false;
                if (e.SortExpression == "AMOUNT")
                {
                    ViewState["_ConvertToNumber"] = true;
                }

                ViewState["_SortDirection"] = e.SortDirection;
                ViewState["_SortExpression"] = e.SortExpression;
                subGetListTrxError(grvListTrxError.PageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.dgvListTrxError_Sorting", ex.Message);
                throw ex;
            }
        }

        protected void grvListTrxSuccess_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                // Success-tab paging reruns the joined success query for the requested page.
                subGetListTrxSuccess(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.grvListTrxSuccess_PageIndexChanging", ex.Message);
                throw ex;
            }
        }

        protected void grvListTrxSuccess_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // Uses m_intGridSuccIndex, so numbering here does not depend on the other
                    // grids.
                    m_intGridSuccIndex += 1;
                    if (m_intGridSuccIndex > grvListTrxSuccess.Rows.Count)
                        m_intGridSuccIndex = grvListTrxSuccess.Rows.Count + 1;

                    e.Row.Cells[1].Text = (grvListTrxSuccess.PageIndex * grvListTrxSuccess.PageSize + m_intGridSuccIndex).ToString();

    
                    //ID: 2 ky tu dau tien la ma giao dich
                    string strID = DataBinder.Eval(e.Row.DataItem, "ID").ToString().Substring(0, 2);
                    if ("PA,LF,LN".Contains(strID))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg47");
                    }
                    else if ("HF,HP,PN,HN".Contains(strID))
                    {
                        e.Row.Cells[4].Text = clsCommon.fcnGetMessage("Trxmsg48");
                    }

                    if ("PA,HP,PN".Contains(strID))
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg56"); // Port A
                    }
                    else
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetMessage("Trxmsg57"); // Port F
                    }


                    string strAmount = DataBinder.Eval(e.Row.DataItem, "Amount").ToString();
                    e.Row.Cells[6].Text = clsCommon.fcnFomatAmount(strAmount);

                    //Trang thai
                    e.Row.Cells[7].Text = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLTRANSACTIONMSG_ORG");

                    e.Row.Attributes.Add("id", (string)DataBinder.Eval(e.Row.DataItem, "ID").ToString());
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.grvListTrxSuccess_RowDataBound", ex.Message);
                throw ex;
            }
        }
        protected void grvListTrxSuccess_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Unlike the other two selection handlers, this one logs and rethrows instead of
                // showing MSG001.
                objCITADSession.Clear();
                objCITADSession.Add(grvListTrxSuccess.SelectedDataKey["ID"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.grvListTrxSuccess_SelectedIndexChanged", ex.Message);
                throw ex;
            }
        }

        protected void grvListTrxSuccess_Sorting(object sender, GridViewSortEventArgs e)
        {
            try
            {
                // Same sort handling as the other grids, writing the shared ViewState keys before
                // reloading the success grid.
                if (!fcnIsGridSortExpression(grvListTrxSuccess, e.SortExpression))
                {
                    e.Cancel = true;
                    return;
                }
                if (e.SortExpression == (string)ViewState["_SortExpression"] &&
                (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
                {
                    e.SortDirection = SortDirection.Descending;
                }

                ViewState["_ConvertToNumber"] = false;
                if (e.SortExpression == "AMOUNT")
                {
                    ViewState["_ConvertToNumber"] = true;
                }

                ViewState["_SortDirection"] = e.SortDirection;
                ViewState["_SortExpression"] = e.SortExpression;
                subGetListTrxSuccess(grvListTrxSuccess.PageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV.grvListTrxSuccess_Sorting", ex.Message);
                throw ex;
            }
        }
    }
}
