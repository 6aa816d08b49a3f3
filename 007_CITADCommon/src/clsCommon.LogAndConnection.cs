/*
 * Static helpers for logging, database connectivity, configuration settings and reconciliation
 * checks. The two log writers each append one UTF-8 line per call to a per-day file under the
 * folder from fcnGetAppPath. The connection check, the file check and the collect checks call
 * fcnWriteLogFile to record failures or mismatches. SQL and query text is built by string
 * concatenation, and each caller-supplied text value is first passed through fcnSqlEscape. The
 * queries run through clsDAL.fcnExecQuery or the TBL...Module classes. Both collect checks read
 * stored totals, recompute totals from transaction rows grouped by TRX_TYPE, and require the two
 * result sets to match row for row.
 */
using System;
using System.Collections.Generic;
using System.Resources;
using CITAD.Core.Domain;
using CITAD.Data;
using System.Data;
using System.Web;
using System.Web.SessionState;
using System.Configuration;

namespace CITAD.Common
{
    /// <summary>
    /// TỔNG QUÁT CÁC HÀM THƯỜNG DÙNG
    /// </summary>
    public partial class clsCommon
    {
        /// <summary>
        /// Appends one line to today's log file and creates the log folder first when it is
        /// missing. The file name is the current date formatted with CitadShortDateFormat plus
        /// ".log", so all calls on the same day share one file. Any exception, including one caused
        /// by a null sDesc, is rethrown to the caller.
        /// </summary>
        public static void fcnWriteLogFile(string sDesc, string i_strLog)
        {
            System.IO.FileStream fsLog;
            string strLogFileName;
            string strLogFile;
            // The folder path is joined to the file name by plain concatenation, so the value from
            // fcnGetAppPath must already end with a directory separator.
            string strFilePath = fcnGetAppPath();
            System.IO.DirectoryInfo direct = new System.IO.DirectoryInfo(strFilePath);
            try
            {
                if (!direct.Exists)
                {
                    direct.Create();
                    direct = null;
                }

                DateTime dt = System.DateTime.Now;
                strLogFileName = dt.ToString(CitadShortDateFormat) + ".log";
                // Append opens the file at its end or creates it. ReadWrite sharing lets other
                // handles open the same file at the same time.
                fsLog = new System.IO.FileStream(strFilePath + strLogFileName, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite);
                // Line layout is the fixed tags, a timestamp to the second in yyyy-MM-dd HH:mm:ss
                // form, the caller's description in brackets, then the message with no separator,
                // ending in CRLF. sDesc.ToString() throws when sDesc is null.
                strLogFile = "[CITAD][X405.1][" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] [" + sDesc.ToString() + "]" + i_strLog + "\r\n";
                // The byte count comes from the UTF-8 encoding rather than the character count, so
                // non-ASCII text such as Vietnamese diacritics is written in full.
                fsLog.Write(System.Text.Encoding.UTF8.GetBytes(strLogFile), 0, System.Text.Encoding.UTF8.GetByteCount(strLogFile));
                fsLog.Close();
                fsLog.Dispose();
                fsLog = null;

            }
            catch (Exception e)
            {
                // Rethrown, so a failure to log surfaces in whatever method called the log writer.
                throw e;
            }
            finally
            {
                // A full garbage collection runs after every call, whether the write succeeded or
                // not.
                System.GC.Collect();
            }
        }

        /// <summary>
        /// Same as fcnWriteLogFile, but each line also carries the bank code stored in ENV_CONTROL
        /// and a short database tag. This costs an ENV_CONTROL lookup on every call.
        /// </summary>
        public static void fcnWriteLogFileBankCode(string sDesc, string i_strLog)
        {
            System.IO.FileStream fsLog;
            string strLogFileName;
            string strLogFile;
            string strFilePath = fcnGetAppPath();
            System.IO.DirectoryInfo direct = new System.IO.DirectoryInfo(strFilePath);
            try
            {
                if (!direct.Exists)
                {
                    direct.Create();
                    direct = null;
                }
                TBLENV_CONTROLModule objENV_CONTROLModule = new TBLENV_CONTROLModule();
                string sBankCode = "00000000";
                // Reads the BANK_CODE row. If GetById finds no row and returns null, reading VALUE
                // throws, the exception goes back to the caller, and nothing is logged.
                sBankCode =  objENV_CONTROLModule.GetById("BANK_CODE").VALUE;
                var objDAL = new clsDAL();

                // The tag is ORA when clsDAL reports Oracle and SQL for any other database type.
                var dbType = "SQL";
                if (objDAL.DataBaseType == eDataBaseType.ORACLE) {
                    dbType = "ORA";
                }

                DateTime dt = System.DateTime.Now;
                strLogFileName = dt.ToString(CitadShortDateFormat) + ".log";
                fsLog = new System.IO.FileStream(strFilePath + strLogFileName, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite);
                // Example: bank code 12345678 on Oracle gives a line starting
                // [CITAD][X405.1][12345678:ORA] followed by the timestamp block.
                strLogFile = "[CITAD][X405.1][" + sBankCode + ":" + dbType + "][" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] [" + sDesc.ToString() + "]" + i_strLog + "\r\n";
                fsLog.Write(System.Text.Encoding.UTF8.GetBytes(strLogFile), 0, System.Text.Encoding.UTF8.GetByteCount(strLogFile));
                fsLog.Close();
                fsLog.Dispose();
                fsLog = null;

            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                System.GC.Collect();
            }
        }

        /// <summary>
        /// Tests a connection string by opening and closing a connection, and returns true only
        /// when Open succeeds. sDBType must be exactly "ORACLE" (case-sensitive) to take the Oracle
        /// path; any other value, null included, tests with SqlConnection. Failures are not thrown:
        /// the innermost exception message is logged and false is returned.
        /// </summary>
        public static bool fcnCheckConnection(string sStrConnect, string sDBType)
        {
            bool b = false;
            try
            {
                if (sDBType == "ORACLE")
                {
                    try
                    {
                        // The Oracle connection type is resolved at run time by type and assembly
                        // name through NHibernate's ReflectHelper and created with Activator. No
                        // compile-time reference to the Oracle provider is needed.
                        NHibernate.Util.AssemblyQualifiedTypeName oName = new NHibernate.Util.AssemblyQualifiedTypeName("Oracle.DataAccess.Client.OracleConnection", "Oracle.DataAccess");
                        Type cnnType = NHibernate.Util.ReflectHelper.TypeFromAssembly(oName, true);
                        System.Data.IDbConnection cnn = (System.Data.IDbConnection)Activator.CreateInstance(cnnType);
                        cnn.ConnectionString = sStrConnect;
                        cnn.Open();
                        cnn.Close();
                        b = true;
                    }
                    catch (Exception cEx)
                    {
                        // Find the innermost exception.
                        while (cEx.InnerException != null) cEx = cEx.InnerException;
                        fcnWriteLogFile("clsCommon.fcnCheckConnection", cEx.Message);
                        return false;

                    }
                }
                else
                {
                    System.Data.SqlClient.SqlConnection cnn = new System.Data.SqlClient.SqlConnection();
                    // Setting ConnectionString sits outside the inner try. A malformed string
                    // therefore throws here and is handled by the outer catch, which also logs and
                    // returns false.
                    cnn.ConnectionString = sStrConnect;
                    try
                    {
                        cnn.Open();
                        cnn.Close();
                        b = true;
                    }
                    catch (Exception cEx)
                    {
                        // Find the innermost exception.
                        while (cEx.InnerException != null) cEx = cEx.InnerException;
                        fcnWriteLogFile("clsCommon.fcnCheckConnection", cEx.Message);
                        return false;

                    }
                }
                // Reached only after Open and Close succeeded in one of the branches.
                return b;
            }
            catch (Exception ex)
            {
                // Find the innermost exception.
                while (ex.InnerException != null) ex = ex.InnerException;
                // This handler also receives anything thrown by the logging calls in the inner
                // handlers. If logging fails again here, that exception leaves the method.
                fcnWriteLogFile("clsCommon.fcnCheckConnection", ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Reads GRID_SIZE from ENV_CONTROL and falls back to 10 when the value is not an integer
        /// or is zero. Examples: "25" gives 25, "0" gives 10, and "abc" gives 10, because TryParse
        /// sets the out value to 0 and the else branch restores 10. Negative numbers such as "-5"
        /// pass through unchanged.
        /// </summary>
        public static int fcnGetGRID_SIZE()
        {
            int iBUSINESS_INVOICE = 10;
            try
            {
                string strBUSINESS_INVOICE = fcnGetENVControl("GRID_SIZE");
                if (int.TryParse(strBUSINESS_INVOICE, out iBUSINESS_INVOICE))
                {
                    if (iBUSINESS_INVOICE == 0) iBUSINESS_INVOICE = 10;
                }
                else
                {
                    iBUSINESS_INVOICE = 10;
                }
            }
            catch (Exception)
            {
            }
            // An exception from fcnGetENVControl is swallowed. The variable still holds its
            // initial 10 in that case, since TryParse was never reached.
            return iBUSINESS_INVOICE;
        }

        /// <summary>
        /// Returns the STEP of a TBLDATE_STEP row whose TRX_DATE equals the given text, or an empty
        /// string when no row matches. The query has no ordering, so when several rows share the
        /// date, the data source decides which one comes first. Exceptions are rethrown.
        /// </summary>
        public static string fcnGetSTEP(string i_strCI_Date)
        {
            try
            {
                TBLDATE_STEPModule objTBLDATE_STEPModule = new TBLDATE_STEPModule();
                // The date is compared as a quoted literal with single quotes doubled, so the
                // caller must pass it in the exact text form stored in TRX_DATE.
                List<TBLDATE_STEP> lstTBLVUT_HOSTTo_POS_CBM = objTBLDATE_STEPModule.GetByQueryString("FROM TBLDATE_STEP WHERE TRX_DATE = '" + fcnSqlEscape(i_strCI_Date) + "'");

                if (lstTBLVUT_HOSTTo_POS_CBM.Count == 0)
                {
                    return "";
                }
                return lstTBLVUT_HOSTTo_POS_CBM[0].STEP;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Inserts or updates one ENV_CONTROL setting. The value is trimmed, then inserted as a new
        /// row when the key is absent or updated only when it differs, and Commit follows either
        /// path. A null value throws at Trim before any database work.
        /// </summary>
        public static void fcnSaveENV_CONTROL(string i_strTYPE, string i_strValue)
        {
            i_strValue = i_strValue.Trim();
            TBLENV_CONTROLModule objENVModule = new TBLENV_CONTROLModule();
            // The lookup runs before BeginTransaction, so the existence check is outside the
            // transaction.
            TBLENV_CONTROL objRESOURCE_TYPE = objENVModule.GetById(i_strTYPE);

            objENVModule.BeginTransaction();
            if (objRESOURCE_TYPE == null)
            {
                objRESOURCE_TYPE = new TBLENV_CONTROL(i_strTYPE);
                objRESOURCE_TYPE.VALUE = i_strValue;
                objENVModule.Save(objRESOURCE_TYPE);
            }
            else
            {
                // The comparison uses the trimmed value. For example, a stored "20" with input "
                // 20 " leaves the row untouched, and the method only commits.
                if (objRESOURCE_TYPE.VALUE != i_strValue)
                {
                    objRESOURCE_TYPE.VALUE = i_strValue;
                    objENVModule.Update(objRESOURCE_TYPE);
                }
            }
            objENVModule.Commit();
        }

        /// <summary>
        /// Builds the application's root URL from server variables. The scheme is https unless
        /// SERVER_PORT_SECURE is missing or "0". Ports 80 and 443 are dropped whatever the scheme,
        /// so https on port 80 also omits the port.
        /// </summary>
        public static string GetBaseURL(System.Web.HttpRequest Request)
        {
            string s = Request.ServerVariables["SERVER_PORT_SECURE"];
            if (s == null || s == "0")
                s = "http://";
            else s = "https://";

            string serverName = Request.Url.Host;
            string serverPort = Request.ServerVariables["SERVER_PORT"];

            if (serverPort == null || serverPort == "80" || serverPort == "443")
                serverPort = "";
            else
                serverPort = ":" + serverPort;

            // ApplicationPath "/" (length 1) is left as is, while a virtual path such as "/app"
            // becomes "/app/", so the result ends with a slash in both cases.
            string applicationPath = Request.ApplicationPath;

            if (applicationPath.Length > 1)
                applicationPath += "/";

            return s + serverName + serverPort + applicationPath;
        }
        /// <summary>
        /// Upper-cases only the first character, using the current culture, and keeps the rest:
        /// "mot tram" becomes "Mot tram". An empty string throws at strMoney[0], and null throws as
        /// well.
        /// </summary>
        public static string fcnFormatMoneyChar(string strMoney)
        {
            string strMoneyWord = "";

            strMoneyWord = strMoney[0].ToString().ToUpper() + strMoney.Substring(1,strMoney.Length - 1).ToString();

            return strMoneyWord;
        }

        public static string fcnFormatMoneyWord(object objMoney)
        {
            string Result = "";
            fcnGetLanguage();
            return Result;
        }

        /// <summary>
        /// Returns true when at least one TBLFILE_LIST row for the date has a TRX_FILE_NAME that
        /// starts with the given name and has FILE_STATUS '01'.
        /// </summary>
        public static bool fcnCheckExistsFile(string i_strTRX_DATE, string i_strFILE_NAME)
        {
            var objDAL = new clsDAL();
            DataSet dtbData;
            string strQuery = "";
            strQuery += " SELECT COUNT(*) ";
            strQuery += " FROM TBLFILE_LIST ";
            strQuery += " WHERE TRX_DATE = '" + fcnSqlEscape(i_strTRX_DATE) + "' ";
            // Only quotes are escaped, so % or _ inside the file name still act as LIKE wildcards.
            // A name of ABC matches ABC, ABC01 and any other name with that prefix.
            strQuery += "     AND TRX_FILE_NAME LIKE '" + fcnSqlEscape(i_strFILE_NAME) + "%' ";
            strQuery += "     AND FILE_STATUS = '01' ";
            try
            {
                dtbData = objDAL.fcnExecQuery(strQuery);
                // The single cell holds the count and is compared as text against "0". A result
                // with no table or no row throws here and is logged below.
                return dtbData.Tables[0].Rows[0][0].ToString() != "0";
            }
            catch (Exception ex)
            {
                // Errors are logged under this method's name and then rethrown.
                clsCommon.fcnWriteLogFile("clsCommon.fcnCheckExistsFile", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Reconciles stored totals in the LV/HV COMPARE_COLLECT tables with totals recomputed from
        /// the LV/HV COMPARE rows for one date and one CI. Returns true only when both result sets
        /// have the same number of rows and every stored row has an exact match on TRX_TYPE,
        /// TRX_COUNT, AMOUNT and SD_RV. On a mismatch both sets are written to the log. A null
        /// DataSet, or one with no tables, from either query returns false without logging.
        /// </summary>
        public static bool fcnCheckCollect(string i_strTRX_DATE, string i_strCI_ID, string i_strSERV_CODE, string i_strIN_OUT)
        {
            bool b = true;
            clsDAL objDAL = new clsDAL();
            string strQuery = "", strQuery1 = "", strQuery2 = "";
            try
            {
                strQuery1 = " SELECT TRX_TYPE, TRX_COUNT, AMOUNT, SD_RV ";
                // The stored-totals query filters by date only, with no CI condition, and drops
                // rows with a zero count. It keeps SD_RV 'R' for IN and 'O' for OUT, and any other
                // IN_OUT value, such as ALL, keeps both.
                strQuery2 = " WHERE TRX_DATE = '" + fcnSqlEscape(i_strTRX_DATE) + "' ";
                strQuery2 += " AND TRX_COUNT <> 0 ";
                switch (i_strIN_OUT)
                {
                    case "IN":
                        strQuery2 += " AND SD_RV = 'R' ";
                        break;
                    case "OUT":
                        strQuery2 += " AND SD_RV = 'O' ";
                        break;
                }
                // ALL reads both tables with UNION, which also removes rows that are identical in
                // all four columns.
                switch (i_strSERV_CODE)
                {
                    case "LV":
                        strQuery = strQuery1 + " FROM TBLLV_COMPARE_COLLECT " + strQuery2;
                        break;
                    case "HV":
                        strQuery = strQuery1 + " FROM TBLHV_COMPARE_COLLECT " + strQuery2;
                        break;
                    case "ALL":
                        strQuery = strQuery1 + " FROM TBLLV_COMPARE_COLLECT " + strQuery2;
                        strQuery = strQuery + " UNION " + strQuery1 + " FROM TBLHV_COMPARE_COLLECT " + strQuery2;
                        break;
                }
                DataSet dtbData = objDAL.fcnExecQuery(strQuery);
                if (dtbData == null)
                {
                    return false;
                }
                if (dtbData.Tables.Count == 0)
                {
                    return false;
                }

                // Oracle forms are the default, and only MSSQL switches to CONVERT(BIGINT) and
                // SUBSTRING. AMOUNT is summed as a number in both dialects, so it must hold
                // numeric text.
                string sum = "SUM(TO_NUMBER(AMOUNT)) AS AMOUNT";
                string substr = "SUBSTR";
                if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    sum = "SUM(CONVERT(BIGINT,AMOUNT)) AS AMOUNT";
                    substr = "SUBSTRING";
                }

                string strQueryIn = "";
                string strQueryOut = "";
                strQuery1 = "";
                strQuery2 = "";
                string strQuery3 = "";
                string strQuery4 = "";
                string strQuery5 = "";
                // Rows selected by R_CI_ID are labelled 'R' and rows selected by O_CI_ID are
                // labelled 'O', which lines them up with the SD_RV values of the stored table.
                strQuery1 = strQuery1 + " SELECT TRX_TYPE, COUNT(SERIAL_NO) AS TRX_COUNT, " + sum + ", 'R' AS SD_RV ";
                strQuery2 = strQuery2 + " WHERE TRX_DATE = '" + fcnSqlEscape(i_strTRX_DATE) + "' ";
                strQuery2 = strQuery2 + " AND R_CI_ID = '" + fcnSqlEscape(i_strCI_ID) + "'";
                // Keeps response codes whose characters 2 to 4 are 000, except 0000 itself: 1000
                // passes, while 0000 and 1001 do not. SUBSTR and SUBSTRING both count from
                // position 1.
                strQuery2 = strQuery2 + " AND " + substr + "(RESPONSE_CODE,2,3) = '000' AND RESPONSE_CODE <> '0000' ";
                // Grouping gives one recomputed row per TRX_TYPE, carrying that type's count and
                // summed amount.
                strQuery2 += " GROUP BY TRX_TYPE ";
                strQuery3 = strQuery3 + " SELECT TRX_TYPE, COUNT(SERIAL_NO) AS TRX_COUNT, " + sum + ", 'O' AS SD_RV ";
                strQuery4 = strQuery4 + " WHERE TRX_DATE = '" + fcnSqlEscape(i_strTRX_DATE) + "' ";
                strQuery4 = strQuery4 + " AND O_CI_ID = '" + fcnSqlEscape(i_strCI_ID) + "'";
                strQuery4 = strQuery4 + " AND " + substr + "(RESPONSE_CODE,2,3) = '000' AND RESPONSE_CODE <> '0000' ";
                strQuery4 += " GROUP BY TRX_TYPE ";
                switch (i_strSERV_CODE)
                {
                    case "LV":
                        strQueryIn = strQuery1 + " FROM TBLLV_COMPARE " + strQuery2;
                        strQueryOut = strQuery3 + " FROM TBLLV_COMPARE " + strQuery4;
                        break;
                    case "HV":
                        strQueryIn = strQuery1 + " FROM TBLHV_COMPARE " + strQuery2;
                        strQueryOut = strQuery3 + " FROM TBLHV_COMPARE " + strQuery4;
                        break;
                    case "ALL":
                        strQueryIn = strQuery1 + " FROM TBLLV_COMPARE " + strQuery2;
                        strQueryIn = strQueryIn + " UNION " + strQuery1 + " FROM TBLHV_COMPARE " + strQuery2;
                        strQueryOut = strQuery3 + " FROM TBLLV_COMPARE " + strQuery4;
                        strQueryOut = strQueryOut + " UNION " + strQuery3 + " FROM TBLHV_COMPARE " + strQuery4;
                        break;
                }
                // For ALL the two directions are joined with UNION. The stored-totals query needs
                // no ALL branch, because its missing SD_RV filter already keeps both directions.
                switch (i_strIN_OUT)
                {
                    case "IN":
                        strQuery = strQueryIn;
                        break;
                    case "OUT":
                        strQuery = strQueryOut;
                        break;
                    case "ALL":
                        strQuery = strQueryIn + " UNION " + strQueryOut;
                        break;
                }
                DataSet dtbData1 = objDAL.fcnExecQuery(strQuery);
                if (dtbData1 == null)
                {
                    return false;
                }
                if (dtbData1.Tables.Count == 0)
                {
                    return false;
                }

                // Row counts must agree first. Each stored row is then looked up in the recomputed
                // table with a DataTable.Select filter such as TRX_TYPE = 5 AND TRX_COUNT = 3 AND
                // AMOUNT = 1500 AND SD_RV = 'R'. Equal counts plus a match for every stored row is
                // the condition for true.
                if (dtbData.Tables[0].Rows.Count != dtbData1.Tables[0].Rows.Count)
                {
                    b = false;
                }
                else
                {
                    strQuery5 = "";
                    foreach (DataRow dr in dtbData.Tables[0].Rows)
                    {
                        strQuery5 = " TRX_TYPE = " + dr["TRX_TYPE"];
                        strQuery5 = strQuery5 + " AND TRX_COUNT = " + dr["TRX_COUNT"];
                        strQuery5 = strQuery5 + " AND AMOUNT = " + dr["AMOUNT"];
                        strQuery5 = strQuery5 + " AND SD_RV = '" + dr["SD_RV"] + "'";
                        DataRow[] drs = dtbData1.Tables[0].Select(strQuery5);
                        // The first stored row without a match ends the loop.
                        if (drs.Length == 0)
                        {
                            b = false;
                            break;
                        }
                    }
                }
                // On a mismatch, the parameters and both result tables are logged side by side.
                // The early false returns above skip this step.
                if (!b)
                {
                    string strLogDetail = "\r\n=============================================";
                    strLogDetail = strLogDetail + "\r\n TRX_DATE: " + i_strTRX_DATE;
                    strLogDetail = strLogDetail + "\r\n CI_ID: " + i_strCI_ID;
                    strLogDetail = strLogDetail + "\r\n SERV_CODE: " + i_strSERV_CODE;
                    strLogDetail = strLogDetail + "\r\n IN_OUT: " + i_strIN_OUT;
                    strLogDetail = strLogDetail + "\r\n Table COLLECT:=========================== ";
                    foreach (DataRow dr in dtbData.Tables[0].Rows)
                    {
                        strLogDetail = strLogDetail + "\r\n TRX_TYPE: " + dr["TRX_TYPE"];
                        strLogDetail = strLogDetail + "\t SD_RV: " + dr["SD_RV"];
                        strLogDetail = strLogDetail + "\t TRX_COUNT: " + dr["TRX_COUNT"];
                        strLogDetail = strLogDetail + "\t\t AMOUNT: " + dr["AMOUNT"];
                    }
                    strLogDetail = strLogDetail + "\r\n Table COMPARE:=========================== ";
                    foreach (DataRow dr in dtbData1.Tables[0].Rows)
                    {
                        strLogDetail = strLogDetail + "\r\n TRX_TYPE: " + dr["TRX_TYPE"];
                        strLogDetail = strLogDetail + "\t SD_RV: " + dr["SD_RV"];
                        strLogDetail = strLogDetail + "\t TRX_COUNT: " + dr["TRX_COUNT"];
                        strLogDetail = strLogDetail + "\t\t AMOUNT: " + dr["AMOUNT"];
                    }
                    strLogDetail = strLogDetail + "\r\n=============================================";
                    clsCommon.fcnWriteLogFile("clsCommon.fcnCheckCollect", strLogDetail);
                }
                return b;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Performs the same reconciliation as fcnCheckCollect over the TBLHLV/TBLHHV tables. The
        /// recomputed side is widened to every CI that shares the CI_SYSTEM_ID of the given CI.
        /// Mismatch logs use the tag clsCommon.fcnCheckCollect, so entries from both methods carry
        /// the same name.
        /// </summary>
        public static bool fcnCheckCollectHO(string i_strTRX_DATE, string i_strCI_ID, string i_strSERV_CODE, string i_strIN_OUT)
        {
            bool b = true;
            clsDAL objDAL = new clsDAL();
            string strQuery = "", strQuery1 = "", strQuery2 = "";
            try
            {
                strQuery1 = " SELECT TRX_TYPE, TRX_COUNT, AMOUNT, SD_RV ";
                strQuery2 = " WHERE TRX_DATE = '" + fcnSqlEscape(i_strTRX_DATE) + "' ";
                strQuery2 += " AND TRX_COUNT <> 0 ";
                switch (i_strIN_OUT)
                {
                    case "IN":
                        strQuery2 += " AND SD_RV = 'R' ";
                        break;
                    case "OUT":
                        strQuery2 += " AND SD_RV = 'O' ";
                        break;
                }
                switch (i_strSERV_CODE)
                {
                    case "LV":
                        strQuery = strQuery1 + " FROM TBLHLV_COMPARE_COLLECT " + strQuery2;
                        break;
                    case "HV":
                        strQuery = strQuery1 + " FROM TBLHHV_COMPARE_COLLECT " + strQuery2;
                        break;
                    case "ALL":
                        strQuery = strQuery1 + " FROM TBLHLV_COMPARE_COLLECT " + strQuery2;
                        strQuery = strQuery + " UNION " + strQuery1 + " FROM TBLHHV_COMPARE_COLLECT " + strQuery2;
                        break;
                }
                DataSet dtbData = objDAL.fcnExecQuery(strQuery);
                if (dtbData == null)
                {
                    return false;
                }
                if (dtbData.Tables.Count == 0)
                {
                    return false;
                }

                string sum = "SUM(TO_NUMBER(AMOUNT)) AS AMOUNT";
                string substr = "SUBSTR";
                if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    sum = "SUM(CONVERT(BIGINT,AMOUNT)) AS AMOUNT";
                    substr = "SUBSTRING";
                }

                string strQueryIn = "";
                string strQueryOut = "";
                strQuery1 = "";
                strQuery2 = "";
                string strQuery3 = "";
                string strQuery4 = "";
                string strQuery5 = "";
                strQuery1 = strQuery1 + " SELECT TRX_TYPE, COUNT(SERIAL_NO) AS TRX_COUNT, " + sum + ", 'R' AS SD_RV ";
                strQuery2 = strQuery2 + " WHERE TRX_DATE = '" + fcnSqlEscape(i_strTRX_DATE) + "' ";
                // The inner subquery finds the given CI's CI_SYSTEM_ID and the outer one lists
                // every CI_ID with that id. The inner subquery is compared with =, so it must
                // return at most one row, which needs CI_ID to be unique in TBLCI_LIST.
                strQuery2 = strQuery2 + " AND R_CI_ID IN (SELECT CI_ID FROM TBLCI_LIST WHERE CI_SYSTEM_ID = (SELECT CI_SYSTEM_ID FROM TBLCI_LIST WHERE CI_ID = '" + fcnSqlEscape(i_strCI_ID) + "')) ";
                strQuery2 = strQuery2 + " AND " + substr + "(RESPONSE_CODE,2,3) = '000' AND RESPONSE_CODE <> '0000' ";
                strQuery2 += " GROUP BY TRX_TYPE ";
                strQuery3 = strQuery3 + " SELECT TRX_TYPE, COUNT(SERIAL_NO) AS TRX_COUNT, " + sum + ", 'O' AS SD_RV ";
                strQuery4 = strQuery4 + " WHERE TRX_DATE = '" + fcnSqlEscape(i_strTRX_DATE) + "' ";
                strQuery4 = strQuery4 + " AND O_CI_ID IN (SELECT CI_ID FROM TBLCI_LIST WHERE CI_SYSTEM_ID = (SELECT CI_SYSTEM_ID FROM TBLCI_LIST WHERE CI_ID = '" + fcnSqlEscape(i_strCI_ID) + "')) ";
                strQuery4 = strQuery4 + " AND " + substr + "(RESPONSE_CODE,2,3) = '000' AND RESPONSE_CODE <> '0000' ";
                strQuery4 += " GROUP BY TRX_TYPE ";
                switch (i_strSERV_CODE)
                {
                    case "LV":
                        strQueryIn = strQuery1 + " FROM TBLHLV_COMPARE " + strQuery2;
                        strQueryOut = strQuery3 + " FROM TBLHLV_COMPARE " + strQuery4;
                        break;
                    case "HV":
                        strQueryIn = strQuery1 + " FROM TBLHHV_COMPARE " + strQuery2;
                        strQueryOut = strQuery3 + " FROM TBLHHV_COMPARE " + strQuery4;
                        break;
                    case "ALL":
                        strQueryIn = strQuery1 + " FROM TBLHLV_COMPARE " + strQuery2;
                        strQueryIn = strQueryIn + " UNION " + strQuery1 + " FROM TBLHHV_COMPARE " + strQuery2;
                        strQueryOut = strQuery3 + " FROM TBLHLV_COMPARE " + strQuery4;
                        strQueryOut = strQueryOut + " UNION " + strQuery3 + " FROM TBLHHV_COMPARE " + strQuery4;
                        break;
                }
                switch (i_strIN_OUT)
                {
                    case "IN":
                        strQuery = strQueryIn;
                        break;
                    case "OUT":
                        strQuery = strQueryOut;
                        break;
                    case "ALL":
                        strQuery = strQueryIn + " UNION " + strQueryOut;
                        break;
                }
                DataSet dtbData1 = objDAL.fcnExecQuery(strQuery);
                if (dtbData1 == null)
                {
                    return false;
                }
                if (dtbData1.Tables.Count == 0)
                {
                    return false;
                }

                if (dtbData.Tables[0].Rows.Count != dtbData1.Tables[0].Rows.Count)
                {
                    b = false;
                }
                else
                {
                    strQuery5 = "";
                    foreach (DataRow dr in dtbData.Tables[0].Rows)
                    {
                        strQuery5 = " TRX_TYPE = " + dr["TRX_TYPE"];
                        strQuery5 = strQuery5 + " AND TRX_COUNT = " + dr["TRX_COUNT"];
                        strQuery5 = strQuery5 + " AND AMOUNT = " + dr["AMOUNT"];
                        strQuery5 = strQuery5 + " AND SD_RV = '" + dr["SD_RV"] + "'";
                        DataRow[] drs = dtbData1.Tables[0].Select(strQuery5);
                        if (drs.Length == 0)
                        {
                            b = false;
                            break;
                        }
                    }
                }
                if (!b)
                {
                    string strLogDetail = "\r\n=============================================";
                    strLogDetail = strLogDetail + "\r\n TRX_DATE: " + i_strTRX_DATE;
                    strLogDetail = strLogDetail + "\r\n CI_ID: " + i_strCI_ID;
                    strLogDetail = strLogDetail + "\r\n SERV_CODE: " + i_strSERV_CODE;
                    strLogDetail = strLogDetail + "\r\n IN_OUT: " + i_strIN_OUT;
                    strLogDetail = strLogDetail + "\r\n Table COLLECT:=========================== ";
                    foreach (DataRow dr in dtbData.Tables[0].Rows)
                    {
                        strLogDetail = strLogDetail + "\r\n TRX_TYPE: " + dr["TRX_TYPE"];
                        strLogDetail = strLogDetail + "\t SD_RV: " + dr["SD_RV"];
                        strLogDetail = strLogDetail + "\t TRX_COUNT: " + dr["TRX_COUNT"];
                        strLogDetail = strLogDetail + "\t\t AMOUNT: " + dr["AMOUNT"];
                    }
                    strLogDetail = strLogDetail + "\r\n Table COMPARE:=========================== ";
                    foreach (DataRow dr in dtbData1.Tables[0].Rows)
                    {
                        strLogDetail = strLogDetail + "\r\n TRX_TYPE: " + dr["TRX_TYPE"];
                        strLogDetail = strLogDetail + "\t SD_RV: " + dr["SD_RV"];
                        strLogDetail = strLogDetail + "\t TRX_COUNT: " + dr["TRX_COUNT"];
                        strLogDetail = strLogDetail + "\t\t AMOUNT: " + dr["AMOUNT"];
                    }
                    strLogDetail = strLogDetail + "\r\n=============================================";
                    clsCommon.fcnWriteLogFile("clsCommon.fcnCheckCollect", strLogDetail);
                }
                return b;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Builds a provider connection string from appSettings. For dialect ORACLE,
        /// initial_catalog becomes the Data Source and server is unused. Any other dialect gets
        /// server as Data Source plus Initial Catalog, for example Data Source=S;Initial
        /// Catalog=C;User ID=U;Password = P.
        /// </summary>
        public static string ConnectionString()
        {
            //Khai báo biến cục bộ
            string sConnectionString = "";
            string sDialect = "";
            string sServer = "";
            string sPassword = "";
            string sUserID = "";
            string sInitCatalog = "";
            sDialect = System.Configuration.ConfigurationSettings.AppSettings["dialect"];
            sServer = System.Configuration.ConfigurationSettings.AppSettings["server"];
            // The password setting goes through clsMaHoa.Decrypt before use, so the config file
            // must hold it in the form Decrypt accepts.
            sPassword = CITAD.MaHoa.clsMaHoa.Decrypt(System.Configuration.ConfigurationSettings.AppSettings["password"],true);
            sUserID = System.Configuration.ConfigurationSettings.AppSettings["user_id"];
            sInitCatalog = System.Configuration.ConfigurationSettings.AppSettings["initial_catalog"];
            sConnectionString = "";
            if (sDialect == "ORACLE")
            {
                sConnectionString = sConnectionString + "Data Source =" + sInitCatalog + ";";
                sConnectionString = sConnectionString + "Persist Security Info=True;";
            }
            else
            {
                sConnectionString = sConnectionString + "Data Source=" + sServer + ";";
                sConnectionString = sConnectionString + "Initial Catalog=" + sInitCatalog + ";";
            }
            sConnectionString = sConnectionString + "User ID=" + sUserID + ";";
            sConnectionString = sConnectionString + "Password = " + sPassword;
            return sConnectionString;
        }

        /// <summary>
        /// Variant that lists User ID, Password and Data Source in that order, with Data Source
        /// taken from initial_catalog. Only the ORACLE dialect produces content; any other dialect
        /// returns an empty string.
        /// </summary>
        public static string ConnectionStringPV()
        {
            //Khai báo biến cục bộ
            string sConnectionString = "";
            string sDialect = "";
            string sPassword = "";
            string sUserID = "";
            string sInitCatalog = "";
            sDialect = System.Configuration.ConfigurationSettings.AppSettings["dialect"];
            
            sPassword = CITAD.MaHoa.clsMaHoa.Decrypt(System.Configuration.ConfigurationSettings.AppSettings["password"], true);

            sInitCatalog = System.Configuration.ConfigurationSettings.AppSettings["initial_catalog"];
            sUserID = System.Configuration.ConfigurationSettings.AppSettings["user_id"];
            sConnectionString = "";
            if (sDialect == "ORACLE")
            {
                sConnectionString = sConnectionString + "User ID=" + sUserID + "; ";
                sConnectionString = sConnectionString + "Password=" + sPassword + ";";
                sConnectionString = sConnectionString + "Data Source=" + sInitCatalog + ";";
            }
            return sConnectionString;
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal, for example
        /// it's becomes it''s. A null stays null, and string concatenation then turns it into an
        /// empty literal ''.
        /// </summary>
        private static string fcnSqlEscape(string i_strValue)
        {
            return i_strValue == null ? null : i_strValue.Replace("'", "''");
        }
    }
}
