/*
 * Builds fixed-width transaction messages and writes them to TBLMESSAGE_QUEUE. Each message
 * builder reads a field layout from TBLTRANSACTIONMESSAGEFORMAT. In that layout, a column named
 * after the transaction type (or HL for the routing variant) sets which fields appear and in what
 * order. Each field is then filled from a transaction row or entity, from environment control
 * values, or with blanks, and run through fcnInsertSpace or fcnInsertZero with the field's size.
 * The queue writers take such a message and insert or overwrite the queue row for a message key
 * and transaction type, setting serial number, date, priority, SQ and PROCESS. Most methods log
 * errors through fcnWriteLogFile and rethrow, but the routing queue writer and the existence check
 * return false without logging.
 */
using System;
using System.Data;
using System.Web;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.MaHoa;
using CITAD.Core;
using System.Reflection;

namespace CITAD.Common
{
    public partial class clsCommon
    {
        /// <summary>
        /// Function: Xây dựng messaage cho ISO8583 từ chuẩn iso
        /// </summary>
        /// <param name="strMsgKey">Key của Message</param>
        /// <returns>Message Iso8583</returns>
        public static string fcnMakeMessage(string strMsgKey)
        {
            // Both string-key overloads log under this same name, so a log entry does not show
            // which of the two failed.
            const string METHOD_NAME = "clsCommon.fcnMakeMessage";
            try
            {
                //STEP 1 : Khởi tạo các đối tượng
                DataRow dr = fcnGetDataTrx(strMsgKey);
                // fcnGetDataTrx supplies the transaction row whose columns fill most fields. When
                // it finds nothing, the method returns an empty string instead of throwing, so
                // callers must treat "" as "no message built".
                if (dr == null) return "";
                string strMsg = "";
                fcnGetENVControl("BANK_ID").ToString();
                // SYSTEM_CODE and TAD_ID are read once here and reused for every layout row that
                // names them.
                String SYSTEM_CODE = fcnGetENVControl("SYSTEM_CODE").ToString();
                String TAD_ID = fcnGetENVControl("TAD_ID").ToString();
                string strFIELD_CODE = "";
                string strFIELD_TYPE = "";
                string strMoneyField = "";
                string strValue = "";
                int intFIELD_SIZE = 0;
                // The first two characters of the key name the layout column to use; for example,
                // a key starting with "AB" reads column AB. A key shorter than two characters
                // makes Substring throw, which the catch logs and rethrows.
                String ObjNamePrefix = strMsgKey.Substring(0, 2);

                clsDAL Dal = new clsDAL();
                DataTable dt = new DataTable();
                string sqlText = "";
                //Mo ta message
                sqlText = "SELECT " +
                            "	FIELD_CODE, FIELD_TYPE, FIELD_SIZE,MONEYFIELD";
                sqlText += " FROM   " +
                            "	TBLTRANSACTIONMESSAGEFORMAT ";
                // Only layout rows with a non-zero, non-null value in the chosen column belong to
                // this message. Rows coded Filter or Total are never emitted.
                sqlText += " WHERE  " +
                            "	(" + ObjNamePrefix.ToString() + " <> 0) AND (NOT (" + ObjNamePrefix.ToString() + " IS NULL)) AND ";
                sqlText += "	(FIELD_CODE <> 'Filter') AND (FIELD_CODE <> 'Total') ";
                // Ordering by the same column fixes field order: the message is the fields
                // concatenated in ascending order of that column's values.
                sqlText = sqlText + " ORDER BY " + ObjNamePrefix.ToString() + " ";

                // Only the first result table is used.
                dt = Dal.fcnExecQuery(sqlText).Tables[0];
                if (dt == null) return "";
                // An empty layout also yields "", the same result as a missing transaction row.
                if (dt.Rows.Count <= 0) return "";

                // Each layout row appends exactly one field to strMsg. Nothing separates fields,
                // so each field's position depends only on the sizes of the fields before it.
                for (int i = 0; i < dt.Rows.Count; i++)
                {
                    // NULL layout cells fall back to an empty code, type or money flag, and to
                    // size 0 for FIELD_SIZE.
                    if (dt.Rows[i]["FIELD_CODE"] == DBNull.Value)
                        strFIELD_CODE = "";
                    else
                        strFIELD_CODE = dt.Rows[i]["FIELD_CODE"].ToString();

                    if (dt.Rows[i]["FIELD_TYPE"] == DBNull.Value)
                        strFIELD_TYPE = "";
                    else
                        strFIELD_TYPE = dt.Rows[i]["FIELD_TYPE"].ToString();

                    if (dt.Rows[i]["MONEYFIELD"] == DBNull.Value)
                        strMoneyField = "";
                    else
                        strMoneyField = dt.Rows[i]["MONEYFIELD"].ToString();

                    // A FIELD_SIZE that cannot convert to Int32 throws and ends the build through
                    // the catch below.
                    if (dt.Rows[i]["FIELD_SIZE"] == DBNull.Value)
                        intFIELD_SIZE = 0;
                    else
                        intFIELD_SIZE = Convert.ToInt32(dt.Rows[i]["FIELD_SIZE"]);

                    // Special codes are tested before the generic column lookup. SYSTEM_CODE,
                    // TAD_ID, RESPOND_TIME, PROCESS_TIME, TRX_DATE and TRX_TIME are compared after
                    // upper-casing, while O_RPC_ID and R_RPC_ID must match exactly in case.
                    if (strFIELD_CODE.ToUpper() == "SYSTEM_CODE")
                        strMsg += fcnInsertSpace(SYSTEM_CODE.ToString(), intFIELD_SIZE);
                    else if (strFIELD_CODE.ToUpper() == "TAD_ID")
                        strMsg += fcnInsertSpace(TAD_ID.ToString(), intFIELD_SIZE);

                    else if (strFIELD_CODE.ToUpper() == "RESPOND_TIME")
                        strMsg += fcnInsertSpace("", intFIELD_SIZE);
                    else if (strFIELD_CODE.ToUpper() == "PROCESS_TIME")
                        strMsg += fcnInsertSpace("", intFIELD_SIZE);
                    else if (strFIELD_CODE == "O_RPC_ID")
                        strMsg += fcnInsertSpace("", intFIELD_SIZE);
                    else if (strFIELD_CODE == "R_RPC_ID")
                        strMsg += fcnInsertSpace("", intFIELD_SIZE);
                    else if (strFIELD_CODE.ToUpper() == "TRX_DATE")
                        strMsg += fcnInsertSpace(dr["TRX_DATE"].ToString().Substring(0, 8), intFIELD_SIZE);
                    else if (strFIELD_CODE.ToUpper() == "TRX_TIME")
                        strMsg += fcnInsertSpace(dr["TRX_DATE"].ToString(), intFIELD_SIZE);
                    else
                    {
                        // Any other code is used directly as a column name of the transaction row.
                        // A code with no matching column, including an empty code from a NULL
                        // cell, makes the indexer throw, which is logged and rethrown.
                        if (dr[strFIELD_CODE] != DBNull.Value)
                        {
                            // Money fields flagged "T" (in any case) are multiplied by 100, so a
                            // value of 1500 becomes "150000". An empty string becomes "0" instead
                            // of failing the decimal conversion.
                            if (strMoneyField.ToUpper() == "T")
                            {
                                if (dr[strFIELD_CODE].ToString() == "")
                                    strValue = "0";
                                else
                                    strValue = Convert.ToString(Convert.ToDecimal(dr[strFIELD_CODE]) * 100);
                            }
                            else
                            {
                                strValue = dr[strFIELD_CODE].ToString();
                            }
                        }
                        else
                            strValue = "";

                        // Type "N" goes through fcnInsertZero; every other type, including an
                        // empty one, goes through fcnInsertSpace.
                        if (strFIELD_TYPE != "N")
                            strMsg += fcnInsertSpace(strValue, intFIELD_SIZE);
                        else
                            strMsg += fcnInsertZero(strValue, intFIELD_SIZE);
                    }
                }
                return strMsg;
            }
            catch (Exception ex)
            {
                // The new exception carries only the message text, so the original exception type
                // and stack trace do not reach the caller.
                fcnWriteLogFile(METHOD_NAME, ex.Message);
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Function: Xây dựng messaage cho ISO8583 từ chuẩn iso
        /// </summary>
        /// <param name="strMsgKey">Key của Message</param>
        /// <param name="strO_CI_ID">CI Gửi</param>
        /// <returns>Message Iso8583</returns>
        public static string fcnMakeMessage(string strMsgKey, string strO_CI_ID)
        {
            const string METHOD_NAME = "clsCommon.fcnMakeMessage";
            try
            {
                //STEP 1 : Khởi tạo các đối tượng
                DataRow dr = fcnGetDataTrx(strMsgKey, strO_CI_ID);
                // The row is looked up with the sending CI id as well as the key. From here on,
                // the layout query and field filling follow the single-argument overload step for
                // step.
                if (dr == null) return "";
                string strMsg = "";
                fcnGetENVControl("BANK_ID").ToString();
                String SYSTEM_CODE = fcnGetENVControl("SYSTEM_CODE").ToString();
                String TAD_ID = fcnGetENVControl("TAD_ID").ToString();
                string strFIELD_CODE = "";
                string strFIELD_TYPE = "";
                string strMoneyField = "";
                string strValue = "";
                int intFIELD_SIZE = 0;
                // The layout column still comes from the key's first two characters; strO_CI_ID
                // plays no part in choosing it.
                String ObjNamePrefix = strMsgKey.Substring(0, 2);

                clsDAL Dal = new clsDAL();
                DataTable dt = new DataTable();
                string sqlText = "";
                //Mo ta message
                sqlText = "SELECT " +
                            "	FIELD_CODE, FIELD_TYPE, FIELD_SIZE,MONEYFIELD";
                sqlText += " FROM   " +
                            "	TBLTRANSACTIONMESSAGEFORMAT ";
                sqlText += " WHERE  " +
                            "	(" + ObjNamePrefix.ToString() + " <> 0) AND (NOT (" + ObjNamePrefix.ToString() + " IS NULL)) AND ";
                sqlText += "	(FIELD_CODE <> 'Filter') AND (FIELD_CODE <> 'Total') ";
                sqlText = sqlText + " ORDER BY " + ObjNamePrefix.ToString() + " ";
                // As above, an empty layout or missing row gives "" rather than an exception.
                dt = Dal.fcnExecQuery(sqlText).Tables[0];
                if (dt == null) return "";
                if (dt.Rows.Count <= 0) return "";

                for (int i = 0; i < dt.Rows.Count; i++)
                {
                    if (dt.Rows[i]["FIELD_CODE"] == DBNull.Value)
                        strFIELD_CODE = "";
                    else
                        strFIELD_CODE = dt.Rows[i]["FIELD_CODE"].ToString();

                    if (dt.Rows[i]["FIELD_TYPE"] == DBNull.Value)
                        strFIELD_TYPE = "";
                    else
                        strFIELD_TYPE = dt.Rows[i]["FIELD_TYPE"].ToString();

                    if (dt.Rows[i]["MONEYFIELD"] == DBNull.Value)
                        strMoneyField = "";
                    else
                        strMoneyField = dt.Rows[i]["MONEYFIELD"].ToString();

                    if (dt.Rows[i]["FIELD_SIZE"] == DBNull.Value)
                        intFIELD_SIZE = 0;
                    else
                        intFIELD_SIZE = Convert.ToInt32(dt.Rows[i]["FIELD_SIZE"]);


                    if (strFIELD_CODE.ToUpper() == "SYSTEM_CODE")
                        strMsg += fcnInsertSpace(SYSTEM_CODE.ToString(), intFIELD_SIZE);
                    else if (strFIELD_CODE.ToUpper() == "TAD_ID")
                        strMsg += fcnInsertSpace(TAD_ID.ToString(), intFIELD_SIZE);

                    else if (strFIELD_CODE.ToUpper() == "RESPOND_TIME")
                        strMsg += fcnInsertSpace("", intFIELD_SIZE);
                    else if (strFIELD_CODE.ToUpper() == "PROCESS_TIME")
                        strMsg += fcnInsertSpace("", intFIELD_SIZE);
                    else if (strFIELD_CODE == "O_RPC_ID")
                        strMsg += fcnInsertSpace("", intFIELD_SIZE);
                    else if (strFIELD_CODE == "R_RPC_ID")
                        strMsg += fcnInsertSpace("", intFIELD_SIZE);
                    else if (strFIELD_CODE.ToUpper() == "TRX_DATE")
                        strMsg += fcnInsertSpace(dr["TRX_DATE"].ToString().Substring(0, 8), intFIELD_SIZE);
                    else if (strFIELD_CODE.ToUpper() == "TRX_TIME")
                        strMsg += fcnInsertSpace(dr["TRX_DATE"].ToString(), intFIELD_SIZE);
                    else
                    {
                        // Column lookup, money scaling and padding here work exactly as in the
                        // single-argument overload.
                        if (dr[strFIELD_CODE] != DBNull.Value)
                        {
                            if (strMoneyField.ToUpper() == "T")
                            {
                                if (dr[strFIELD_CODE].ToString() == "")
                                    strValue = "0";
                                else
                                    strValue = Convert.ToString(Convert.ToDecimal(dr[strFIELD_CODE]) * 100);
                            }
                            else
                            {
                                strValue = dr[strFIELD_CODE].ToString();
                            }
                        }
                        else
                            strValue = "";

                        if (strFIELD_TYPE != "N")
                            strMsg += fcnInsertSpace(strValue, intFIELD_SIZE);
                        else
                            strMsg += fcnInsertZero(strValue, intFIELD_SIZE);
                    }
                }
                return strMsg;
            }
            catch (Exception ex)
            {
                // Logged under the same method name as the other overload, then rethrown as a new
                // exception with the message only.
                fcnWriteLogFile(METHOD_NAME, ex.Message);
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Function : Vào queue
        /// </summary>
        /// <param name="sTableName">Table trung gian(Thường sử dụng Table: TBLTRANSACTIONTEMP)</param>
        /// <param name="strMsgKey">Key của message</param>
        /// <param name="strMsgContent">Messgae sẽ được lưu vào TBLMESSAGE_QUEUE</param>
        /// <param name="strSQ">Dùng để nếu quyết định respone theo vào phần con hay cha (App Database)</param>
        /// <returns></returns>
        public static bool fcnPutMessageToQueue(string sTableName, string strMsgKey, string strMsgContent, string strSQ)
        {
            // Returns false only when the staging row is missing or incomplete; any failure after
            // that point throws instead.
            const string METHOD_NAME = "clsCommon.fcnPutMessageToQueue";
            bool bSuccess = false;
            string strSERIAL_NO = "";
            string strTRX_TYPE = "";
            string strTRX_DATE = "";
            string strTRX_STATUS = "";

            try
            {
                clsDAL Dal = new clsDAL();
                // sTableName is inserted as given as the table name, while the key has its single
                // quotes doubled before going into the string literal.
                string strQuery =
                        "SELECT TRX_STATUS, SERIAL_NO, TRX_TYPE, TRX_DATE FROM " + sTableName +
                        " WHERE MSG_KEY = '" + (strMsgKey + "").Replace("'", "''") + "'";
                DataSet objDataSet = new DataSet();
                objDataSet = Dal.fcnExecQuery(strQuery);
                // Only the first matching row is read. With no row, all four values stay empty and
                // the check below returns false.
                if (objDataSet.Tables.Count > 0 && objDataSet.Tables[0].Rows.Count > 0)
                {
                    strTRX_STATUS = objDataSet.Tables[0].Rows[0]["TRX_STATUS"].ToString();
                    strSERIAL_NO = objDataSet.Tables[0].Rows[0]["SERIAL_NO"].ToString();
                    strTRX_TYPE = objDataSet.Tables[0].Rows[0]["TRX_TYPE"].ToString();
                    strTRX_DATE = objDataSet.Tables[0].Rows[0]["TRX_DATE"].ToString();
                }

                // Any of the four values being empty aborts before the queue is touched, so a
                // missing transaction shows up as false, not as an exception.
                if (strSERIAL_NO.Length == 0 || strTRX_DATE.Length == 0 || strTRX_STATUS.Length == 0 || strTRX_TYPE.Length == 0)
                {
                    return false;
                }

                TBLMESSAGE_QUEUEModule module = new TBLMESSAGE_QUEUEModule();
                TBLMESSAGE_QUEUE obj = null;
                // Priority is the single character at index 13 of TRX_STATUS; for example, a "3"
                // there becomes byte 3 through Convert.ToByte below. A status shorter than 14
                // characters, or a non-digit at that index, throws and is logged and rethrown.
                string strPRIORITY = strTRX_STATUS.Substring(13, 1);
                string strSQ_PUT = strSQ;

                #region Lay ra SerialNo to no & Date
                // Existence is tested on MSG_KEY alone, across every transaction type. The row
                // then loaded or created is identified by MSG_KEY together with TRX_TYPE.
                string strSql = "FROM TBLMESSAGE_QUEUE WHERE MSG_KEY ='" + (strMsgKey + "").Replace("'", "''") + "'";
                System.Collections.Generic.List<TBLMESSAGE_QUEUE> lstNo = module.GetByQueryString(strSql);
                if (lstNo.Count > 0)
                {
                    TBLMESSAGE_QUEUE.DomainObjectID myID =
                        new TBLMESSAGE_QUEUE.DomainObjectID(strMsgKey, strTRX_TYPE);
                    // Update branch: the stored entity is loaded by its composite id, its fields
                    // are overwritten with the new values, and SaveOrUpdate persists it.
                    obj = module.GetById(myID);
                    obj.SERIAL_NO = strSERIAL_NO;
                    obj.TRX_DATE = strTRX_DATE;
                    obj.MSG_CONTENT = strMsgContent;
                    obj.PRIORITY = Convert.ToByte(strPRIORITY);
                    obj.SQ = strSQ_PUT;
                    // PROCESS is set to "F" on both branches, so re-queuing an existing message
                    // returns it to the same state as a fresh insert.
                    obj.PROCESS = "F";
                    module.SaveOrUpdate(obj);
                }
                else
                {
                    TBLMESSAGE_QUEUE.DomainObjectID myID =
                        new TBLMESSAGE_QUEUE.DomainObjectID(strMsgKey, strTRX_TYPE);
                    // Insert branch: a new entity is created with the composite id and stored
                    // through Save.
                    obj = new TBLMESSAGE_QUEUE(myID);

                    obj.SERIAL_NO = strSERIAL_NO;
                    obj.TRX_DATE = strTRX_DATE;
                    obj.MSG_CONTENT = strMsgContent;
                    obj.PRIORITY = Convert.ToByte(strPRIORITY);
                    obj.SQ = strSQ_PUT;
                    obj.PROCESS = "F";

                    module.Save(obj);

                }
                #endregion

                // bSuccess becomes true only after persistence returns, and exceptions are
                // rethrown, so a false result comes only from the early return above.
                bSuccess = true;
            }
            catch (Exception Ex)
            {
                fcnWriteLogFile(METHOD_NAME, Ex.Message);
                // throw Ex rethrows the same exception object, but its stack trace restarts at
                // this line.
                throw Ex;
            }
            return bSuccess;
        }

        /// <summary>
        /// Reports whether a queue row exists for both MSG_KEY and TRX_TYPE. Any exception,
        /// including a failed query, yields false, so callers relying on it then take their insert
        /// path.
        /// </summary>
        private static bool IsExistTBLMESSAGE_QUEUE(string strMsgKey, string strTrxType)
        {
            try
            {
                clsDAL Dal = new clsDAL();
                string strQuery =
                        "SELECT * FROM TBLMESSAGE_QUEUE WHERE MSG_KEY='" + (strMsgKey + "").Replace("'", "''") + "' AND TRX_TYPE='" + (strTrxType + "").Replace("'", "''") + "'";
                DataSet objDataSet = new DataSet();
                objDataSet = Dal.fcnExecQuery(strQuery);
                // A result with no tables would throw here, and the catch turns that into false as
                // well.
                if (objDataSet.Tables[0].Rows.Count > 0)
                    return true;
            }
            catch (Exception)
            {
                return false;
            }

            return false;
        }

        /// <summary>
        /// Function : Vào queue
        /// </summary>
        /// <param name="sTableName">Table trung gian(Thường sử dụng Table: TBLTRANSACTIONTEMP)</param>
        /// <param name="strMsgKey">Key của message</param>
        /// <param name="strMsgContent">Messgae sẽ được lưu vào TBLMESSAGE_QUEUE</param>
        /// <param name="strSQ">Dùng để nếu quyết định respone theo vào phần con hay cha (App Database)</param>
        /// <param name="intR_CI_ID">CI nhận</param>
        /// <returns></returns>
        public static bool fcnPutMessageToQueue(string sTableName, string strMsgKey, string strMsgContent, string strSQ, long intR_CI_ID)
        {
            // Same flow as the four-argument overload, with the receiving CI id also written to
            // the queue row.
            const string METHOD_NAME = "clsCommon.fcnPutMessageToQueue";
            bool bSuccess = false;
            string strSERIAL_NO = "";
            string strTRX_TYPE = "";
            string strTRX_DATE = "";
            string strTRX_STATUS = "";

            try
            {
                clsDAL Dal = new clsDAL();
                string strQuery =
                        "SELECT TRX_STATUS, SERIAL_NO, TRX_TYPE, TRX_DATE FROM " + sTableName +
                        " WHERE MSG_KEY = '" + (strMsgKey + "").Replace("'", "''") + "'";
                DataSet objDataSet = new DataSet();
                objDataSet = Dal.fcnExecQuery(strQuery);
                // As before, an absent row leaves all four values empty and leads to the false
                // return below.
                if (objDataSet.Tables.Count > 0 && objDataSet.Tables[0].Rows.Count > 0)
                {
                    strTRX_STATUS = objDataSet.Tables[0].Rows[0]["TRX_STATUS"].ToString();
                    strSERIAL_NO = objDataSet.Tables[0].Rows[0]["SERIAL_NO"].ToString();
                    strTRX_TYPE = objDataSet.Tables[0].Rows[0]["TRX_TYPE"].ToString();
                    strTRX_DATE = objDataSet.Tables[0].Rows[0]["TRX_DATE"].ToString();
                }

                if (strSERIAL_NO.Length == 0 || strTRX_DATE.Length == 0 || strTRX_STATUS.Length == 0 || strTRX_TYPE.Length == 0)
                {
                    return false;
                }

                TBLMESSAGE_QUEUEModule module = new TBLMESSAGE_QUEUEModule();
                TBLMESSAGE_QUEUE obj = null;
                // Priority uses the same index-13 rule, with the same exceptions for a short
                // status or a non-digit.
                string strPRIORITY = strTRX_STATUS.Substring(13, 1);
                string strSQ_PUT = strSQ;

                #region Lay ra SerialNo to no & Date
                // Existence is again tested on MSG_KEY only, before the row is fetched by key plus
                // TRX_TYPE.
                string strSql = "FROM TBLMESSAGE_QUEUE WHERE MSG_KEY ='" + (strMsgKey + "").Replace("'", "''") + "'";
                System.Collections.Generic.List<TBLMESSAGE_QUEUE> lstNo = module.GetByQueryString(strSql);
                if (lstNo.Count > 0)
                {
                    TBLMESSAGE_QUEUE.DomainObjectID myID =
                        new TBLMESSAGE_QUEUE.DomainObjectID(strMsgKey, strTRX_TYPE);
                    obj = module.GetById(myID);
                    obj.SERIAL_NO = strSERIAL_NO;
                    obj.TRX_DATE = strTRX_DATE;
                    obj.MSG_CONTENT = strMsgContent;
                    obj.PRIORITY = Convert.ToByte(strPRIORITY);
                    obj.SQ = strSQ_PUT;
                    obj.PROCESS = "F";
                    // R_CI_ID is set on both branches, so re-queuing an existing message replaces
                    // its receiving CI with intR_CI_ID.
                    obj.R_CI_ID = intR_CI_ID;
                    module.SaveOrUpdate(obj);
                }
                else
                {
                    TBLMESSAGE_QUEUE.DomainObjectID myID =
                        new TBLMESSAGE_QUEUE.DomainObjectID(strMsgKey, strTRX_TYPE);
                    obj = new TBLMESSAGE_QUEUE(myID);

                    obj.SERIAL_NO = strSERIAL_NO;
                    obj.TRX_DATE = strTRX_DATE;
                    obj.MSG_CONTENT = strMsgContent;
                    obj.PRIORITY = Convert.ToByte(strPRIORITY);
                    obj.SQ = strSQ_PUT;
                    obj.PROCESS = "F";
                    obj.R_CI_ID = intR_CI_ID;
                    module.Save(obj);

                }
                #endregion

                // True only after Save or SaveOrUpdate returns; errors are logged and rethrown
                // below.
                bSuccess = true;
            }
            catch (Exception Ex)
            {
                fcnWriteLogFile(METHOD_NAME, Ex.Message);
                throw Ex;
            }
            return bSuccess;
        }
        /// <summary>
        /// Function : Vào queue
        /// </summary>
        /// <param name="i_trx"></param>
        /// <param name="i_strMsgContent"></param>
        /// <returns></returns>
        public static bool fcnPutMessageToQueue(TBLTRANSACTIONMSG_ORG i_trx, string i_strMsgContent)
        {
            // Writes the queue row straight from a transaction entity, with no staging-table
            // lookup. It always returns true or throws.
            try
            {
                TBLMESSAGE_QUEUEModule moduleQueue = new TBLMESSAGE_QUEUEModule();
                // The existence check uses the entity's ID and TRX_TYPE, the same pair used as the
                // key of the object built below. Save versus Update is therefore decided by the
                // exact key being written.
                bool isExist = IsExistTBLMESSAGE_QUEUE(i_trx.ID, i_trx.TRX_TYPE);
                TBLMESSAGE_QUEUE.DomainObjectID myID =
                       new TBLMESSAGE_QUEUE.DomainObjectID(i_trx.ID, i_trx.TRX_TYPE);
                // A new object is built for both branches instead of loading the stored row; only
                // the fields assigned below get values here.
                TBLMESSAGE_QUEUE objNew = new TBLMESSAGE_QUEUE(myID);

                objNew.SERIAL_NO = i_trx.SERIAL_NO;
                objNew.TRX_DATE = i_trx.TRX_DATE;
                objNew.MSG_CONTENT = i_strMsgContent;
                // Priority comes from the character at index 13 of TRX_STATUS; a shorter status or
                // a non-digit throws and is logged and rethrown.
                objNew.PRIORITY = Convert.ToByte(i_trx.TRX_STATUS.Substring(13, 1));
                // SQ is TRX_DATE followed by the current local time as HHmmss in 24-hour form; at
                // 14:05:09, for example, "140509" is appended. Unlike the string-key overloads,
                // callers do not supply SQ.
                objNew.SQ = i_trx.TRX_DATE + DateTime.Now.ToString("HHmmss");
                objNew.PROCESS = "F";
                objNew.R_CI_ID = i_trx.R_CI_ID;

                if (!isExist)
                {
                    moduleQueue.Save(objNew);
                }
                else
                {
                    moduleQueue.Update(objNew);
                }

            }

            catch (Exception Ex)
            {
                // Failures are logged and rethrown, so this method never returns false.
                fcnWriteLogFile("clsCommon.fcnPutMessageToQueue", Ex.Message);
                throw Ex;
            }
            return true;
        }
        /// <summary>
        /// Function : Vào queue định tuyến MLNS
        /// </summary>
        /// <param name="i_trx"></param>
        /// <param name="i_strMsgContent"></param>
        /// <returns></returns>
        public static bool fcnPutMessageToQueueMLNS(TBLTRANSACTIONMSG_ORG i_trx, string i_strMsgContent)
        {
            try
            {
                TBLMESSAGE_QUEUEModule moduleQueue = new TBLMESSAGE_QUEUEModule();
                // The existence check looks for the fixed routing type "501001".
                // Whether Save or Update runs below is therefore decided by the same key as
                // the one being written.
                bool isExist = IsExistTBLMESSAGE_QUEUE(i_trx.ID, "501001");
                // The queue key always uses the fixed transaction type "501001", the same value
                // fcnMakeMessageMLNS writes into the TRX_TYPE field. The row built here therefore
                // has the TRX_TYPE that the existence check on the line above tested.
                TBLMESSAGE_QUEUE.DomainObjectID myID =
                       new TBLMESSAGE_QUEUE.DomainObjectID(i_trx.ID, "501001");
                TBLMESSAGE_QUEUE objNew = new TBLMESSAGE_QUEUE(myID);

                // All other fields come from the transaction exactly as in
                // fcnPutMessageToQueue(TBLTRANSACTIONMSG_ORG, string); only the key's transaction
                // type differs.
                objNew.SERIAL_NO = i_trx.SERIAL_NO;
                objNew.TRX_DATE = i_trx.TRX_DATE;
                objNew.MSG_CONTENT = i_strMsgContent;
                // The same index-13 priority rule applies, but here a short or non-digit status
                // ends in the false return below instead of an exception.
                objNew.PRIORITY = Convert.ToByte(i_trx.TRX_STATUS.Substring(13, 1));
                objNew.SQ = i_trx.TRX_DATE + DateTime.Now.ToString("HHmmss");
                objNew.PROCESS = "F";
                objNew.R_CI_ID = i_trx.R_CI_ID;

                if (!isExist)
                {
                    moduleQueue.Save(objNew);
                }
                else
                {
                    moduleQueue.Update(objNew);
                }
                return true;
            }
            catch (Exception)
            {
                // Any failure, including Save or Update errors, returns false without logging,
                // unlike the other queue writers, so callers must check the result.
                return false;
            }
        }
        /// <summary>
        /// Function : Xây dựng messaage cho ISO8583 từ chuẩn iso
        /// </summary>
        /// <param name="trx">Giao dịch</param>
        /// <returns>Message Iso8583</returns>
        public static string fcnMakeMessage(TBLTRANSACTIONMSG_ORG trx)
        {
            string msgContent = "";

            try
            {
                //STEP 1 : Khởi tạo các đối tượng
                clsDAL Dal = new clsDAL();

                // The layout column is the first two characters of the transaction ID; an ID
                // shorter than two characters throws and is logged and rethrown.
                string transType = trx.ID.Substring(0, 2);
                string strFIELD_CODE = "";
                string strValue = "";
                string strFIELD_TYPE = "";
                string strMoneyField = "";
                int intFIELD_SIZE = 0;

                // SYSTEM_CODE is read once, while TAD_ID is read inside the switch each time its
                // field appears.
                string SYSTEM_CODE = clsCommon.fcnGetENVControl("SYSTEM_CODE").ToString();

                //Mo ta message
                DataTable dt = new DataTable();
                string sqlText = "";
                sqlText += " SELECT " +
                            "	FIELD_CODE, FIELD_TYPE, FIELD_SIZE, MONEYFIELD ";
                sqlText += " FROM   " +
                            "	TBLTRANSACTIONMESSAGEFORMAT ";
                sqlText += " WHERE  " +
                            "	(" + transType + " <> 0) ";
                sqlText += "    AND (NOT (" + transType + " IS NULL)) ";
                sqlText += "	 AND (FIELD_CODE <> 'Filter') ";
                sqlText += "    AND (FIELD_CODE <> 'Total') ";
                sqlText = sqlText + " ORDER BY " + transType + " ";
                // There is no empty check here: an empty layout simply skips the loop and returns
                // "".
                dt = Dal.fcnExecQuery(sqlText).Tables[0];

                foreach (DataRow dr in dt.Rows)
                {
                    strFIELD_CODE = dr["FIELD_CODE"] == DBNull.Value ? "" : dr["FIELD_CODE"].ToString();
                    strFIELD_TYPE = dr["FIELD_TYPE"] == DBNull.Value ? "" : dr["FIELD_TYPE"].ToString();
                    strMoneyField = dr["MONEYFIELD"] == DBNull.Value ? "" : dr["MONEYFIELD"].ToString();
                    // FIELD_SIZE is parsed from its text form, so a non-integer value throws.
                    intFIELD_SIZE = dr["FIELD_SIZE"] == DBNull.Value ? 0 : int.Parse(dr["FIELD_SIZE"].ToString());

                    // The switch matches codes exactly and case-sensitively; a code that differs
                    // only in case falls through to the reflection lookup.
                    switch (strFIELD_CODE)
                    {
                        case "SYSTEM_CODE": strValue = fcnInsertSpace(SYSTEM_CODE.ToString(), intFIELD_SIZE);
                            break;
                        case "TAD_ID":
                            string TAD_ID = clsCommon.fcnGetENVControl("TAD_ID");
                            strValue = fcnInsertSpace(TAD_ID, intFIELD_SIZE);
                            break;
                        // RESPOND_TIME and PROCESS_TIME get "" here and are widened to the full
                        // field size by the length check below, since "" is shorter than any
                        // positive size.
                        case "RESPOND_TIME": strValue = "";
                            break;
                        case "O_RPC_ID": strValue = fcnInsertSpace("", intFIELD_SIZE);
                            break;
                        case "R_RPC_ID": strValue = fcnInsertSpace("", intFIELD_SIZE);
                            break;
                        case "PROCESS_TIME": strValue = "";
                            break;
                        // CI code fields translate the numeric CI id on the entity into a code
                        // through fcnGetCICode_ByCI_ID, passing the id as text.
                        case "O_CI_CODE": strValue = fcnGetCICode_ByCI_ID(trx.O_CI_ID.ToString());
                            break;
                        case "R_CI_CODE": strValue = fcnGetCICode_ByCI_ID(trx.R_CI_ID.ToString());
                            break;
                        case "O_INDIRECT_CODE": strValue = fcnGetCICode_ByCI_ID(trx.O_INDIRECT_ID.ToString());
                            break;
                        case "R_INDIRECT_CODE": strValue = fcnGetCICode_ByCI_ID(trx.R_INDIRECT_ID.ToString());
                            break;
                        case "FEE_CI_CODE": strValue = fcnGetCICode_ByCI_ID(trx.FEE_CI_ID.ToString());
                            break;
                        default:
                            // The default case reads the public property whose name matches the
                            // code exactly. With no such property, prop is null and the call
                            // throws, which is logged and rethrown. A null property value becomes
                            // "" through the string concatenation.
                            System.Reflection.PropertyInfo prop = trx.GetType().GetProperty(strFIELD_CODE);
                            strValue = prop.GetValue(trx, null) + "";
                            break;
                    }

                    // Money fields get "00" appended to their text, so "1500" becomes "150000".
                    // This happens after the switch, so it applies to any code flagged "T".
                    if (strMoneyField.ToUpper() == "T")
                        strValue += "00";

                    // Only values shorter than the field size go through a padding helper. A value
                    // of exactly the size or longer is appended unchanged, and a longer value
                    // shifts every later field.
                    if (strValue.Length < intFIELD_SIZE)
                    {
                        if (strFIELD_TYPE != "N")
                            msgContent += fcnInsertSpace(strValue, intFIELD_SIZE);
                        else
                            msgContent += fcnInsertZero(strValue, intFIELD_SIZE);
                    }
                    else
                    {
                        msgContent += strValue;
                    }
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnMakeMessage", ex.Message);
                // throw ex rethrows the same object, with its stack trace restarting here.
                throw ex;
            }

            return msgContent;
        }
        /// <summary>
        /// Function : Xây dựng messaage cho ISO8583 từ chuẩn iso theo ban Định Tuyến
        /// </summary>
        /// <param name="sMSG_KEY"></param>
        /// <returns></returns>
        public static string fcnMakeMessageMLNS(string sMSG_KEY)
        {
            // Builds the routing message for the transaction stored under sMSG_KEY, using the HL
            // layout column instead of the type prefix.
            string msgContent = "";

            try
            {
                //STEP 1 : Khởi tạo các đối tượng
                clsDAL Dal = new clsDAL();
                TBLTRANSACTIONMSG_ORGModule moduleTrx = new TBLTRANSACTIONMSG_ORGModule();
                TBLTRANSACTIONMSG_ORG trx = new TBLTRANSACTIONMSG_ORG();
                // The transaction is loaded by key through GetById(sMSG_KEY, true). All later
                // fields read this entity, so a lookup that yields no entity fails at the first
                // field that uses it.
                trx = moduleTrx.GetById(sMSG_KEY, true);

                string strFIELD_CODE = "";
                string strValue = "";
                string strFIELD_TYPE = "";
                string strMoneyField = "";
                int intFIELD_SIZE = 0;

                // SYSTEM_CODE is read once; TAD_ID is read inside the switch each time its field
                // appears, as in fcnMakeMessage(TBLTRANSACTIONMSG_ORG).
                string SYSTEM_CODE = fcnGetENVControl("SYSTEM_CODE").ToString();

                //Mo ta message
                DataTable dt = new DataTable();
                string sqlText = "";
                sqlText += " SELECT " +
                            "	FIELD_CODE, FIELD_TYPE, FIELD_SIZE, MONEYFIELD ";
                sqlText += " FROM   " +
                            "	TBLTRANSACTIONMESSAGEFORMAT ";
                // Every layout row with HL greater than zero is emitted in HL order, so all
                // routing messages share one layout regardless of the original type. Unlike the
                // other builders, Filter and Total rows are not excluded here.
                sqlText += " WHERE HL>0 ";
                sqlText += " ORDER BY HL ";
                dt = Dal.fcnExecQuery(sqlText).Tables[0];

                foreach (DataRow dr in dt.Rows)
                {
                    strFIELD_CODE = dr["FIELD_CODE"] == DBNull.Value ? "" : dr["FIELD_CODE"].ToString();
                    strFIELD_TYPE = dr["FIELD_TYPE"] == DBNull.Value ? "" : dr["FIELD_TYPE"].ToString();
                    strMoneyField = dr["MONEYFIELD"] == DBNull.Value ? "" : dr["MONEYFIELD"].ToString();
                    // FIELD_SIZE is parsed from text; a non-integer value throws.
                    intFIELD_SIZE = dr["FIELD_SIZE"] == DBNull.Value ? 0 : int.Parse(dr["FIELD_SIZE"].ToString());

                    // Codes are matched after upper-casing, but the default branch passes the
                    // stored code to GetProperty, so the property lookup itself stays
                    // case-sensitive.
                    switch (strFIELD_CODE.ToUpper())
                    {
                        case "SYSTEM_CODE": strValue = fcnInsertSpace(SYSTEM_CODE.ToString(), intFIELD_SIZE);
                            break;
                        case "TAD_ID":
                            string TAD_ID = clsCommon.fcnGetENVControl("TAD_ID");
                            strValue = fcnInsertSpace(TAD_ID, intFIELD_SIZE);
                            break;
                        case "RESPOND_TIME": strValue = fcnInsertSpace("", intFIELD_SIZE);
                            break;
                        case "PROCESS_TIME": strValue = fcnInsertSpace("", intFIELD_SIZE);
                            break;
                        case "O_RPC_ID": strValue = fcnInsertSpace("", intFIELD_SIZE);
                            break;
                        case "R_RPC_ID": strValue = fcnInsertSpace("", intFIELD_SIZE);
                            break;
                        // TRX_DATE takes the first eight characters of the entity's TRX_DATE,
                        // while TRX_TIME uses the whole string. A null or shorter TRX_DATE throws.
                        case "TRX_DATE": strValue = fcnInsertSpace(trx.TRX_DATE.ToString().Substring(0, 8), intFIELD_SIZE);
                            break;
                        case "TRX_TIME": strValue = fcnInsertSpace(trx.TRX_DATE, intFIELD_SIZE);
                            break;
                        case "TRX_TYPE": strValue = "501001";//Định Tuyến Ngân Sách
                            break;
                        // The original transaction type survives only through this TRX_TYPE_ORG
                        // field. The TRX_TYPE field above always carries the fixed routing value,
                        // padded by the length check below when the field is wider than six
                        // characters.
                        case "TRX_TYPE_ORG": strValue = fcnInsertSpace(trx.TRX_TYPE, intFIELD_SIZE);
                            break;
                        // Sender and receiver CI codes are looked up from their numeric ids; the
                        // indirect and fee CI codes handled by
                        // fcnMakeMessage(TBLTRANSACTIONMSG_ORG) go through reflection here
                        // instead.
                        case "O_CI_CODE": strValue = fcnGetCICode_ByCI_ID(trx.O_CI_ID.ToString());
                            break;
                        case "R_CI_CODE": strValue = fcnGetCICode_ByCI_ID(trx.R_CI_ID.ToString());
                            break;
                        // RESPONSE_CODE is emitted blank and widened to its size by the length
                        // check below.
                        case "RESPONSE_CODE": strValue = "";
                            break;
                        default:
                            // A code with no matching public property makes prop null and throws,
                            // which is logged and rethrown.
                            System.Reflection.PropertyInfo prop = trx.GetType().GetProperty(strFIELD_CODE);
                            strValue = prop.GetValue(trx, null) + "";
                            break;
                    }

                    // Money fields get "00" appended, as in the entity-based builder.
                    if (strMoneyField.ToUpper() == "T")
                        strValue += "00";

                    // Values at or above the field size are appended unpadded, as in the
                    // entity-based builder.
                    if (strValue.Length < intFIELD_SIZE)
                    {
                        if (strFIELD_TYPE != "N")
                            msgContent += fcnInsertSpace(strValue, intFIELD_SIZE);
                        else
                            msgContent += fcnInsertZero(strValue, intFIELD_SIZE);
                    }
                    else
                    {
                        msgContent += strValue;
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged under its own method name, then rethrown as the same object.
                fcnWriteLogFile("clsCommon.fcnMakeMessageMLNS", ex.Message);
                throw ex;
            }

            return msgContent;
        }
        /// <summary>
        /// Function: Set cho nhữn message không gửi được là đã gửi
        /// Mục đích: tức là k cho vào transaction_org để lần sau kiểm tra lại, điều này cũng đồng thời giảm số record của transaction org
        /// </summary>
        /// <param name="i_strTRX_TYPE"></param>
        /// <param name="i_lngO_CI_ID"></param>
        /// <param name="i_strTRX_DATE"></param>
        /// <param name="i_strSERIAL_NO"></param>
        private static void fcnAuditSetDeleteStatus(string i_strTRX_TYPE, long i_lngO_CI_ID, string i_strTRX_DATE, string i_strSERIAL_NO)
        {
            // Sets MSG_DELETE to "T" on every audit row that matches the type, sending CI, date
            // and serial number.
            TBLTRANSACTIONMSG_AUDITModule moduleTRX_Aduit =
                        new TBLTRANSACTIONMSG_AUDITModule();

            string strSql = "";
            // The query text starts at FROM and goes to GetByQueryString, like the queue lookups
            // above. String values have their single quotes doubled, while the numeric O_CI_ID is
            // appended unquoted.
            strSql += " FROM TBLTRANSACTIONMSG_AUDIT ";
            strSql = strSql + " WHERE TRX_TYPE = '" + (i_strTRX_TYPE + "").Replace("'", "''") + "' ";
            strSql = strSql + "   AND O_CI_ID = " + i_lngO_CI_ID;
            strSql = strSql + "   AND TRX_DATE = '" + (i_strTRX_DATE + "").Replace("'", "''") + "' ";
            strSql = strSql + "   AND SERIAL_NO = '" + (i_strSERIAL_NO + "").Replace("'", "''") + "' ";
            try
            {
                System.Collections.Generic.List<TBLTRANSACTIONMSG_AUDIT> lstTRX_Aduit
                    = moduleTRX_Aduit.GetByQueryString(strSql);
                // Each matching row is updated on its own. When nothing matches, the loop does not
                // run and the method returns without error.
                foreach (TBLTRANSACTIONMSG_AUDIT item in lstTRX_Aduit)
                {
                    item.MSG_DELETE = "T";
                    moduleTRX_Aduit.Update(item);
                }
            }
            catch (Exception Ex)
            {
                // Any failure in the lookup or an update is logged and rethrown to the caller.
                fcnWriteLogFile("clsCommon.fcnAuditSetDeleteStatus", Ex.Message);
                throw Ex;
            }
        }
    }

}
