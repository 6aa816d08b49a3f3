/*
 * Static helpers that drive a transaction's workflow through a status string. The lock and unlock
 * code writes index 13 of that string back to its table through subCapNhatTrangThai and records
 * lock rows numbered by fcnCreateID. The approve, confirm, reject and edit checks read indexes 1
 * to 4 of the same string, and indexes 7 and 8 block every one of those checks. The MAC checks
 * rebuild message text, recompute the MAC and compare it with the stored value. The key and ID
 * generators take the current maximum plus one and retry on collision. Most failures are logged
 * and rethrown; the generators and fcnGetVER_DATE instead return an empty string or a default.
 */
using System;
using System.IO;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.MaHoa;
using System.Data;


namespace CITAD.Common
{
	/// <summary>
	/// Summary description for clsCommon.
	/// </summary>
	public partial class clsCommon
    {
        #region Ma hoa
        /// <summary>
        /// Reads the COMMENTS field of the TBLTRX_TYPE row with id DEFAULT_ID_GET_VERSION_DATE and
        /// returns it. A missing row, an empty value or any exception yields DEFAULT_VERSION_DATE
        /// instead, so callers never receive an exception from this method.
        /// </summary>
        public static string fcnGetVER_DATE()
        {
            string strVersion = "";
            try
            {
                TBLTRX_TYPEModule objTBLTRX_TYPEModule = new TBLTRX_TYPEModule();
                // The row is fetched twice with the same id, once for the null test and once to
                // read COMMENTS.
                if (objTBLTRX_TYPEModule.GetById(DEFAULT_ID_GET_VERSION_DATE) != null)
                {
                    strVersion = objTBLTRX_TYPEModule.GetById(DEFAULT_ID_GET_VERSION_DATE).COMMENTS;
                }
                if (string.IsNullOrEmpty(strVersion))
                {
                    return DEFAULT_VERSION_DATE;
                }
                else
                {
                    // The result of fcnShortDateExact is discarded. The call matters only if it
                    // throws, and then the catch below returns DEFAULT_VERSION_DATE in place of
                    // the stored text.
                    fcnShortDateExact(strVersion);
                    return strVersion;
                }

            }
            catch (Exception ex)
            {
                return DEFAULT_VERSION_DATE;
            }
        }

        /// <summary>
        /// Thực hiện lock hoặc unlock giao dịch
        /// </summary>
        /// <param name="sTableName">Đ </param>
        /// <param name="sTransStatus"></param>
        /// <param name="sMsgKey"></param>
        /// <param name="Mode">Lock/Unlock giao dịch</param>
        /// <returns></returns>
        public static string fcnLockTransaction(string sTableName, string sTransStatus, string sTrxDate, string sUserID, string sMsgKey, byte Mode)
        {
            // Locks or unlocks a transaction by rewriting index 13 of its status string, saving
            // that status to the named table, and adding or removing TBLTRX_LOCK rows for the
            // message key. Returns the new status string.
            string strLocked = "";
            TBLTRX_LOCKModule objLockModule = new TBLTRX_LOCKModule();
            TBLTRX_LOCK objLock = new TBLTRX_LOCK();
            try
            {
                // Mode 0 locks, and every other byte value takes the unlock branch. The new status
                // keeps indexes 0 to 12, puts "1" at index 13, keeps index 14 and drops anything
                // after it. Example: "000000000000000" becomes "000000000000010". A status shorter
                // than 15 characters throws ArgumentOutOfRangeException.
                if (Mode == 0)
                {
                    // Lock
                    string strLockedStatus = sTransStatus.Substring(0, 13) + "1" + sTransStatus.Substring(14, 1);
                    // The status is saved before the lock row is created. If fcnCreateID or Save
                    // fails afterwards, the table already holds the locked status but has no
                    // TBLTRX_LOCK row, and the exception is logged and rethrown.
                    subCapNhatTrangThai(sTableName, strLockedStatus, sMsgKey);

                    // fcnCreateID returns an empty string when it fails, and long.Parse then
                    // throws FormatException, which reaches the catch below.
                    string msg_trx_serial = fcnCreateID("TBLTRX_LOCK");
                    objLock = new TBLTRX_LOCK(long.Parse(msg_trx_serial));
                    objLock.MSG_KEY = sMsgKey;
                    objLock.USER_ID = sUserID;
                    // TIME_LOCK is sTrxDate followed by the current local time in HHmmss form; at
                    // 09:05:07 the suffix is "090507".
                    objLock.TIME_LOCK = sTrxDate + DateTime.Now.ToString("HHmmss");
                    objLockModule.Save(objLock);
                    strLocked = strLockedStatus;
                }
                else
                {
                    // Unlock
                    string strLockedStatus = sTransStatus.Substring(0, 13) + "0" + sTransStatus.Substring(14, 1);
                    // Unlock writes "0" at index 13 with the same slicing as the lock branch. It
                    // then deletes every TBLTRX_LOCK row with this key, so several lock rows for
                    // one message are all cleared.
                    subCapNhatTrangThai(sTableName, strLockedStatus, sMsgKey);
                    // Xu ly xoa TBLTRX_LOCK
                    IList lstUnlock = objLockModule.GetByQueryString("FROM TBLTRX_LOCK WHERE Msg_Key = '" + (sMsgKey ?? "").Replace("'", "''") + "'");
                    if (lstUnlock.Count > 0)
                    {
                        for (int i = 0; i <= lstUnlock.Count - 1; i++)
                        {
                            // Each listed row is reloaded by its ID, and that reloaded object is
                            // passed to Delete.
                            objLock = objLockModule.GetById(((TBLTRX_LOCK)lstUnlock[i]).ID);
                            objLockModule.Delete(objLock);
                        }
                    }
                    strLocked = strLockedStatus;
                }
                return strLocked;
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnLockTransaction", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Ham cap nhat trang thai theo ten table
        /// </summary>
        /// <param name="sTableName"></param>
        /// <param name="sGiaTri"></param>
        public static void subCapNhatTrangThai(string sTableName, string sGiaTri, string sMsgKey)
        {
            // Loads the row keyed by sMsgKey from the table named in sTableName, sets TRX_STATUS
            // to sGiaTri and saves it. The name is matched after ToUpper, so case does not matter.
            // A name not listed in the switch does nothing and raises no error; a null name throws
            // in ToUpper, which is logged and rethrown.
            try
            {
                //Kiem tra ten table, tuy theo ten table ma tien hanh cap nhat du liệu
                switch (sTableName.ToUpper())
                {
                    // Each case repeats the same load, assign and SaveOrUpdate steps with its own
                    // module. Supporting another table means adding a case for an entity that has
                    // a TRX_STATUS field.
                    case "TBLTRANSACTIONMSG_ORG":
                        TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                        TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
                        objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(sMsgKey);
                        objTBLTRANSACTIONMSG_ORG.TRX_STATUS = sGiaTri;
                        objTBLTRANSACTIONMSG_ORGModule.SaveOrUpdate(objTBLTRANSACTIONMSG_ORG);
                        break;
                    case "TBLFUND_RETURN":
                        TBLFUND_RETURNModule objTBLFUND_RETURNModule = new TBLFUND_RETURNModule();
                        TBLFUND_RETURN objTBLFUND_RETURN = new TBLFUND_RETURN();
                        objTBLFUND_RETURN = objTBLFUND_RETURNModule.GetById(sMsgKey);
                        objTBLFUND_RETURN.TRX_STATUS = sGiaTri;
                        objTBLFUND_RETURNModule.SaveOrUpdate(objTBLFUND_RETURN);
                        break;
                    case "TBLFUND_RETURNX":
                        TBLFUND_RETURNXModule objTBLFUND_RETURNXModule = new TBLFUND_RETURNXModule();
                        TBLFUND_RETURNX objTBLFUND_RETURNX = new TBLFUND_RETURNX();
                        objTBLFUND_RETURNX = objTBLFUND_RETURNXModule.GetById(sMsgKey);
                        objTBLFUND_RETURNX.TRX_STATUS = sGiaTri;
                        objTBLFUND_RETURNXModule.SaveOrUpdate(objTBLFUND_RETURNX);
                        break;
                    case "TBLLETTER_MSGX":
                        TBLLETTER_MSGXModule objTBLLETTER_MSGXModule = new TBLLETTER_MSGXModule();
                        TBLLETTER_MSGX objTBLLETTER_MSGX = new TBLLETTER_MSGX();
                        objTBLLETTER_MSGX = objTBLLETTER_MSGXModule.GetById(sMsgKey);
                        objTBLLETTER_MSGX.TRX_STATUS = sGiaTri;
                        objTBLLETTER_MSGXModule.SaveOrUpdate(objTBLLETTER_MSGX);
                        break;
                    case "TBLCANCEL_TRX":
                        TBLCANCEL_TRXModule objTBLCANCEL_TRXModule = new TBLCANCEL_TRXModule();
                        TBLCANCEL_TRX objTBLCANCEL_TRX = new TBLCANCEL_TRX();
                        objTBLCANCEL_TRX = objTBLCANCEL_TRXModule.GetById(sMsgKey);
                        objTBLCANCEL_TRX.TRX_STATUS = sGiaTri;
                        objTBLCANCEL_TRXModule.SaveOrUpdate(objTBLCANCEL_TRX);
                        break;
                    case "TBLPRE_AUTH_DEBITX":
                        TBLPRE_AUTH_DEBITXModule objTBLPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
                        TBLPRE_AUTH_DEBITX objTBLPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITX();
                        objTBLPRE_AUTH_DEBITX = objTBLPRE_AUTH_DEBITXModule.GetById(sMsgKey);
                        objTBLPRE_AUTH_DEBITX.TRX_STATUS = sGiaTri;
                        objTBLPRE_AUTH_DEBITXModule.SaveOrUpdate(objTBLPRE_AUTH_DEBITX);
                        break;
                    case "TBLREG_WARNING_BALANCE":
                        TBLREG_WARNING_BALANCEModule objTBLREG_WARNING_BALANCEModule = new TBLREG_WARNING_BALANCEModule();
                        TBLREG_WARNING_BALANCE objTBLREG_WARNING_BALANCE = new TBLREG_WARNING_BALANCE();
                        objTBLREG_WARNING_BALANCE = objTBLREG_WARNING_BALANCEModule.GetById(sMsgKey);
                        objTBLREG_WARNING_BALANCE.TRX_STATUS = sGiaTri;
                        objTBLREG_WARNING_BALANCEModule.SaveOrUpdate(objTBLREG_WARNING_BALANCE);
                        break;
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.subCapNhatTrangThai", ex.Message);
                throw ex;
            }
        }
        #endregion
        #region Quy trình xử lý giao dịch

        /// <summary>
        /// Hàm xác định điều kiện để thực hiện chức năng approve
        /// </summary>
        /// <param name="strStatus"></param>
        /// <returns></returns>
        public static Boolean fcnIsApproval(string strStatus)
        {
            // Reads the status by character index, so the string needs at least 9 characters. A
            // digit above 0 at index 7 or 8 blocks approval; a non-digit there makes
            // Convert.ToInt32 throw FormatException, which is logged and rethrown. Otherwise
            // approval needs indexes 1 to 4 to read exactly "1000": "x1000xx00" returns true and
            // "x1001xx00" returns false.
            try
            {
                if (Convert.ToInt32(strStatus.Substring(7, 1)) > 0 || Convert.ToInt32(strStatus.Substring(8, 1)) > 0)
                {
                    return false;
                }
                else
                {
                    if (strStatus.Substring(1, 1) == "1"
                        && strStatus.Substring(2, 1) == "0"
                        && (strStatus.Substring(3, 1) == "0")
                        && (strStatus.Substring(4, 1) == "0"))
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnIsApproval", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Hàm xác định để thực hiện chức năng confirm
        /// </summary>
        /// <param name="strStatus"></param>
        /// <returns></returns>
        public static Boolean fcnIsConfirm(string strStatus)
        {
            // Uses the same gate on indexes 7 and 8 as fcnIsApproval. Because && binds tighter
            // than ||, the condition below reduces to three cases on indexes 1 to 4: "00" at
            // indexes 1 and 2 with anything at 3 and 4, "1011", or "1001".
            try
            {
                if (Convert.ToInt32(strStatus.Substring(7, 1)) > 0 || Convert.ToInt32(strStatus.Substring(8, 1)) > 0)
                {
                    return false;
                }
                else
                {
                    // The second and third cases differ only at index 3, so together they mean
                    // "10" at indexes 1 and 2 with "1" at index 4. Hence "1000", the one pattern
                    // fcnIsApproval accepts, cannot be confirmed, and "1001" can.
                    if (strStatus.Substring(1, 1) == "0"
                           && strStatus.Substring(2, 1) == "0"
                           || (strStatus.Substring(1, 1) == "1"  // Yeu cau tu CI, HO da xac nhan
                              && strStatus.Substring(2, 1) == "0") // Confirm
                              && (strStatus.Substring(3, 1) == "1") // HO da xac nhan
                              && (strStatus.Substring(4, 1) == "1") // HO da Approve
                           || (strStatus.Substring(1, 1) == "1"  // Yeu cau tu CI, HO khong xac nhan
                              && strStatus.Substring(2, 1) == "0")
                              && (strStatus.Substring(3, 1) == "0")
                              && (strStatus.Substring(4, 1) == "1"))
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnIsConfirm", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Hàm xác định điều kiện để thực hiện chức năng Reject
        /// </summary>
        /// <param name="iPersonAs"></param>
        /// <param name="strStatus"></param>
        /// <returns></returns>
        public static Boolean fcnIsReject(int iPersonAs, string strStatus)
        {
            // Applies the same gate on indexes 7 and 8, then a rule chosen by iPersonAs. Values 1
            // and 2 have rules; any other value returns false.
            Boolean RetVal = false;
            try
            {
                if (Convert.ToInt32(strStatus.Substring(7, 1)) > 0 || Convert.ToInt32(strStatus.Substring(8, 1)) > 0)
                {
                    RetVal = false;
                }
                else
                {
                    switch (iPersonAs)
                    {
                        case 1://Branch
                            // For value 1, index 2 must be "0", and indexes 3 and 4 must be "00"
                            // or end in "1". With index 2 at "0", only "10" at indexes 3 and 4 is
                            // refused. Example: indexes 1 to 4 "0001" allow reject, "0010" does
                            // not.
                            if ((strStatus.Substring(2, 1) == "0")
                                && (strStatus.Substring(3, 2) == "00" || strStatus.Substring(4, 1) == "1"))
                                {
                                   RetVal = true;
                                }
                            break;
                        case 2://HO
                            // For value 2, indexes 1 and 2 must be "10" and index 4 must be "0",
                            // while index 3 is free. So "1000" and "1010" pass and "1001" does
                            // not.
                            if (strStatus.Substring(1, 2) == "10"
                                && strStatus.Substring(4, 1) == "0")
                                {
                                   RetVal = true;
                                }
                                break;
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures here are logged under the tag "clsCommon.fcnIsConfirm", so they appear
                // under that name in the log file.
                fcnWriteLogFile("clsCommon.fcnIsConfirm", ex.Message);
                throw ex;
            }
            return RetVal;
        }
        /// <summary>
        /// Hàm xác định để thực hiện chức năng Edit
        /// </summary>
        /// <param name="iPersonAs">Loại người thực hiện</param>
        /// <param name="strStatus"></param>
        /// <returns></returns>
        public static Boolean fcnIsEdit(int iPersonAs, string strStatus)
        {
            // Applies the same gate on indexes 7 and 8. Then iPersonAs 0 tests the pair at indexes
            // 1 and 2, iPersonAs 1 tests the pair at indexes 3 and 4, and any other value returns
            // false.
            Boolean RetVal = false;
            try
            {
                if (Convert.ToInt32(strStatus.Substring(7, 1)) > 0 || Convert.ToInt32(strStatus.Substring(8, 1)) > 0)
                {
                    RetVal = false;
                }
                else
                {
                    switch (iPersonAs)
                    {
                        case 0://CCYS
                            // The accepted pairs are "00", "11" and "01". Of the pairs made of 0
                            // and 1, only "10" blocks editing, and a pair holding any other
                            // character also returns false.
                            if ((strStatus.Substring(1, 1) == "0" && strStatus.Substring(2, 1) == "0")
                                || (strStatus.Substring(1, 1) == "1" && strStatus.Substring(2, 1) == "1")
                                || (strStatus.Substring(1, 1) == "0" && strStatus.Substring(2, 1) == "1"))
                                {
                                   RetVal = true;
                                }
                                else
                                {
                                    RetVal = false;
                                }
                            break;
                        case 1://Branch,HO
                            // Same rule on indexes 3 and 4: "10" there, or any character other
                            // than 0 or 1, forbids editing.
                            if ((strStatus.Substring(3, 1) == "0"
                                && strStatus.Substring(4, 1) == "0")
                                || (strStatus.Substring(3, 1) == "1" && strStatus.Substring(4, 1) == "1")
                                || (strStatus.Substring(3, 1) == "0" && strStatus.Substring(4, 1) == "1"))
                                {
                                   RetVal = true;
                                }
                                else
                                {
                                    RetVal = false;
                                }
                                break;
                    }
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnIsEdit", ex.Message);
                throw ex;
            }
            return RetVal;
        }
        /// <summary>
        /// Hàm xác định điều kiện để thực hiện chức năng Delete
        /// </summary>
        /// <returns></returns>
        public static Boolean fcnApprove()
        {
            // Takes no input and returns true on every call.
            return true;
        }

        #endregion

        #region nhom ham check MAC
        public static Boolean fcnCheckMAC(TBLTRANSACTIONMSG_ORG i_objTBLTRANSACTIONMSG_ORG)
        {
            // Rebuilds the message text from the entity with fcnMakeMessage and computes a MAC
            // over it together with TRX_STATUS, PROCESS, APPR_IN_ID and APPR_IN_TIME. The result
            // is compared with the stored MAC by exact, case-sensitive string equality. A mismatch
            // returns false and writes a diagnostic through fcnWriteLogFileBankCode; exceptions
            // are logged and rethrown.
            Boolean blnCheckMAC = false;
            try
            {
                string strMessage_Content = "";
                strMessage_Content = fcnMakeMessage(i_objTBLTRANSACTIONMSG_ORG);
                string strNewMAC = fcnCreateMAC(strMessage_Content,
                                                i_objTBLTRANSACTIONMSG_ORG.TRX_STATUS,
                                                (int)i_objTBLTRANSACTIONMSG_ORG.PROCESS,
                                                i_objTBLTRANSACTIONMSG_ORG.APPR_IN_ID,
                                                i_objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);
                if (i_objTBLTRANSACTIONMSG_ORG.MAC == strNewMAC)
                {
                    blnCheckMAC = true;
                }
                else
                {
                    blnCheckMAC = false;
                    // The four extra MAC inputs are appended to the message text so the log shows
                    // every value that went into the MAC. This longer string is used only for the
                    // log entry.
                    strMessage_Content = strMessage_Content + i_objTBLTRANSACTIONMSG_ORG.TRX_STATUS + Convert.ToString(i_objTBLTRANSACTIONMSG_ORG.PROCESS) + i_objTBLTRANSACTIONMSG_ORG.APPR_IN_ID + i_objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME;
                    string strTemp = "--- Giao dịch sai MAC ---";
                    strTemp = strTemp + "\r\nMESSAGE_CONTENT[" + strMessage_Content;
                    strTemp = strTemp + "]" + "\r\nSERIAL_NO:" + i_objTBLTRANSACTIONMSG_ORG.SERIAL_NO;
                    strTemp = strTemp + " TRX_DATE:" + i_objTBLTRANSACTIONMSG_ORG.TRX_DATE + "TRX_STATUS:" + i_objTBLTRANSACTIONMSG_ORG.TRX_STATUS;
                    strTemp = strTemp + " O_CI_ID:" + i_objTBLTRANSACTIONMSG_ORG.O_CI_ID + "PROCESS:" + i_objTBLTRANSACTIONMSG_ORG.PROCESS + "APPR_IN_ID:" + i_objTBLTRANSACTIONMSG_ORG.APPR_IN_ID;
                    strTemp = strTemp + " MAC:" + i_objTBLTRANSACTIONMSG_ORG.MAC;
                    strTemp = strTemp + " NEW_MAC:" + strNewMAC;
                    fcnWriteLogFileBankCode("clsCommon.fcnCheckMAC", strTemp);
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCheckMAC", ex.Message);
                throw ex;
            }
            return blnCheckMAC;
        }

        public static Boolean fcnCheckMAC(string strMsgKey, string strTrxType, Boolean blnRequest, string strOldMAC)
        {
            // Recomputes the MAC from fcnMakeMessage(strMsgKey) alone, with nothing appended, and
            // compares it with strOldMAC. On a mismatch the message text is logged under the tag
            // "false 1".
            Boolean blnCheckMAC = false;
            try
            {
                string strMessage_Content = "";
                strMessage_Content = fcnMakeMessage(strMsgKey);
                string strNewMAC = fcnCreateMAC(strMessage_Content);
                if (strOldMAC == strNewMAC)
                {
                    blnCheckMAC = true;
                }
                else
                {
                    blnCheckMAC = false;
                    fcnWriteLogFile("clsCommon.fcnCheckMAC false 1", strMessage_Content);
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCheckMAC", ex.Message);
                throw ex;
            }
            return blnCheckMAC;
        }

        public static Boolean fcnCheckMAC(string strMsgKey, string strTrx_Status, int intProcess, string strOldMAC)
        {
            // Appends the status and the process number as decimal text before computing the MAC;
            // status "S" with process 3 adds "S3". The stored MAC must have been built from the
            // same concatenation for this check to return true.
            Boolean blnCheckMAC = false;
            try
            {
                string strMessage_Content = "";
                strMessage_Content = fcnMakeMessage(strMsgKey);
                strMessage_Content = strMessage_Content + strTrx_Status + Convert.ToString(intProcess);
                string strNewMAC = fcnCreateMAC(strMessage_Content);
                if (strOldMAC == strNewMAC)
                {
                    blnCheckMAC = true;
                }
                else
                {
                    blnCheckMAC = false;
                    fcnWriteLogFile("clsCommon.fcnCheckMAC false 2", strMessage_Content);
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCheckMAC", ex.Message);
                throw ex;
            }
            return blnCheckMAC;
        }

        public static Boolean fcnCheckMAC(string strMsgKey, string strTrx_Status, Int32 intProcess, string strOldMAC, string i_strCI_ID)
        {
            // Same as the status-and-process overload, except that the message text comes from
            // fcnMakeMessage called with the CI id as a second argument. A mismatch logs under
            // "false 4"...
            Boolean blnCheckMAC = false;
            try
            {
                string strMessage_Content = "";
                strMessage_Content = fcnMakeMessage(strMsgKey, i_strCI_ID);
                strMessage_Content = strMessage_Content + strTrx_Status + Convert.ToString(intProcess);
                string strNewMAC = fcnCreateMAC(strMessage_Content);
                if (strOldMAC == strNewMAC)
                {
                    blnCheckMAC = true;
                }
                else
                {
                    blnCheckMAC = false;
                    fcnWriteLogFile("clsCommon.fcnCheckMAC false 3", strMessage_Content);
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCheckMAC", ex.Message);
                throw ex;
            }
            return blnCheckMAC;
        }

        public static Boolean fcnCheckMAC(string strMsgKey, string strTrx_Status, int intProcess,
                                          string strOldMAC, string strAPP_IN_ID, string strAPP_IN_TIME)
        {
            // Appends the approver id and time after the status and process, in that order. That
            // order has to match the one used when the stored MAC was created.
            Boolean blnCheckMAC = false;
            try
            {
                // A null id or time is replaced by an empty string, so a missing approver adds
                // nothing to the text.
                if (strAPP_IN_ID == null) { strAPP_IN_ID = ""; }
                if (strAPP_IN_TIME == null) { strAPP_IN_TIME = ""; }
                string strMessage_Content = "";
                strMessage_Content = fcnMakeMessage(strMsgKey);
                strMessage_Content = strMessage_Content + strTrx_Status + Convert.ToString(intProcess) + strAPP_IN_ID + strAPP_IN_TIME;
                string strNewMAC = fcnCreateMAC(strMessage_Content);
                if (strOldMAC == strNewMAC)
                {
                    blnCheckMAC = true;
                }
                else
                {
                    blnCheckMAC = false;
                    fcnWriteLogFile("clsCommon.fcnCheckMAC false 4", strMessage_Content);
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCheckMAC", ex.Message);
                throw ex;
            }
            return blnCheckMAC;
        }

        public static string fcnCreateMACFile(string strPathFile, bool blnCRC)
        {
            // Returns an empty string when the file does not exist. Otherwise it reads the file as
            // UTF-16 (Encoding.Unicode), skips the first line when blnCRC is true, joins the
            // remaining lines with no separator and returns the MAC of that text. Example: lines
            // "AB" and "CD" give the MAC of "ABCD", so line endings never affect the result.
            string retVal = "";
            if (File.Exists(strPathFile))
            {
                FileStream fsReqInTemp = new FileStream(strPathFile, FileMode.Open, FileAccess.Read);
                StreamReader dataReqInTemp = new StreamReader(fsReqInTemp, Encoding.Unicode);
                if (blnCRC)
                    dataReqInTemp.ReadLine();
                string strData = "";
                // Peek returns -1 at the end of the stream, which ends the loop. A next character
                // with code 0 also returns 0 and ends reading at that point.
                while (dataReqInTemp.Peek() > 0)
                    strData = strData + dataReqInTemp.ReadLine();
                fsReqInTemp.Close();
                dataReqInTemp.Close();
                retVal = fcnCreateMAC(strData);
            }
            return retVal;
        }
        #endregion


        #region Cac ham check CI

        /// <summary>
        /// Ham Check xem co phai la HO hay khong?
        /// </summary>
        /// <param name="sCI_Code">Ma cua CI</param>
        /// <returns></returns>
        public static bool fcnCheckCIHO(string sCI_Code)
        {
            // Looks up TBLCI_LIST by CI_CODE and returns true only when the first matching row's
            // CI_TYPE, trimmed, is "H". No match returns false. A null code is treated as empty,
            // and quotes in it are doubled before the query is built.
            Boolean RetVal = false;
            try
            {
                TBLCI_LISTModule sTBLCI_LISTModule_Module = new TBLCI_LISTModule();
                string sSql = "FROM TBLCI_LIST WHERE CI_CODE='" + (sCI_Code ?? "").Replace("'", "''") + "'";
                IList<TBLCI_LIST> criteria = sTBLCI_LISTModule_Module.GetByQueryString(sSql);
                if (criteria.Count > 0)
                {
                    if (criteria[0].CI_TYPE.ToString().Trim() == "H")
                    {
                        RetVal = true;
                    }
                    else
                    {
                        RetVal = false;
                    }
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCheckCIHO", ex.Message);
                throw ex;
            }
            return RetVal;
        }
        /// <summary>
        /// Ham nay so sanh xem HO/TSO duoc chap nhan khong
        /// </summary>
        /// <param name="i_lngCI_ID">Ma CI </param>
        /// <returns></returns>
        public static bool fcnCheckCIHO(long i_lngCI_ID)
        {
            // Same test keyed by the numeric CI_ID, which is written into the query as its decimal
            // text.
            Boolean RetVal = false;
            try
            {
                TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                string sSql = "FROM TBLCI_LIST WHERE CI_ID=" + i_lngCI_ID;
                IList<TBLCI_LIST> criteria = objTBLCI_LISTModule.GetByQueryString(sSql);
                if (criteria.Count > 0)
                {
                    RetVal = (criteria[0].CI_TYPE.ToString().Trim() == "H");
                }
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCheckCIHO", ex.Message);
                throw ex;
            }
            return RetVal;
        }

        #endregion

        #region sinh khoa 2014-04-12
        /// <summary>
        /// Reads the maximum of strSql again after a failed save: true when it has reached the
        /// number tried, that is, another caller took that number.
        /// </summary>
        private static bool fcnIsKeyTaken(clsDAL i_objDAL, string i_strSql, long i_lngKeyID)
        {
            DataSet dsMaxID = i_objDAL.fcnExecQuery(i_strSql);
            // Example: the caller tried key 42 and the save failed. If MAX_ID now reads 42 or
            // more, another caller holds 42, so this returns true and 43 is tried next. An empty,
            // null or lower maximum means the failure had another cause, and the caller rethrows
            // it.
            return dsMaxID.Tables[0].Rows.Count > 0 && !dsMaxID.Tables[0].Rows[0].IsNull("MAX_ID")
                && Convert.ToInt64(dsMaxID.Tables[0].Rows[0][0].ToString()) >= i_lngKeyID;
        }
        /// <summary>
        /// Hàm tạo ID cho khóa định danh theo mã loại
        /// </summary>
        /// <param name="i_strType">Loại: TBLTRANSACTIONMSG_ORG.SERV_CODE</param>
        /// <returns></returns>
        public static string fcnCreateKey(string i_strType, string i_strYear)
        {
            // The next key is one above the largest CURRENTKEY across all of TBLGENKEY, whatever
            // the type or year, so every type and year shares one counter. An empty table or a
            // null maximum starts the counter at 1. Any failure, including one rethrown from the
            // retry loop, is logged and leaves the result as an empty string, so callers must
            // check for "".
            string strRetVal = "";
            TBLGENKEYModule objGenKeyModule = new TBLGENKEYModule();
            try
            {
                long lngKeyID = 0;
                string strSql = "SELECT MAX(CURRENTKEY) AS MAX_ID FROM TBLGENKEY";
                clsDAL objDAL = new clsDAL();
                DataSet dsMaxID = new DataSet();
                dsMaxID = objDAL.fcnExecQuery(strSql);
                if (dsMaxID.Tables[0].Rows.Count > 0)
                {
                    if (dsMaxID.Tables[0].Rows[0].IsNull("MAX_ID"))
                    {
                        lngKeyID = lngKeyID + 1;
                    }
                    else
                    {
                        lngKeyID = Convert.ToInt64(dsMaxID.Tables[0].Rows[0][0].ToString());
                        lngKeyID = lngKeyID + 1;
                    }

                }
                else
                {
                    lngKeyID = lngKeyID + 1;
                }
                TBLGENKEY.DomainObjectID objDomainObjectID = new TBLGENKEY.DomainObjectID(i_strType, lngKeyID, i_strYear);
                TBLGENKEY objTp = new TBLGENKEY(objDomainObjectID);
                bool blnCapNhat = false;
                // A failed Save or Flush clears the session. If another caller took the same
                // number, the next number is tried; otherwise the failure is passed on. The loop
                // ends when a save succeeds.
                while (blnCapNhat == false)
                {
                    try
                    {
                        objGenKeyModule.Save(objTp);
                        objGenKeyModule.Flush();
                        blnCapNhat = true;
                    }
                    catch (Exception)
                    {
                        objGenKeyModule.Clear();
                        if (!fcnIsKeyTaken(objDAL, strSql, lngKeyID))
                        {
                            throw;
                        }
                        lngKeyID = lngKeyID + 1;
                        objDomainObjectID = new TBLGENKEY.DomainObjectID(i_strType, lngKeyID, i_strYear);
                        objTp = new TBLGENKEY(objDomainObjectID);

                    }
                }

                // The result is the type, the letter "O", the character at index 1 of i_strYear,
                // and the number left-padded with zeros to 8 digits. Example: type "T", year "14"
                // and key 42 give "TO400000042". A year shorter than 2 characters, or a key over 8
                // digits (negative PadRight width), throws after the row is saved, and the catch
                // returns "".
                strRetVal = i_strType + "O"
                            + i_strYear.Substring(1, 1)
                            + "".PadRight(8 - lngKeyID.ToString().Length, '0') + lngKeyID.ToString();
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCreateKey", ex.Message);

            }
            return strRetVal;
        }
        public static string fcnCreateKey_Letter(string i_strType, string i_strYear)
        {
            // Allocates and formats keys the same way as fcnCreateKey, but in TBLGENKEY_LETTER.
            // The maximum is taken only over rows with this SERV_CODE and CURRENYEAR, so each
            // type-and-year pair counts up from 1 on its own. Failures are logged under
            // fcnCreateKey_LETTER and return "".
            string strRetVal = "";
            TBLGENKEY_LETTERModule objGenKeyModule = new TBLGENKEY_LETTERModule();
            try
            {
                long lngKeyID = 0;
                string strSql = "SELECT MAX(CURRENTKEY) AS MAX_ID FROM TBLGENKEY_LETTER WHERE SERV_CODE='" + (i_strType ?? "").Replace("'", "''") + "'"
                                + " and CURRENYEAR='" + (i_strYear ?? "").Replace("'", "''") + "'";
                clsDAL objDAL = new clsDAL();
                DataSet dsMaxID = new DataSet();
                dsMaxID = objDAL.fcnExecQuery(strSql);
                if (dsMaxID.Tables[0].Rows.Count > 0)
                {
                    if (dsMaxID.Tables[0].Rows[0].IsNull("MAX_ID"))
                    {
                        lngKeyID = lngKeyID + 1;
                    }
                    else
                    {
                        lngKeyID = Convert.ToInt64(dsMaxID.Tables[0].Rows[0][0].ToString());
                        lngKeyID = lngKeyID + 1;
                    }

                }
                else
                {
                    lngKeyID = lngKeyID + 1;
                }
                TBLGENKEY_LETTER.DomainObjectID objDomainObjectID = new TBLGENKEY_LETTER.DomainObjectID(i_strType, lngKeyID, i_strYear);
                TBLGENKEY_LETTER objTp = new TBLGENKEY_LETTER(objDomainObjectID);
                bool blnCapNhat = false;
                while (blnCapNhat == false)
                {
                    try
                    {
                        objGenKeyModule.Save(objTp);
                        objGenKeyModule.Flush();
                        blnCapNhat = true;
                    }
                    catch (Exception)
                    {
                        objGenKeyModule.Clear();
                        // fcnIsKeyTaken reruns the same filtered query, so only a collision within
                        // this type and year leads to a retry.
                        if (!fcnIsKeyTaken(objDAL, strSql, lngKeyID))
                        {
                            throw;
                        }
                        lngKeyID = lngKeyID + 1;
                        objDomainObjectID = new TBLGENKEY_LETTER.DomainObjectID(i_strType, lngKeyID, i_strYear);
                        objTp = new TBLGENKEY_LETTER(objDomainObjectID);

                    }
                }

                strRetVal = i_strType + "O"
                            + i_strYear.Substring(1, 1)
                            + "".PadRight(8 - lngKeyID.ToString().Length, '0') + lngKeyID.ToString();
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCreateKey_LETTER", ex.Message);

            }
            return strRetVal;
        }
        /// <summary>
        /// Hàm cấp phát mã ID
        /// </summary>
        /// <param name="sTableName">Tên bảng</param>
        /// <returns></returns>
        public static string fcnCreateID(string sTableName)
        {
            // Allocates the next number for sTableName in TBLGENID as one above that table name's
            // largest CURRENTID, starting at 1, with the same save-and-retry handling as
            // fcnCreateKey. Failures are logged and return an empty string; fcnLockTransaction,
            // which parses the result, then throws FormatException.
            string strRetVal = "";
            TBLGENIDModule objGenIDModule = new TBLGENIDModule();
            try
            {
                long lngKeyID = 0;
                string strSql = "SELECT MAX(CURRENTID) AS MAX_ID FROM TBLGENID WHERE TABLENAME = '" + (sTableName ?? "").Replace("'", "''") + "'";
                clsDAL objDAL = new clsDAL();
                DataSet dsMaxID = new DataSet();
                dsMaxID = objDAL.fcnExecQuery(strSql);
                if (dsMaxID.Tables[0].Rows.Count > 0)
                {
                    if (dsMaxID.Tables[0].Rows[0].IsNull("MAX_ID"))
                    {
                        lngKeyID = lngKeyID + 1;
                    }
                    else
                    {
                        lngKeyID = Convert.ToInt64(dsMaxID.Tables[0].Rows[0][0].ToString());
                        lngKeyID = lngKeyID + 1;
                    }

                }
                else
                {
                    lngKeyID = lngKeyID + 1;
                }
                TBLGENID.DomainObjectID objDomainObjectID = new TBLGENID.DomainObjectID(sTableName, lngKeyID);
                TBLGENID objTp = new TBLGENID(objDomainObjectID);
                bool blnCapNhat = false;
                while (blnCapNhat == false)
                {
                    try
                    {
                        objGenIDModule.Save(objTp);
                        objGenIDModule.Flush();
                        blnCapNhat = true;
                    }
                    catch (Exception)
                    {
                        objGenIDModule.Clear();
                        if (!fcnIsKeyTaken(objDAL, strSql, lngKeyID))
                        {
                            throw;
                        }
                        lngKeyID = lngKeyID + 1;
                        objDomainObjectID = new TBLGENID.DomainObjectID(sTableName, lngKeyID);
                        objTp = new TBLGENID(objDomainObjectID);
                    }

                }
                // PadLeft receives a total width of 8 minus the digit count, not 8. Key 42 gives
                // width 6 and "000042"; key 5 gives "0000005"; keys of 4 to 8 digits come back
                // unpadded. A 9-digit key gives a negative width, which throws, and the method
                // returns an empty string.
                strRetVal = lngKeyID.ToString().PadLeft(8 - (lngKeyID.ToString()).Length, '0');
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCreateID", ex.Message);
            }
            return strRetVal;
        }
        /// <summary>
        /// Tao khoa voi commit hay khong commit
        /// </summary>
        /// <param name="sTableName"></param>
        /// <param name="i_blIsComit"></param>
        /// <returns></returns>
        public static string fcnCreateID(string sTableName, bool i_blIsComit)
        {
            // Allocates and formats numbers exactly as fcnCreateID(string) does, from the same
            // per-table-name counter in TBLGENID. Calls to either overload for one table therefore
            // draw from a single sequence.
            string RetVal = "";
            TBLGENIDModule objGenIDModule = new TBLGENIDModule();
            try
            {
                long lngKeyID = 0;
                string strSql = "SELECT MAX(CURRENTID) AS MAX_ID FROM TBLGENID WHERE TABLENAME = '" + (sTableName ?? "").Replace("'", "''") + "'";
                clsDAL objDAL = new clsDAL();
                DataSet dsMaxID = new DataSet();
                dsMaxID = objDAL.fcnExecQuery(strSql);
                if (dsMaxID.Tables[0].Rows.Count > 0)
                {
                    if (dsMaxID.Tables[0].Rows[0].IsNull("MAX_ID"))
                    {
                        lngKeyID = lngKeyID + 1;
                    }
                    else
                    {
                        lngKeyID = Convert.ToInt64(dsMaxID.Tables[0].Rows[0][0].ToString());
                        lngKeyID = lngKeyID + 1;
                    }

                }
                else
                {
                    lngKeyID = lngKeyID + 1;
                }
                TBLGENID.DomainObjectID objDomainObjectID = new TBLGENID.DomainObjectID(sTableName, lngKeyID);
                TBLGENID objTp = new TBLGENID(objDomainObjectID);
                bool blnCapNhat = false;
                while (blnCapNhat == false)
                {
                    try
                    {
                        objGenIDModule.Save(objTp);
                        objGenIDModule.Flush();
                       
                        blnCapNhat = true;
                    }
                    catch (Exception)
                    {
                        objGenIDModule.Clear();
                        if (!fcnIsKeyTaken(objDAL, strSql, lngKeyID))
                        {
                            throw;
                        }
                        lngKeyID = lngKeyID + 1;
                        objDomainObjectID = new TBLGENID.DomainObjectID(sTableName, lngKeyID);
                        objTp = new TBLGENID(objDomainObjectID);
                    }

                }
                // Same width rule as the other overload: key 42 yields "000042" and key 7 yields
                // "0000007".
                RetVal = lngKeyID.ToString().PadLeft(8 - (lngKeyID.ToString()).Length, '0');
            }
            catch (Exception ex)
            {
                fcnWriteLogFile("clsCommon.fcnCreateID", ex.Message);
            }
            return RetVal;
        }
        #endregion
	}
}
