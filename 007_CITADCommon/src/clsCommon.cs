/*
 * Turns stored transaction rows into readable status text and looks up reference data by code or
 * id. fcnGetStatus_S_Trx and fcnGetStatus_R_Trx read TRX_STATUS, PROCESS and RESPONSE_CODE for a
 * message key from a table the caller names. From the key prefix and the process value they build
 * the text from one of three sources: the generic process text of fcnGetStatus, a "code:
 * description" pair from fcnGetReponseDescription, or a localized message from fcnGetMessage. Some
 * branches append a MSG_REASON read from a related table. The lookup helpers build query strings
 * with quoted values escaped by fcnEscapeSql, and pick English or Vietnamese text by comparing the
 * current culture name with CitadLanguage constants. Most methods write errors to fcnWriteLogFile
 * and rethrow; the defaulting fcnGetENVControl overload logs and returns an empty string instead.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using CITAD;
using CITAD.Data;
using CITAD.Core.Domain;
using System.Web;
using System.Web.UI;
using CITAD.MaHoa;
using System.Globalization;
using System.Resources;
namespace CITAD.Common
{
    public partial class clsCommon
    {
        /// <summary>
        /// Nhan doi dau nhay don de dua gia tri vao cau lenh truy van
        /// </summary>
        private static string fcnEscapeSql(string strValue)
        {
            // A null value stays null, and C# string concatenation treats null as empty, so a null
            // key ends up as the literal '' in the query.
            if (strValue == null)
                return null;
            // Each single quote is doubled so that SQL reads it as a character inside the literal.
            // For example, O'Neil becomes O''Neil, and the query matches the stored value O'Neil.
            return strValue.Replace("'", "''");
        }

        /// <summary>
        /// Lay ve status cua trx
        /// </summary>
        /// <param name="strMsgKey">Ma trx</param>
        /// <param name="strTableName">Ten bang lam viec</param>
        public static string fcnGetStatus_S_Trx(string strMsgKey, string strTableName)
        {
            try
            {

                // Each call creates its own data-access object and its own DataSet. Nothing is
                // cached between calls, so every status request runs fresh queries.
                clsDAL objDAL = new clsDAL();
                DataSet ds = new DataSet();

                // -- Xu ly chi tiet trang thai cua Msg
                string strSQL = "";
                // These defaults decide the result when no row is found. The status, response code
                // and reason text start empty, and the process value starts at 0.
                string strStatusMsg = "";
                string strTrxStatus = "";
                string strResponse_Code = "";
                Int64 intProcess = 0;

                // The first two characters of the key choose the branch of the switch below. A key
                // shorter than two characters makes Substring throw, and the catch block logs that
                // exception and rethrows it.
                string strPreFix = strMsgKey.Substring(0, 2);

                // The table name is placed into the query exactly as the caller passes it. Only
                // the key value is quoted and escaped, so the caller must pass a table that has
                // MSG_KEY, TRX_STATUS, RESPONSE_CODE and PROCESS columns.
                strSQL = "SELECT " + " TRX_STATUS," + " RESPONSE_CODE," + " PROCESS" + " FROM " + strTableName + " WHERE MSG_KEY = '" + fcnEscapeSql(strMsgKey) + "'";
                ds = objDAL.fcnExecQuery(strSQL);
                // If no row matches, the switch still runs with an empty TRX_STATUS, an empty
                // RESPONSE_CODE and PROCESS 0. For most branches no process case applies, and the
                // method returns an empty string.
                if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
                {

                    strTrxStatus = ds.Tables[0].Rows[0]["TRX_STATUS"].ToString();
                    // PROCESS must hold a number. Convert.ToInt64 throws on a database NULL, and
                    // that exception goes to the catch block.
                    intProcess = Convert.ToInt64(ds.Tables[0].Rows[0]["PROCESS"]);
                    strResponse_Code = ds.Tables[0].Rows[0]["RESPONSE_CODE"].ToString();

                }

                // ToUpper makes the prefix match here case-insensitive. For example, a key
                // starting "rc" takes the RC branch.
                switch (strPreFix.ToUpper())
                {
                    case "RC":
                        // In the RC branch, processes 1, 2, 3, 5, 7 and 8 give the generic text.
                        // Processes 4 and 6 add the recovery reason, and 9 and 14 show the
                        // response code. Any other process value leaves the result empty.
                        switch (intProcess)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 5:
                            case 7:
                            case 8:
                                strStatusMsg = fcnGetStatus(intProcess);
                                break;
                            case 4:
                            case 6:
                                TBLRECOVERYModule objRecovery = new TBLRECOVERYModule();
                                // Only the first recovery row for the key is used. If the key has
                                // no recovery row, the result stays empty even for process 4 or 6,
                                // because here the generic text is set only inside the row check.
                                List<TBLRECOVERY> lstRecovery = objRecovery.GetByQueryString("FROM TBLRECOVERY WHERE MSG_KEY='" + fcnEscapeSql(strMsgKey) + "' ");
                                if (lstRecovery.Count > 0)
                                {
                                    TBLRECOVERY itemRec = lstRecovery[0];
                                    // Adding an empty string turns a null reason into "". A null
                                    // reason and an empty reason therefore both give the bare
                                    // status text. With the reason "abc" the result becomes the
                                    // status text followed by "(abc)".
                                    if (itemRec.MSG_REASON + "" == "")
                                    {
                                        strStatusMsg = fcnGetStatus(intProcess).ToString();
                                    }
                                    else
                                    {
                                        strStatusMsg = fcnGetStatus(intProcess).ToString() + "(" + itemRec.MSG_REASON.ToString() + ")";
                                    }
                                }
                                break;
                            case 9:
                            case 14:
                                // The result has the form "code: description". For example, code C
                                // with description D gives "C: D". The description depends on the
                                // current culture.
                                strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                                break;
                        }
                        break;
                    case "LM":
                    case "HM":
                        // The letter branches set the generic text first for every process value.
                        // The checks below then either add a reason to it or replace it.
                        strStatusMsg = fcnGetStatus(intProcess);
                        if (intProcess == 4 || intProcess == 6)
                        {
                            TBLLETTER_MSGModule objLetter = new TBLLETTER_MSGModule();
                            TBLLETTER_MSG objLETTER_MSG = new TBLLETTER_MSG();
                            // The letter record is fetched with the message key as its id, and its
                            // MSG_REASON is read straight from the returned object.
                            objLETTER_MSG = objLetter.GetById(strMsgKey);
                            if (objLETTER_MSG.MSG_REASON != null)
                            {
                                strStatusMsg = strStatusMsg + "(" + objLETTER_MSG.MSG_REASON + ")";
                            }
                        }
                        // Process 9 replaces the generic text with the response-code pair. Process
                        // 14 is not handled here and keeps the generic text, unlike the RC branch.
                        if (intProcess == 9)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        break;
                    case "LS":
                    case "HS":
                        strStatusMsg = fcnGetStatus(intProcess);
                        if (intProcess == 4 || intProcess == 6)
                        {
                            // The S-letter prefixes take their reason from TBLLETTER_MSGX, while
                            // the M-letter prefixes above use TBLLETTER_MSG.
                            TBLLETTER_MSGXModule objLetter = new TBLLETTER_MSGXModule();
                            TBLLETTER_MSGX objLETTER_MSGX = new TBLLETTER_MSGX();
                            objLETTER_MSGX = objLetter.GetById(strMsgKey);
                            if (objLETTER_MSGX.MSG_REASON != null)
                            {
                                strStatusMsg = strStatusMsg + "(" + objLETTER_MSGX.MSG_REASON + ")";
                            }
                        }
                        if (intProcess == 9)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        break;
                    case "LF":
                    case "HF":
                    case "FF":
                    case "PA":
                    case "LN":
                    case "HP":
                    case "HN":
                    case "PN":
                        // In this prefix group, processes 1, 2, 3, 5, 7 and 8 give the generic
                        // text, and 4 or 6 add the reason from TBLTRANSACTIONMSG_ORG. Processes 9
                        // and 14 show the response code, and any other value returns an empty
                        // string.
                        if (intProcess == 1 || intProcess == 2 ||
                            intProcess == 3 || intProcess == 5 ||
                            intProcess == 7 || intProcess == 8)
                        {
                            strStatusMsg = fcnGetStatus(intProcess);
                        }
                        else if (intProcess == 4 || intProcess == 6)
                        {
                            TBLTRANSACTIONMSG_ORGModule objTransaction = new TBLTRANSACTIONMSG_ORGModule();
                            TBLTRANSACTIONMSG_ORG objTransactionMSG = new TBLTRANSACTIONMSG_ORG();
                            objTransactionMSG = objTransaction.GetById(strMsgKey);
                            // Here only a null reason counts as missing. An empty but non-null
                            // reason is still appended, which gives empty parentheses after the
                            // status text.
                            if (objTransactionMSG.MSG_REASON == null)
                            {
                                strStatusMsg = fcnGetStatus(intProcess).ToString();
                            }
                            else
                            {
                                strStatusMsg = fcnGetStatus(intProcess).ToString() + "(" + objTransactionMSG.MSG_REASON.ToString() + ")";
                            }
                        }
                        else if (intProcess == 9 || intProcess == 14)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        break;
                    case "LA":
                    case "LU":
                    case "HA":
                    case "HU":
                        if (intProcess == 1 || intProcess == 2 ||
                            intProcess == 3 || intProcess == 5 ||
                            intProcess == 7 || intProcess == 8)
                        {
                            strStatusMsg = fcnGetStatus(intProcess);
                        }
                        else if (intProcess == 4 || intProcess == 6)
                        {
                            // The pre-authorisation prefixes follow the same process rules as the
                            // group above. The difference is that the reason comes from
                            // TBLPRE_AUTH_DEBITX.
                            TBLPRE_AUTH_DEBITXModule objPre = new TBLPRE_AUTH_DEBITXModule();
                            TBLPRE_AUTH_DEBITX objPre_Auth = new TBLPRE_AUTH_DEBITX();
                            objPre_Auth = objPre.GetById(strMsgKey);
                            if (objPre_Auth.MSG_REASON == null)
                            {
                                strStatusMsg = fcnGetStatus(intProcess).ToString();
                            }
                            else
                            {
                                strStatusMsg = fcnGetStatus(intProcess).ToString() + "(" + objPre_Auth.MSG_REASON.ToString() + ")";
                            }
                        }
                        else if (intProcess == 9 || intProcess == 14)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        break;
                    case "LC":
                    case "HC":
                    case "PC":
                    case "DC":
                        // The eighth character of TRX_STATUS (index 7) is read as a digit. A
                        // nonzero digit, or process 9, selects the response-code text. For
                        // example, TRX_STATUS "00000001" with process 2 still shows the response
                        // code. TRX_STATUS must have at least eight characters with a numeric
                        // eighth character.
                        if (Convert.ToInt64(strTrxStatus.Substring(7, 1)) > 0 || intProcess == 9)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        else
                        {
                            if (intProcess == 1 || intProcess == 2 ||
                              intProcess == 3 || intProcess == 5 ||
                              intProcess == 7 || intProcess == 8)
                            {
                                strStatusMsg = fcnGetStatus(intProcess);
                            }
                            else if (intProcess == 6)
                            {
                                TBLCANCEL_TRXModule obj = new TBLCANCEL_TRXModule();
                                TBLCANCEL_TRX objDesigion = new TBLCANCEL_TRX();
                                objDesigion = obj.GetById(strMsgKey);
                                if (objDesigion.MSG_REASON == null)
                                {
                                    strStatusMsg = fcnGetStatus(intProcess).ToString();
                                }
                                else
                                {
                                    strStatusMsg = fcnGetStatus(intProcess).ToString() + "(" + objDesigion.MSG_REASON.ToString() + ")";
                                }
                            }
                        }
                        break;
                    case "LR":
                    case "HR":
                        if (Convert.ToInt64(strTrxStatus.Substring(7, 1)) > 0 || intProcess == 9)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        else
                        {
                            if (intProcess == 1 || intProcess == 2 ||
                              intProcess == 3 || intProcess == 5 ||
                              intProcess == 7 || intProcess == 8)
                            {
                                strStatusMsg = fcnGetStatus(intProcess);
                            }
                            else if (intProcess == 4 || intProcess == 6)
                            {
                                // The generic text is set before the lookup. A null reason from
                                // TBLFUND_RETURN therefore leaves the bare text, and a non-null
                                // reason is appended in parentheses.
                                strStatusMsg = fcnGetStatus(intProcess).ToString();
                                TBLFUND_RETURNModule obj = new TBLFUND_RETURNModule();
                                TBLFUND_RETURN objReturn = new TBLFUND_RETURN();
                                objReturn = obj.GetById(strMsgKey);
                                if (objReturn.MSG_REASON == null)
                                {

                                }
                                else
                                {
                                    strStatusMsg = strStatusMsg + "(" + objReturn.MSG_REASON.ToString() + ")";
                                }
                            }
                        }
                        break;
                    case "LE":
                    case "LT":
                    case "HE":
                    case "HT":
                        // These prefixes use the same digit and process rules as the branch above,
                        // but read the reason from TBLFUND_RETURNX.
                        if (Convert.ToInt64(strTrxStatus.Substring(7, 1)) > 0 || intProcess == 9)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        else
                        {
                            if (intProcess == 1 || intProcess == 2 ||
                              intProcess == 3 || intProcess == 5 ||
                              intProcess == 7 || intProcess == 8)
                            {
                                strStatusMsg = fcnGetStatus(intProcess);
                            }
                            else if (intProcess == 4 || intProcess == 6)
                            {
                                strStatusMsg = fcnGetStatus(intProcess).ToString();
                                TBLFUND_RETURNXModule obj = new TBLFUND_RETURNXModule();
                                TBLFUND_RETURNX objReturn = new TBLFUND_RETURNX();
                                objReturn = obj.GetById(strMsgKey);
                                if (objReturn.MSG_REASON == null)
                                {

                                }
                                else
                                {
                                    strStatusMsg = strStatusMsg + "(" + objReturn.MSG_REASON.ToString() + ")";
                                }
                            }
                        }
                        break;
                    case "LI":
                    case "PI":
                    case "HI":
                    case "HD": //Hoan phi dat dien
                        // In this branch only the eighth character of TRX_STATUS matters, and
                        // PROCESS is ignored. A nonzero digit shows the response code, and a zero
                        // gives the fixed Trxmsg44 message.
                        if (Convert.ToInt64(strTrxStatus.Substring(7, 1)) > 0)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        else
                        {
                            strStatusMsg = fcnGetMessage("Trxmsg44");
                        }
                        break;
                    case "OI":
                    case "BI":
                    case "WR":
                        // Process 6 is in this first group, but process 4 is not. Process 9 shows
                        // the response code, and every other value, 4 included, returns an empty
                        // string.
                        if (intProcess == 1 || intProcess == 2 ||
                       intProcess == 3 || intProcess == 5 || intProcess == 6 ||
                       intProcess == 7 || intProcess == 8)
                        {
                            // For OI and BI keys every listed process value gives the fixed
                            // Trxmsg44 message. Only WR keys reach the generic text, and for
                            // process 6 they also get the warning-balance reason.
                            if (strPreFix == "OI" || strPreFix == "AI" || strPreFix == "BI")
                            {
                                strStatusMsg = fcnGetMessage("Trxmsg44");
                            }
                            else
                            {
                                strStatusMsg = fcnGetStatus(intProcess);
                                if (intProcess == 6)
                                {
                                    TBLREG_WARNING_BALANCEModule obj = new TBLREG_WARNING_BALANCEModule();
                                    TBLREG_WARNING_BALANCE objWarningBalance = new TBLREG_WARNING_BALANCE();
                                    objWarningBalance = obj.GetById(strMsgKey);
                                    if (objWarningBalance.MSG_REASON != null)
                                    {
                                        strStatusMsg = strStatusMsg.ToString() + "(" + objWarningBalance.MSG_REASON.ToString() + ")";
                                    }
                                    else
                                        strStatusMsg = strStatusMsg.ToString();
                                }
                            }
                        }
                        else if (intProcess == 9)
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        break;
                    case "AR":
                        // AR keys ignore PROCESS and TRX_STATUS. Any non-empty response code is
                        // described, and an empty one gives the Trxmsg16 message.
                        if (strResponse_Code != "")
                        {
                            strStatusMsg = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);
                        }
                        else
                        {
                            strStatusMsg = fcnGetMessage("Trxmsg16");
                        }
                        break;
                }

                // A prefix that matches no case returns the empty string set at the start.
                return strStatusMsg;
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnGetStatus_S_Trx", ex.Message);
                // The caller gets a new plain Exception that carries the original message, after
                // that message has been written to the log file.
                throw new Exception(ex.Message);
            }

        }

        /// <summary>
        /// Builds the "code: description" text from the message-queue row for this key. If no row
        /// exists, the code is empty and the result starts with ": ", followed by the description
        /// lookup for an empty code.
        /// </summary>
        public static string fcnGetStatus_s_Trx_MLNS(string strMsgKey)
        {
            try
            {
                clsDAL objDAL = new clsDAL();
                DataSet ds = new DataSet();
                String strResponse_Code = "";
                string strReturn = "";
                // -- Xu ly chi tiet trang thai cua lenh hoan tra
                string strSQL = "";

                // Only queue rows with TRX_TYPE '501001' are matched, and only the first row that
                // comes back is used.
                strSQL = "SELECT "
                     + " RESPONSE_CODE"
                     + " FROM tblmessage_queue"
                     + " WHERE TRX_TYPE = '501001' AND MSG_KEY = '" + fcnEscapeSql(strMsgKey) + "'";

                ds = objDAL.fcnExecQuery(strSQL);
                if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
                {
                    strResponse_Code = ds.Tables[0].Rows[0]["RESPONSE_CODE"].ToString();
                }

                strReturn = strResponse_Code + ": " + fcnGetReponseDescription(strResponse_Code);

                return strReturn;
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnGetStatus_s_Trx_MLNS", ex.Message);
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Lay ve status cua Recursive trx
        /// </summary>
        /// <param name="strMsgKey">Ma trx</param>
        /// <param name="strTableName">Ten bang lam viec</param>
        public static string fcnGetStatus_R_Trx(string strMsgKey, string strTableName)
        {
            try
            {

                string sFun_State = "";
                string sMSG_KEY = "";
                Int64 iPROCESS = 0;
                string sTRX_STATUS = "";
                clsDAL obj_DAL = new clsDAL();
                DataSet ds = new DataSet();
                string checkDataType = obj_DAL.DataBaseType.ToString();
                string sSQL1 = "";
                sSQL1 = "SELECT MSG_KEY, PROCESS, TRX_STATUS FROM " + strTableName + " WHERE MSG_KEY = '" + fcnEscapeSql(strMsgKey) + "'";
                ds = obj_DAL.fcnExecQuery(sSQL1);
                // Unlike the S-transaction method, this one reads Tables[0] without a null check,
                // so it relies on fcnExecQuery returning a DataSet with at least one table. With
                // no row, the result is an empty string.
                if (ds.Tables[0].Rows.Count > 0)
                {
                    sMSG_KEY = ds.Tables[0].Rows[0]["MSG_KEY"].ToString();
                    iPROCESS = Convert.ToInt64(ds.Tables[0].Rows[0]["PROCESS"]);
                    sTRX_STATUS = ds.Tables[0].Rows[0]["TRX_STATUS"].ToString();
                    // A status is produced only when TRX_STATUS and MSG_KEY are non-empty and
                    // PROCESS is not negative. Otherwise the method returns an empty string.
                    if (sTRX_STATUS.Length > 0 && sMSG_KEY.Length > 0 && iPROCESS >= 0)
                    {
                        // The sixth character of TRX_STATUS (index 5) decides the path. "0" means
                        // the main row's own process text is enough. Any other character means the
                        // linked record is checked.
                        if (sTRX_STATUS.Substring(5, 1) == "0")
                            sFun_State = fcnGetStatus(iPROCESS);
                        else
                        {
                            if (sTRX_STATUS.Substring(5, 1) == "1")
                            {
                                // When that character is "1", processes 7 and 13 return the main
                                // row's generic text at once. Every other combination goes on to
                                // read the linked record.
                                if (iPROCESS == 7 || iPROCESS == 13)
                                {
                                    sFun_State = fcnGetStatus(iPROCESS);
                                    return sFun_State;
                                }
                            }

                            // This prefix comes from the MSG_KEY stored in the row and is compared
                            // case-sensitively, without ToUpper.
                            string strPreFix = sMSG_KEY.Substring(0, 2);
                            Int64 strProcess = 0;
                            string strTRXSTATUS = "";
                            string strR_CODE = "";
                            DataSet dstmp = new DataSet();
                            string sql = "";
                            // The prefix chooses which table holds the linked status. Letters read
                            // TBLLETTER_MSGX and fund returns read TBLFUND_RETURNX, both joined to
                            // their parent by key. The PA group reads TBLTRANSACTIONMSG_ORG
                            // directly. For any other prefix, sql stays an empty string.
                            switch (strPreFix)
                            {
                                case "LM":
                                case "HM":
                                case "LS":
                                case "HS":
                                    sql = "SELECT TBLLETTER_MSGX.TRX_STATUS, TBLLETTER_MSGX.RESPONSE_CODE, TBLLETTER_MSGX.PROCESS, TBLLETTER_MSGX.MSG_REASON ";
                                    sql = sql + "FROM TBLLETTER_MSGX ";
                                    // A TBLLETTER_MSGX row is linked to its letter through the
                                    // LET_ columns, which must match the letter's serial number,
                                    // originating CI id, transaction date and transaction type.
                                    sql = sql + "INNER JOIN TBLLETTER_MSG ON TBLLETTER_MSGX.LET_SERIAL_NO = TBLLETTER_MSG.SERIAL_NO ";
                                    sql = sql + "AND TBLLETTER_MSGX.LET_O_CI_ID = TBLLETTER_MSG.O_CI_ID ";
                                    sql = sql + "AND TBLLETTER_MSGX.LET_TRX_DATE = TBLLETTER_MSG.TRX_DATE ";
                                    sql = sql + "AND TBLLETTER_MSGX.LET_TRX_TYPE = TBLLETTER_MSG.TRX_TYPE ";
                                    sql = sql + "WHERE TBLLETTER_MSG.MSG_KEY = '" + fcnEscapeSql(sMSG_KEY) + "'";
                                    break;
                                case "LR":
                                case "HR":
                                    sql = "SELECT TBLFUND_RETURNX.TRX_STATUS, TBLFUND_RETURNX.RESPONSE_CODE, TBLFUND_RETURNX.PROCESS, TBLFUND_RETURNX.MSG_REASON ";
                                    sql = sql + "FROM TBLFUND_RETURNX ";
                                    // A fund-return child row is linked to its parent through the
                                    // RET_ columns: originating CI id, transaction date, serial
                                    // number and transaction type.
                                    sql = sql + "INNER JOIN TBLFUND_RETURN ON TBLFUND_RETURNX.RET_O_CI_ID = TBLFUND_RETURN.O_CI_ID ";
                                    sql = sql + "AND TBLFUND_RETURNX.RET_TRX_DATE = TBLFUND_RETURN.TRX_DATE ";
                                    sql = sql + "AND TBLFUND_RETURNX.RET_SERIAL_NO = TBLFUND_RETURN.SERIAL_NO ";
                                    sql = sql + "AND TBLFUND_RETURNX.RET_TRX_TYPE = TBLFUND_RETURN.TRX_TYPE ";
                                    sql = sql + "WHERE TBLFUND_RETURN.MSG_KEY = '" + fcnEscapeSql(sMSG_KEY) + "'";
                                    break;
                                case "PA":
                                case "HP":
                                case "HN":
                                case "PN":
                                    sql = "SELECT TRX_STATUS,RESPONSE_CODE,PROCESS,MSG_REASON FROM TBLTRANSACTIONMSG_ORG ";
                                    sql = sql + "WHERE MSG_KEY = '" + fcnEscapeSql(sMSG_KEY) + "'";
                                    break;
                            }

                            dstmp = obj_DAL.fcnExecQuery(sql);
                            // If several linked rows match, only the first one is used, and the
                            // main row's values play no further part.
                            if (dstmp.Tables[0].Rows.Count > 0)
                            {
                                strProcess = Convert.ToInt64(dstmp.Tables[0].Rows[0]["PROCESS"]);
                                strTRXSTATUS = dstmp.Tables[0].Rows[0]["TRX_STATUS"].ToString();
                                strR_CODE = dstmp.Tables[0].Rows[0]["RESPONSE_CODE"].ToString();
                                // The linked TRX_STATUS also needs at least eight characters with
                                // a numeric eighth character. Convert.ToInt32 parses that
                                // character, as in the S-transaction branches.
                                int intStatus = Convert.ToInt32(strTRXSTATUS.Substring(7, 1));
                                //Xu ly chi tiet trang thai cua lenh sua
                                if (strProcess == 9 || intStatus > 0)
                                {
                                    sFun_State = strR_CODE + ": " + fcnGetReponseDescription(strR_CODE);

                                }
                                else
                                {
                                    sFun_State = fcnGetStatus(strProcess);
                                }
                                // Processes 6 and 12 append the linked MSG_REASON whichever text
                                // was chosen above. A database NULL reason converts to "", which
                                // gives empty parentheses.
                                if (strProcess == 6 || strProcess == 12)
                                {
                                    sFun_State = sFun_State + "(" + dstmp.Tables[0].Rows[0]["MSG_REASON"].ToString() + ")";
                                }
                            }
                        }
                    }
                }

                return sFun_State;
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnGetStatus_R_Trx", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Xu ly status tra ve tu he thong server
        /// </summary>
        /// <param name="strResult_Process">chinh la TAG 6206 trong Stargate</param>
        /// <returns>mo ta status</returns>
        public static string fcnGet_ResultProcess_Status(string strResult_Process)
        {
            // A code that matches no case comes back unchanged, so "07" is returned as "07". A
            // null code matches nothing and returns null.
            string Msg_State = strResult_Process;
            switch (strResult_Process)
            {
                case "00": // Hoan thanh tot
                    Msg_State = fcnGetMessage("Trxmsg9");
                    break;
                case "01": // Da len lich
                    Msg_State = fcnGetMessage("Trxmsg10"); //"Đã lên lịch"
                    break;
                case "02": // Dang xu ly
                    Msg_State = fcnGetMessage("Trxmsg11");
                    break;
                case "03": //Da hoan thanh
                    Msg_State = fcnGetMessage("Trxmsg12");
                    break;
                case "04": // Cho xac nhanh in
                    Msg_State = fcnGetMessage("Trxmsg13");
                    break;
                case "05": // Ket thuc 
                    Msg_State = fcnGetMessage("Trxmsg14");
                    break;
            }
            return Msg_State;
        }

        //pelroro nghia kiem tra lenh di bien
        public static bool fcnIsSongBien(Int64 i_strOCI_ID, Int64 i_strRCI_ID, Int64 i_strR_Indirect_ID)
        {
            try
            {

                // Returns true only when every check passes. The receiving indirect CI must have a
                // province whose CONNECT_TYPE is null or "0". The receiving CI must have CI_CLASS
                // "S" and CI_TYPE "H", and the originating CI must have CI_TYPE "H". Any missing
                // record gives false.
                TBLCI_LISTModule ciListModul = new TBLCI_LISTModule();
                TBLPROVINCE_LISTModule proModule = new TBLPROVINCE_LISTModule();
                TBLCI_LIST objCIList = new TBLCI_LIST();

                objCIList = ciListModul.GetById(i_strR_Indirect_ID);
                if (objCIList == null)
                    return false;

                // Adding an empty string turns a null PROVINCE_ID into "", so a null id and an
                // empty id both make the method return false.
                if (objCIList.PROVINCE_ID + "" == "")
                    return false;

                TBLPROVINCE_LIST objCity = new TBLPROVINCE_LIST();
                objCity = proModule.GetById(objCIList.PROVINCE_ID);
                if (objCity == null)
                    return false;
                // A null CONNECT_TYPE passes this check in the same way as "0". Any other value
                // returns false.
                if (objCity.CONNECT_TYPE != null && objCity.CONNECT_TYPE != "0")
                {
                    return false;
                }


                TBLCI_LIST objRCI = new TBLCI_LIST();
                objRCI = ciListModul.GetById(i_strRCI_ID);
                if (objRCI == null)
                    return false;

                if (objRCI.CI_CLASS != "S")
                    return false;
                if (objRCI.CI_TYPE != "H")
                    return false;

                TBLCI_LIST objOCI = new TBLCI_LIST();
                objOCI = ciListModul.GetById(i_strOCI_ID);
                if (objOCI == null)
                    return false;

                if (objOCI.CI_TYPE != "H")
                    return false;

                return true;
            }

            catch (Exception ex)
            {
                // The error is logged under a label naming a form method, and then the same
                // exception object is thrown again.
                fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnCheckSongBien", ex.Message);
                throw ex;
            }
        }
        public static Int64 fcnGetCI_ID_ByCICode(string i_strCICode)
        {
            // Returns 0 when no CI row has this code. If several rows match, the id of the first
            // one is used.
            Int64 ciID = 0;
            TBLCI_LISTModule objModul = new TBLCI_LISTModule();
            List<TBLCI_LIST> lst = objModul.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE ='" + fcnEscapeSql(i_strCICode) + "'");

            if (lst.Count > 0)
            {
                ciID = Convert.ToInt64(lst[0].ID);
            }

            return ciID;
        }

        /// <summary>
        /// Lay ve CI _Name khi biet CI Code tham gia
        /// </summary>
        /// <param name="sCICode"></param>
        /// <returns></returns>
        public static string fcnGetCIName_ByCICode(string sCICode)
        {
            // Returns an empty string when no CI row has this code. Otherwise it returns the name
            // of the first match.
            string strReturn = "";
            TBLCI_LISTModule objModul = new TBLCI_LISTModule();
            List<TBLCI_LIST> lst = objModul.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE ='" + fcnEscapeSql(sCICode) + "'");

            if (lst.Count > 0)
            {
                strReturn = lst[0].CI_NAME.ToString();
            }

            return strReturn;
        }
        public static string fcnGetCIName_ByCI_ID(string sCI_ID)
        {
            string strReturn = "";
            TBLCI_LISTModule objModul = new TBLCI_LISTModule();
            // CI_ID is compared as a quoted string, so the id is passed in as text.
            List<TBLCI_LIST> lst = objModul.GetByQueryString("FROM TBLCI_LIST WHERE CI_ID ='" + fcnEscapeSql(sCI_ID) + "'");

            if (lst.Count > 0)
            {
                strReturn = lst[0].CI_NAME.ToString();
            }

            return strReturn;
        }
        public static string fcnGetCICode_ByCI_ID(string sCI_ID)
        {
            string strReturn = "";
            TBLCI_LISTModule objModul = new TBLCI_LISTModule();
            List<TBLCI_LIST> lst = objModul.GetByQueryString("FROM TBLCI_LIST WHERE CI_ID ='" + fcnEscapeSql(sCI_ID) + "'");

            if (lst.Count > 0)
            {
                strReturn = lst[0].CI_CODE.ToString();
            }

            return strReturn;
        }
        public static string fcnGetCICodeCIName_ByID(string sCI_ID)
        {
            string strReturn = "";
            TBLCI_LISTModule objModul = new TBLCI_LISTModule();
            List<TBLCI_LIST> lst = objModul.GetByQueryString("FROM TBLCI_LIST WHERE CI_ID ='" + fcnEscapeSql(sCI_ID) + "'");

            if (lst.Count > 0)
            {
                // The result joins code and name with " - ". For example, code X and name Y give
                // "X - Y".
                strReturn = lst[0].CI_CODE.ToString() + " - " + lst[0].CI_NAME.ToString();
            }

            return strReturn;
        }
        /// <summary>
        /// Lay ve ten dishv khi biet code
        /// </summary>
        /// <param name="sCode"></param>
        /// <param name="gLangCode"></param>
        /// <returns></returns>
        public static string fcnGetServiceName(string sCode, string gLangCode)
        {
            string strReturn = "";

            // The language comes from the current culture name, and it replaces whatever value the
            // caller passed in gLangCode.
            gLangCode = System.Globalization.CultureInfo.CurrentCulture.ToString();
            TBLSERVICE_LISTModule objModul = new TBLSERVICE_LISTModule();
            List<TBLSERVICE_LIST> lst = objModul.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE ='" + fcnEscapeSql(sCode) + "'");
            // phân biệt ngôn ngữ Anh Việt
            if (lst.Count > 0)
            {
                // A culture that matches neither CitadLanguage constant returns an empty string,
                // even when the service row exists.
                if (gLangCode == CitadLanguage.en)
                {
                    strReturn = lst[0].NAME_E.ToString();
                }
                else if (gLangCode == CitadLanguage.vn)
                {
                    strReturn = lst[0].NAME_V.ToString();
                }

            }
            return strReturn;
        }

        /// <summary>
        /// Lấy về tên OPERATION khi biết Code
        /// </summary>
        /// <param name="strCodeOP"></param>
        /// <param name="iType"></param>
        /// <returns></returns>
        public static string fcnGetOperationName(String strCodeOP, int iType)
        {
            string strReturn = "";
            // Type 1 looks up TBLOPERATION1 by OPERT1, and every other value of iType looks up
            // TBLOPERATION2 by OPERT2. Only the first match is used.
            if (iType == 1)
            {
                TBLOPERATION1Module objModul = new TBLOPERATION1Module();
                List<TBLOPERATION1> lst = objModul.GetByQueryString("FROM TBLOPERATION1 WHERE OPERT1='" + fcnEscapeSql(strCodeOP) + "'");
                if (lst.Count > 0)
                {
                    strReturn = lst[0].NAME;
                }
            }
            else
            {
                TBLOPERATION2Module objModul = new TBLOPERATION2Module();
                List<TBLOPERATION2> lst = objModul.GetByQueryString("FROM TBLOPERATION2 WHERE OPERT2='" + fcnEscapeSql(strCodeOP) + "'");
                if (lst.Count > 0)
                {
                    strReturn = lst[0].NAME;
                }
            }
            return strReturn;
        }

        /// <summary>
        /// Lay mo ta trang thai loi tra ve
        /// </summary>
        /// <param name="sCode">ma loi tra ve</param>
        /// <returns>Mo ta</returns>
        public static string fcnGetReponseDescription(string sCode)
        {

            // phân biệt ngôn ngữ Anh Việt
            string strReturn = "";
            // The culture name is compared exactly with the CitadLanguage constants. A culture
            // that matches neither one gives an empty description.
            string gLangCode = System.Globalization.CultureInfo.CurrentCulture.ToString();
            TBLLISTRESPONSECODEModule objModul = new TBLLISTRESPONSECODEModule();
            List<TBLLISTRESPONSECODE> lst = objModul.GetByQueryString("FROM TBLLISTRESPONSECODE WHERE RESPONSE_CODE='" + fcnEscapeSql(sCode) + "'");
            if (lst.Count > 0)
            {
                if (gLangCode == CitadLanguage.en)
                {
                    strReturn = lst[0].DESCRIPTION_E;
                }
                else if (gLangCode == CitadLanguage.vn)
                {
                    strReturn = lst[0].DESCRIPTION_V;
                }

            }
            return strReturn;
        }

        /// <summary>
        /// Lay ve danh sach cac Branch
        /// </summary>
        /// <param name="lngHO_ID"></param>
        /// <returns></returns>
        public static List<TBLCI_LIST> fcnListBranch(Int64 lngHO_ID)
        {
            TBLCI_LISTModule objModul = new TBLCI_LISTModule();
            // The numeric HO id is placed into the query without quotes. The list holds every CI
            // whose HO_ID equals it, and it may be empty.
            List<TBLCI_LIST> lst =
                objModul.GetByQueryString("FROM TBLCI_LIST WHERE HO_ID=" + lngHO_ID + "");
            return lst;
        }



        /// <summary>
        /// Get ve Id cua HO
        /// </summary>
        /// <param name="i_intCI_ID"></param>
        /// <returns></returns>
        public static string fcnGetCIHO(Int64 i_intCI_ID)
        {
            string sReturnValue = "";
            try
            {
                clsDAL obj_DAL = new clsDAL();
                DataSet ds = new DataSet();

                // The table is joined to itself to find a CI with CI_TYPE 'H' that shares
                // CI_SYSTEM_ID with the given CI. The first such CI_ID is returned as a string, or
                // an empty string if there is none.
                string sSQL = "SELECT C2.CI_ID AS HO_ID FROM TBLCI_LIST C1 INNER JOIN TBLCI_LIST C2 ";
                sSQL += "ON C1.CI_SYSTEM_ID=C2.CI_SYSTEM_ID ";
                sSQL += "AND C1.CI_ID= '" + i_intCI_ID.ToString() + "' And C2.CI_TYPE='H'";
                ds = obj_DAL.fcnExecQuery(sSQL);
                if (ds.Tables[0].Rows.Count > 0)
                {
                    sReturnValue = ds.Tables[0].Rows[0]["HO_ID"].ToString();
                }
                return sReturnValue;
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnGetCIHO", ex.Message);
                throw new Exception(ex.Message);
            }

        }


        /// <summary>
        /// Lay ve gia tri cua bang Control Env
        /// </summary>
        /// <param name="strType">Ten bien so</param>
        /// <returns>Gia tri</returns>
        public static string fcnGetENVControl(string strType)
        {
            // When no control row exists, the method writes a "not exist" log entry and returns an
            // empty string. Other exceptions are rethrown without being logged.
            string strReturnValue = "";
            try
            {
                TBLENV_CONTROLModule _mod = new TBLENV_CONTROLModule();
                TBLENV_CONTROL _itemCheck = new TBLENV_CONTROL();
                _itemCheck = _mod.GetById(strType);
                if (_itemCheck == null)// chua co kiem tra trong bang tblenv_control
                {
                    fcnWriteLogFile("clsCommon.fcnGetENVControl", " not exist " + strType);
                    return strReturnValue;
                }
                else
                {
                    strReturnValue = _itemCheck.VALUE;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return strReturnValue;
        }

        /// <summary>
        /// This overload seeds missing values. A missing row is inserted with DefaultValue, and a
        /// row whose trimmed value is blank is updated to DefaultValue. Commit runs only when
        /// something was written.
        /// </summary>
        public static string fcnGetENVControl(string id, string DefaultValue)
        {
            string strReturnValue = "";
            try
            {
                TBLENV_CONTROLModule mod = new TBLENV_CONTROLModule();
                // A transaction is opened on every call, including the path where the existing
                // value is returned with no write.
                mod.BeginTransaction();
                TBLENV_CONTROL _itemCheck = new TBLENV_CONTROL();
                _itemCheck = mod.GetById(id);
                if (_itemCheck == null)// chua co kiem tra trong bang tblenv_control
                {
                    _itemCheck = new TBLENV_CONTROL();
                    _itemCheck.ID = id;
                    _itemCheck.VALUE = DefaultValue;
                    mod.Save(_itemCheck);
                    mod.Commit();
                }
                else
                {
                    if (_itemCheck.VALUE.Trim() == "")
                    {
                        _itemCheck.VALUE = DefaultValue;
                        mod.Update(_itemCheck);
                        mod.Commit();
                    }
                }
                // After seeding, the returned value is either the stored value or DefaultValue.
                // For example, a stored value of spaces only is replaced, and DefaultValue is
                // returned.
                strReturnValue = _itemCheck.VALUE;
            }
            catch (Exception ex)
            {
                // Errors are logged with the id in front of the message and are not rethrown. If
                // the failure happens before the value is read, the method returns an empty
                // string.
                fcnWriteLogFile("Global.fcnGetENVControl", id + ex.Message);

            }
            return strReturnValue;
        }
    }
}
