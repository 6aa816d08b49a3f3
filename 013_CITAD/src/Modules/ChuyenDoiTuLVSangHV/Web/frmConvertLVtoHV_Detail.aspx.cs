/*
 * Walks a list of transaction message keys held in a CITADSession, shows each
 * TBLTRANSACTIONMSG_ORG record in a read-only detail form, and converts an eligible record by
 * replacing the first character of TRX_TYPE with "2", issuing a new MSG_KEY and setting PROCESS to
 * 3. Page_Load rebuilds the session list on every request; on first load it shows the first key or
 * clears the form. subShowRecord fills the visible controls and the hidden fields, then
 * subUpdateUI decides what can be edited. That depends on whether TRX_TYPE starts with "1" and on
 * the REINPUTITEMS flags, which blank chosen fields so the user must type them again.
 * btnConvert_Click compares the retyped values with the stored row through fcnCheckInputItem. It
 * then runs fcnConVertLVErr2HV when ERR_STATUS is "0001", or otherwise fcnConvert, which first
 * copies the row into TBLLV2HV.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using System.Data.SqlClient;
using System.Data.Common;
using System.Data.OleDb;
using System.Globalization;
using System.Threading;
using System.Web.Services;
using System.Collections.Generic;

namespace CITAD.Modules.ChuyenDoiTuLVSangHV.Web
{
    public partial class frmConvertLVtoHV_Detail : System.Web.UI.Page
    {
        #region "Form Field"

        /// <summary>
        /// Session key for the list of message keys this page walks through; Page_Load passes it to
        /// CITADSession on every request, so every handler reads the same list.
        /// </summary>
        private const string C_arrID = "arrID_CHUYENDOILV2HV";
        /// <summary>
        /// Data modules shared by the display code: subShowRecord uses the service-list and
        /// pre-auth debit modules to choose the debit radio buttons.
        /// </summary>
        private TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
        private TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
        private TBLPRE_AUTH_DEBITXModule mdlTBLPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITXModule();
        /// <summary>
        /// Used by subShowRecord to turn the originating and receiving CI IDs into code and name.
        /// </summary>
        private TBLCI_LISTModule mdlTBLCI_LIST = new TBLCI_LISTModule();

        private CITAD.Common.PersonAs pPersonAs = CITAD.Common.PersonAs.Orign;
        /// <summary>
        /// Set at the start of each Page_Load and never null after that; navigation, conversion,
        /// the counter label and removal of missing records all depend on it.
        /// </summary>
        private CITAD.Common.CITADSession objCITADSession;

        #endregion " Form Field"

        #region Form Event

        /// <summary>
        /// Called only on the first, non-postback load. It attaches client-side key and blur
        /// handlers to the three CI code boxes and sets the characters each filtered textbox
        /// accepts.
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

                // An environment control value of "N" limits the relation number to digits. Any
                // other value also allows letters, hyphen and underscore.
                if ((CITAD.Common.clsCommon.fcnGetENVControl("RELATION_NO_FORMAT") == "N"))
                {
                    ftbRelation_No.ValidChars = "0123456789";
                }
                else
                {
                    ftbRelation_No.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ-_";
                }

                // The three CI code boxes accept the same set as the relation number's wider set,
                // plus space, dot, comma and parentheses.
                ftbRCI_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbO_Indirect_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbR_Indirect_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.fcnInitClientEvent", ex.Message);
                throw ex;
            }
        }
        #endregion " Form Event"

        #region "Business"

        /// <summary>
        /// Fills the service combo with the transaction types this login may use for the
        /// KiemTraLenhChuyenTien menu, narrowed to six service codes. Each value is a TRX_TYPE and
        /// each text is "SERV_CODE - name".
        /// </summary>
        private void subLoadCboServ_Code()
        {
            try
            {
                clsDAL objDAL = new clsDAL();
                string strTRX_TYPE = clsCommon.fcnGetTRX_TYPE_Access(((string)(Session["gstrLoginID"])), (int)CitadMenuID.KiemTraLenhChuyenTien);
                // Turns the comma list into the inside of a quoted IN list. For example "A,B"
                // becomes A','B, and the quotes added below give IN ('A','B').
                strTRX_TYPE = strTRX_TYPE.Replace(",", "','");
                // The display name comes from the Vietnamese column when the session language is
                // vi-VN and from the English column for any other language.
                string strCol = (Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E");

                string strSQL = "";
                // String concatenation is written differently for each database: + on MSSQL, || on
                // the others.
                if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    strSQL = " SELECT TRX_TYPE, SERV_CODE + ' - ' + " + strCol + " AS SERV_CODE_NAME ";
                }
                else
                {
                    strSQL = " SELECT TRX_TYPE, SERV_CODE || ' - ' || " + strCol + " AS SERV_CODE_NAME ";
                }
                strSQL += " FROM TBLSERVICE_LIST ";
                strSQL += " WHERE SERV_CODE IN ('LF','HF','HP','PA','HN','PN') ";
                strSQL += @" AND TRX_TYPE IN ('" + strTRX_TYPE + "') ";

                DataSet dtsTDS = objDAL.fcnExecQuery(strSQL);

                // Clears old items before binding. The placeholder is inserted after DataBind,
                // because binding replaces the item list and would remove it.
                cboServ_Code.Items.Clear();
                cboServ_Code.DataSource = dtsTDS;
                cboServ_Code.DataValueField = "TRX_TYPE";
                cboServ_Code.DataTextField = "SERV_CODE_NAME";
                cboServ_Code.DataBind();

                // The placeholder has an empty value, so a combo left on it never matches a stored
                // TRX_TYPE in fcnCheckInputItem.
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
                CITAD.Common.clsCommon.fcnWriteLogFile("KiemTraLenhChuyenTien.frmDetailConf.subLoadCboServ_Code", ex.Message);
                throw ex;
            }
        }


        /// <summary>
        /// Get phi giao dich
        /// </summary>
        private void subLoadCboFee_Flag()
        {
            cboFee_Flag.Items.Clear();

            TBLFEEModule objTBLFEEModule = new TBLFEEModule();
            List<TBLFEE> lstTBLFEE = objTBLFEEModule.GetAll();

            cboFee_Flag.DataValueField = "ID";

            if (Session["gstrLanguage"].ToString() == "vi-VN")
            {
                cboFee_Flag.DataTextField = "FEE_NAME_V";
            }
            else
            {
                cboFee_Flag.DataTextField = "FEE_NAME_E";
            }

            cboFee_Flag.DataSource = lstTBLFEE;
            cboFee_Flag.DataBind();

            cboFee_Flag.Items.Insert(0, new ListItem("", ""));
        }


        
        /// <summary>
        /// Converts the record keyed i_strMSG_KEY. It copies the row into TBLLV2HV, rewrites
        /// TRX_TYPE and MSG_KEY, marks it approved, recomputes the MAC, writes an audit row and
        /// then shows the record under its new key. It returns false if the copy fails, if the key
        /// update touches no row, or on any exception.
        /// </summary>
        private bool fcnConvert(string i_strMSG_KEY)
        {
            clsDAL objDAL = new clsDAL();
            TBLTRANSACTIONMSG_ORGModule tbltrx_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG tbltranMsgOrg;
            string sql = "";
            try
            {
                string strTRX_TYPE = "";
                string strSERV_CODE = "";
                string strNEW_MSG_KEY = "";
                string strTRX_DATE = "";
                // The date comes from txtDate, which subShowRecord filled from the record's
                // TRX_DATE. The copy below and the new key both depend on that textbox still
                // holding the shown record's date.
                strTRX_DATE = clsCommon.subDateToString(txtDate.Text);
                #region "Luu 1 ban ghi vao bang TBLLV2HV"
                sql = "INSERT INTO TBLLV2HV ";
                // INSERT ... SELECT * needs TBLLV2HV to have the same columns, in the same order,
                // as TBLTRANSACTIONMSG_ORG. The date filter means a key with a different TRX_DATE
                // copies nothing and the method returns false.
                sql += "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE Msg_Key='" + i_strMSG_KEY.Replace("'", "''") + "'" +
                        " AND TRX_DATE='" + strTRX_DATE.Replace("'", "''") + "'";
                // The snapshot must succeed before the live row is changed. A zero count goes to
                // the log-and-false branch at the end.
                if (objDAL.ExecuteNonQuery(sql) > 0)
                {
                    #endregion

                    #region "Chinh sua ban ghi"

                    tbltranMsgOrg = tbltrx_ORGModule.GetById(i_strMSG_KEY);
                    // Keeps all of TRX_TYPE except its first character, which becomes "2". For
                    // example "1AB" becomes "2AB". subShowRecord later makes only types starting
                    // with "1" convertible, so a converted record becomes read-only.
                    strTRX_TYPE = "2" + tbltranMsgOrg.TRX_TYPE.Substring(1);
                    strSERV_CODE = "";
                    sql = "SELECT SERV_CODE FROM TBLSERVICE_LIST WHERE TRX_TYPE='" + strTRX_TYPE + "'";
                    // If several service rows share the new type, the last row read wins. If none
                    // match, SERV_CODE stays empty and is still passed to fcnCreateKey.
                    foreach (DataRow tbl in objDAL.fcnExecQuery(sql).Tables[0].Rows)
                    {
                        strSERV_CODE = tbl["SERV_CODE"].ToString();
                    }
                    // The new key is built from the service code and the characters at positions 2
                    // and 3 of the converted date string.
                    strNEW_MSG_KEY = clsCommon.fcnCreateKey(strSERV_CODE, strTRX_DATE.Substring(2, 2));

                    string strMSGLog = "";
                    // One statement changes the key, the type and PROCESS (to 3) together, still
                    // matching on the old key.
                    sql = "UPDATE TBLTRANSACTIONMSG_ORG SET MSG_KEY='" + strNEW_MSG_KEY + "',TRX_TYPE='" + strTRX_TYPE + "', PROCESS='3' ";
                    sql += "WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "'";
                    //Chuyen giao dich sang trang thai duyet
                    if (objDAL.ExecuteNonQuery(sql) > 0)
                    {
                        strMSGLog = "Chuyển đổi LV sang HV thành công";
                        // APPR_TIME joins the form's date string with the server's current HHmmss.
                        // APPR_ID is the session login.
                        sql = "UPDATE TBLTRANSACTIONMSG_ORG SET ERR_STATUS='1000',APPR_ID='" + (string)Session["gstrLoginID"] + "',APPR_TIME='" + strTRX_DATE.Replace("'", "''") + DateTime.Now.ToString("HHmmss") + "' , MSG_REASON='" + strMSGLog + "' ";
                        sql += "WHERE MSG_KEY='" + strNEW_MSG_KEY + "'";
                        objDAL.ExecuteNonQuery(sql);

                        // The row is reloaded after both updates, so the message text and MAC are
                        // built from the new key, type, process and status.
                        tbltranMsgOrg = tbltrx_ORGModule.GetById(strNEW_MSG_KEY);
                        string strMSG = clsCommon.fcnMakeMessage(tbltranMsgOrg);
                        // The MAC takes the rebuilt message, the status and process, and the
                        // APPR_IN_ID and APPR_IN_TIME values; PROCESS.Value throws if PROCESS is
                        // null.
                        tbltranMsgOrg.MAC = clsCommon.fcnCreateMAC(strMSG, tbltranMsgOrg.TRX_STATUS, tbltranMsgOrg.PROCESS.Value, tbltranMsgOrg.APPR_IN_ID, tbltranMsgOrg.APPR_IN_TIME);
                        tbltrx_ORGModule.Save(tbltranMsgOrg);

                        //Ghi vao bang chi tiet
                        string strID = clsCommon.fcnCreateID("TBLTRANSACTIONMSG_AUDIT");
                        bool res = false;
                        // Reloaded after Save so the audit row records the MAC that was just
                        // saved.
                        tbltranMsgOrg = tbltrx_ORGModule.GetById(strNEW_MSG_KEY);

                        // Writes the audit row with the fixed action code 11. O_CI_ID.Value and
                        // PROCESS.Value throw when null, which sends control to the catch after
                        // the database changes have already been made.
                        res = clsCommon.fcnAudit(long.Parse(strID), tbltranMsgOrg.ID, tbltranMsgOrg.O_CI_ID.Value
                                                            , (string)Session["gstrLoginID"]
                                                            , long.Parse("11")
                                                            , tbltranMsgOrg.TRX_DATE, tbltranMsgOrg.TRX_STATUS
                                                            , tbltranMsgOrg.MAC, tbltranMsgOrg.CONTENT, tbltranMsgOrg.MSG_REASON
                                                            , "", tbltranMsgOrg.PROCESS.Value, tbltranMsgOrg.SERIAL_NO, tbltranMsgOrg.TRX_DATE, tbltranMsgOrg.TRX_TYPE);
                        // A failed audit write is only logged with the serial number and MSG800;
                        // the conversion still counts as successful.
                        if (!res)
                        {
                            clsCommon.fcnWriteLogFileBankCode("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnConvert", tbltranMsgOrg.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                        }
                        // Shows the converted record. That adds the new key to the session list,
                        // and the old key is removed afterwards, so the list keeps its length. The
                        // counter label is set inside subShowRecord, before the old key is
                        // removed. If the new type is not in the user's access list, MORG100 is
                        // shown but true is still returned.
                        subShowRecord(strNEW_MSG_KEY);
                        objCITADSession.Remove(i_strMSG_KEY);
                        return true;
                    }
                    else
                    {
                        // The key update touched no row. The failed statement goes to the log, and
                        // the original row is marked with ERR_STATUS "0001". In this flow that
                        // status is written only after the TBLLV2HV copy succeeded, and
                        // btnConvert_Click then sends the next attempt to fcnConVertLVErr2HV,
                        // which skips the copy.
                        strMSGLog = "Lỗi trùng MSG_KEY: " + sql;
                        sql = "UPDATE TBLTRANSACTIONMSG_ORG SET ERR_STATUS='0001'" +
                            ",APPR_ID='" + (string)Session["gstrLoginID"] + "'" +
                            ",APPR_TIME='" + strTRX_DATE.Replace("'", "''") + DateTime.Now.ToString("HHmmss") + "'" +
                            ", MSG_REASON='Lỗi trùng MSG_KEY' ";
                        sql += "WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "'";
                        objDAL.ExecuteNonQuery(sql);
                        clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnConvert", strMSGLog);
                        return false;
                    }
                    #endregion
                }
                else
                {
                    clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnConvert", sql);
                    return false;
                }
            }
            catch (Exception ex)
            {
                // Any exception, including a missing row, ends in false with nothing logged.
                // Statements already run are not undone here.
                return false;
            }
        }

        /// <summary>
        /// Doi giao dich tu LV sang HV, giao dich loi
        /// </summary>
        private bool fcnConVertLVErr2HV(string i_strMSG_KEY)
        {
            clsDAL objDAL = new clsDAL();
            TBLTRANSACTIONMSG_ORGModule tbltrx_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG tbltranMsgOrg;
            string sql = "";
            try
            {
                string strTRX_TYPE = "";
                string strSERV_CODE = "";
                string strNEW_MSG_KEY = "";
                string strTRX_DATE = "";
                // Depends on txtDate still holding the shown record's date, exactly as in
                // fcnConvert.
                strTRX_DATE = clsCommon.subDateToString(txtDate.Text);

                #region "Chinh sua ban ghi"

                tbltranMsgOrg = tbltrx_ORGModule.GetById(i_strMSG_KEY);
                // Same rule as fcnConvert: the first character of TRX_TYPE becomes "2". If no
                // service row matches, the key is built from an empty service code.
                strTRX_TYPE = "2" + tbltranMsgOrg.TRX_TYPE.Substring(1);
                strSERV_CODE = "";
                sql = "SELECT SERV_CODE FROM TBLSERVICE_LIST WHERE TRX_TYPE='" + strTRX_TYPE + "'";
                foreach (DataRow tbl in objDAL.fcnExecQuery(sql).Tables[0].Rows)
                {
                    strSERV_CODE = tbl["SERV_CODE"].ToString();
                }
                strNEW_MSG_KEY = clsCommon.fcnCreateKey(strSERV_CODE, strTRX_DATE.Substring(2, 2));

                string strMSGLog = "";
                sql = "UPDATE TBLTRANSACTIONMSG_ORG SET MSG_KEY='" + strNEW_MSG_KEY + "',TRX_TYPE='" + strTRX_TYPE + "', PROCESS='3' ";
                sql += "WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "'";
                //Chuyen giao dich sang trang thai duyet
                if (objDAL.ExecuteNonQuery(sql) > 0)
                {
                    strMSGLog = "Chuyển đổi LV sang HV thành công";
                    sql = "UPDATE TBLTRANSACTIONMSG_ORG SET ERR_STATUS='1000',APPR_ID='" + (string)Session["gstrLoginID"] + "',APPR_TIME='" + strTRX_DATE.Replace("'", "''") + DateTime.Now.ToString("HHmmss") + "' , MSG_REASON='" + strMSGLog + "' ";
                    sql += "WHERE MSG_KEY='" + strNEW_MSG_KEY + "'";
                    objDAL.ExecuteNonQuery(sql);

                    tbltranMsgOrg = tbltrx_ORGModule.GetById(strNEW_MSG_KEY);
                    string strMSG = clsCommon.fcnMakeMessage(tbltranMsgOrg);
                    // The MAC is rebuilt from the reloaded row, so it reflects the new key, type
                    // and approved status.
                    tbltranMsgOrg.MAC = clsCommon.fcnCreateMAC(strMSG, tbltranMsgOrg.TRX_STATUS, tbltranMsgOrg.PROCESS.Value, tbltranMsgOrg.APPR_IN_ID, tbltranMsgOrg.APPR_IN_TIME);
                    tbltrx_ORGModule.Save(tbltranMsgOrg);

                    //Ghi vao bang chi tiet
                    string strID = clsCommon.fcnCreateID("TBLTRANSACTIONMSG_AUDIT");
                    bool res = false;
                    tbltranMsgOrg = tbltrx_ORGModule.GetById(strNEW_MSG_KEY);

                    // A failed audit write is only logged, as in fcnConvert; a null O_CI_ID or
                    // PROCESS throws and leads to false.
                    res = clsCommon.fcnAudit(long.Parse(strID), tbltranMsgOrg.ID, tbltranMsgOrg.O_CI_ID.Value
                                                        , (string)Session["gstrLoginID"]
                                                        , long.Parse("11")
                                                        , tbltranMsgOrg.TRX_DATE, tbltranMsgOrg.TRX_STATUS
                                                        , tbltranMsgOrg.MAC, tbltranMsgOrg.CONTENT, tbltranMsgOrg.MSG_REASON
                                                        , "", tbltranMsgOrg.PROCESS.Value, tbltranMsgOrg.SERIAL_NO, tbltranMsgOrg.TRX_DATE, tbltranMsgOrg.TRX_TYPE);
                    if (!res)
                    {
                        clsCommon.fcnWriteLogFileBankCode("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnConvert", tbltranMsgOrg.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                    }
                    // Shows the record under its new key, then removes the old key from the
                    // session list.
                    subShowRecord(strNEW_MSG_KEY);
                    objCITADSession.Remove(i_strMSG_KEY);
                    return true;
                }
                else
                {
                    strMSGLog = "Lỗi trùng MSG_KEY: " + sql;
                    sql = "UPDATE TBLTRANSACTIONMSG_ORG SET ERR_STATUS='0001'" +
                        ",APPR_ID='" + (string)Session["gstrLoginID"] + "'" +
                        ",APPR_TIME='" + strTRX_DATE.Replace("'", "''") + DateTime.Now.ToString("HHmmss") + "'" +
                        ", MSG_REASON='Lỗi trùng MSG_KEY' ";
                    // Marks the old key again with "0001" and the reason text, so a later retry
                    // comes back through this method.
                    sql += "WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "'";
                    objDAL.ExecuteNonQuery(sql);
                    clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnConvert", strMSGLog);
                    return false;
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Every exception yields false without a log entry.
                return false;
            }
        }

        /// <summary>
        /// Loads the record by key and displays it. When the key no longer exists, it drops the key
        /// from the session list, shows Trxmsg4 and clears the form.
        /// </summary>
        private void subShowRecord(string i_strMSG_KEY)
        {
            i_strMSG_KEY = i_strMSG_KEY.Trim();

            List<TBLTRANSACTIONMSG_ORG> lsttbltrx =
                new TBLTRANSACTIONMSG_ORGModule().GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "' ");

            // An empty result means the record was changed or removed since the list was built.
            if (lsttbltrx.Count == 0)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Error);
                subUpdateUI(CitadDBAction.INPUT);
                return;
            }

            subShowRecord(lsttbltrx[0]);
        }

        /// <summary>
        /// Fills every control and hidden field from one record, then calls subUpdateUI with
        /// CONVERT or READONLY. It starts by clearing the form with INPUT, so nothing from the
        /// previous record remains.
        /// </summary>
        private void subShowRecord(TBLTRANSACTIONMSG_ORG tbltrx)
        {
            try
            {
                subUpdateUI(CitadDBAction.INPUT);
                // Records whose type is not in the user's access list are dropped from the session
                // list and reported with MORG100 and the relation number. The form stays cleared.
                if (!fcnIsSERVICE_CODE(tbltrx.TRX_TYPE))
                {
                    objCITADSession.Remove(tbltrx.ID);
                    MessageBox1.Show("MORG100: " + clsCommon.fcnGetMessage("MORG100") + tbltrx.RELATION_NO, CITAD.Common.MessageBoxType.Error);
                    return;
                }

                // Adds the key to the session list. hidMsg_Key is the value btnConvert_Click and
                // the Next and Previous buttons later read back.
                objCITADSession.Add(tbltrx.ID);
                hidMsg_Key.Value = tbltrx.ID;

                // Concatenating with "" turns null into "", so this pattern skips null and empty
                // values alike, including nullable numbers.
                if ((tbltrx.TRX_TYPE + "") != "")
                {
                    cboServ_Code.SelectedValue = tbltrx.TRX_TYPE;
                    hidTrx_Type.Value = tbltrx.TRX_TYPE;
                }

                txtRelation_No.Text = tbltrx.RELATION_NO;

                if ((tbltrx.O_CI_ID + "") != "")
                {
                    hidO_CI_ID.Value = tbltrx.O_CI_ID.ToString();
                    TBLCI_LIST tblCI_List = mdlTBLCI_LIST.GetById(tbltrx.O_CI_ID.Value);
                    txtOCI_Code.Text = tblCI_List.CI_CODE;
                    lblOCI_Name.Text = tblCI_List.CI_NAME;
                }

                if ((tbltrx.TRX_DATE + "") != "")
                {
                    hidTrx_Date.Value = tbltrx.TRX_DATE;
                    // txtDate holds dd/MM/yyyy text, and both conversion methods read the date
                    // back from it.
                    txtDate.Text = clsCommon.fcnShortDateExact(tbltrx.TRX_DATE).ToString("dd/MM/yyyy");
                }

                if ((tbltrx.CREATE_TIME + "") != "")
                {
                    txtTime.Text = clsCommon.fcnDateExact(tbltrx.CREATE_TIME).ToString("HH:mm:ss");
                }

                if ((tbltrx.R_CI_ID + "") != "")
                {
                    hidR_CI_ID.Value = tbltrx.R_CI_ID.ToString();
                    TBLCI_LIST tblCI_List = mdlTBLCI_LIST.GetById(tbltrx.R_CI_ID.Value);
                    txtRCI_Code.Text = tblCI_List.CI_CODE;
                    lblRCI_Name.Text = tblCI_List.CI_NAME;
                    // The CI name is also kept in a hidden field.
                    hidlblRCI_Name.Value = lblRCI_Name.Text;
                }
                // The user box shows whoever acted at the current stage. PROCESS 1 or 2 shows
                // ORIG_ID, 3 or 4 shows CONFIRM_ID, and any other value, null included, shows
                // APPR_ID.
                txtUser_ID.Text = (string)Session["gstrLoginID"];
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
                    hidSD_Time.Value = tbltrx.SD_TIME;
                    txtDisplaySDTime.Text = clsCommon.fcnDateExact(tbltrx.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }
                hidTrx_Status.Value = tbltrx.TRX_STATUS;
                txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(tbltrx.ID, "TBLTRANSACTIONMSG_ORG");
                txtSD_Name.Text = tbltrx.SD_NAME;
                txtSD_Code.Text = tbltrx.SD_CODE;
                txtSD_ADDR.Text = tbltrx.SD_ADDR;
                txtSD_ACCNT.Text = tbltrx.SD_ACCNT;

                if ((tbltrx.O_INDIRECT_ID + "") != "")
                {
                    hidO_Indirect_ID.Value = tbltrx.O_INDIRECT_ID.ToString();
                    TBLCI_LIST objTBLCI_LIST = new TBLCI_LISTModule().GetById(tbltrx.O_INDIRECT_ID.Value);
                    txtO_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblO_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;
                    hidlblO_Indirect_Name.Value = lblO_Indirect_Name.Text;
                }
                txtSD_Indentify.Text = tbltrx.SD_IDENTIFY;
                txtRV_Name.Text = tbltrx.RV_NAME;
                // RV_CODE is looked up as a CI code. On a match the list's code and name are
                // shown; otherwise the raw code is shown with an empty name.
                if (tbltrx.RV_CODE != null)
                {
                    TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                    List<TBLCI_LIST> lstTBLCI_LIST = objTBLCI_LISTModule.GetByQueryString(@"FROM TBLCI_LIST WHERE CI_CODE = '" + tbltrx.RV_CODE.Replace("'", "''") + @"'");
                    if (lstTBLCI_LIST.Count > 0)
                    {
                        TBLCI_LIST objTBLCI_LIST = lstTBLCI_LIST[0];
                        txtRV_Code.Text = objTBLCI_LIST.CI_CODE;
                        lblRV_Code_Name.Text = objTBLCI_LIST.CI_NAME;
                    }
                    else
                    {
                        txtRV_Code.Text = tbltrx.RV_CODE;
                        lblRV_Code_Name.Text = "";
                    }
                }
                txtRV_ADDR.Text = tbltrx.RV_ADDR;
                txtRV_ACCNT.Text = tbltrx.RV_ACCNT;

                if ((tbltrx.R_INDIRECT_ID + "") != "")
                {
                    hidR_Indirect_ID.Value = tbltrx.R_INDIRECT_ID.ToString();
                    TBLCI_LIST objTBLCI_LIST = new TBLCI_LISTModule().GetById(tbltrx.R_INDIRECT_ID.Value);
                    txtR_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblR_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;
                    hidlblR_Indirect_Name.Value = lblR_Indirect_Name.Text;
                }

                txtRV_Indentify.Text = tbltrx.RV_IDENTIFY;
                txtTax_Code.Text = tbltrx.TAX_CODE;
                txtReference.Text = tbltrx.REFERENCE;
                txtContent.Text = tbltrx.CONTENT;

                if ((tbltrx.OPERT1 + "") != "")
                {
                    txtOPRT1.Text = tbltrx.OPERT1;
                    lblDisplay_OP1.Text = clsCommon.fcnGetOperationName(tbltrx.OPERT1, 1);
                }

                if ((tbltrx.OPERT2 + "") != "")
                {
                    txtOPRT2.Text = tbltrx.OPERT2;
                    // An OPERT2 that is not in TBLOPERATION2 is treated as a transaction-type id,
                    // and REFERENCE is split by fixed positions into the interbank fields.
                    // txtReference is cleared because its content is shown split up.
                    TBLOPERATION2 objTBLOPERATION2 = new TBLOPERATION2Module().GetById(txtOPRT2.Text.Trim());
                    if(objTBLOPERATION2 == null)
                    {
                        txtReference.Text = "";
                        string sReference = tbltrx.REFERENCE;

                        // The first eight characters are read as ddMMyyyy and shown as dd/MM/yyyy,
                        // with slashes inserted after positions 2 and 4. For example "DDMMYYYY"
                        // becomes "DD/MM/YYYY".
                        string sTrxDate = sReference.Substring(0, 8);
                        dtpTRX_Date.Text = sTrxDate.Substring(0, 2) + "/" + sTrxDate.Substring(2, 2) + "/" + sTrxDate.Substring(4, 4);
                        TBLTRX_TYPEModule tblTRX_TYPEModule = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE tblTRX_TYPE = tblTRX_TYPEModule.GetById(tbltrx.OPERT2);
                        // Filling txtTrxType is what later makes the interbank fieldset visible.
                        // The name shown follows the session language: English for en-US,
                        // Vietnamese otherwise.
                        txtTrxType.Text = tblTRX_TYPE.ID;
                        if (Session["gstrLanguage"].ToString() == ("en-US"))
                        {
                            lblTrxType.Text = tblTRX_TYPE.NAME_E;
                        }
                        else
                        {
                            lblTrxType.Text = tblTRX_TYPE.NAME_V;
                        }
                        lblDisplay_OP2.Text = lblTrxType.Text;

                        // Characters 8 to 12 go to txtLaiSuat and characters 13 to 16 go to
                        // txtKyHan. REFERENCE must be at least 19 characters long, or a Substring
                        // here or below throws.
                        txtLaiSuat.Text = sReference.Substring(8, 5);
                        txtKyHan.Text = sReference.Substring(13, 4);
                        
                        TBLCURRENCYModule tblCURRENCYModule = new TBLCURRENCYModule();
                        // Characters 17 and 18 are the currency id; an unknown id leaves
                        // tblCURRENCY null.
                        TBLCURRENCY tblCURRENCY = tblCURRENCYModule.GetById(sReference.Substring(17, 2));
                        txtCurrency2.Text = tblCURRENCY.ID;
                        lblCurrency.Text = tblCURRENCY.CURRENCY;

                        // Only type "902" has a trailing segment: everything from position 19
                        // onward is a valuable-papers id.
                        if (tblTRX_TYPE.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule tblVALUABLE_PAPERSModule = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS tblVALUABLE_PAPERS = tblVALUABLE_PAPERSModule.GetById(sReference.Substring(19, sReference.Length - 19));
                            txtValuablePapers.Text = tblVALUABLE_PAPERS.ID;
                            if (Session["gstrLanguage"].ToString() == ("en-US"))
                            {
                                lblValuablePapers.Text = tblVALUABLE_PAPERS.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = tblVALUABLE_PAPERS.NAME_V;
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

                if ((tbltrx.FEE_CI_ID + "") != "")
                {
                    hidFeeCI_ID.Value = tbltrx.FEE_CI_ID.ToString();
                    TBLCI_LIST tblCI_List = new TBLCI_LISTModule().GetById(tbltrx.FEE_CI_ID.Value);
                    txtFeeCICode.Text = tblCI_List.CI_CODE;
                    lblFeeCIName.Text = tblCI_List.CI_NAME;
                }

                // Hidden fields carry the record's technical values across postbacks; subUpdateUI
                // clears them with INPUT.
                hidTAD_ID.Value = tbltrx.TAD_ID;
                hidMAC.Value = tbltrx.MAC;
                hidMsg_Type.Value = tbltrx.MSG_TYPE;
                hidInput_Type.Value = tbltrx.INPUT_TYPE;
                hidE_Sign.Value = tbltrx.E_SIGN;
                hidProcess.Value = tbltrx.PROCESS.ToString();

                // The combo text is "SERV_CODE - name", so its first two characters are the
                // service code. Only PA and HP records look for a linked pre-auth debit record by
                // original date, serial number and originating CI.
                switch (cboServ_Code.SelectedItem.Text.Substring(0, 2))
                {
                    case "PA":
                    case "HP":
                        {
                            string strSQL = "";

                            strSQL += " FROM TBLPRE_AUTH_DEBITX ";
                            strSQL += " WHERE TRX_DATE_ORG = '" + tbltrx.TRX_DATE + @"' ";
                            strSQL += @"     AND SERIAL_NO_ORG = '" + tbltrx.SERIAL_NO + @"' ";
                            strSQL += @"     AND O_CI_ID_ORG = " + tbltrx.O_CI_ID.ToString();

                            List<TBLPRE_AUTH_DEBITX> lstObj = mdlTBLPRE_AUTH_DEBITX.GetByQueryString(strSQL);
                            if (lstObj.Count > 0)
                            {
                                TBLPRE_AUTH_DEBITX tblTBLPRE_AUTH_DEBITX = lstObj[0];

                                TBLSERVICE_LIST tblSERVICE_LIST = mdlTBLSERVICE_LIST.GetById(tblTBLPRE_AUTH_DEBITX.TRX_TYPE);
                                // The linked record's service code sets the radio buttons: LU or
                                // HU mark Reject, LA or HA mark Accept. Any other code leaves both
                                // radios as they were.
                                switch (tblSERVICE_LIST.SERV_CODE)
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

                                txtReject_Reason.Text = tblTBLPRE_AUTH_DEBITX.REJECT_REASON + "";
                                // The debit fieldset is shown only when a linked record exists.
                                // INPUT hid it at the start.
                                fdsDebit.Visible = true;
                            }
                            break;
                        }
                }

                // Shows the one-based position over the list size; for example the third of five
                // keys shows "3/5".
                lblTongSo.Text = objCITADSession.IndexOf(tbltrx.ID) + 1 + "/" + objCITADSession.Count;

                // Only types starting with "1" can be converted. Converted rows start with "2", so
                // they open read-only with the button disabled.
                CitadDBAction action = CitadDBAction.READONLY;
                if (tbltrx.TRX_TYPE.Substring(0, 1) == "1")
                {
                    action = CitadDBAction.CONVERT;
                }

                // A non-integer AMOUNT shows MSG100 with the serial number and amount, and forces
                // read-only even when the type would allow conversion.
                if (!CITAD.Common.CitadRegex.IsInteger(tbltrx.AMOUNT))
                {
                    string warningMsg = tbltrx.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG100") + ") " + tbltrx.AMOUNT;
                    MessageBox1.Show(warningMsg, CITAD.Common.MessageBoxType.Error);
                    action = CitadDBAction.READONLY;
                }

                subUpdateUI(action);

                // txtTrxType is filled only by the REFERENCE-parsing branch above, so the
                // interbank fieldset appears only for records that went through it.
                if (!String.IsNullOrEmpty(txtTrxType.Text.Trim()))
                {
                    fdsInterbankMarket.Visible = true;
                    lblMaKH.Enabled = true;
                }
                else
                {
                    fdsInterbankMarket.Visible = false;
                    lblMaKH.Enabled = false;
                }


            }
            catch (Exception ex)
            {
                // Logs and rethrows, so callers such as fcnConvert and Page_Load handle the
                // failure in their own catch.
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.subShowRecord", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Display modes given to subUpdateUI.
        /// </summary>
        private enum CitadDBAction
        {
            CONVERT,
            READONLY,
            INPUT,
            RETURNED
        }

        /// <summary>
        /// Works in two passes. The first switch sets the convert button and, for INPUT, clears
        /// every data field and hidden field. The second switch decides which re-input fields are
        /// editable, in what tab order, and where focus goes.
        /// </summary>
        private void subUpdateUI(CitadDBAction actionID)
        {
            try
            {
                switch (actionID)
                {
                    case CitadDBAction.CONVERT:
                        btnConvert.Enabled = true;
                        break;
                    case CitadDBAction.READONLY:
                        btnConvert.Enabled = false;
                        break;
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

                        fdsInterbankMarket.Visible = false;
                        lblRV_Code_Name.Text = "";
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
                        // With no record shown, the counter reads 0 over the list size.
                        lblTongSo.Text = "0" + "/" + objCITADSession.Count;
                        // INPUT leaves the button enabled. subShowRecord always follows INPUT with
                        // CONVERT or READONLY, and that call settles the button.
                        btnConvert.Enabled = true;
                        break;
                }

                // Re-input fields get consecutive tab indexes from 2 upward, in flag order. For
                // example, with flags "10100" the service combo gets 2, the amount gets 3, and
                // focus goes to the combo.
                short styleOrder = 2;
                switch (actionID)
                {
                    case CitadDBAction.CONVERT:
                        {
                            // Each of the five flag positions (service, receiving CI, amount,
                            // originating indirect CI, receiving indirect CI) that holds "1"
                            // blanks the shown value and unlocks the field. fcnCheckInputItem then
                            // checks the retyped value. If the setting has fewer than five
                            // characters, the empty string makes Substring throw and the error is
                            // rethrown.
                            string strREINPUTITEMS = fcnGetREINPUTITEMS();
                            string strFocus = "";

                            if (strREINPUTITEMS.Substring(0, 1) == "1")
                            {
                                cboServ_Code.Enabled = true;
                                // The combo is reset so the user must pick the service type again.
                                cboServ_Code.SelectedIndex = -1;
                                cboServ_Code.TabIndex = styleOrder++;
                                strFocus = cboServ_Code.ClientID;
                            }

                            if (strREINPUTITEMS.Substring(1, 1) == "1")
                            {
                                txtRCI_Code.Text = "";
                                lblRCI_Name.Text = "";
                                hidR_CI_ID.Value = "";
                                txtRCI_Code.TabIndex = styleOrder++;
                                txtRCI_Code.ReadOnly = false;
                                // Focus goes to the first field unlocked, checked in flag order.
                                if (strFocus == "")
                                {
                                    strFocus = txtRCI_Code.ClientID;
                                }
                            }

                            if (strREINPUTITEMS.Substring(2, 1) == "1")
                            {
                                txtAmount.Text = "";
                                txtAmount.ReadOnly = false;
                                txtAmount.TabIndex = styleOrder++;
                                if (strFocus == "")
                                {
                                    strFocus = txtAmount.ClientID;
                                }
                            }

                            if (strREINPUTITEMS.Substring(3, 1) == "1")
                            {
                                txtO_Indirect_Code.Text = "";
                                lblO_Indirect_Name.Text = "";
                                hidO_Indirect_ID.Value = "";
                                txtO_Indirect_Code.TabIndex = styleOrder++;
                                txtO_Indirect_Code.ReadOnly = false;
                                if (strFocus == "")
                                {
                                    strFocus = txtO_Indirect_Code.ClientID;
                                }
                            }

                            if (strREINPUTITEMS.Substring(4, 1) == "1")
                            {
                                txtR_Indirect_Code.Text = "";
                                lblR_Indirect_Name.Text = "";
                                hidR_Indirect_ID.Value = "";
                                txtR_Indirect_Code.TabIndex = styleOrder++;
                                txtR_Indirect_Code.ReadOnly = false;
                                if (strFocus == "")
                                {
                                    strFocus = txtR_Indirect_Code.ClientID;
                                }
                            }

                            if (strFocus != "")
                            {
                                ScriptManager1.SetFocus(strFocus);
                            }
                        }
                        break;
                    // Locks all five re-input fields, takes them out of the tab order and puts
                    // focus on the relation number box.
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
                    // Same locking as READONLY, and also resets the service combo.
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
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.subUpdateUI", ex.Message);
                throw ex;
            }
        }


        /// <summary>
        /// Finds a record by relation number, limited to the application-level CI ID and CI date,
        /// and shows the first match. A blank number does nothing.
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

                TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                string strSQL = " FROM TBLTRANSACTIONMSG_ORG ";
                strSQL += " WHERE O_CI_ID = " + (string)Application["gstrCI_ID"];
                strSQL += "   AND TRX_DATE = '" + (string)Application["gstrCI_Date"] + @"' ";
                strSQL += "   AND RELATION_NO = '" + i_strRELATION_NO.Replace("'", "''") + @"' ";
                List<TBLTRANSACTIONMSG_ORG> lsttbltrx = objTBLTRANSACTIONMSG_ORGModule.GetByQueryString(strSQL);
                if (lsttbltrx.Count > 0)
                {
                    subShowRecord(lsttbltrx[0]);
                    // After a match, focus moves to the service combo only when CONVERT re-enabled
                    // it.
                    if (cboServ_Code.Enabled == true)
                    {
                        ScriptManager1.SetFocus(cboServ_Code);
                    }
                }
                else
                {
                    // The form is cleared only when a record was on screen; the typed number is
                    // put back and VMSG4 is shown.
                    if (hidMsg_Key.Value.Length != 0)
                    {
                        subUpdateUI(CitadDBAction.INPUT);
                    }

                    txtRelation_No.Text = i_strRELATION_NO;
                    MessageBox1.Show("VMSG4: " + clsCommon.fcnGetMessage("VMSG4"), CITAD.Common.MessageBoxType.Error);
                    ScriptManager1.SetFocus(txtRelation_No);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.subGetTrxByRELATION_NO", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Returns the first five characters of the REINPUTITEMS setting, or "" when it is shorter.
        /// For example "110011" gives "11001".
        /// </summary>
        private static string fcnGetREINPUTITEMS()
        {
            try
            {
                string strREINPUTITEMS = "";
                string strENVValue = clsCommon.fcnGetENVControl("REINPUTITEMS");
                if (strENVValue.Length >= 5)
                {
                    strREINPUTITEMS = strENVValue.Substring(0, 5);
                }
                return strREINPUTITEMS;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnGetREINPUTITEMS", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Returns "" when the stored record passes every check, or else the message of the first
        /// failure. hidFocusControlName names the control to focus on. The checks run in this
        /// order: the record exists, OPERT1, OPERT2 and FEE_CI_ID are set, then each re-input flag
        /// in turn.
        /// </summary>
        private string fcnCheckInputItem(string i_strMSG_KEY)
        {
            try
            {
                hidFocusControlName.Value = "";
                TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                List<TBLTRANSACTIONMSG_ORG> lsttbltrx = objTBLTRANSACTIONMSG_ORGModule.GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "' ");
                if (lsttbltrx.Count == 0)
                {
                    // A vanished record is dropped from the session list, and the form is cleared
                    // before the Trxmsg4 message is returned.
                    objCITADSession.Remove(i_strMSG_KEY);
                    subUpdateUI(CitadDBAction.INPUT);
                    return clsCommon.fcnGetMessage("Trxmsg4");
                }

                TBLTRANSACTIONMSG_ORG tbltrx = lsttbltrx[0];

                if ((tbltrx.OPERT1 + "").Trim() == "")
                {
                    return clsCommon.fcnGetMessage("MSG501");
                }

                if ((tbltrx.OPERT2 + "").Trim() == "")
                {
                    return clsCommon.fcnGetMessage("MSG502");
                }

                if ((tbltrx.FEE_CI_ID + "").Trim() == "")
                {
                    return clsCommon.fcnGetMessage("MORG81");
                }

                string strREINPUTITEMS = fcnGetREINPUTITEMS();
                if (strREINPUTITEMS.Substring(0, 1) == "1")
                {
                    // The selected TRX_TYPE must equal the stored type exactly; the empty
                    // placeholder never matches.
                    if ((tbltrx.TRX_TYPE + "") != cboServ_Code.SelectedValue)
                    {
                        hidFocusControlName.Value = cboServ_Code.ClientID;
                        return clsCommon.fcnGetMessage("MORG70");
                    }
                }

                if (strREINPUTITEMS.Substring(1, 1) == "1")
                {
                    long lngCI_ID;
                    // The hidden ID set by the code lookup must parse and equal the stored
                    // R_CI_ID. An empty hidden field or a null stored ID fails with MORG71.
                    if ((long.TryParse(hidR_CI_ID.Value.Trim(), out lngCI_ID) && tbltrx.R_CI_ID == lngCI_ID) == false)
                    {
                        hidFocusControlName.Value = txtRCI_Code.ClientID;
                        return clsCommon.fcnGetMessage("MORG71");
                    }
                }

                if (strREINPUTITEMS.Substring(2, 1) == "1")
                {
                    // Separators are stripped and the number is parsed, and the box is rewritten
                    // with the plain number. For example "1,000,000" becomes "1000000", which must
                    // equal AMOUNT with any dots or commas removed.
                    string s_Amount = txtAmount.Text.Trim().Replace(@",", "").Replace(@".", "");
                    decimal dec_Amount = 0;
                    bool b_Amount = decimal.TryParse(s_Amount, out dec_Amount);

                    if (b_Amount)
                        txtAmount.Text = dec_Amount.ToString();

                    if ((tbltrx.AMOUNT + "") != txtAmount.Text.Trim().Replace(".", "").Replace(",", ""))
                    {
                        hidFocusControlName.Value = txtAmount.ClientID;
                        return clsCommon.fcnGetMessage("MORG72");
                    }
                }

                if (strREINPUTITEMS.Substring(3, 1) == "1")
                {
                    long lngCI_ID;
                    // Same rule for the originating indirect CI: the parsed hidden ID must equal
                    // O_INDIRECT_ID, or MORG73 is returned.
                    if ((long.TryParse(hidO_Indirect_ID.Value.Trim(), out lngCI_ID) && tbltrx.O_INDIRECT_ID == lngCI_ID) == false)
                    {
                        hidFocusControlName.Value = txtO_Indirect_Code.ClientID;
                        return clsCommon.fcnGetMessage("MORG73");
                    }
                }

                if (strREINPUTITEMS.Substring(4, 1) == "1")
                {
                    long lngCI_ID;
                    // Same rule for the receiving indirect CI, with MORG74 on a mismatch.
                    if ((long.TryParse(hidR_Indirect_ID.Value.Trim(), out lngCI_ID) && tbltrx.R_INDIRECT_ID == lngCI_ID) == false)
                    {
                        hidFocusControlName.Value = txtR_Indirect_Code.ClientID;
                        return clsCommon.fcnGetMessage("MORG74");
                    }
                }

                return "";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnCheckInputItem", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Tells whether the type appears in the access list for the KiemTraLenhChuyenTien menu.
        /// The test is a substring search on the raw comma-separated string.
        /// </summary>
        private bool fcnIsSERVICE_CODE(string i_strTRX_TYPE)
        {
            try
            {
                string strTRX_TYPE = clsCommon.fcnGetTRX_TYPE_Access(((string)(Session["gstrLoginID"])), (int)CitadMenuID.KiemTraLenhChuyenTien);
                if (strTRX_TYPE.Contains(i_strTRX_TYPE))
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnIsSERVICE_CODE", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Shows the key after the current one. When NextItem returns an empty string and the list
        /// is not empty, it falls back to the first key; an empty list leaves the form as it is.
        /// </summary>
        private void subNext()
        {
            try
            {
                string strMSG_KEY = objCITADSession.NextItem(hidMsg_Key.Value.Trim());
                if (strMSG_KEY.Length == 0 && objCITADSession.Count > 0)
                {
                    strMSG_KEY = objCITADSession.Item(0);
                }
                if (strMSG_KEY.Length > 0)
                {
                    subShowRecord(strMSG_KEY);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.subNext", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Shows the key before the current one. With no previous key it also falls back to the
        /// first key, not the last.
        /// </summary>
        private void subPrev()
        {
            try
            {
                string strMSG_KEY = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim());
                if (strMSG_KEY.Length == 0 && objCITADSession.Count > 0)
                {
                    strMSG_KEY = objCITADSession.Item(0);
                }
                if (strMSG_KEY.Length > 0)
                {
                    subShowRecord(strMSG_KEY);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.subPrev", ex.Message);
                throw ex;
            }
        }

        #endregion " Business"

        /// <summary>
        /// Runs on every request. It wires the message box to the script manager and rebuilds
        /// objCITADSession, which every later handler needs. The first request also fills the
        /// service combo, sets the client handlers and shows the first listed record, or an empty
        /// form.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;                
                MessageBox1.OnOKScript = "onMBoxOK_Click()";
                objCITADSession = new CITAD.Common.CITADSession(C_arrID);
                if (this.Page.IsPostBack == false)
                {                    
                    subLoadCboServ_Code();
                    
                    fcnInitClientEvent();

                    if (objCITADSession.Count > 0)
                    {
                        // The first key is loaded by ID and shown; subShowRecord then applies the
                        // access check and the edit rules.
                        TBLTRANSACTIONMSG_ORG tbltrx = new TBLTRANSACTIONMSG_ORGModule().GetById(objCITADSession.Item(0));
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
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.Page_Load", ex.Message);
                // Any failure during load is logged and reported as MSG001 instead of breaking the
                // page.
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        #region "Button Event"

        /// <summary>
        /// Redirects to the default page unless the login's menu access list contains page 27.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intPG_ID = 27;
                // The list is wrapped in commas so only whole entries match: "5,27,30" becomes
                // ",5,27,30," and contains ",27,", while an entry like "127" does not.
                string strMenuArray = "," + clsCommon.fcnGetMenuAccess(((string)(Session["gstrLoginID"]))) + ",";
                if (strMenuArray.Contains("," + intPG_ID + ",") == false)
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception ex)
            {
                // Any error in the access check also leads to the redirect.
                Response.Redirect("~/Default.aspx");
            }
        }

        /// <summary>
        /// Converts the record whose key is in hidMsg_Key, but only after fcnCheckInputItem accepts
        /// the retyped fields. A failed check shows its message, and nothing is changed.
        /// </summary>
        protected void btnConvert_Click(object sender, EventArgs e)
        {
            try
            {
                string strMSG_KEY = hidMsg_Key.Value.Trim();
                if (strMSG_KEY.Length > 0)
                {
                    string strResult = fcnCheckInputItem(strMSG_KEY);
                    if (strResult == "")
                    {
                        TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                        TBLTRANSACTIONMSG_ORG tbltrx = objTBLTRANSACTIONMSG_ORGModule.GetById(strMSG_KEY);
                        string sERR_STATUS = "";
                        // A null ERR_STATUS counts as an empty string, so it takes the normal
                        // fcnConvert path.
                        if (tbltrx.ERR_STATUS == null)
                            sERR_STATUS = "";
                        else
                            sERR_STATUS = tbltrx.ERR_STATUS.ToString();

                        // "0001" marks a row whose earlier key update failed after its TBLLV2HV
                        // copy; those rows retry without copying again.
                        if (sERR_STATUS == "0001")
                        {
                            if (fcnConVertLVErr2HV(strMSG_KEY))
                            {
                                MessageBox1.Show("Chuyển giao dịch từ LV sang HV thành công");
                            }
                            else
                            {
                                MessageBox1.Show("Có lỗi trong quá trình chuyển giao dịch từ LV sang HV");
                            }
                        }
                        else
                        {
                            if (fcnConvert(strMSG_KEY))
                            {
                                MessageBox1.Show("Chuyển giao dịch từ LV sang HV thành công");
                            }
                            else
                            {
                                MessageBox1.Show("Có lỗi trong quá trình chuyển giao dịch từ LV sang HV");
                            }
                        }
                    }
                    else
                    {
                        MessageBox1.Show(strResult);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.btnConvert_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }


        /// <summary>
        /// Errors from navigation are logged and shown as MSG001.
        /// </summary>
        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            try
            {
                subPrev();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.btnPrevios_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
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
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.btnNext_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Disposes the session list, then redirects to the list page. Passing false lets the
        /// request finish without aborting the thread.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            try
            {
                objCITADSession.Dispose();
                Response.Redirect("frmConvertLVtoHV.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.btnClose_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        #endregion

        #region "Textbox Event"

        /// <summary>
        /// Server-side lookup of the receiving CI by code. A match fills the name label and
        /// hidR_CI_ID and moves focus to the amount if it is editable.
        /// </summary>
        protected void txtRCI_Code_TextChanged(object sender, EventArgs e)
        {
            try
            {
                Label objCINameLabel = lblRCI_Name;
                TextBox objCICodeText = txtRCI_Code;
                HiddenField objCIIDHiddenField = hidR_CI_ID;

                // An empty code clears both name and ID, so a later re-input check on this field
                // fails.
                if (objCICodeText.Text.Trim().Length == 0)
                {
                    objCINameLabel.Text = "";
                    objCIIDHiddenField.Value = "";
                    return;
                }

                objCINameLabel.Text = "";
                TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                TBLCI_LIST objTBLCI_LIST = objTBLCI_LISTModule.GetByUniqueField("CI_CODE", objCICodeText.Text.Trim());

                if (objTBLCI_LIST != null)
                {
                    objCINameLabel.Text = objTBLCI_LIST.CI_NAME;
                    objCIIDHiddenField.Value = objTBLCI_LIST.ID.ToString();
                    if (txtAmount.ReadOnly == false)
                    {
                        ScriptManager1.SetFocus(txtAmount);
                    }
                }
                else
                {
                    // An unknown code shows IMPmsg11 in place of the name and clears the ID, which
                    // fcnCheckInputItem reports as MORG71.
                    objCINameLabel.Text = clsCommon.fcnGetMessage("IMPmsg11");
                    objCIIDHiddenField.Value = "";
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.txtRCI_Code_TextChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Same lookup for the originating indirect CI. A match moves focus to the receiving
        /// indirect box when it is editable.
        /// </summary>
        protected void txtO_Indirect_Code_TextChanged(object sender, EventArgs e)
        {
            try
            {
                Label objCINameLabel = lblO_Indirect_Name;
                TextBox objCICodeText = txtO_Indirect_Code;
                HiddenField objCIIDHiddenField = hidO_Indirect_ID;

                objCINameLabel.Text = "";

                if (objCICodeText.Text.Trim().Length == 0)
                {
                    objCINameLabel.Text = "";
                    objCIIDHiddenField.Value = "";
                    return;
                }
                TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                TBLCI_LIST objTBLCI_LIST = objTBLCI_LISTModule.GetByUniqueField("CI_CODE", objCICodeText.Text.Trim());

                if (objTBLCI_LIST != null)
                {
                    objCINameLabel.Text = objTBLCI_LIST.CI_NAME;
                    objCIIDHiddenField.Value = objTBLCI_LIST.ID.ToString();
                    if (txtR_Indirect_Code.ReadOnly == false)
                    {
                        ScriptManager1.SetFocus(txtR_Indirect_Code);
                    }
                }
                else
                {
                    objCINameLabel.Text = clsCommon.fcnGetMessage("IMPmsg11");
                    objCIIDHiddenField.Value = "";
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.txtO_Indirect_Code_TextChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Same lookup for the receiving indirect CI, with no focus change afterwards.
        /// </summary>
        protected void txtR_Indirect_Code_TextChanged(object sender, EventArgs e)
        {
            try
            {
                Label objCINameLabel = lblR_Indirect_Name;
                TextBox objCICodeText = txtR_Indirect_Code;
                HiddenField objCIIDHiddenField = hidR_Indirect_ID;

                objCINameLabel.Text = "";

                if (objCICodeText.Text.Trim().Length == 0)
                {
                    objCINameLabel.Text = "";
                    objCIIDHiddenField.Value = "";
                    return;
                }
                TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                TBLCI_LIST objTBLCI_LIST = objTBLCI_LISTModule.GetByUniqueField("CI_CODE", objCICodeText.Text.Trim());

                if (objTBLCI_LIST != null)
                {
                    objCINameLabel.Text = objTBLCI_LIST.CI_NAME;
                    objCIIDHiddenField.Value = objTBLCI_LIST.ID.ToString();
                }
                else
                {
                    objCINameLabel.Text = clsCommon.fcnGetMessage("IMPmsg11");
                    objCIIDHiddenField.Value = "";
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.txtR_Indirect_Code_TextChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        /// <summary>
        /// A non-blank relation number triggers a lookup; a blank one clears the form.
        /// </summary>
        protected void txtRelation_No_TextChanged(object sender, EventArgs e)
        {
            try
            {
                string strRELATION_NO = txtRelation_No.Text.Trim();
                if (strRELATION_NO.Length > 0)
                {
                    subGetTrxByRELATION_NO(strRELATION_NO);
                }
                else
                {
                    subUpdateUI(CitadDBAction.INPUT);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.txtRelation_No_TextChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
        }

        #endregion

        #region "Webservice"

        /// <summary>
        /// Page method for client script: returns { id, name } for a CI code that is in use. On
        /// failure the id is empty and the second slot holds a message. When i_strDirect is "1" the
        /// CI must also have DIRECT_TYPE "1", or MSG512 is returned. An unknown code returns
        /// MSG510, and a blank code returns two empty strings.
        /// </summary>
        [WebMethod]
        public static String[] fcnGetCI(String i_strCI_Code, String i_strDirect)
        {
            try
            {
                String[] strResult = new String[] { "", "" };
                if (i_strCI_Code.Trim().Length > 0)
                {
                    TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                    string strSQL = " FROM TBLCI_LIST WHERE USED = 'U' ";
                    strSQL += " AND CI_CODE ='" + i_strCI_Code.Trim().Replace("'", "''") + "'";
                    List<TBLCI_LIST> lstTBLCI_LIST = objTBLCI_LISTModule.GetByQueryString(strSQL);
                    if (lstTBLCI_LIST.Count > 0)
                    {
                        TBLCI_LIST objTBLCI_LIST = lstTBLCI_LIST[0];
                        if (i_strDirect == "1" && objTBLCI_LIST.DIRECT_TYPE != "1")
                        {
                            // A static method has no page instance, so the language comes from
                            // HttpContext.Current.Session.
                            strResult[1] = clsCommon.fcnGetMessage("MSG512", ((string)(HttpContext.Current.Session["gstrLanguage"])));
                        }
                        else
                        {
                            strResult[0] = objTBLCI_LIST.ID.ToString();
                            strResult[1] = objTBLCI_LIST.CI_NAME;
                        }
                    }
                    else
                    {
                        strResult[1] = clsCommon.fcnGetMessage("MSG510", ((string)(HttpContext.Current.Session["gstrLanguage"])));
                    }
                }
                return strResult;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ChuyenDoiTuLVSangHV.frmConvertLVtoHV_Detail.fcnGetCI", ex.Message);
                // Internal errors are logged, and only the generic MSG001 text reaches the caller.
                throw new Exception(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        #endregion

        /// <summary>
        /// Sets the thread's culture and UI culture from the session language before controls are
        /// processed. If no language is stored, the defaults stay. An unknown culture name throws,
        /// and that is rethrown as a plain Exception with the same message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string lang = ((string)(Session["gstrLanguage"]));
                    CultureInfo ci = new CultureInfo(lang);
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
