using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Resources;
using System.Text;
using System.Web;
using CITAD.Core.Domain;
using CITAD.Data;
using NHibernate.Criterion;

namespace CITAD.Common
{
    /// <summary>
    /// The helpers that the pages (013, 014) and the other clsCommon files call: message
    /// catalogue, formats, MAC, audit, serial numbers and the user's access rights.
    /// </summary>
    public partial class clsCommon
    {
        #region Hang so
        /// <summary>
        /// TBLTRX_TYPE row whose COMMENTS holds the date (yyyyMMdd) from which the treasury
        /// account checks apply; the gateway reads the same row (ID '901').
        /// </summary>
        public const string DEFAULT_ID_GET_VERSION_DATE = "901";
        /// <summary>
        /// Date used when that row is missing or unreadable, as in the gateway.
        /// </summary>
        public const string DEFAULT_VERSION_DATE = "20001201";
        public const string CitadDateFormat = CitadDateTimeFormat.DateTimeFormat;
        public const string CitadShortDateFormat = CitadDateTimeFormat.ShortDateFormat;

        /// <summary>
        /// PROCESS codes of an outgoing transaction; the same numbers go into the audit trail as
        /// ACTION_ID. 1-2: with the maker, 3-4: with the confirmer (4 = sent back by him),
        /// 5: approved by the checker, 6: sent back by the checker (RETURN in TBLACTION_LIST).
        /// The three deleted states follow the codes the status list already uses (up to 14).
        /// </summary>
        public enum enumTransactionType
        {
            CONFIRMBACKING = 1,
            CONFIRM = 2,
            SORTING = 3,
            SORTINGBACKING = 4,
            APPROVE_BY_CHECKER = 5,
            CHECKERBACKING = 6,
            DELETE_BY_ORG = 15,
            DELETE_BY_CHECKER = 16,
            AUTO_DELETE_BY_SYSTEM = 17
        }

        /// <summary>
        /// Menu IDs under the names the pages use (see CitadMenuID).
        /// </summary>
        public enum enumMenuID
        {
            KiemSoatLenhChuyenTien = CitadMenuID.KiemSoatLenhChuyenTien
        }

        public enum MENU_ACTION
        {
            GroupManagement = CitadMenuID.QuanLyNhomNguoiSuDung
        }
        #endregion

        #region Ngon ngu va thong diep
        private static readonly Dictionary<string, KeyValuePair<DateTime, Dictionary<string, string>>> m_dicCatalogue =
            new Dictionary<string, KeyValuePair<DateTime, Dictionary<string, string>>>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// Language of the current user: Session "gstrLanguage" ("vi-VN" or "en-US"); outside a
        /// session the thread's UI culture, and Vietnamese, the site's default, otherwise.
        /// </summary>
        public static string fcnGetLanguage()
        {
            HttpContext objContext = HttpContext.Current;
            if (objContext != null && objContext.Session != null && objContext.Session["gstrLanguage"] != null)
            {
                return objContext.Session["gstrLanguage"].ToString();
            }
            if (CultureInfo.CurrentUICulture.Name == CitadLanguage.en)
            {
                return CitadLanguage.en;
            }
            return CitadLanguage.vn;
        }

        /// <summary>
        /// Text of a message in the current user's language.
        /// </summary>
        public static string fcnGetMessage(string i_strKey)
        {
            return fcnGetMessage(i_strKey, null);
        }

        /// <summary>
        /// Text of a message from the site's catalogue Resources\en.resources or
        /// Resources\vi.resources under the application's base directory ("en-US" reads en, any
        /// other language vi; null means the current user's language). Keys are matched without
        /// regard to case, since the pages write the same key as VMSG20, Vmsg20 and vmsg20.
        /// An unknown key, or a missing catalogue, gives null: the pages test for null to fall
        /// back on a text of their own (NLK0003, IGB0011, rptThongTinGiaoDichGoc, rptNotUsing).
        /// </summary>
        public static string fcnGetMessage(string i_strKey, string i_strLanguage)
        {
            if (i_strKey == null)
            {
                return null;
            }
            string strLanguage = i_strLanguage ?? fcnGetLanguage();
            string strFile = strLanguage.StartsWith("en", StringComparison.OrdinalIgnoreCase) ? "en" : "vi";
            string strPath = Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources"), strFile + ".resources");
            string strValue;
            if (fcnGetCatalogue(strPath).TryGetValue(i_strKey.Trim(), out strValue))
            {
                return strValue;
            }
            return null;
        }

        /// <summary>
        /// Reads a catalogue once and again only when the file changes.
        /// </summary>
        private static Dictionary<string, string> fcnGetCatalogue(string i_strPath)
        {
            lock (m_dicCatalogue)
            {
                FileInfo objFile = new FileInfo(i_strPath);
                if (!objFile.Exists)
                {
                    return new Dictionary<string, string>();
                }
                KeyValuePair<DateTime, Dictionary<string, string>> objCached;
                if (m_dicCatalogue.TryGetValue(i_strPath, out objCached) && objCached.Key == objFile.LastWriteTimeUtc)
                {
                    return objCached.Value;
                }
                Dictionary<string, string> dicMessages = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                try
                {
                    using (ResourceReader objReader = new ResourceReader(i_strPath))
                    {
                        IDictionaryEnumerator objItem = objReader.GetEnumerator();
                        while (objItem.MoveNext())
                        {
                            dicMessages[objItem.Key.ToString()] = objItem.Value == null ? null : objItem.Value.ToString();
                        }
                    }
                }
                catch (Exception ex)
                {
                    fcnWriteLogFile("clsCommon.fcnGetMessage", i_strPath + ": " + ex.Message);
                }
                m_dicCatalogue[i_strPath] = new KeyValuePair<DateTime, Dictionary<string, string>>(objFile.LastWriteTimeUtc, dicMessages);
                return dicMessages;
            }
        }

        /// <summary>
        /// NAME_E in English, NAME_V otherwise.
        /// </summary>
        private static string fcnPickName(string i_strNameV, string i_strNameE)
        {
            return fcnGetLanguage() == CitadLanguage.en ? i_strNameE : i_strNameV;
        }
        #endregion

        #region Danh muc
        /// <summary>
        /// Name of a PROCESS code (TBLSTATUS_LIST) in the user's language; "" when unknown.
        /// </summary>
        public static string fcnGetStatus(long i_lngProcess)
        {
            try
            {
                TBLSTATUS_LIST objStatus = new TBLSTATUS_LISTModule().GetById(i_lngProcess);
                if (objStatus == null)
                {
                    return "";
                }
                return fcnPickName(objStatus.NAME_V, objStatus.NAME_E) + "";
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnGetStatus", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Name of an audit action (TBLACTION_LIST) in the user's language; "" when unknown.
        /// </summary>
        public static string fcnGetActionList(long i_lngActionID)
        {
            TBLACTION_LIST objAction = new TBLACTION_LISTModule().GetById(i_lngActionID);
            return objAction == null ? "" : fcnPickName(objAction.NAME_V, objAction.NAME_E) + "";
        }

        /// <summary>
        /// Name of a service category (1 = low value, 2 = high value) in the user's language.
        /// </summary>
        public static string fcnGetCATEGORISE(long i_lngCAT_ID)
        {
            TBLCATEGORISE_LIST objCat = new TBLCATEGORISE_LISTModule().GetById(i_lngCAT_ID);
            return objCat == null ? "" : fcnPickName(objCat.NAME_V, objCat.NAME_E) + "";
        }

        /// <summary>
        /// Name of a service given its TRX_TYPE, in the user's language.
        /// </summary>
        public static string fcnGetServiceNameByID(string i_strTRX_TYPE)
        {
            TBLSERVICE_LIST objService = new TBLSERVICE_LISTModule().GetById(i_strTRX_TYPE);
            return objService == null ? "" : fcnPickName(objService.NAME_V, objService.NAME_E) + "";
        }

        /// <summary>
        /// TRX_TYPE of a service code (the first one when the code has several).
        /// </summary>
        public static string fcnGetTrxTypeByServ(string i_strSERV_CODE)
        {
            List<TBLSERVICE_LIST> lstService = new TBLSERVICE_LISTModule().GetByCriteria(Restrictions.Eq("SERV_CODE", i_strSERV_CODE));
            lstService.Sort(delegate(TBLSERVICE_LIST a, TBLSERVICE_LIST b) { return string.CompareOrdinal(a.ID, b.ID); });
            return lstService.Count == 0 ? "" : lstService[0].ID;
        }

        /// <summary>
        /// True when the service code (the first two characters of a MSG_KEY) is a high-value
        /// service, CAT_ID 2, as the gateway decides it.
        /// </summary>
        public static bool fcnIsHighService(string i_strSERV_CODE)
        {
            try
            {
                List<TBLSERVICE_LIST> lstService = new TBLSERVICE_LISTModule().GetByCriteria(Restrictions.Eq("SERV_CODE", i_strSERV_CODE));
                return lstService.Count > 0 && (lstService[0].CAT_ID + "").Trim() == CitadConstServCat.HighValue;
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnIsHighService", ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Same, given the TRX_TYPE.
        /// </summary>
        public static bool fcnIsHighServiceByID(string i_strTRX_TYPE)
        {
            try
            {
                TBLSERVICE_LIST objService = new TBLSERVICE_LISTModule().GetById(i_strTRX_TYPE);
                return objService != null && (objService.CAT_ID + "").Trim() == CitadConstServCat.HighValue;
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnIsHighServiceByID", ex.Message);
                return false;
            }
        }

        /// <summary>
        /// True when the account is one of the State Treasury's own accounts (TBLVST_ACCNT).
        /// </summary>
        public static bool fcnCheckTaiKhoanKBNN(string i_strAccount)
        {
            IList lstAccount = fcnQuery("SELECT ACCNT_ID FROM TBLVST_ACCNT WHERE ACCNT_ID = :p0", (i_strAccount ?? "").Trim());
            return lstAccount.Count > 0;
        }
        #endregion

        #region Dinh dang
        /// <summary>
        /// Amount for display with the thousands separator of the request's culture: 1234567 gives
        /// "1,234,567" in English, "1.234.567" in Vietnamese, which a number column of a table
        /// made in that culture takes back. The pages read it back by removing "," and ".", so
        /// only whole units are shown. Null or empty gives ""; text that is no number is returned
        /// as it is.
        /// </summary>
        public static string fcnFomatAmount(object i_objAmount)
        {
            if (i_objAmount == null || i_objAmount == DBNull.Value)
            {
                return "";
            }
            string strAmount = Convert.ToString(i_objAmount, CultureInfo.InvariantCulture).Trim();
            decimal decAmount;
            if (!decimal.TryParse(strAmount, NumberStyles.Number, CultureInfo.InvariantCulture, out decAmount))
            {
                return strAmount;
            }
            return decAmount.ToString("#,##0");
        }

        /// <summary>
        /// Amount of the gateway's tables for display: as fcnFomatAmount, but a fraction that the
        /// gateway stored is kept ("1500.5" gives "1,500.5").
        /// </summary>
        public static string fcnFormatAmountGTW(string i_strAmount)
        {
            decimal decAmount;
            if (i_strAmount == null || !decimal.TryParse(i_strAmount.Trim(), NumberStyles.Number, CultureInfo.InvariantCulture, out decAmount))
            {
                return i_strAmount ?? "";
            }
            return decAmount.ToString("#,##0.##", CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Doubles single quotes for a SQL literal.
        /// </summary>
        public static string fcnFomatString(string i_strValue)
        {
            return i_strValue.Replace("'", "''");
        }

        /// <summary>
        /// Free text made fit for one message field: trimmed, line breaks become spaces, tabs and
        /// null characters are dropped (as the gateway does with CONTENT).
        /// </summary>
        public static string fcnFomatContent(string i_strContent)
        {
            if (i_strContent == null)
            {
                return null;
            }
            return i_strContent.Trim().Replace("\r\n", " ").Replace("\n", " ").Replace("\r", " ").Replace("\t", string.Empty).Replace("\0", string.Empty);
        }

        /// <summary>
        /// True when the text fits a message field of the given size, counted in UTF-8 bytes as
        /// fcnInsertSpace lays the field out. A size of 0 (a text box without MaxLength) has no
        /// limit.
        /// </summary>
        public static bool fcnCheckLength(string i_strValue, int i_intLength)
        {
            if (i_intLength <= 0 || i_strValue == null)
            {
                return true;
            }
            return Encoding.UTF8.GetByteCount(i_strValue) <= i_intLength;
        }

        /// <summary>
        /// Puts i_strPad in front of the text once for each character it lacks to reach
        /// i_intLength, so that codes line up in a list.
        /// </summary>
        public static string fcnPadLeft(string i_strValue, int i_intLength, string i_strPad)
        {
            string strValue = i_strValue ?? "";
            StringBuilder sbPad = new StringBuilder();
            for (int i = strValue.Length; i < i_intLength; i++)
            {
                sbPad.Append(i_strPad);
            }
            return sbPad.ToString() + strValue;
        }

        /// <summary>
        /// Left-pads with "0" to the field size (trimmed first).
        /// </summary>
        public static string fcnInsertZero(string sOriginal, int iLength)
        {
            string sTemp;
            try
            {
                sTemp = sOriginal.Trim();
                if (sTemp.Length < iLength)
                {
                    sTemp = sTemp.PadLeft(iLength, '0');
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnInsertZero", ex.Message);
                sTemp = "";
            }
            return sTemp;
        }

        /// <summary>
        /// Right-pads with spaces to the field size, counting the text in UTF-8 bytes.
        /// </summary>
        public static string fcnInsertSpace(string sOriginal, int iLength)
        {
            int iByteCount = Encoding.UTF8.GetByteCount(sOriginal.Trim());
            return sOriginal.Trim() + "".PadRight(iLength - iByteCount, ' ');
        }

        /// <summary>
        /// The text with one character per UTF-8 byte, the form in which the signing token reads
        /// the content, so that field widths count bytes.
        /// </summary>
        public static string fcnUTF8ToANSI(string i_strValue)
        {
            if (i_strValue == null)
            {
                return null;
            }
            return Encoding.GetEncoding(28591).GetString(Encoding.UTF8.GetBytes(i_strValue));
        }
        #endregion

        #region Ngay thang
        /// <summary>
        /// yyyyMMdd to a date; throws on any other text.
        /// </summary>
        public static DateTime fcnShortDateExact(string i_strDate)
        {
            return DateTime.ParseExact(i_strDate, CitadShortDateFormat, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// yyyyMMddHHmmss to a date and time; throws on any other text.
        /// </summary>
        public static DateTime fcnDateExact(string i_strDateTime)
        {
            return DateTime.ParseExact(i_strDateTime, CitadDateFormat, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// A date as yyyyMMdd.
        /// </summary>
        public static string fcnDateToShortDateString(DateTime i_dtDate)
        {
            return i_dtDate.ToString(CitadShortDateFormat, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// True when the text is a date in the form dd/MM/yyyy, the form the pages then parse.
        /// </summary>
        public static bool fcnValidDate(string i_strDate)
        {
            DateTime dtDate;
            return i_strDate != null && DateTime.TryParseExact(i_strDate, CitadDateTimeFormat.ShortDateToString, new DateTimeFormatInfo(), DateTimeStyles.None, out dtDate);
        }

        /// <summary>
        /// dd/MM/yyyy to yyyyMMdd ("" stays "").
        /// </summary>
        public static string subDateToString(string i_strDate)
        {
            if (string.IsNullOrEmpty(i_strDate))
            {
                return "";
            }
            string strDate = i_strDate.Trim();
            return strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2);
        }

        /// <summary>
        /// yyyyMMdd to dd/MM/yyyy ("" stays "").
        /// </summary>
        public static string subStringToDate(string i_strDate)
        {
            if (string.IsNullOrEmpty(i_strDate))
            {
                return "";
            }
            string strDate = i_strDate.Trim();
            return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);
        }
        #endregion

        #region MAC va chu ky
        /// <summary>
        /// MAC of a message: Base64 of the SHA-1 of its UTF-16 text (as the gateway makes it).
        /// </summary>
        public static string fcnCreateMAC(string i_strMessage)
        {
            return fcnDV_CreateMACBankRight(i_strMessage, "");
        }

        /// <summary>
        /// MAC over the message, then the status, then the process number.
        /// </summary>
        public static string fcnCreateMAC(string i_strMessage, string i_strTrx_Status, int i_intProcess)
        {
            return fcnCreateMAC(i_strMessage + i_strTrx_Status + Convert.ToString(i_intProcess));
        }

        /// <summary>
        /// MAC over the message, status, process, approver ID and approval time, in that order
        /// (null counts as empty), as fcnCheckMAC rebuilds it.
        /// </summary>
        public static string fcnCreateMAC(string i_strMessage, string i_strTrx_Status, int i_intProcess, string i_strAPPR_IN_ID, string i_strAPPR_IN_TIME)
        {
            return fcnCreateMAC(i_strMessage + i_strTrx_Status + Convert.ToString(i_intProcess) + (i_strAPPR_IN_ID ?? "") + (i_strAPPR_IN_TIME ?? ""));
        }

        /// <summary>
        /// Server side of the e-signature: the signing key stays in the user's token (signed in
        /// the browser), so the server's signature of a message is its digest.
        /// </summary>
        public static string CreateE_Sign(string i_strMessage)
        {
            return fcnCreateMAC(i_strMessage ?? "");
        }
        #endregion

        #region Nhat ky
        /// <summary>
        /// Writes one audit row (TBLTRANSACTIONMSG_AUDIT) inside the caller's transaction, with an
        /// ID from TBLGENID. The action time is the business date with the current HHmmss.
        /// Returns false when the row could not be written.
        /// </summary>
        public static bool fcnAudit(string i_strMsgKey, long i_lngO_CI_ID, string i_strUserID, long i_lngActionID,
                                    string i_strCI_Date, string i_strTrx_Status, string i_strMAC, string i_strMsgContent,
                                    string i_strReason, string i_strDelete, long i_lngProcess, string i_strSerialNo,
                                    string i_strTrxDate, string i_strTrxType)
        {
            try
            {
                long lngID = long.Parse(fcnCreateID("TBLTRANSACTIONMSG_AUDIT"));
                return fcnAudit(lngID, i_strMsgKey, i_lngO_CI_ID, i_strUserID, i_lngActionID, i_strCI_Date, i_strTrx_Status, i_strMAC,
                                i_strMsgContent, i_strReason, i_strDelete, i_lngProcess, i_strSerialNo, i_strTrxDate, i_strTrxType);
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnAudit", i_strMsgKey + ": " + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Same, with an ID the caller took from fcnCreateID("TBLTRANSACTIONMSG_AUDIT").
        /// </summary>
        public static bool fcnAudit(long i_lngID, string i_strMsgKey, long i_lngO_CI_ID, string i_strUserID, long i_lngActionID,
                                    string i_strCI_Date, string i_strTrx_Status, string i_strMAC, string i_strMsgContent,
                                    string i_strReason, string i_strDelete, long i_lngProcess, string i_strSerialNo,
                                    string i_strTrxDate, string i_strTrxType)
        {
            try
            {
                TBLTRANSACTIONMSG_AUDIT objAudit = new TBLTRANSACTIONMSG_AUDIT(i_lngID);
                objAudit.O_CI_ID = i_lngO_CI_ID;
                objAudit.USER_ID = i_strUserID;
                TBLSERVICE_LIST objService = i_strTrxType == null ? null : new TBLSERVICE_LISTModule().GetById(i_strTrxType);
                long lngCatID;
                if (objService != null && long.TryParse(objService.CAT_ID, out lngCatID))
                {
                    objAudit.CAT_ID = lngCatID;
                }
                objAudit.ACTION_ID = i_lngActionID;
                objAudit.ACTION_TIME = i_strCI_Date + DateTime.Now.ToString("HHmmss");
                objAudit.TRX_STATUS = i_strTrx_Status;
                objAudit.MAC = i_strMAC;
                objAudit.MSG_CONTENT = i_strMsgContent;
                objAudit.MSG_REASON = i_strReason;
                objAudit.MSG_DELETE = i_strDelete;
                objAudit.PROCESS = (short)i_lngProcess;
                objAudit.SERIAL_NO = i_strSerialNo;
                objAudit.TRX_DATE = i_strTrxDate;
                objAudit.TRX_TYPE = i_strTrxType;
                new TBLTRANSACTIONMSG_AUDITModule().Save(objAudit);
                return true;
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnAudit", i_strMsgKey + ": " + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Logs which menu a user opened from which registered machine (TBLUSER_LOG).
        /// </summary>
        public static void subInsertLog(string i_strUserID, long i_lngHDD_ID, long i_lngMenuID)
        {
            try
            {
                TBLUSER_LOG objLog = new TBLUSER_LOG(long.Parse(fcnCreateID("TBLUSER_LOG")));
                objLog.USER_ID = i_strUserID;
                objLog.HDD_ID = i_lngHDD_ID;
                objLog.ACTION_TIME = DateTime.Now.ToString(CitadDateFormat);
                objLog.MENU_ID = i_lngMenuID;
                // Committed here: the request's shared transaction (which an earlier read may have
                // begun) is rolled back at the end of the request.
                TBLUSER_LOGModule objModule = new TBLUSER_LOGModule();
                objModule.BeginTransaction();
                objModule.Save(objLog);
                objModule.Commit();
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.subInsertLog", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Log folder of the application (shared with CITAD.Data's log).
        /// </summary>
        public static string fcnGetAppPath()
        {
            return CITAD.CommonLog.clsCommonLog.fcnGetAppPath();
        }
        #endregion

        #region So hieu giao dich
        /// <summary>
        /// Next serial number of the business day (TBLGEN), reserved in the caller's transaction:
        /// "1" then the number, 8 characters ("10000025"). The gateway numbers the same table, so
        /// the TAD code does not enter the number. "" when no number could be reserved.
        /// </summary>
        public static string fcnCreateSerialNo(string i_strTRX_DATE, string i_strTAD_Code)
        {
            try
            {
                TBLGENModule objGenModule = new TBLGENModule();
                long lngSerial = fcnGetMaxSerial("TBLGEN", i_strTRX_DATE);
                for (int i = 0; i < 100; i++)
                {
                    lngSerial = lngSerial + 1;
                    try
                    {
                        objGenModule.Save(new TBLGEN(new TBLGEN.DomainObjectID(i_strTRX_DATE, lngSerial, 0)));
                        objGenModule.Flush();
                        return "1".PadRight(8 - lngSerial.ToString().Length, '0') + lngSerial.ToString();
                    }
                    catch (Exception)
                    {
                        objGenModule.Clear();
                    }
                }
                fcnWriteLogFile("clsCommon.fcnCreateSerialNo", "no free serial for " + i_strTRX_DATE);
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCreateSerialNo", ex.Message);
            }
            return "";
        }

        /// <summary>
        /// Same for letters (TBLGEN_LETTER), which are numbered apart.
        /// </summary>
        public static string fcnCreateSerialNo_Letter(string i_strTRX_DATE, string i_strTAD_Code)
        {
            try
            {
                TBLGEN_LETTERModule objGenModule = new TBLGEN_LETTERModule();
                long lngSerial = fcnGetMaxSerial("TBLGEN_LETTER", i_strTRX_DATE);
                for (int i = 0; i < 100; i++)
                {
                    lngSerial = lngSerial + 1;
                    try
                    {
                        objGenModule.Save(new TBLGEN_LETTER(new TBLGEN_LETTER.DomainObjectID(i_strTRX_DATE, lngSerial, 0)));
                        objGenModule.Flush();
                        return "1".PadRight(8 - lngSerial.ToString().Length, '0') + lngSerial.ToString();
                    }
                    catch (Exception)
                    {
                        objGenModule.Clear();
                    }
                }
                fcnWriteLogFile("clsCommon.fcnCreateSerialNo_Letter", "no free serial for " + i_strTRX_DATE);
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCreateSerialNo_Letter", ex.Message);
            }
            return "";
        }

        private static long fcnGetMaxSerial(string i_strTable, string i_strTRX_DATE)
        {
            IList lstMax = fcnQuery("SELECT MAX(TRX_SERIAL) FROM " + i_strTable + " WHERE TRX_DATE = :p0", i_strTRX_DATE);
            if (lstMax.Count == 0 || lstMax[0] == null || lstMax[0] == DBNull.Value)
            {
                return 0;
            }
            return Convert.ToInt64(lstMax[0]);
        }
        #endregion

        #region Quyen truy cap
        // A user's rights come from the groups he is in (TBLUSER_GROUP.USED = '1') that are not
        // locked (TBLGROUP.IS_LOCKED <> '1'): actions per menu in TBLMENU_GROUP.ACTION_RIGHT
        // ("NEW|EDIT|"), services per menu through TBLGROUP_RIGHT and TBLMENU_SERVICE, as the
        // group-rights page writes them.
        private const string C_USER_GROUPS = " INNER JOIN TBLUSER_GROUP UG ON UG.GROUP_ID = {0}.GROUP_ID"
                                           + " INNER JOIN TBLGROUP G ON G.GROUP_ID = {0}.GROUP_ID"
                                           + " WHERE UG.USER_ID = :p0 AND UG.USED = '1' AND COALESCE(G.IS_LOCKED, '0') <> '1'";
        private const string C_USER_SERVICES = "SELECT DISTINCT {1} FROM TBLMENU_SERVICE MS"
                                             + " INNER JOIN TBLGROUP_RIGHT GR ON GR.RIGHT_ID = MS.RIGHT_ID"
                                             + " INNER JOIN TBLSERVICE_LIST SL ON SL.TRX_TYPE = MS.TRX_TYPE"
                                             + C_USER_GROUPS + " AND GR.USED = '1'";

        /// <summary>
        /// IDs of the menus the user may open, with their parent menus, comma separated ("2,13,14").
        /// </summary>
        public static string fcnGetMenuAccess(string i_strUserID)
        {
            try
            {
                List<long> lstMenu = new List<long>();
                IList lstRows = fcnQuery("SELECT DISTINCT MG.MENU_ID FROM TBLMENU_GROUP MG" + string.Format(C_USER_GROUPS, "MG") + " AND MG.USED = '1'", i_strUserID);
                foreach (object objMenu in fcnConcat(lstRows, fcnQuery(string.Format(C_USER_SERVICES, "GR", "MS.MENU_ID"), i_strUserID)))
                {
                    long lngMenu = Convert.ToInt64(objMenu);
                    if (!lstMenu.Contains(lngMenu)) lstMenu.Add(lngMenu);
                }
                // A menu shows only under its parents, so they come with it.
                Dictionary<long, long> dicParent = new Dictionary<long, long>();
                foreach (TBLMENU_LIST objMenu in new TBLMENU_LISTModule().GetAll())
                {
                    dicParent[objMenu.ID] = objMenu.PARENT_ID.GetValueOrDefault();
                }
                for (int i = 0; i < lstMenu.Count; i++)
                {
                    long lngParent;
                    if (dicParent.TryGetValue(lstMenu[i], out lngParent) && lngParent != 0 && !lstMenu.Contains(lngParent))
                    {
                        lstMenu.Add(lngParent);
                    }
                }
                lstMenu.Sort();
                return string.Join(",", lstMenu.ConvertAll(delegate(long l) { return l.ToString(); }).ToArray());
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnGetMenuAccess", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// The actions (TBLACTION IDs such as NEW, EDIT, DELETE, PRINT) the user may take in a
        /// menu, "|" separated ("NEW|EDIT|").
        /// </summary>
        public static string fcnGetActionRight(string i_strUserID, int i_intMenuID)
        {
            try
            {
                List<string> lstAction = new List<string>();
                IList lstRows = fcnQuery("SELECT MG.ACTION_RIGHT FROM TBLMENU_GROUP MG" + string.Format(C_USER_GROUPS, "MG")
                                         + " AND MG.USED = '1' AND MG.MENU_ID = :p1", i_strUserID, (long)i_intMenuID);
                foreach (object objRight in lstRows)
                {
                    foreach (string strAction in (objRight + "").Split('|'))
                    {
                        if (strAction.Trim() != "" && !lstAction.Contains(strAction.Trim())) lstAction.Add(strAction.Trim());
                    }
                }
                StringBuilder sbRight = new StringBuilder();
                foreach (string strAction in lstAction)
                {
                    sbRight.Append(strAction).Append("|");
                }
                return sbRight.ToString();
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnGetActionRight", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// True when the user may take that one action in the menu.
        /// </summary>
        public static bool fcnGetActionRight(string i_strUserID, int i_intMenuID, string i_strAction)
        {
            return ("|" + fcnGetActionRight(i_strUserID, i_intMenuID)).Contains("|" + i_strAction + "|");
        }

        /// <summary>
        /// TRX_TYPEs the user may work with in a menu, comma separated.
        /// </summary>
        public static string fcnGetTRX_TYPE_Access(string i_strUserID, int i_intMenuID)
        {
            return fcnJoin(fcnQuery(string.Format(C_USER_SERVICES, "GR", "MS.TRX_TYPE") + " AND MS.MENU_ID = :p1", i_strUserID, (long)i_intMenuID));
        }

        /// <summary>
        /// Service codes the user may work with in a menu, comma separated.
        /// </summary>
        public static string fcnGetSERV_CODE_Access(string i_strUserID, int i_intMenuID)
        {
            return fcnJoin(fcnQuery(string.Format(C_USER_SERVICES, "GR", "SL.SERV_CODE") + " AND MS.MENU_ID = :p1", i_strUserID, (long)i_intMenuID));
        }

        /// <summary>
        /// True when the user has that service code in the menu ("PV": palm-vein approval).
        /// </summary>
        public static bool fcnGetSERV_CODE_Access(string i_strUserID, int i_intMenuID, string i_strSERV_CODE)
        {
            return Array.IndexOf(fcnGetSERV_CODE_Access(i_strUserID, i_intMenuID).Split(','), i_strSERV_CODE) > -1;
        }

        /// <summary>
        /// TRX_TYPEs the user may work with in any menu, comma separated.
        /// </summary>
        public static string fcnGetServiceAccess(string i_strUserID)
        {
            return fcnJoin(fcnQuery(string.Format(C_USER_SERVICES, "GR", "MS.TRX_TYPE"), i_strUserID));
        }

        /// <summary>
        /// The orders that the given services act on ("HC,LC": cancel requests, "LA,LU,HA,HU":
        /// replies to debits), for those of them the user may work with in any menu: the service
        /// codes of the orders (TBLTRANSACTIONMSG_ORG) of the same value class (CAT_ID), comma
        /// separated ("LF,PA"). The callers test an order's MSG_KEY prefix against it.
        /// </summary>
        public static string fcnGetAccessTRX_TYPE(string i_strSERV_CODEs, string i_strUserID)
        {
            List<string> lstAllowed = new List<string>(fcnJoin(fcnQuery(string.Format(C_USER_SERVICES, "GR", "SL.SERV_CODE"), i_strUserID)).Split(','));
            ArrayList lstOrders = new ArrayList();
            foreach (string strCode in (i_strSERV_CODEs ?? "").Split(','))
            {
                if (strCode.Trim() != "" && lstAllowed.Contains(strCode.Trim()))
                {
                    lstOrders.AddRange(fcnQuery("SELECT O.SERV_CODE FROM TBLSERVICE_LIST O INNER JOIN TBLSERVICE_LIST SL ON SL.CAT_ID = O.CAT_ID"
                                                + " WHERE O.TABLE_NAME = :p0 AND SL.SERV_CODE = :p1", "TBLTRANSACTIONMSG_ORG", strCode.Trim()));
                }
            }
            return fcnJoin(lstOrders);
        }

        /// <summary>
        /// The user's services as a list whose first item is his service codes, comma separated;
        /// empty when he has none.
        /// </summary>
        public static ArrayList fcnGetServiceString(string i_strUserID)
        {
            ArrayList arrService = new ArrayList();
            string strCodes = fcnJoin(fcnQuery(string.Format(C_USER_SERVICES, "GR", "SL.SERV_CODE"), i_strUserID));
            if (strCodes != "")
            {
                arrService.Add(strCodes);
            }
            return arrService;
        }

        /// <summary>
        /// Runs SQL with the values as parameters :p0, :p1 ... on the shared session.
        /// </summary>
        private static IList fcnQuery(string i_strSQL, params object[] i_arrValues)
        {
            NHibernate.ISQLQuery objQuery = NHibernateSessionManager.Instance.GetSession().CreateSQLQuery(i_strSQL);
            for (int i = 0; i < i_arrValues.Length; i++)
            {
                objQuery.SetParameter("p" + i, i_arrValues[i]);
            }
            return objQuery.List();
        }

        private static IEnumerable fcnConcat(IList i_lstFirst, IList i_lstSecond)
        {
            foreach (object objItem in i_lstFirst) yield return objItem;
            foreach (object objItem in i_lstSecond) yield return objItem;
        }

        /// <summary>
        /// Distinct non-empty values, sorted, comma separated.
        /// </summary>
        private static string fcnJoin(IList i_lstValues)
        {
            List<string> lstValues = new List<string>();
            foreach (object objValue in i_lstValues)
            {
                string strValue = (objValue + "").Trim();
                if (strValue != "" && !lstValues.Contains(strValue)) lstValues.Add(strValue);
            }
            lstValues.Sort(StringComparer.Ordinal);
            return string.Join(",", lstValues.ToArray());
        }
        #endregion
    }
}
