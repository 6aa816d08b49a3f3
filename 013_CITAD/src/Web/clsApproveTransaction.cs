/*
 * Runs the approval, hold and confirmation steps for stored payment and letter messages, with each
 * public method locking one main row inside a transaction opened through a table module. The
 * common path has six steps. Lock the row with a locking GetById. Compare the MAC the caller saw
 * with the stored MAC, then recompute the MAC from the row. Test the status string. Write PROCESS,
 * TRX_STATUS and the approver fields. Rebuild the message text and store a fresh MAC over it.
 * Several methods then queue the message and write an audit entry before Commit, and a failure
 * rolls the module's transaction back. fcnApproveINCOME picks one of six tables from the key's
 * two-letter prefix, and the TBLTRANSACTIONMSG_ORG paths with a reserved audit ID retry the lock
 * up to MaxTryCount times. Where the message is built from the row ID, the changed row is flushed
 * first so that the text and MAC match the stored values.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text.RegularExpressions;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Common;
using NHibernate;
namespace CITAD.Web
{
    /// <summary>
    /// Approves, confirms and re-checks one stored message per call. Every public method returns
    /// false with a text in strMessage (or in one of the ref lists) and rolls back its own
    /// transaction; it returns true only after Commit.
    /// </summary>
    public class clsApproveTransaction
    {
        /// <summary>
        /// Public field that the constructor fills from the application state. Because it is
        /// public, code holding an instance can also change it after construction.
        /// </summary>
        public bool m_WRITE_LOG;
        /// <summary>
        /// Number of attempts at opening a transaction and locking a TBLTRANSACTIONMSG_ORG row
        /// before giving up. No delay is made between attempts, so 10 attempts can run back to
        /// back.
        /// </summary>
        private int MaxTryCount = 10;
        /// <summary>
        /// Reads System.Web.HttpContext.Current, so an instance can only be built while an HTTP
        /// request context exists. With no current context, the property access throws a
        /// NullReferenceException before the logging switch is read.
        /// </summary>
        public clsApproveTransaction()
        {
            // Logging switch read once per instance from the application state. When the key is
            // absent, m_WRITE_LOG keeps its default of false. Any value other than "1" also counts
            // as off.
            if (System.Web.HttpContext.Current.Application["WRITE_LOG"] != null)
            {
                // The value is compared through its ToString text, so a stored integer 1 and a
                // stored string "1" both turn logging on, while "true" or " 1" leave it off.
                m_WRITE_LOG = System.Web.HttpContext.Current.Application["WRITE_LOG"].ToString() == "1" ? true : false;
            }
        }
        #region fcnApproveINCOME
        /// <summary>
        /// Approval of incoming messages
        /// </summary>
        public bool fcnApproveINCOME(string i_strMSG_KEY, string i_strOLD_MAC, string i_strSERIAL_NO, string i_strAPP_IN_ID, string i_strIsAPP,out string strMessage,string i_strESIGN_MESSAGE)
        {
            // Only "0" and "1" lead on to processing. "-1" to "-4" and any other value each log a
            // distinct reason and return false. The default label sits among the negative cases,
            // but the switch still routes "0" and "1" to their own block.
            switch (i_strIsAPP)
            {
                // Each rejected code answers without a lock or a database change. The text is the
                // caller's serial number, a fixed label and one message looked up by key, and it
                // is logged together with the message key.
                case "-1":
                    {
                        // The serial number comes from the caller, not from a stored row, because
                        // no row has been read at this point.
                        strMessage = "SERIAL_NO: "+i_strSERIAL_NO+" : "+clsCommon.fcnGetMessage("MSG271");
                        // The log text joins "ID: ", the key and strMessage with no separator, so
                        // for key LF1 the entry begins "ID: LF1SERIAL_NO: ".
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME", "ID: "+i_strMSG_KEY + strMessage);
                        return false;
                    }
                // Differs from "-1" only in the message key passed to fcnGetMessage. The same
                // serial prefix and log source are used.
                case "-2":
                    {
                        strMessage = "SERIAL_NO: " + i_strSERIAL_NO + " : " + clsCommon.fcnGetMessage("MSG272");
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME", "ID: " + i_strMSG_KEY + strMessage);
                        return false;
                    }
                // Message key MSG280 here. Each of the four negative codes maps to its own key, so
                // the caller can tell the reason from the text.
                case "-3":
                    {
                        strMessage = "SERIAL_NO: " + i_strSERIAL_NO + " : " + clsCommon.fcnGetMessage("MSG280");
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME", "ID: " + i_strMSG_KEY + strMessage);
                        return false;
                    }
                // Last of the negative codes, with key MSG273. The same early return leaves every
                // table untouched.
                case "-4":
                    {
                        strMessage = "SERIAL_NO: " + i_strSERIAL_NO + " : " + clsCommon.fcnGetMessage("MSG273");
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME", "ID: " + i_strMSG_KEY + strMessage);
                        return false;
                    }
                // Also taken when i_strIsAPP is null or empty, because a switch on a null string
                // matches no case label and goes to default. The answer then uses message key
                // MSG270.
                default :
                    {
                        strMessage = "SERIAL_NO: " + i_strSERIAL_NO + " : " + clsCommon.fcnGetMessage("MSG270");
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME", "ID: " + i_strMSG_KEY + strMessage);
                        return false;
                    }
                // Both codes run the same lock, MAC and status checks in every branch. i_strIsAPP
                // is tested again inside each branch to choose between approve and hold.
                case "0":
                case "1":
                {
                   
                    // Cleared here so that a successful approve returns an empty text. A hold
                    // ("0") puts a notice in it even though the call still returns true.
                    strMessage = "";

                    // The first two characters of the key choose the table. A key shorter than two
                    // characters throws here, before the try block, so the caller receives the
                    // exception and gets no false return.
                    string lv_strSTT_Head_Colum = i_strMSG_KEY.Substring(0, 2);

                    // The audit ID is reserved before any lock is taken. On later failure paths it
                    // is never written.
                    string i_strAPP_ID_AUDIT = clsCommon.fcnCreateID("TBLTRANSACTIONMSG_AUDIT");

                    // Called for its effect on the session manager, and the returned session is
                    // not kept. The outer catch later asks the same manager whether a transaction
                    // is still open.
                    NHibernateSessionManager.Instance.GetSession();

                    // Covers every prefix branch. An exception from a helper such as
                    // fcnMakeMessage, from a short TRX_STATUS or from a null nullable field
                    // therefore ends in the catch at the bottom and returns false with the MORG42
                    // text.
                    try
                    {
                        // A two-letter prefix is looked up by substring in a comma-separated list.
                        // A prefix that matches none of the lists falls through every branch and
                        // still returns true without touching any record.
                        if ("LF,HF,PA,FF,HP,HN,PN".Contains(lv_strSTT_Head_Colum))
                        {
                            // The empty entity created next is replaced by the result of the
                            // locking read. It only survives if the retry loop gives up, and that
                            // path returns before using it.
                            TBLTRANSACTIONMSG_ORGModule v_objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();

                            TBLTRANSACTIONMSG_ORG objTBL = new TBLTRANSACTIONMSG_ORG();
                            #region Doi xung voi Stored, Neu khong lock duoc va DURATION TIME OUT - Chac chan duoc
                            // Up to MaxTryCount attempts at BeginTransaction plus a locking
                            // GetById. Each failed attempt is rolled back before the next one so
                            // that no open transaction is left behind. After the 10th failure the
                            // call returns false with a database-lock message.
                            int v_intTryCount = 0;
                            // The counter grows only in the catch. An attempt that does not throw
                            // leaves the loop at once, even if GetById returns null.
                            while (v_intTryCount < MaxTryCount)
                            {
                                try
                                {
                                    // Opening the transaction and reading the row share one try,
                                    // so a failure in either counts as a single attempt and both
                                    // are retried together.
                                    v_objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();
                                    // The second argument true asks for the locking read. The lock
                                    // lasts until this module's transaction is committed or rolled
                                    // back.
                                    objTBL = v_objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY, true);
                                    // Leaves the loop after the first attempt that does not throw.
                                    // The null test after the loop then handles a key with no row.
                                    break;
                                }
                                catch (Exception ex)
                                {
                                    // Every failed attempt writes its exception text, so a lock
                                    // that never frees gives one log line per attempt before the
                                    // final line.
                                    clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME GetById:", ex.Message);
                                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                    v_intTryCount++;
                                    // With MaxTryCount at 10, this holds after the tenth failed
                                    // attempt. After each of the first nine, the loop goes
                                    // straight back to BeginTransaction with no pause.
                                    if (v_intTryCount == MaxTryCount)
                                    {
                                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME GetById v_intTryCount == MaxTryCount:", clsCommon.fcnGetMessage("MORG42"));
                                        // The caller sees the serial, the MORG42 text and a fixed
                                        // suffix naming the locked table, all in one parenthesised
                                        // text.
                                        strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + " .Database bi lock bang TBLTRANSACTIONMSG_ORG)";
                                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                        return false;
                                    }
                                }
                            }
                            #endregion
                            // A missing row leaves the lock transaction open, so it must be rolled
                            // back here.
                            if (objTBL == null)
                            {
                                // Trxmsg100 is the key this class uses whenever the locked read
                                // finds no row for the key.
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME:objTBL = null", clsCommon.fcnGetMessage("Trxmsg100"));
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                            // Optimistic check: the MAC the screen showed must still equal the
                            // stored MAC. If another user changed the row after it was displayed,
                            // the approve is refused.
                            if (objTBL.MAC != i_strOLD_MAC)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                // The log entry keeps both the MAC the screen sent and the stored
                                // one, so a mismatch can be traced afterwards.
                                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME Sai MAC => Rollback. OLD MAC:" + i_strOLD_MAC + " NEW MAC:" + objTBL.MAC, i_strSERIAL_NO + clsCommon.fcnGetMessage("Trxmsg4"));
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }

                            // Recomputes the MAC from the row's own fields to catch a row that was
                            // changed without its MAC being updated.
                            if (!clsCommon.fcnCheckMAC(objTBL))
                            {

                                // This failure is not logged, unlike the MAC mismatch before it.
                                // Only the caller's text records it.
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }

                            // Character 6 of TRX_STATUS (index 5) must be "0". Approve sets it to
                            // "1" below, so a second approve of the same row fails here. A status
                            // shorter than 6 characters throws and is handled by the outer catch.
                            if (objTBL.TRX_STATUS.Substring(5, 1) != "0")
                            {
                                // MAC and status failures share the Trxmsg4 text, so the caller
                                // cannot tell them apart from strMessage alone. The log source
                                // text names fcnCheckTRX_STATUS.
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnCheckTRX_STATUS Rollback", strMessage);
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                            // "1" approves and sets the status to exactly 15 characters, with only
                            // index 5 set. "0" only moves PROCESS to 13 and keeps TRX_STATUS, so
                            // index 5 stays "0" and the row can be approved later.
                            if (i_strIsAPP == "1")
                            {
                                // Approve writes a whole new status string, so every other flag
                                // set in the old status is replaced, not only index 5.
                                objTBL.PROCESS = 7;
                                objTBL.TRX_STATUS = "000001000000000";
                            }
                            else
                            {
                                // On the hold path TRX_STATUS keeps its old value. Only PROCESS,
                                // the approver fields, the message and the MAC change.
                                objTBL.PROCESS = 13; //Cho duyet
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG278") + ")";
                                // The hold is logged together with the e-signature text passed in.
                                // Apart from this line, that text only appears in the log written
                                // when the audit step throws.
                                clsCommon.fcnWriteLogFileBankCode("Check Is APPROVER",strMessage+":"+i_strESIGN_MESSAGE);
                            }
                            // Set on both paths, so a hold also records the approver and the time,
                            // and these values enter the new MAC.
                            objTBL.APPR_IN_ID = i_strAPP_IN_ID;
                            // Time of approval is TRX_DATE followed by the current clock time. For
                            // example, at 14:30:05 the suffix is "143005". The date part comes
                            // from the record, not from the clock.
                            objTBL.APPR_IN_TIME = objTBL.TRX_DATE + System.DateTime.Now.ToString("HHmmss");

                            // The message text is built from the object in memory, after PROCESS,
                            // status and approver have been set. It must be built before the MAC,
                            // because the MAC covers this text together with those fields.
                            string strMsg = clsCommon.fcnMakeMessage(objTBL);

                            // An empty message would give a MAC over nothing, so the update is
                            // abandoned instead.
                            if (strMsg.Trim() == "")
                            {
                                // fcnMakeMessage must return a string here. A null result would
                                // make Trim throw and end in the outer catch with MORG42 instead
                                // of this text.
                                clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", i_strSERIAL_NO+"MakeMessage is null: Rollback!");
                                strMessage = i_strSERIAL_NO + " (MakeMessage is null: Rollback)";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                            // The new MAC covers message, status, PROCESS and the approver fields.
                            // Any later change to one of these fields without recomputing the MAC
                            // makes fcnCheckMAC fail on the next action.
                            objTBL.MAC = clsCommon.fcnCreateMAC(strMsg, objTBL.TRX_STATUS, Convert.ToInt32(objTBL.PROCESS.Value), objTBL.APPR_IN_ID, objTBL.APPR_IN_TIME);
                            
                            // Built for diagnostics only and never written out.
                            var LogCapNhatTBLTRANSACTIONMSG_ORG = "";
                            LogCapNhatTBLTRANSACTIONMSG_ORG = strMsg;
                            LogCapNhatTBLTRANSACTIONMSG_ORG = LogCapNhatTBLTRANSACTIONMSG_ORG + objTBL.TRX_STATUS;
                            LogCapNhatTBLTRANSACTIONMSG_ORG = LogCapNhatTBLTRANSACTIONMSG_ORG + objTBL.PROCESS;
                            LogCapNhatTBLTRANSACTIONMSG_ORG = LogCapNhatTBLTRANSACTIONMSG_ORG + objTBL.APPR_IN_ID;
                            LogCapNhatTBLTRANSACTIONMSG_ORG = LogCapNhatTBLTRANSACTIONMSG_ORG + objTBL.APPR_IN_TIME;

                            // Snapshot of the values about to be committed. It is logged only if
                            // the MAC re-check below fails.
                            var MessageBeforeCommit = "";
                            // The snapshot starts with a line break so it begins on its own line
                            // in the log file. The field values follow on one line, then the old
                            // and new MAC on two more lines.
                            MessageBeforeCommit = MessageBeforeCommit + "\r\nMESSAGE APPROVED BEFORE COMMIT: ";
                            MessageBeforeCommit = MessageBeforeCommit + "\r\nAPPR_IN_ID:" + objTBL.APPR_IN_ID;
                            MessageBeforeCommit = MessageBeforeCommit + " APPR_IN_TIME:" + objTBL.APPR_IN_TIME;
                            MessageBeforeCommit = MessageBeforeCommit + " SERIAL_NO:" + objTBL.SERIAL_NO;
                            // O_CI_ID.ToString() on a nullable with no value yields an empty
                            // string, so the snapshot is built even when that field is null.
                            MessageBeforeCommit = MessageBeforeCommit + " O_CI_ID:" + objTBL.O_CI_ID.ToString();
                            MessageBeforeCommit = MessageBeforeCommit + " TRX_DATE:" + objTBL.TRX_DATE;
                            MessageBeforeCommit = MessageBeforeCommit+ " TRX_STATUS: " + objTBL.TRX_STATUS + " PROCESS:" + objTBL.PROCESS.ToString();
                            MessageBeforeCommit = MessageBeforeCommit + "\r\nOLD_MAC: " + i_strOLD_MAC;
                            MessageBeforeCommit = MessageBeforeCommit + "\r\nNEW_MAC: " + objTBL.MAC;
                            // The only Update of the row in this branch. The new MAC is set before
                            // it, so the registered row and the audit text carry the same MAC.
                            v_objTBLTRANSACTIONMSG_ORGModule.Update(objTBL);
                            var MessageAfterCommit = "";
                            // Pass All Condition Of _Start_
                            bool blnAudit = false;
                            // This inner try covers the audit and the pre-commit MAC re-check. An
                            // exception in either one rolls back and reports MSG800 rather than
                            // MORG42.
                            try
                            {
                                // The audit row uses the ID reserved at the start and action code
                                // 10. It is written inside the same transaction, so a rollback
                                // also drops the audit entry.
                                blnAudit = clsCommon.fcnAudit(long.Parse(i_strAPP_ID_AUDIT), objTBL.ID, objTBL.R_CI_ID.Value,
                                    i_strAPP_IN_ID, long.Parse("10"), objTBL.TRX_DATE, objTBL.TRX_STATUS, objTBL.MAC, strMsg
                                    , null, "F", (long)objTBL.PROCESS.Value, objTBL.SERIAL_NO, objTBL.TRX_DATE, objTBL.TRX_TYPE);
                                // A false audit result is handled like an exception: rollback and
                                // the MSG800 text.
                                if (!blnAudit)
                                {
                                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                    clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG Audit:", strMessage);
                                    // The rollback here is guarded by HaveTransaction, while the
                                    // other exits in this branch roll back without asking.
                                    if (v_objTBLTRANSACTIONMSG_ORGModule.HaveTransaction())
                                    {
                                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                    }
                                    return false;
                                }
                                // Rebuilds message and MAC from the current object state and
                                // compares them with the stored MAC. This catches a field changed
                                // between MAC creation and commit. On a mismatch nothing is
                                // committed.
                                string strMsgToCheck = clsCommon.fcnMakeMessage(objTBL);
                                // Uses the same five inputs as the MAC stored before Update, so on
                                // an object left unchanged the two values are equal and the commit
                                // goes ahead.
                                var MACToCheck = clsCommon.fcnCreateMAC(strMsgToCheck, objTBL.TRX_STATUS, Convert.ToInt32(objTBL.PROCESS.Value), objTBL.APPR_IN_ID, objTBL.APPR_IN_TIME);
                                // On a mismatch, the log entry holds the earlier snapshot, the
                                // recomputed field values and both MACs. Then the row change and
                                // the audit entry are rolled back together.
                                if (objTBL.MAC != MACToCheck)
                                {
                                    var LogCapNhatTBLTRANSACTIONMSG_ORG_NEW = "";
                                    LogCapNhatTBLTRANSACTIONMSG_ORG_NEW = strMsg;
                                    LogCapNhatTBLTRANSACTIONMSG_ORG_NEW = LogCapNhatTBLTRANSACTIONMSG_ORG_NEW + objTBL.TRX_STATUS;
                                    LogCapNhatTBLTRANSACTIONMSG_ORG_NEW = LogCapNhatTBLTRANSACTIONMSG_ORG_NEW + objTBL.PROCESS;
                                    LogCapNhatTBLTRANSACTIONMSG_ORG_NEW = LogCapNhatTBLTRANSACTIONMSG_ORG_NEW + objTBL.APPR_IN_ID;
                                    LogCapNhatTBLTRANSACTIONMSG_ORG_NEW = LogCapNhatTBLTRANSACTIONMSG_ORG_NEW + objTBL.APPR_IN_TIME;
                                    MessageBeforeCommit += "\r\nKiem soat den, kiem tra lai MAC truoc khi COMMIT sai => Rollback";
                                    MessageBeforeCommit = MessageBeforeCommit + "\r\nAPPR_IN_ID:" + objTBL.APPR_IN_ID;
                                    MessageBeforeCommit = MessageBeforeCommit + " APPR_IN_TIME:" + objTBL.APPR_IN_TIME;
                                    MessageBeforeCommit = MessageBeforeCommit + " TRX_STATUS: " + objTBL.TRX_STATUS;
                                    MessageBeforeCommit = MessageBeforeCommit + " PROCESS:" + objTBL.PROCESS.ToString();
                                    MessageBeforeCommit = MessageBeforeCommit + "\r\nOLD_MAC:" + objTBL.MAC;
                                    MessageBeforeCommit = MessageBeforeCommit + " NEW_MAC:" + MACToCheck;
                                    clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG Tao MAC Sai: ", MessageBeforeCommit);
                                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                    return false;
                                }
                            }
                            catch (Exception ex)
                            {
                                // The e-signature text passed in is appended to this log entry
                                // after the exception message.
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG Exception Roolback:", ex.Message+"\r\n,ESIGN:"+i_strESIGN_MESSAGE);
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                            // Pass Condition Audit And BankMessage _End_
                            // Update RECORD
                            //Pass(Pass All Condition and save Audit And BankMessage)  UPDATE RECORD
                            
                            v_objTBLTRANSACTIONMSG_ORGModule.Flush();
                            // Flush comes first so that the update statement reaches the database
                            // inside the transaction before Commit.
                            v_objTBLTRANSACTIONMSG_ORGModule.Commit(); //COMMIT ONE RECORD
                            //PASS(COMMIT ONE RECORD) - Tien hanh Check lai, Neu loi => Ket luan commit khong tac dong xuong co so du lieu(Timeout, DURATION_TIME = 0).
                            var MessageAfterCommitGetFromDB = "";
                            // Everything from here runs after Commit. A later exception cannot
                            // undo the approve, but the outer catch still returns false.
                            string strSqlGetMsg = "";
                            DataSet v_DataSet = new DataSet();
                            // The read-back goes through clsDAL with SQL text, not through the
                            // entity module.
                            clsDAL v_objclsDAL = new clsDAL();
                            strSqlGetMsg = "";
                            // Reads the row back through a separate query after commit, to confirm
                            // the committed values. The key is escaped by doubling single quotes.
                            strSqlGetMsg = strSqlGetMsg + " SELECT SERIAL_NO, O_CI_ID, TRX_DATE, TRX_STATUS, PROCESS, RELATION_NO, APPR_IN_ID, APPR_IN_TIME, MAC ";
                            strSqlGetMsg = strSqlGetMsg + " FROM TBLTRANSACTIONMSG_ORG ";
                            strSqlGetMsg = strSqlGetMsg + " WHERE ";
                            // For example, a key O'1 is written as 'O''1' in the WHERE clause.
                            strSqlGetMsg = strSqlGetMsg + " MSG_KEY = '" + i_strMSG_KEY.Replace("'", "''") + "' ";
                            // The result may be null, which is handled next. When it is not null,
                            // the first table's first row is read without a row count check.
                            v_DataSet = v_objclsDAL.fcnExecQuery(strSqlGetMsg);
                            // A null result is only logged. The approve still counts as
                            // successful.
                            if (v_DataSet == null)
                            {
                                clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", "after commit transaction, can not get record serial_no : " + objTBL.SERIAL_NO);
                            }
                            else
                            {
                                MessageAfterCommitGetFromDB = "";
                                // The heading marks this text as read from the database after
                                // commit, separate from the before-commit snapshot built earlier.
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + "\r\nWRITE LOG AFTER COMMIT GET FROM DB";
                                // Assumes the query found exactly the approved row. An empty table
                                // throws here, and the outer catch then reports failure even
                                // though the approve was already committed.
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB+"\r\nAPPR_IN_ID: " + v_DataSet.Tables[0].Rows[0]["APPR_IN_ID"].ToString();//AFTER COMMIT SUCCESSFULLY!
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " APPR_IN_TIME:" + v_DataSet.Tables[0].Rows[0]["APPR_IN_TIME"].ToString();
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " SERIAL_NO:" + v_DataSet.Tables[0].Rows[0]["SERIAL_NO"].ToString();
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " O_CI_ID:" + v_DataSet.Tables[0].Rows[0]["O_CI_ID"].ToString();
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " TRX_DATE:" + v_DataSet.Tables[0].Rows[0]["TRX_DATE"].ToString();
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " TRX_STATUS:" + v_DataSet.Tables[0].Rows[0]["TRX_STATUS"].ToString();
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " PROCESS:" + v_DataSet.Tables[0].Rows[0]["PROCESS"].ToString();
                                MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + "\r\nNEW MAC: " + v_DataSet.Tables[0].Rows[0]["MAC"].ToString();

                                // Only a placeholder, which GetById replaces with the committed
                                // row.
                                TBLTRANSACTIONMSG_ORG objGetTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
                                // Reloads the entity and checks its MAC again after commit. When
                                // the check fails, the row is moved to PROCESS 8 with an all-zero
                                // status in a new transaction, and the call still returns true.
                                objGetTBLTRANSACTIONMSG_ORG = v_objTBLTRANSACTIONMSG_ORGModule.GetById(objTBL.ID);
                                // Uses the whole-entity overload of fcnCheckMAC, the same check
                                // the branch ran on the row before approving it.
                                if (!clsCommon.fcnCheckMAC(objGetTBLTRANSACTIONMSG_ORG))
                                {
                                    // Only PROCESS and TRX_STATUS change in this repair; the MAC
                                    // is not recomputed.
                                    v_objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();
                                    // PROCESS 8 and the all-zero status are the only values
                                    // written by this repair. There is no Update call here, only
                                    // Flush and Commit on the module.
                                    objGetTBLTRANSACTIONMSG_ORG.PROCESS = 8;//PROCESS_COM_APPROVED
                                    objGetTBLTRANSACTIONMSG_ORG.TRX_STATUS = "000000000000000";
                                    // Flush precedes Commit here as on the main path, so the two
                                    // changed fields are sent inside the new transaction.
                                    v_objTBLTRANSACTIONMSG_ORGModule.Flush();
                                    v_objTBLTRANSACTIONMSG_ORGModule.Commit();
                                    // The repair entry starts from an empty text, so the values
                                    // read back through clsDAL are not part of it.
                                    MessageAfterCommitGetFromDB = "";
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + "\r\nCheck MAC AFTER COMMIT: update de cap nhat lai file";
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + "\r\nSERIAL_NO: " + objGetTBLTRANSACTIONMSG_ORG.SERIAL_NO;
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " O_CI_ID:" + objGetTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString();
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " TRX_DATE:" + objGetTBLTRANSACTIONMSG_ORG.TRX_DATE;
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " TRX_STATUS:" + objGetTBLTRANSACTIONMSG_ORG.TRX_STATUS;
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " PROCESS: " + objGetTBLTRANSACTIONMSG_ORG.PROCESS.ToString();
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " APPR_IN_ID:" + objGetTBLTRANSACTIONMSG_ORG.APPR_IN_ID;
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " APPR_IN_TIME:" + objGetTBLTRANSACTIONMSG_ORG.APPR_IN_TIME;
                                    // MAC OLD is the value computed before commit. MAC NEW is the
                                    // value on the reloaded row, which failed the check.
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + "\r\nMAC OLD:" + objTBL.MAC;
                                    MessageAfterCommitGetFromDB = MessageAfterCommitGetFromDB + " MAC NEW:" + objGetTBLTRANSACTIONMSG_ORG.MAC;
                                    clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG Check MAC after commit approved false", MessageAfterCommitGetFromDB);
                                }
                                
                            }
                        }
                        else if ("LR,HR".Contains(lv_strSTT_Head_Colum))
                        {
                            // Same approve flow as above for the LR and HR prefixes, without the
                            // lock retry and without the post-commit re-check.
                            TBLFUND_RETURNModule v_objTBLFUND_RETURNModule = new TBLFUND_RETURNModule();
                            TBLFUND_RETURN objTBLFUND_RETURN = new TBLFUND_RETURN();
                            // No retry loop in this branch. A lock failure throws straight to the
                            // outer catch, which rolls back through the session manager.
                            v_objTBLFUND_RETURNModule.BeginTransaction();
                            // Row lock is taken inside the transaction just begun, so every early
                            // exit below must roll back.
                            objTBLFUND_RETURN = v_objTBLFUND_RETURNModule.GetById(i_strMSG_KEY, true);
                            // The same null, MAC, recomputed-MAC and status checks follow as in
                            // the first branch, each ending in a rollback with its own text.
                            if (objTBLFUND_RETURN == null)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                                v_objTBLFUND_RETURNModule.Rollback();
                                return false;
                            }
                            // Direct comparison with the MAC shown on screen. A row changed since
                            // it was displayed fails here with Trxmsg4.
                            if (objTBLFUND_RETURN.MAC != i_strOLD_MAC)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLFUND_RETURNModule.Rollback();
                                return false;
                            }
                            // This overload checks the MAC from key, status, PROCESS, stored MAC
                            // and approver fields, rather than from the whole entity.
                            if (!clsCommon.fcnCheckMAC(i_strMSG_KEY, objTBLFUND_RETURN.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURN.PROCESS.Value), objTBLFUND_RETURN.MAC, objTBLFUND_RETURN.APPR_IN_ID, objTBLFUND_RETURN.APPR_IN_TIME))
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLFUND_RETURNModule.Rollback();
                                return false;
                            }
                            // Same index-5 guard as the first branch. A status shorter than six
                            // characters throws and ends in the outer catch.
                            if (objTBLFUND_RETURN.TRX_STATUS.Substring(5, 1) != "0")
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLFUND_RETURNModule.Rollback();
                                return false;
                            }
                            // The approve values are the same as in the first branch. The hold
                            // text here uses MORG42, not MSG278, and the hold is not logged.
                            if (i_strIsAPP == "1")
                            {
                                objTBLFUND_RETURN.PROCESS = 7;
                                objTBLFUND_RETURN.TRX_STATUS = "000001000000000";
                            }
                            else
                            {
                                objTBLFUND_RETURN.PROCESS = 13;//cho duyet
                                // Hold path: the text is filled but the method still returns true
                                // after commit.
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                            }
                            objTBLFUND_RETURN.APPR_IN_ID = i_strAPP_IN_ID;
                            // The date part comes from the row's TRX_DATE and the time part from
                            // the server clock, for example TRX_DATE D at 14:30:05 gives D
                            // followed by "143005".
                            objTBLFUND_RETURN.APPR_IN_TIME = objTBLFUND_RETURN.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                            // Update and Flush come before fcnMakeMessage because that overload
                            // builds the message from the ID. It therefore needs the new field
                            // values already written in this transaction.
                            v_objTBLFUND_RETURNModule.Update(objTBLFUND_RETURN);
                            v_objTBLFUND_RETURNModule.Flush();
                            string strMsg = clsCommon.fcnMakeMessage(objTBLFUND_RETURN.ID);
                            // Second Update stores the MAC computed over the flushed values. The
                            // order Flush, MakeMessage, MAC, Update must be kept.
                            objTBLFUND_RETURN.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLFUND_RETURN.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURN.PROCESS.Value), objTBLFUND_RETURN.APPR_IN_ID, objTBLFUND_RETURN.APPR_IN_TIME);
                            // The second Update registers the new MAC with the module before the
                            // audit records it.
                            v_objTBLFUND_RETURNModule.Update(objTBLFUND_RETURN);
                            // Pass All Condition Of _Start_
                            bool blnAudit = false;
                            try
                            {
                                // The audit overload here takes no reserved audit ID. Action code
                                // 10 is the same as in the TRANSACTIONMSG_ORG branch.
                                blnAudit = clsCommon.fcnAudit(objTBLFUND_RETURN.ID, objTBLFUND_RETURN.R_CI_ID.Value,
                                    i_strAPP_IN_ID, long.Parse("10"), objTBLFUND_RETURN.TRX_DATE, objTBLFUND_RETURN.TRX_STATUS, objTBLFUND_RETURN.MAC, strMsg
                                    , null, "F", (long)objTBLFUND_RETURN.PROCESS.Value, objTBLFUND_RETURN.SERIAL_NO, objTBLFUND_RETURN.TRX_DATE, objTBLFUND_RETURN.TRX_TYPE);
                                // An audit failure rolls back both Updates, because they were made
                                // in this module's transaction.
                                if (!blnAudit)
                                {
                                    clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                    if (v_objTBLFUND_RETURNModule.HaveTransaction())
                                    {
                                        v_objTBLFUND_RETURNModule.Rollback();
                                    }
                                    return false;
                                }
                            }
                            catch (Exception ex)
                            {
                                clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", ex.Message);
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                v_objTBLFUND_RETURNModule.Rollback();
                                return false;
                            }
                            // Pass Condition Audit And BankMessage _End_
                            // Update RECORD
                            //Pass(Pass All Condition and save Audit And BankMessage)  UPDATE RECORD
                            v_objTBLFUND_RETURNModule.Commit();
                            //PASS(UPDATE RECORD+COMMIT+BANK_MESSAGE+AUDIT)
                        }
                        else if ("LM,HM".Contains(lv_strSTT_Head_Colum))
                        {
                            // Letter messages (LM and HM): same flow and same rules as the LR and
                            // HR branch.
                            TBLLETTER_MSGModule v_objTBLLETTER_MSGModule = new TBLLETTER_MSGModule();
                            // Empty placeholder replaced by the locked read. The exits below roll
                            // back through this module, not through the session manager.
                            TBLLETTER_MSG objTBLLETTER_MSG = new TBLLETTER_MSG();
                            v_objTBLLETTER_MSGModule.BeginTransaction();
                            // The full message key, prefix included, is the row ID. No retry loop
                            // is used, so a lock failure throws to the outer catch.
                            objTBLLETTER_MSG = v_objTBLLETTER_MSGModule.GetById(i_strMSG_KEY, true);
                            if (objTBLLETTER_MSG == null)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                                v_objTBLLETTER_MSGModule.Rollback();
                                return false;
                            }
                            // Stored MAC must equal the MAC the caller was shown, or the letter is
                            // refused with Trxmsg4.
                            if (objTBLLETTER_MSG.MAC != i_strOLD_MAC)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLLETTER_MSGModule.Rollback();
                                return false;
                            }
                            // The MAC check is given the caller's key as the ID argument, which is
                            // the same key the row was read by.
                            if (!clsCommon.fcnCheckMAC(i_strMSG_KEY, objTBLLETTER_MSG.TRX_STATUS, Convert.ToInt32(objTBLLETTER_MSG.PROCESS.Value), objTBLLETTER_MSG.MAC, objTBLLETTER_MSG.APPR_IN_ID, objTBLLETTER_MSG.APPR_IN_TIME))
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLLETTER_MSGModule.Rollback();
                                return false;
                            }
                            // Index 5 of the status must be "0", as in the other branches. An
                            // already approved letter therefore fails here.
                            if (objTBLLETTER_MSG.TRX_STATUS.Substring(5, 1) != "0")
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLLETTER_MSGModule.Rollback();
                                return false;
                            }
                            // On approve, PROCESS 7 and the fixed status. On hold, PROCESS 13 and
                            // the MORG42 text in strMessage.
                            if (i_strIsAPP == "1")
                            {
                                objTBLLETTER_MSG.PROCESS = 7;
                                objTBLLETTER_MSG.TRX_STATUS = "000001000000000";
                            }
                            else
                            {
                                objTBLLETTER_MSG.PROCESS = 13;
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                            }
                            objTBLLETTER_MSG.APPR_IN_ID = i_strAPP_IN_ID;
                            // Same time rule as the other branches: the row's TRX_DATE followed by
                            // the clock's HHmmss.
                            objTBLLETTER_MSG.APPR_IN_TIME = objTBLLETTER_MSG.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                            // Update and Flush before building the message from the ID, the same
                            // order as in the LR and HR branch.
                            v_objTBLLETTER_MSGModule.Update(objTBLLETTER_MSG);
                            v_objTBLLETTER_MSGModule.Flush();
                            string strMsg = clsCommon.fcnMakeMessage(objTBLLETTER_MSG.ID);
                            objTBLLETTER_MSG.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLLETTER_MSG.TRX_STATUS, Convert.ToInt32(objTBLLETTER_MSG.PROCESS.Value), objTBLLETTER_MSG.APPR_IN_ID, objTBLLETTER_MSG.APPR_IN_TIME);
                            // Stores the MAC computed over the flushed values on the same entity.
                            v_objTBLLETTER_MSGModule.Update(objTBLLETTER_MSG);
                            // Pass All Condition Of _Start_
                            bool blnAudit = false;
                            try
                            {
                                // Audit action code 10 with no reserved audit ID, as in the LR and
                                // HR branch.
                                blnAudit = clsCommon.fcnAudit(objTBLLETTER_MSG.ID, objTBLLETTER_MSG.R_CI_ID.Value,
                                    i_strAPP_IN_ID, long.Parse("10"), objTBLLETTER_MSG.TRX_DATE, objTBLLETTER_MSG.TRX_STATUS, objTBLLETTER_MSG.MAC, strMsg
                                    , null, "F", (long)objTBLLETTER_MSG.PROCESS.Value, objTBLLETTER_MSG.SERIAL_NO, objTBLLETTER_MSG.TRX_DATE, objTBLLETTER_MSG.TRX_TYPE);
                                if (!blnAudit)
                                {
                                    clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                    // Guarded rollback, as in the other prefix branches, before
                                    // returning MSG800.
                                    if (v_objTBLLETTER_MSGModule.HaveTransaction())
                                    {
                                        v_objTBLLETTER_MSGModule.Rollback();
                                    }
                                    return false;
                                }
                            }
                            catch (Exception ex)
                            {
                                clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", ex.Message);
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                v_objTBLLETTER_MSGModule.Rollback();
                                return false;
                            }
                            // Pass Condition Audit And BankMessage _End_
                            // Update RECORD
                            //Pass(Pass All Condition and save Audit And BankMessage)  UPDATE RECORD
                            v_objTBLLETTER_MSGModule.Commit();
                            //PASS(UPDATE RECORD+COMMIT+BANK_MESSAGE+AUDIT)
                        }
                        else if ("LA,LU,HA,HU) ".Contains(lv_strSTT_Head_Colum))
                        {
                            // The list literal contains ") " after HU. Matching is by substring of
                            // this whole string.
                            TBLPRE_AUTH_DEBITXModule v_objTBLPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
                            TBLPRE_AUTH_DEBITX objTBLPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITX();
                            // Transaction begun once, without retry. A lock failure reaches the
                            // outer catch.
                            v_objTBLPRE_AUTH_DEBITXModule.BeginTransaction();

                            // Locked read by the full key, prefix included.
                            objTBLPRE_AUTH_DEBITX = v_objTBLPRE_AUTH_DEBITXModule.GetById(i_strMSG_KEY, true);
                            if (objTBLPRE_AUTH_DEBITX == null)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                                v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                                return false;
                            }

                            // Refused with Trxmsg4 when the row changed since the caller displayed
                            // it.
                            if (objTBLPRE_AUTH_DEBITX.MAC != i_strOLD_MAC)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                                return false;
                            }
                            // PROCESS.Value throws InvalidOperationException when PROCESS is null,
                            // and the outer catch then reports MORG42.
                            if (!clsCommon.fcnCheckMAC(i_strMSG_KEY, objTBLPRE_AUTH_DEBITX.TRX_STATUS, Convert.ToInt32(objTBLPRE_AUTH_DEBITX.PROCESS.Value), objTBLPRE_AUTH_DEBITX.MAC, objTBLPRE_AUTH_DEBITX.APPR_IN_ID, objTBLPRE_AUTH_DEBITX.APPR_IN_TIME))
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                                return false;
                            }
                            // Index 5 must still be "0", so a second approve of the same row stops
                            // here.
                            if (objTBLPRE_AUTH_DEBITX.TRX_STATUS.Substring(5, 1) != "0")
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                                return false;
                            }
                            // The approve values are the same as in every other prefix branch, and
                            // the hold text is MORG42.
                            if (i_strIsAPP == "1")
                            {
                                objTBLPRE_AUTH_DEBITX.PROCESS = 7;
                                objTBLPRE_AUTH_DEBITX.TRX_STATUS = "000001000000000";
                            }
                            else
                            {
                                objTBLPRE_AUTH_DEBITX.PROCESS = 13;
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                            }
                            objTBLPRE_AUTH_DEBITX.APPR_IN_ID = i_strAPP_IN_ID;
                            // APPR_IN_TIME is built from TRX_DATE and the clock, and is then part
                            // of the MAC.
                            objTBLPRE_AUTH_DEBITX.APPR_IN_TIME = objTBLPRE_AUTH_DEBITX.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                            // Flush after Update so that fcnMakeMessage(ID) reads the new status,
                            // PROCESS and approver fields.
                            v_objTBLPRE_AUTH_DEBITXModule.Update(objTBLPRE_AUTH_DEBITX);
                            v_objTBLPRE_AUTH_DEBITXModule.Flush();
                            string strMsg = clsCommon.fcnMakeMessage(objTBLPRE_AUTH_DEBITX.ID);
                            // The MAC covers message, status, PROCESS and both approver fields,
                            // the inputs the six-argument check uses next time.
                            objTBLPRE_AUTH_DEBITX.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLPRE_AUTH_DEBITX.TRX_STATUS, Convert.ToInt32(objTBLPRE_AUTH_DEBITX.PROCESS.Value), objTBLPRE_AUTH_DEBITX.APPR_IN_ID, objTBLPRE_AUTH_DEBITX.APPR_IN_TIME);
                            v_objTBLPRE_AUTH_DEBITXModule.Update(objTBLPRE_AUTH_DEBITX);
                            // Pass All Condition Of _Start_
                            bool blnAudit = false;
                            try
                            {
                                // Audit action code 10 against the receiving bank R_CI_ID. A null
                                // R_CI_ID throws at .Value and is caught right after.
                                blnAudit = clsCommon.fcnAudit(objTBLPRE_AUTH_DEBITX.ID, objTBLPRE_AUTH_DEBITX.R_CI_ID.Value,
                                    i_strAPP_IN_ID, long.Parse("10"), objTBLPRE_AUTH_DEBITX.TRX_DATE, objTBLPRE_AUTH_DEBITX.TRX_STATUS, objTBLPRE_AUTH_DEBITX.MAC, strMsg
                                    , null, "F", (long)objTBLPRE_AUTH_DEBITX.PROCESS.Value, objTBLPRE_AUTH_DEBITX.SERIAL_NO, objTBLPRE_AUTH_DEBITX.TRX_DATE, objTBLPRE_AUTH_DEBITX.TRX_TYPE);
                                if (!blnAudit)
                                {
                                    clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                    // Rollback guarded by HaveTransaction before MSG800 is
                                    // returned.
                                    if (v_objTBLPRE_AUTH_DEBITXModule.HaveTransaction())
                                    {
                                        v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                                    }
                                    return false;
                                }
                            }
                            catch (Exception ex)
                            {
                                clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", ex.Message);
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                                return false;
                            }
                            // Pass Condition Audit And BankMessage _End_
                            // Update RECORD
                            //Pass(Pass All Condition and save Audit And BankMessage)  UPDATE RECORD
                            v_objTBLPRE_AUTH_DEBITXModule.Commit();
                            //PASS(UPDATE RECORD+COMMIT+BANK_MESSAGE+AUDIT)
                        }
                        else if ("LE,LT,HE,HT".Contains(lv_strSTT_Head_Colum))
                        {
                            // Same flow for the LE, LT, HE and HT prefixes.
                            TBLFUND_RETURNXModule v_objTBLFUND_RETURNXModule = new TBLFUND_RETURNXModule();
                            TBLFUND_RETURNX objTBLFUND_RETURNX = new TBLFUND_RETURNX();
                            // One BeginTransaction with no retry, as in the other non-first
                            // branches.
                            v_objTBLFUND_RETURNXModule.BeginTransaction();
                            // Locked read by the full key. A null result is handled next with
                            // Trxmsg100.
                            objTBLFUND_RETURNX = v_objTBLFUND_RETURNXModule.GetById(i_strMSG_KEY, true);
                            if (objTBLFUND_RETURNX == null)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                                v_objTBLFUND_RETURNXModule.Rollback();
                                return false;
                            }
                            if (objTBLFUND_RETURNX.MAC != i_strOLD_MAC)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLFUND_RETURNXModule.Rollback();
                                return false;
                            }
                            // Same six-argument MAC check as the other prefix branches, with the
                            // key as ID.
                            if (!clsCommon.fcnCheckMAC(i_strMSG_KEY, objTBLFUND_RETURNX.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURNX.PROCESS.Value), objTBLFUND_RETURNX.MAC, objTBLFUND_RETURNX.APPR_IN_ID, objTBLFUND_RETURNX.APPR_IN_TIME))
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLFUND_RETURNXModule.Rollback();
                                return false;
                            }
                            // Index 5 of TRX_STATUS must be "0" before the approve or hold.
                            if (objTBLFUND_RETURNX.TRX_STATUS.Substring(5, 1) != "0")
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLFUND_RETURNXModule.Rollback();
                                return false;
                            }
                            // Approve sets PROCESS 7 and the fixed status, and hold sets PROCESS
                            // 13 and keeps the status.
                            if (i_strIsAPP == "1")
                            {
                                objTBLFUND_RETURNX.PROCESS = 7;
                                objTBLFUND_RETURNX.TRX_STATUS = "000001000000000";
                            }
                            else
                            {
                                objTBLFUND_RETURNX.PROCESS = 13;
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                            }
                            objTBLFUND_RETURNX.APPR_IN_ID = i_strAPP_IN_ID;
                            // Approval time from TRX_DATE and the clock, as in the other branches.
                            objTBLFUND_RETURNX.APPR_IN_TIME = objTBLFUND_RETURNX.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                            v_objTBLFUND_RETURNXModule.Update(objTBLFUND_RETURNX);
                            // Flush before the ID-based message build.
                            v_objTBLFUND_RETURNXModule.Flush();
                            string strMsg = clsCommon.fcnMakeMessage(objTBLFUND_RETURNX.ID);
                            objTBLFUND_RETURNX.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLFUND_RETURNX.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURNX.PROCESS.Value), objTBLFUND_RETURNX.APPR_IN_ID, objTBLFUND_RETURNX.APPR_IN_TIME);
                            // Second Update stores the new MAC on the entity.
                            v_objTBLFUND_RETURNXModule.Update(objTBLFUND_RETURNX);
                            // Pass All Condition Of _Start_
                            bool blnAudit = false;
                            try
                            {
                                // Audit action code 10, written before the commit of this branch.
                                blnAudit = clsCommon.fcnAudit(objTBLFUND_RETURNX.ID, objTBLFUND_RETURNX.R_CI_ID.Value,
                                    i_strAPP_IN_ID, long.Parse("10"), objTBLFUND_RETURNX.TRX_DATE, objTBLFUND_RETURNX.TRX_STATUS, objTBLFUND_RETURNX.MAC, strMsg
                                    , null, "F", (long)objTBLFUND_RETURNX.PROCESS.Value, objTBLFUND_RETURNX.SERIAL_NO, objTBLFUND_RETURNX.TRX_DATE, objTBLFUND_RETURNX.TRX_TYPE);
                                if (!blnAudit)
                                {
                                    clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                    if (v_objTBLFUND_RETURNXModule.HaveTransaction())
                                    {
                                        v_objTBLFUND_RETURNXModule.Rollback();
                                    }
                                    return false;
                                }
                            }
                            catch (Exception ex)
                            {
                                clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", ex.Message);
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                v_objTBLFUND_RETURNXModule.Rollback();
                                return false;
                            }
                            // Commit ends the branch, and the method then returns true after the
                            // try block.
                            v_objTBLFUND_RETURNXModule.Commit();
                        }
                        else if ("LS,HS".Contains(lv_strSTT_Head_Colum))
                        {
                            // Same flow for the LS and HS prefixes.
                            TBLLETTER_MSGXModule v_objTBLLETTER_MSGXModule = new TBLLETTER_MSGXModule();
                            TBLLETTER_MSGX objTBLLETTER_MSGX = new TBLLETTER_MSGX();
                            // Transaction begun without retry, so a lock failure reaches the outer
                            // catch.
                            v_objTBLLETTER_MSGXModule.BeginTransaction();
                            // Locked read by the full key.
                            objTBLLETTER_MSGX = v_objTBLLETTER_MSGXModule.GetById(i_strMSG_KEY, true);
                            if (objTBLLETTER_MSGX == null)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                                v_objTBLLETTER_MSGXModule.Rollback();
                                return false;
                            }
                            if (objTBLLETTER_MSGX.MAC != i_strOLD_MAC)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLLETTER_MSGXModule.Rollback();
                                return false;
                            }
                            // Recomputed MAC check with the key as ID and the stored approver
                            // fields.
                            if (!clsCommon.fcnCheckMAC(i_strMSG_KEY, objTBLLETTER_MSGX.TRX_STATUS, Convert.ToInt32(objTBLLETTER_MSGX.PROCESS.Value), objTBLLETTER_MSGX.MAC, objTBLLETTER_MSGX.APPR_IN_ID, objTBLLETTER_MSGX.APPR_IN_TIME))
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLLETTER_MSGXModule.Rollback();
                                return false;
                            }
                            // Index 5 must be "0", as in the other branches.
                            if (objTBLLETTER_MSGX.TRX_STATUS.Substring(5, 1) != "0")
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLLETTER_MSGXModule.Rollback();
                                return false;
                            }
                            // Same approve and hold values as the other non-first branches.
                            if (i_strIsAPP == "1")
                            {
                                objTBLLETTER_MSGX.PROCESS = 7;
                                objTBLLETTER_MSGX.TRX_STATUS = "000001000000000";
                            }
                            else
                            {
                                objTBLLETTER_MSGX.PROCESS = 13;
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                            }
                            objTBLLETTER_MSGX.APPR_IN_ID = i_strAPP_IN_ID;
                            // APPR_IN_TIME from TRX_DATE and the clock.
                            objTBLLETTER_MSGX.APPR_IN_TIME = objTBLLETTER_MSGX.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                            v_objTBLLETTER_MSGXModule.Update(objTBLLETTER_MSGX);
                            // Flush first so the ID-based message sees the new field values.
                            v_objTBLLETTER_MSGXModule.Flush();
                            string strMsg = clsCommon.fcnMakeMessage(objTBLLETTER_MSGX.ID);
                            objTBLLETTER_MSGX.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLLETTER_MSGX.TRX_STATUS, Convert.ToInt32(objTBLLETTER_MSGX.PROCESS.Value), objTBLLETTER_MSGX.APPR_IN_ID, objTBLLETTER_MSGX.APPR_IN_TIME);
                            // Stores the MAC over the flushed values.
                            v_objTBLLETTER_MSGXModule.Update(objTBLLETTER_MSGX);
                            // Pass All Condition Of _Start_
                            bool blnAudit = false;
                            try
                            {
                                // Audit action code 10 before the commit.
                                blnAudit = clsCommon.fcnAudit(objTBLLETTER_MSGX.ID, objTBLLETTER_MSGX.R_CI_ID.Value,
                                    i_strAPP_IN_ID, long.Parse("10"), objTBLLETTER_MSGX.TRX_DATE, objTBLLETTER_MSGX.TRX_STATUS, objTBLLETTER_MSGX.MAC, strMsg
                                    , null, "F", (long)objTBLLETTER_MSGX.PROCESS.Value, objTBLLETTER_MSGX.SERIAL_NO, objTBLLETTER_MSGX.TRX_DATE, objTBLLETTER_MSGX.TRX_TYPE);
                                if (!blnAudit)
                                {
                                    clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                    if (v_objTBLLETTER_MSGXModule.HaveTransaction())
                                    {
                                        v_objTBLLETTER_MSGXModule.Rollback();
                                    }
                                    return false;
                                }
                            }
                            catch (Exception ex)
                            {
                                clsCommon.fcnWriteLogFileBankCode("fcnApproveTRANSACTIONMSG_ORG", ex.Message);
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                                v_objTBLLETTER_MSGXModule.Rollback();
                                return false;
                            }
                            // Commit ends the last branch. The method then returns true.
                            v_objTBLLETTER_MSGXModule.Commit();
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any exception that escapes the branches rolls back the session-level
                        // transaction, if one is still open.
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveINCOME Exception", ex.Message);
                        // The MORG42 text is reused for every exception here. A lock failure in a
                        // branch without retry, a helper exception and a failure after commit all
                        // give the caller the same text.
                        strMessage = i_strSERIAL_NO +" ("+clsCommon.fcnGetMessage("MORG42")+ ")";
                        // The session manager is asked directly because each branch's module
                        // variable is local to that branch and out of scope here.
                        if (NHibernateSessionManager.Instance.HasOpenTransaction())
                        {
                            NHibernateSessionManager.Instance.Rollback();
                        }
                        return false;
                    }
                    // Reached after a commit, after a hold, or when no prefix list matched.
                    return true;
               }

            }
        }
        #endregion
        #region fcnApprovePRE_AUTH_DEBITX
        /// <summary>
        /// Approval PRE_AUTH_DEBITX
        /// </summary>
        public bool fcnApprovePRE_AUTH_DEBITX(string i_strMSG_KEY, string i_strOLD_MAC, string i_strAPP_ID, string i_strESIGN, out string strMessage)
        {
            // Approves a pre-authorised debit and marks its linked original payment. Both changes
            // commit through the debit module's transaction.
            strMessage = "";
            // The payment module never calls BeginTransaction, Commit or Rollback itself. Every
            // transaction call in this method goes through the debit module.
            TBLPRE_AUTH_DEBITXModule v_objTBLPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
            TBLTRANSACTIONMSG_ORGModule v_objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            TBLPRE_AUTH_DEBITX objTBLPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITX();
            TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
            try
            {
                // No retry loop here. A lock failure throws into the catch at the end.
                v_objTBLPRE_AUTH_DEBITXModule.BeginTransaction();

                objTBLPRE_AUTH_DEBITX = v_objTBLPRE_AUTH_DEBITXModule.GetById(i_strMSG_KEY, true);
                if (objTBLPRE_AUTH_DEBITX == null)
                {
                    // The key, not a serial, is shown because no row was found.
                    strMessage = i_strMSG_KEY + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                    if (v_objTBLPRE_AUTH_DEBITXModule.HaveTransaction())
                    {
                        v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                    }
                    return false;
                }

                // The MAC shown on screen must equal the stored one. From here on the failure
                // texts use the row's SERIAL_NO.
                if (objTBLPRE_AUTH_DEBITX.MAC != i_strOLD_MAC)
                {
                    strMessage = objTBLPRE_AUTH_DEBITX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLPRE_AUTH_DEBITXModule.HaveTransaction())
                    {
                        v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                    }
                    return false;
                }

                // MAC is checked from the stored fields before the approval state is tested, so a
                // tampered row is rejected even if its status would allow approval.
                if (!clsCommon.fcnCheckMAC((objTBLPRE_AUTH_DEBITX).ID, objTBLPRE_AUTH_DEBITX.TRX_STATUS, Convert.ToInt32(objTBLPRE_AUTH_DEBITX.PROCESS.Value), objTBLPRE_AUTH_DEBITX.MAC,
                    objTBLPRE_AUTH_DEBITX.APPR_IN_ID, objTBLPRE_AUTH_DEBITX.APPR_IN_TIME))
                {

                    strMessage = objTBLPRE_AUTH_DEBITX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLPRE_AUTH_DEBITXModule.HaveTransaction())
                    {
                        v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                    }
                    return false;
                }

                // fcnIsApproval decides from the status string alone whether the row may be
                // approved.
                if (!clsCommon.fcnIsApproval(objTBLPRE_AUTH_DEBITX.TRX_STATUS))
                {
                    strMessage = objTBLPRE_AUTH_DEBITX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLPRE_AUTH_DEBITXModule.HaveTransaction())
                    {
                        v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                    }
                    return false;
                }

                // Finds the original payment by serial number, date and sending bank of the debit.
                // String values are quote-escaped; O_CI_ID is numeric. A null O_CI_ID_ORG throws
                // and leads to the catch block.
                string strSQL = "";
                // The query text starts at FROM with no SELECT clause and is passed to
                // GetByQueryString as it is.
                strSQL = strSQL + " FROM TBLTRANSACTIONMSG_ORG ";
                // Appending "" turns a null SERIAL_NO_ORG into an empty string before Replace, so
                // the query is still built and looks for an empty serial.
                strSQL = strSQL + " WHERE SERIAL_NO = '" + (objTBLPRE_AUTH_DEBITX.SERIAL_NO_ORG + "").Replace("'", "''") + "' ";
                // Same null handling for TRX_DATE_ORG. A quote inside the value is doubled.
                strSQL = strSQL + "     AND TRX_DATE = '" + (objTBLPRE_AUTH_DEBITX.TRX_DATE_ORG + "").Replace("'", "''") + "' ";
                strSQL = strSQL + "     AND O_CI_ID = " + objTBLPRE_AUTH_DEBITX.O_CI_ID_ORG.ToString();

                // The lookup runs while the debit row is already locked, inside the debit module's
                // transaction.
                List<TBLTRANSACTIONMSG_ORG> listTBLTRANSACTIONMSG_ORG = v_objTBLTRANSACTIONMSG_ORGModule.GetByQueryString(strSQL);
                // No matching original payment means the debit cannot be approved.
                if (listTBLTRANSACTIONMSG_ORG.Count == 0)
                {
                    // Trxmsg4, the same text as a MAC failure, also reports a missing original
                    // payment.
                    strMessage = objTBLPRE_AUTH_DEBITX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLPRE_AUTH_DEBITXModule.HaveTransaction())
                    {
                        v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                    }
                    return false;
                }
                // Only the first match is locked and updated, even if the query returns several
                // rows.
                objTBLTRANSACTIONMSG_ORG = v_objTBLTRANSACTIONMSG_ORGModule.GetById(listTBLTRANSACTIONMSG_ORG[0].ID, true);
                //Update RECORD
                //Set and Chek Data
                objTBLPRE_AUTH_DEBITX.APPR_ID = i_strAPP_ID;
                // PROCESS 5, the value every later approve method in this class also sets.
                objTBLPRE_AUTH_DEBITX.PROCESS = (short)5;
                // APPR_TIME is TRX_DATE followed by the clock's HHmmss, the same rule
                // fcnApproveINCOME uses for APPR_IN_TIME.
                objTBLPRE_AUTH_DEBITX.APPR_TIME = objTBLPRE_AUTH_DEBITX.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                // Sets character 4 (index 3) of TRX_STATUS to "1" and keeps the other 14. For
                // example, "000000000000000" becomes "000100000000000". The status must have at
                // least 15 characters, or Substring throws.
                objTBLPRE_AUTH_DEBITX.TRX_STATUS = objTBLPRE_AUTH_DEBITX.TRX_STATUS.Substring(0, 3) + "1" + objTBLPRE_AUTH_DEBITX.TRX_STATUS.Substring(4, 11);
                // Appending "" stores an empty string instead of null when no signature is given.
                objTBLPRE_AUTH_DEBITX.E_SIGN = i_strESIGN + "";
                // Update and Flush come before fcnMakeMessage(ID) so that the message reflects the
                // new status, PROCESS, approver and signature.
                v_objTBLPRE_AUTH_DEBITXModule.Update((objTBLPRE_AUTH_DEBITX));
                v_objTBLPRE_AUTH_DEBITXModule.Flush();

                // Built from the ID after the flush. This text is both the MAC input and the
                // queued payload.
                string strMsg = clsCommon.fcnMakeMessage((objTBLPRE_AUTH_DEBITX).ID);
                // Uses APPR_IN_ID and APPR_IN_TIME, which this method leaves unchanged. The MAC
                // therefore covers the same approver fields as before plus the new status and
                // PROCESS.
                objTBLPRE_AUTH_DEBITX.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLPRE_AUTH_DEBITX.TRX_STATUS, Convert.ToInt32(objTBLPRE_AUTH_DEBITX.PROCESS.Value), objTBLPRE_AUTH_DEBITX.APPR_IN_ID, objTBLPRE_AUTH_DEBITX.APPR_IN_TIME);
                // Second Update stores the MAC computed over the flushed row.
                v_objTBLPRE_AUTH_DEBITXModule.Update((objTBLPRE_AUTH_DEBITX));

                // The message is queued before the audit and before commit. The queue write is
                // only as transactional as fcnPutMessageToQueue makes it.
                clsCommon.fcnPutMessageToQueue("TBLPRE_AUTH_DEBITX", (objTBLPRE_AUTH_DEBITX).ID, strMsg, objTBLPRE_AUTH_DEBITX.CREATE_TIME, Convert.ToInt64(objTBLPRE_AUTH_DEBITX.R_CI_ID.Value));
                
                // Audit action code 4 is shared by the approve methods below. The return value is
                // not checked here, unlike in fcnApproveINCOME.
                clsCommon.fcnAudit((objTBLPRE_AUTH_DEBITX).ID, Convert.ToInt64(objTBLPRE_AUTH_DEBITX.O_CI_ID.Value), objTBLPRE_AUTH_DEBITX.APPR_ID, long.Parse("4"), objTBLPRE_AUTH_DEBITX.TRX_DATE, objTBLPRE_AUTH_DEBITX.TRX_STATUS, objTBLPRE_AUTH_DEBITX.MAC, strMsg, "", "F", (long)objTBLPRE_AUTH_DEBITX.PROCESS.Value, objTBLPRE_AUTH_DEBITX.SERIAL_NO, objTBLPRE_AUTH_DEBITX.TRX_DATE, objTBLPRE_AUTH_DEBITX.TRX_TYPE);
                // The original payment's MAC is recomputed after PROCESS changes, so that its next
                // MAC check still passes.
                objTBLTRANSACTIONMSG_ORG.PROCESS = 11;
                // The payment row follows the same order as the debit row: Update, Flush, message,
                // MAC, Update.
                v_objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);
                v_objTBLTRANSACTIONMSG_ORGModule.Flush();
                // Message built from the payment's ID after its PROCESS change was flushed.
                string strMsg1 = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG.ID);
                objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strMsg1, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, Convert.ToInt32(objTBLTRANSACTIONMSG_ORG.PROCESS.Value), objTBLTRANSACTIONMSG_ORG.APPR_IN_ID, objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);
                // Stores the rebuilt MAC on the payment row before the single Commit.
                v_objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);

                // A single commit covers both tables because both modules share the NHibernate
                // session transaction.
                v_objTBLPRE_AUTH_DEBITXModule.Commit();
                // Reached only after Commit. The queue and audit calls have already run by then.
                return true;
            }
            catch (Exception ex)
            {
                // The log source names this method, while the text shown to the user uses MORG42.
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApprovePRE_AUTH_DEBITX", ex.Message);
                // Uses the serial number of the debit object. If the failure came before GetById
                // returned, this is the empty object created at the start.
                strMessage = objTBLPRE_AUTH_DEBITX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                if (v_objTBLPRE_AUTH_DEBITXModule.HaveTransaction())
                {
                    v_objTBLPRE_AUTH_DEBITXModule.Rollback();
                }
                return false;
            }
        }
        #endregion
        #region fcnApproveCANCEL_TRX
        /// <summary>
        /// Approval CANCEL_TRX
        /// </summary>
        public bool fcnApproveCANCEL_TRX(string i_strMSG_KEY, string i_strOLD_MAC, string i_strAPP_ID, string i_strESIGN, long i_strCI_ID, out string strMessage)
        {
            // Approves a cancellation request. The bank ID parameter is used in both MAC checking
            // and message building.
            strMessage = "";
            TBLCANCEL_TRXModule v_objTBLCANCEL_TRXModule = new TBLCANCEL_TRXModule();
            TBLCANCEL_TRX objTBLCANCEL_TRX = new TBLCANCEL_TRX();
            try
            {
                // No retry loop. A lock failure throws into the catch.
                v_objTBLCANCEL_TRXModule.BeginTransaction();
                // First locked read of the key. Its null result is tested next.
                objTBLCANCEL_TRX = v_objTBLCANCEL_TRXModule.GetById(i_strMSG_KEY, true);
                if (objTBLCANCEL_TRX == null)
                {
                    strMessage = i_strMSG_KEY + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                    v_objTBLCANCEL_TRXModule.Rollback();
                    return false;
                }

                //Get TBLCANCEL_TRX By ID For PERFORM On REAL TIME
                objTBLCANCEL_TRX = v_objTBLCANCEL_TRXModule.GetById(i_strMSG_KEY, true);
                // A second locked read of the same key inside the same transaction, with a null
                // test that repeats the first.
                if (objTBLCANCEL_TRX == null)
                {
                    strMessage = i_strMSG_KEY + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                    v_objTBLCANCEL_TRXModule.Rollback();
                    return false;
                }

                // The stored MAC must equal the caller's, or the result is Trxmsg4 with the row's
                // serial.
                if (objTBLCANCEL_TRX.MAC != i_strOLD_MAC)
                {
                    strMessage = objTBLCANCEL_TRX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLCANCEL_TRXModule.Rollback();
                    return false;
                }
                // Cancellation MAC includes the caller's bank ID instead of approver fields, so
                // the same i_strCI_ID must be passed that was used when the MAC was made.
                if (!clsCommon.fcnCheckMAC(objTBLCANCEL_TRX.ID, objTBLCANCEL_TRX.TRX_STATUS, Convert.ToInt32(objTBLCANCEL_TRX.PROCESS.Value), objTBLCANCEL_TRX.MAC, i_strCI_ID.ToString()))
                {
                    strMessage = objTBLCANCEL_TRX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLCANCEL_TRXModule.Rollback();
                    return false;
                }
                // Status test through fcnIsApproval, as in the debit method.
                if (!clsCommon.fcnIsApproval(objTBLCANCEL_TRX.TRX_STATUS))
                {
                    strMessage = objTBLCANCEL_TRX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLCANCEL_TRXModule.Rollback();
                    return false;
                }

                //Update RECORD
                //Set and Chek Data
                objTBLCANCEL_TRX.APPR_ID = i_strAPP_ID;
                // PROCESS 5 and APPR_TIME from TRX_DATE, as in fcnApprovePRE_AUTH_DEBITX.
                objTBLCANCEL_TRX.PROCESS = (short)5;
                objTBLCANCEL_TRX.APPR_TIME = objTBLCANCEL_TRX.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                // For example, "000000000000000" becomes "000100000000000". A status with fewer
                // than 15 characters throws into the catch.
                objTBLCANCEL_TRX.TRX_STATUS = objTBLCANCEL_TRX.TRX_STATUS.Substring(0, 3) + "1" + objTBLCANCEL_TRX.TRX_STATUS.Substring(4, 11);
                // A null signature keeps the stored E_SIGN, while an empty string overwrites it.
                if (i_strESIGN != null)
                {
                    objTBLCANCEL_TRX.E_SIGN = i_strESIGN;
                }

                // Update and Flush before building the message from the ID and the bank ID.
                v_objTBLCANCEL_TRXModule.Update(objTBLCANCEL_TRX);
                v_objTBLCANCEL_TRXModule.Flush();

                // Message and MAC are built with the same bank ID as in the check above. The MAC
                // has no approver fields.
                string strMsg = clsCommon.fcnMakeMessage(objTBLCANCEL_TRX.ID, i_strCI_ID.ToString());

                // Three-argument MAC over message, status and PROCESS. The bank ID enters only
                // through the message text.
                objTBLCANCEL_TRX.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLCANCEL_TRX.TRX_STATUS, Convert.ToInt32(objTBLCANCEL_TRX.PROCESS.Value));
                v_objTBLCANCEL_TRXModule.Update(objTBLCANCEL_TRX);

                // Queue call without a receiving bank argument, unlike the debit and payment queue
                // calls.
                clsCommon.fcnPutMessageToQueue("TBLCANCEL_TRX", objTBLCANCEL_TRX.ID, strMsg, objTBLCANCEL_TRX.CREATE_TIME);

                // The audit bank is the caller's i_strCI_ID, not a field of the row.
                clsCommon.fcnAudit(objTBLCANCEL_TRX.ID, Convert.ToInt64(i_strCI_ID), objTBLCANCEL_TRX.APPR_ID, long.Parse("4"), objTBLCANCEL_TRX.TRX_DATE, objTBLCANCEL_TRX.TRX_STATUS, objTBLCANCEL_TRX.MAC, strMsg, "", "F", (long)objTBLCANCEL_TRX.PROCESS.Value, objTBLCANCEL_TRX.SERIAL_NO, objTBLCANCEL_TRX.TRX_DATE, objTBLCANCEL_TRX.TRX_TYPE);
                v_objTBLCANCEL_TRXModule.Commit();
                return true;

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveCANCEL_TRX", ex.Message);
                // Uses the SERIAL_NO of the placeholder if the failure comes before the locked
                // read.
                strMessage = objTBLCANCEL_TRX.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                // Rollback without a HaveTransaction check, unlike most other methods.
                v_objTBLCANCEL_TRXModule.Rollback();
                return false;
            }
        }
        #endregion

        #region fcnConfirmTRANSACTIONMSG_ORG
        /// <summary>
        /// Confirm TRANSACTIONMSG_ORG
        /// </summary>
        public bool fcnConfirmTRANSACTIONMSG_ORG(string i_strMSG_KEY, string i_strOLD_MAC, string i_strSERIAL_NO, string i_strCONFIRM_ID, out string strMessage,
            ref string strMsg, ref string strMsgKBNN, ref string strMsgForTreasury, ref string strMsgRCI)
        {
            // The ref strings are lists the caller carries between calls. This method only appends
            // a serial and a space to some of them on certain rejections and never clears them.
            strMessage = "";
            TBLTRANSACTIONMSG_ORGModule v_objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
            // The audit ID is reserved before locking, as in fcnApproveINCOME.
            string i_strAPP_ID_AUDIT = clsCommon.fcnCreateID("TBLTRANSACTIONMSG_AUDIT");
            #region Doi xung voi Stored, Neu khong lock duoc va DURATION TIME OUT - Chac chan duoc
            // Same lock retry as in fcnApproveINCOME: up to 10 immediate attempts.
            int v_intTryCount = 0;
            while (v_intTryCount < MaxTryCount)
            {
                try
                {
                    v_objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();
                    objTBLTRANSACTIONMSG_ORG = v_objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY, true);
                    break;
                }
                catch (Exception ex)
                {
                    // Failed attempts are not logged until the last one, unlike fcnApproveINCOME,
                    // which logs each attempt.
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    v_intTryCount++;
                    if (v_intTryCount == MaxTryCount)
                    {
                        // Only the final exception's text is written to the log.
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnConfirmTRANSACTIONMSG_ORG", ex.Message);
                        strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + " .Database bi lock bang TBLTRANSACTIONMSG_ORG)";
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        return false;
                    }
                }
            }
            #endregion
            // The lock transaction from the successful attempt is still open here, so it is rolled
            // back.
            if (objTBLTRANSACTIONMSG_ORG == null)
            {
                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                return false;
            }
            // Exceptions from here on roll back and report MORG42 through the catch at the end.
            try
            {
                // Amount must be an integer string before any further check.
                if (!CitadRegex.IsInteger(objTBLTRANSACTIONMSG_ORG.AMOUNT))
                {
                    // The text shows the serial, the MSG100 text and then the rejected AMOUNT
                    // value.
                    strMessage = objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG100") + ") " + objTBLTRANSACTIONMSG_ORG.AMOUNT;
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    return false;
                }
                // For INPUT_TYPE "C", the MAC checks are skipped when EX_E_SIGN is empty or when
                // ERR_STATUS is "11". All other input types always check the MAC.
                if (objTBLTRANSACTIONMSG_ORG.INPUT_TYPE == "C")
                {
                    if (!String.IsNullOrEmpty(objTBLTRANSACTIONMSG_ORG.EX_E_SIGN))
                    {
                        // string.Compare returns 0 only on an exact match, so a null ERR_STATUS
                        // counts as different from "11" and the MAC checks run.
                        if (string.Compare(objTBLTRANSACTIONMSG_ORG.ERR_STATUS, "11") != 0)
                        {
                            if (objTBLTRANSACTIONMSG_ORG.MAC != i_strOLD_MAC)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                            // Whole-entity MAC check, as in fcnApproveINCOME.
                            if (!clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG))
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                        }
                    }
                }
                else
                {
                    // Input types other than "C" compare the MACs unconditionally.
                    if (objTBLTRANSACTIONMSG_ORG.MAC != i_strOLD_MAC)
                    {
                        strMessage = objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        return false;
                    }
                    if (!clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG))
                    {
                        strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        return false;
                    }
                }

                // Characters 3 to 5 of each bank ID are compared with "701". For example, ID
                // 79701001 gives "701". An ID shorter than 5 digits, or a null value, throws and
                // ends in the catch block.
                string strSendBankCode = objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID.ToString().Substring(2, 3);
                // Receiving bank code from R_CI_ID, taken the same way as the sending code.
                string strReceiveBankCode = objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString().Substring(2, 3);
                // An exact match with "701" sets each flag. Either flag turns on the account check
                // for non-VST rows.
                bool lv_checkTreasury = string.Compare(strReceiveBankCode, "701") == 0;//Block
                bool lv_checkTreasurySend = string.Compare(strSendBankCode, "701") == 0; //Block
                // Exact match with the reference value selects the XML-content path below.
                bool lv_checkFromVST = string.Compare(objTBLTRANSACTIONMSG_ORG.REFERENCE, "IBPSVST000") == 0; //VST

                // Account checks below apply only when GLOBAL_DATE is on or after VER_DATE, both
                // compared as short dates.
                var VerDate = clsCommon.fcnGetVER_DATE();
                // GLOBAL_DATE is read through fcnGetENVControl on every call. This class does not
                // cache it.
                var GobalDate = clsCommon.fcnGetENVControl("GLOBAL_DATE");
                // Both values pass through fcnShortDateExact, so the >= tests below compare them
                // in one form.
                var VerDateShort = clsCommon.fcnShortDateExact(VerDate);
                var GlobalDateShort = clsCommon.fcnShortDateExact(GobalDate);

                // Rows whose REFERENCE is not the VST value use the first account rule. VST rows
                // use the second rule further down.
                if (!lv_checkFromVST)
                {
                    if (lv_checkTreasury || lv_checkTreasurySend)                     //TCK_4824
                    {
                        if (GlobalDateShort >= VerDateShort)
                        {
                            //Kiem tra TK khong hop le - KBNN --- Start
                            string strAccountToCheck = objTBLTRANSACTIONMSG_ORG.RV_ACCNT;
                            // When fcnCheckTaiKhoanKBNN returns true, the serial goes to
                            // strMsgKBNN and the confirm stops. When it returns false, the account
                            // must match one of the two dotted patterns, or the serial goes to
                            // strMsg.
                            if (!clsCommon.fcnCheckTaiKhoanKBNN(strAccountToCheck))
                            {
                                // Pattern 4.1.7 characters, for example "AB12.C.1234567". The
                                // second pattern adds ".5" characters, for example
                                // "AB12.C.1234567.ABCDE". Both allow letters and digits only.
                                string TaiKhoanKBNN_0 = "^[a-zA-Z0-9]{4}[.][a-zA-Z0-9]{1}[.][a-zA-Z0-9]{7}$";
                                var TaiKhoanKBNN_1 = "^[a-zA-Z0-9]{4}[.][a-zA-Z0-9]{1}[.][a-zA-Z0-9]{7}[.][a-zA-Z0-9]{5}$";
                                // For example, "AB12.C.123456", with only six characters in the
                                // third group, matches neither pattern and is rejected.
                                if (!Regex.IsMatch(strAccountToCheck, TaiKhoanKBNN_0) && !Regex.IsMatch(strAccountToCheck, TaiKhoanKBNN_1))
                                {
                                    // The serial is appended with a trailing space, so rejected
                                    // rows collect as a space-separated list. strMessage stays
                                    // empty on this path.
                                    strMsg = strMsg + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " ";
                                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                    return false;
                                }
                            }
                            else
                            {
                                // Same list format in strMsgKBNN. Here a true result of
                                // fcnCheckTaiKhoanKBNN is what rejects the row.
                                strMsgKBNN = strMsgKBNN + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " ";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                            //Kiem tra TK khong hop le - KBNN --- End
                        }
                    }
                }
                // Kiem tra TK KBNN khi get from VST
                if (lv_checkFromVST && GlobalDateShort >= VerDateShort)
                {
                    string strReceiveAccount = objTBLTRANSACTIONMSG_ORG.RV_ACCNT;
                    // CONTENT_EX must deserialize into a VST object. Null content or a null LTH
                    // value leads to an exception here or to a plain string compare.
                    VST objVST = clsCommon.DeserializeXMLToObject(objTBLTRANSACTIONMSG_ORG.CONTENT_EX);
                    // The payment type comes from the LTH value of the deserialized content. A
                    // null objVST throws here.
                    string strPaymentType = objVST.LTH;
                    // nghiep vu XML se khong kh( - nghiep vu 02)
                    if (lv_checkTreasury || lv_checkTreasurySend)//TCK_4824
                    {
                        // Payment type "02" skips the account check.
                        if (strPaymentType != "02")
                        {
                            // On this path the rule is reversed: the account must pass
                            // fcnCheckTaiKhoanKBNN, or the serial goes to strMsgForTreasury.
                            if (!clsCommon.fcnCheckTaiKhoanKBNN(strReceiveAccount))
                            {
                                // Serial appended with a trailing space, in the same format as the
                                // other two lists.
                                strMsgForTreasury = strMsgForTreasury + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " ";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                        }
                    }
                }
                //Check Transaction process fail
                if (!clsCommon.fcnIsConfirm(objTBLTRANSACTIONMSG_ORG.TRX_STATUS))
                {
                    // fcnIsConfirm decides from the status alone whether the row may be confirmed.
                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    return false;
                }
                //Update RECORD
                //Set and Chek Data
                if (objTBLTRANSACTIONMSG_ORG.PROCESS == (short)6 && objTBLTRANSACTIONMSG_ORG.CONFIRM_ID != i_strCONFIRM_ID)
                {
                    // A row already at PROCESS 6 may be confirmed again only by the same
                    // CONFIRM_ID. The text joins the serial and the MORG100 text with no
                    // separator.
                    strMessage = i_strSERIAL_NO+clsCommon.fcnGetMessage("MORG100");
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    return false;
                }

                // Fills a missing create time with TRX_DATE plus the current HHmmss. An empty
                // string counts as missing, the same as null.
                if (objTBLTRANSACTIONMSG_ORG.CREATE_TIME + "" == "")
                {
                    // For example, TRX_DATE value D at 09:15:00 gives a create time of D followed
                    // by "091500".
                    objTBLTRANSACTIONMSG_ORG.CREATE_TIME = objTBLTRANSACTIONMSG_ORG.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                }
                // The confirmer and PROCESS 3 are set before the status, message and MAC are
                // rebuilt.
                objTBLTRANSACTIONMSG_ORG.CONFIRM_ID = i_strCONFIRM_ID;
                objTBLTRANSACTIONMSG_ORG.PROCESS = (short)3;
                // Status becomes "11" followed by 13 zeros, which is 15 characters in total.
                objTBLTRANSACTIONMSG_ORG.TRX_STATUS = "11" + "".PadRight(13, '0');
                // fcnIsHighServiceByID decides from TRX_TYPE alone.
                if (!clsCommon.fcnIsHighServiceByID(objTBLTRANSACTIONMSG_ORG.TRX_TYPE))
                {
                    // For types that are not high service, the last three characters become "100".
                    // For example, "110000000000000" becomes "110000000000100".
                    objTBLTRANSACTIONMSG_ORG.TRX_STATUS = objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(0, 12) + "100";
                }
                // Message and MAC are built from the updated object and must follow every field
                // change above.
                string strMsgContent = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG);
                // APPR_IN_ID and APPR_IN_TIME are not changed by confirm, but they still go into
                // the MAC.
                objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strMsgContent, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, Convert.ToInt32(objTBLTRANSACTIONMSG_ORG.PROCESS.Value), objTBLTRANSACTIONMSG_ORG.APPR_IN_ID,objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);
                // The only Update in this method. The message was built from the object in memory,
                // so no Flush comes before it.
                v_objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);

                bool blnAudit = false;
                try
                {
                    // Confirm is audited with action code 3, against the sending bank O_CI_ID.
                    blnAudit = clsCommon.fcnAudit(long.Parse(i_strAPP_ID_AUDIT), objTBLTRANSACTIONMSG_ORG.ID, objTBLTRANSACTIONMSG_ORG.O_CI_ID.Value,
                        i_strCONFIRM_ID, long.Parse("3"), objTBLTRANSACTIONMSG_ORG.TRX_DATE, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, objTBLTRANSACTIONMSG_ORG.MAC, strMsgContent
                        , "", "F", (long)objTBLTRANSACTIONMSG_ORG.PROCESS.Value, objTBLTRANSACTIONMSG_ORG.SERIAL_NO, objTBLTRANSACTIONMSG_ORG.TRX_DATE, objTBLTRANSACTIONMSG_ORG.TRX_TYPE);
                    // A false audit result rolls back the confirm with MSG800.
                    if (!blnAudit)
                    {
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnConfirmTRANSACTIONMSG_ORG", i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                        strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                        if (v_objTBLTRANSACTIONMSG_ORGModule.HaveTransaction())
                        {
                            v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        }
                        return false;
                    }
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnConfirmTRANSACTIONMSG_ORG", ex.Message);
                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    return false;
                }
                // Commit after a successful audit. The method then returns true with an empty
                // strMessage.
                v_objTBLTRANSACTIONMSG_ORGModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnConfirmTRANSACTIONMSG_ORG", ex.Message);
                // Any exception after the lock reports MORG42.
                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                return false;
            }
        }
        #endregion
        #region fcnApproveTRANSACTIONMSG_ORG
        /// <summary>
        /// Approval TRANSACTIONMSG_ORG
        /// </summary>
        public bool fcnApproveTRANSACTIONMSG_ORG(string i_strMSG_KEY, string i_strOLD_MAC, string i_strSERIAL_NO, string i_strAPP_ID, string i_strESIGN, out string strMessage,
            ref string strMsg, ref string strMsgKBNN, ref string strMsgForTreasury, ref string strMsgRCI)
        {
            // The lock retry and the amount, MAC, account and treasury checks run as in
            // fcnConfirmTRANSACTIONMSG_ORG. The status test and the fields written afterwards
            // differ.
            strMessage = "";
            TBLTRANSACTIONMSG_ORGModule v_objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
            // Audit ID reserved before the lock, as in the confirm method.
            string i_strAPP_ID_AUDIT = clsCommon.fcnCreateID("TBLTRANSACTIONMSG_AUDIT");
            #region Doi xung voi Stored, Neu khong lock duoc va DURATION TIME OUT - Chac chan duoc
            int v_intTryCount = 0;
            // Up to MaxTryCount immediate attempts at the transaction and locking read.
            while (v_intTryCount < MaxTryCount)
            {
                try
                {
                    v_objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();
                    objTBLTRANSACTIONMSG_ORG = v_objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY, true);
                    break;
                }
                catch (Exception ex)
                {
                    // Each failed attempt rolls back. Only the last failure is logged.
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    v_intTryCount++;
                    if (v_intTryCount == MaxTryCount)
                    {
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveTRANSACTIONMSG_ORG", ex.Message);
                        strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + " .Database bi lock bang TBLTRANSACTIONMSG_ORG)";
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        return false;
                    }
                }
            }
            #endregion
            // Null row: the lock transaction from the successful attempt is rolled back.
            if (objTBLTRANSACTIONMSG_ORG == null)
            {
                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                return false;
            }
            try
            {
                // AMOUNT must be an integer string, or the serial, the MSG100 text and the amount
                // are returned.
                if (!CitadRegex.IsInteger(objTBLTRANSACTIONMSG_ORG.AMOUNT))
                {
                    strMessage = objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG100") + ") " + objTBLTRANSACTIONMSG_ORG.AMOUNT;
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    return false;
                }
                // INPUT_TYPE "C" rows skip both MAC checks when EX_E_SIGN is empty or ERR_STATUS
                // is "11", as in the confirm method.
                if (objTBLTRANSACTIONMSG_ORG.INPUT_TYPE == "C")
                {
                    if (!String.IsNullOrEmpty(objTBLTRANSACTIONMSG_ORG.EX_E_SIGN))
                    {
                        if (string.Compare(objTBLTRANSACTIONMSG_ORG.ERR_STATUS, "11") != 0)
                        {
                            if (objTBLTRANSACTIONMSG_ORG.MAC != i_strOLD_MAC)
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                            if (!clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG))
                            {
                                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                        }
                    }
                }
                else
                {
                    // Other input types always compare the caller's MAC with the stored one.
                    if (objTBLTRANSACTIONMSG_ORG.MAC != i_strOLD_MAC)
                    {
                        strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        return false;
                    }
                    if (!clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG))
                    {
                        strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        return false;
                    }
                }

                // Characters 3 to 5 of the sending bank ID. An ID shorter than five characters
                // throws and reports MORG42.
                string strSendBankCode = objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID.ToString().Substring(2, 3);
                string strReceiveBankCode = objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString().Substring(2, 3);
                bool lv_checkTreasury = string.Compare(strReceiveBankCode, "701") == 0;//Block
                bool lv_checkTreasurySend = string.Compare(strSendBankCode, "701") == 0; //Block
                bool lv_checkFromVST = string.Compare(objTBLTRANSACTIONMSG_ORG.REFERENCE, "IBPSVST000") == 0; //VST

                // The account checks apply only when GLOBAL_DATE is on or after VER_DATE.
                var VerDate = clsCommon.fcnGetVER_DATE();
                var GobalDate = clsCommon.fcnGetENVControl("GLOBAL_DATE");
                var VerDateShort = clsCommon.fcnShortDateExact(VerDate);
                var GlobalDateShort = clsCommon.fcnShortDateExact(GobalDate);

                // kiem tra tai khoan KBNN
                if (!lv_checkFromVST)
                {
                    if (lv_checkTreasury || lv_checkTreasurySend)                     //TCK_4824
                    {
                        if (GlobalDateShort >= VerDateShort)
                        {
                            //Kiem tra TK khong hop le - KBNN --- Start
                            string strAccountToCheck = objTBLTRANSACTIONMSG_ORG.RV_ACCNT;
                            // A true result rejects the row into strMsgKBNN. A false result
                            // requires one of the two dotted patterns.
                            if (!clsCommon.fcnCheckTaiKhoanKBNN(strAccountToCheck))
                            {
                                string TaiKhoanKBNN_0 = "^[a-zA-Z0-9]{4}[.][a-zA-Z0-9]{1}[.][a-zA-Z0-9]{7}$";
                                var TaiKhoanKBNN_1 = "^[a-zA-Z0-9]{4}[.][a-zA-Z0-9]{1}[.][a-zA-Z0-9]{7}[.][a-zA-Z0-9]{5}$";
                                if (!Regex.IsMatch(strAccountToCheck, TaiKhoanKBNN_0) && !Regex.IsMatch(strAccountToCheck, TaiKhoanKBNN_1))
                                {
                                    // Neither pattern matched, so the serial is appended to strMsg
                                    // with a trailing space.
                                    strMsg = strMsg + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " ";
                                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                    return false;
                                }
                            }
                            else
                            {
                                // Rejected into strMsgKBNN, in the same space-separated format.
                                strMsgKBNN = strMsgKBNN + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " ";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                            //Kiem tra TK khong hop le - KBNN --- End
                        }
                    }
                }
                // Kiem tra TK KBNN khi get from VST
                if (lv_checkFromVST && GlobalDateShort >= VerDateShort)
                {
                    // Only VST rows on or after VER_DATE reach this block.
                    string strReceiveAccount = objTBLTRANSACTIONMSG_ORG.RV_ACCNT;
                    // CONTENT_EX must deserialize into a VST object. A null result makes the LTH
                    // read throw and report MORG42.
                    VST objVST = clsCommon.DeserializeXMLToObject(objTBLTRANSACTIONMSG_ORG.CONTENT_EX);
                    string strPaymentType = objVST.LTH;
                    // nghiep vu XML se khong kh( - nghiep vu 02)
                    if (lv_checkTreasury || lv_checkTreasurySend)//TCK_4824
                    {
                        // Payment type "02" skips the account check.
                        if (strPaymentType != "02")
                        {
                            if (!clsCommon.fcnCheckTaiKhoanKBNN(strReceiveAccount))
                            {
                                // Rejected serials collect in strMsgForTreasury.
                                strMsgForTreasury = strMsgForTreasury + objTBLTRANSACTIONMSG_ORG.SERIAL_NO + " ";
                                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                                return false;
                            }
                        }
                    }
                }
                //Check Transaction process fail
                if (!clsCommon.fcnIsApproval(objTBLTRANSACTIONMSG_ORG.TRX_STATUS))
                {
                    // Uses fcnIsApproval here, where the confirm method uses fcnIsConfirm.
                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    return false;
                }
                //Update RECORD
                //Set and Chek Data
                objTBLTRANSACTIONMSG_ORG.APPR_ID = i_strAPP_ID;
                // PROCESS 5 together with the approver ID and time.
                objTBLTRANSACTIONMSG_ORG.PROCESS = (short)5;//PROCESS_SUP_APPROVED
                // APPR_TIME comes from TRX_DATE and the clock.
                objTBLTRANSACTIONMSG_ORG.APPR_TIME = objTBLTRANSACTIONMSG_ORG.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                // Sets index 3 of the 15-character status to "1". For example, "110000000000100"
                // becomes "110100000000100".
                objTBLTRANSACTIONMSG_ORG.TRX_STATUS = objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(0, 3) + "1" + objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(4, 11);
                // A null signature keeps the stored E_SIGN. An empty string overwrites it.
                if (i_strESIGN != null)
                {
                    objTBLTRANSACTIONMSG_ORG.E_SIGN = i_strESIGN;
                }

                // MAC and message are built before queueing, so the queued text matches the text
                // the MAC covers.
                string strMsgContent = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG);
                // Built from the object in memory, so no Flush comes before it, unlike the
                // ID-based overload.
                objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strMsgContent, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, Convert.ToInt32(objTBLTRANSACTIONMSG_ORG.PROCESS.Value), objTBLTRANSACTIONMSG_ORG.APPR_IN_ID, objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);
                // The only Update of the row. It carries the new MAC.
                v_objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);

                // Queued with the same text the new MAC covers.
                clsCommon.fcnPutMessageToQueue(objTBLTRANSACTIONMSG_ORG, strMsgContent);

                // Payments with this reference are queued a second time in another format.
                if (string.Compare(objTBLTRANSACTIONMSG_ORG.REFERENCE, "IBPSVST000") == 0)
                {
                    var strMsgToMLNS = "";
                    // The second format is built by fcnMakeMessageMLNS from the ID text of the
                    // row.
                    strMsgToMLNS = clsCommon.fcnMakeMessageMLNS(objTBLTRANSACTIONMSG_ORG.ID.ToString());
                    // Queued through a separate call for that format, still before the audit and
                    // the commit.
                    clsCommon.fcnPutMessageToQueueMLNS(objTBLTRANSACTIONMSG_ORG, strMsgToMLNS);
                }
                bool blnAudit = false;
                try
                {
                    // The audit is written after queueing. An audit failure rolls back the row,
                    // but the queue calls have already run.
                    blnAudit = clsCommon.fcnAudit(long.Parse(i_strAPP_ID_AUDIT), objTBLTRANSACTIONMSG_ORG.ID, objTBLTRANSACTIONMSG_ORG.O_CI_ID.Value,
                        i_strAPP_ID, long.Parse("4"), objTBLTRANSACTIONMSG_ORG.TRX_DATE, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, objTBLTRANSACTIONMSG_ORG.MAC, strMsgContent
                        , "", "F", (long)objTBLTRANSACTIONMSG_ORG.PROCESS.Value, objTBLTRANSACTIONMSG_ORG.SERIAL_NO, objTBLTRANSACTIONMSG_ORG.TRX_DATE, objTBLTRANSACTIONMSG_ORG.TRX_TYPE);
                    if (!blnAudit)
                    {
                        clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveTRANSACTIONMSG_ORG", i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")");
                        strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                        if (v_objTBLTRANSACTIONMSG_ORGModule.HaveTransaction())
                        {
                            v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        }
                        return false;
                    }
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveTRANSACTIONMSG_ORG", ex.Message);
                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG800") + ")";
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    return false;
                }
                // Commit, then true with an empty strMessage.
                v_objTBLTRANSACTIONMSG_ORGModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveTRANSACTIONMSG_ORG", ex.Message);
                // Any other exception after the lock reports MORG42.
                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                return false;
            }
        }
        #endregion

        #region fcnApproveTransactionmsg_org
        /// <summary>
        /// Shorter approval of a TRANSACTIONMSG_ORG row: no lock retry and no account checks.
        /// APPR_TIME and the audit date use the strCI_Date passed in instead of TRX_DATE.
        /// </summary>
        public bool fcnApproveTransactionmsg_org(string strKEY, string strOldMac, string strApp_ID,
            string strCI_Date, string strESIGN, out string strMessage)
        {
            // Failure texts in this method carry no serial number or key, only the looked-up
            // message.
            strMessage = "";
            TBLTRANSACTIONMSG_ORGModule v_objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            try
            {
                // No retry loop. A lock failure throws into the catch and reports Trxmsg4.
                v_objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();

                TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
                // Locked read by strKEY.
                objTBLTRANSACTIONMSG_ORG = v_objTBLTRANSACTIONMSG_ORGModule.GetById(strKEY, true);
                if (objTBLTRANSACTIONMSG_ORG == null)
                {
                    // Only the Trxmsg100 text, without key or serial.
                    strMessage = clsCommon.fcnGetMessage("Trxmsg100");
                    if (v_objTBLTRANSACTIONMSG_ORGModule.HaveTransaction())
                    {
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    }
                    return false;
                }

                // Stored MAC must equal strOldMac.
                if (objTBLTRANSACTIONMSG_ORG.MAC != strOldMac)
                {
                    strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                    if (v_objTBLTRANSACTIONMSG_ORGModule.HaveTransaction())
                    {
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    }
                    return false;
                }

                // A failed MAC check and a refused approval state both give the same "Trxmsg4"
                // message.
                if (clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG))
                {
                    // The status test runs only when the MAC check passed.
                    if (!clsCommon.fcnIsApproval(objTBLTRANSACTIONMSG_ORG.TRX_STATUS))
                    {
                        strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                        if (v_objTBLTRANSACTIONMSG_ORGModule.HaveTransaction())
                        {
                            v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                        }
                        return false;
                    }
                }
                else
                {
                    strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                    if (v_objTBLTRANSACTIONMSG_ORGModule.HaveTransaction())
                    {
                        v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                    }
                    return false;
                }
                //Update RECORD
                //Set and Chek Data
                objTBLTRANSACTIONMSG_ORG.APPR_ID = strApp_ID;
                // PROCESS 5, as in the other approve methods.
                objTBLTRANSACTIONMSG_ORG.PROCESS = (short)5;
                // APPR_TIME uses strCI_Date, not TRX_DATE. For example, strCI_Date D at 10:00:00
                // gives D followed by "100000".
                objTBLTRANSACTIONMSG_ORG.APPR_TIME = strCI_Date + System.DateTime.Now.ToString("HHmmss");
                // Index 3 is set to "1". A status shorter than 15 characters throws and reports
                // Trxmsg4.
                objTBLTRANSACTIONMSG_ORG.TRX_STATUS = objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(0, 3) + "1" + objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(4, 11);
                if (strESIGN != null)
                {
                    objTBLTRANSACTIONMSG_ORG.E_SIGN = strESIGN;
                }
                // Flush before fcnMakeMessage(ID), because that overload reads the stored row.
                v_objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);
                v_objTBLTRANSACTIONMSG_ORGModule.Flush();

                // The message text is both the MAC input and the queued payload.
                string strMsg = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG.ID);
                // The MAC still uses APPR_IN_ID and APPR_IN_TIME, which this method leaves
                // unchanged.
                objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, Convert.ToInt32(objTBLTRANSACTIONMSG_ORG.PROCESS.Value), objTBLTRANSACTIONMSG_ORG.APPR_IN_ID, objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);
                v_objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);

                // Queued with the receiving bank from R_CI_ID. A null R_CI_ID makes .Value throw.
                clsCommon.fcnPutMessageToQueue("TBLTRANSACTIONMSG_ORG", objTBLTRANSACTIONMSG_ORG.ID, strMsg, objTBLTRANSACTIONMSG_ORG.CREATE_TIME, Convert.ToInt64(objTBLTRANSACTIONMSG_ORG.R_CI_ID.Value));

                // The audit date is strCI_Date, while TRX_DATE is passed in a later date argument.
                clsCommon.fcnAudit(objTBLTRANSACTIONMSG_ORG.ID, Convert.ToInt64(objTBLTRANSACTIONMSG_ORG.O_CI_ID.Value), strApp_ID, long.Parse("4"), strCI_Date, objTBLTRANSACTIONMSG_ORG.TRX_STATUS, objTBLTRANSACTIONMSG_ORG.MAC, strMsg, "", "F", (long)objTBLTRANSACTIONMSG_ORG.PROCESS.Value, objTBLTRANSACTIONMSG_ORG.SERIAL_NO, objTBLTRANSACTIONMSG_ORG.TRX_DATE, objTBLTRANSACTIONMSG_ORG.TRX_TYPE);

                v_objTBLTRANSACTIONMSG_ORGModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveTransactionmsg_org", ex.Message);
                // All exceptions are reported as "Trxmsg4".
                strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                if (v_objTBLTRANSACTIONMSG_ORGModule.HaveTransaction())
                {
                    v_objTBLTRANSACTIONMSG_ORGModule.Rollback();
                }
                return false;
            }
        }
        #endregion

        #region fcnApproveLetterMsg
        /// <summary>
        /// Approval fcnApproveLetterMsg
        /// </summary>
        public bool fcnApproveLetterMsg(string strKEY, string strOldMac, string strApp_ID,
          string strCI_Date, string strESIGN, out string strMessage)
        {
            strMessage = "";
            TBLLETTER_MSGModule v_objTBLLETTER_MSGModule = new TBLLETTER_MSGModule();
            TBLLETTER_MSG objTBL = new TBLLETTER_MSG();
            try
            {
                v_objTBLLETTER_MSGModule.BeginTransaction();

                // Locked read by strKEY, with no retry.
                objTBL = v_objTBLLETTER_MSGModule.GetById(strKEY, true);
                if (objTBL == null)
                {
                    // The key is shown because no row was found.
                    strMessage = strKEY + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                    if (v_objTBLLETTER_MSGModule.HaveTransaction())
                    {
                        v_objTBLLETTER_MSGModule.Rollback();
                    }
                    return false;
                }
                // The stored MAC must equal strOldMac.
                if (objTBL.MAC != strOldMac)
                {
                    strMessage = objTBL.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLLETTER_MSGModule.HaveTransaction())
                    {
                        v_objTBLLETTER_MSGModule.Rollback();
                    }
                    return false;
                }
                // The check includes APPR_IN_ID and APPR_IN_TIME, but the MAC created below passes
                // empty strings for them. A row approved here keeps passing later checks only if
                // those fields are empty.
                if (!clsCommon.fcnCheckMAC(objTBL.ID, objTBL.TRX_STATUS, Convert.ToInt32(objTBL.PROCESS.Value), objTBL.MAC, objTBL.APPR_IN_ID, objTBL.APPR_IN_TIME))
                {
                    strMessage = objTBL.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLLETTER_MSGModule.HaveTransaction())
                    {
                        v_objTBLLETTER_MSGModule.Rollback();
                    }
                    return false;
                }
                // fcnIsApproval must accept the status before anything is written.
                if (!clsCommon.fcnIsApproval(objTBL.TRX_STATUS))
                {
                    strMessage = objTBL.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLLETTER_MSGModule.HaveTransaction())
                    {
                        v_objTBLLETTER_MSGModule.Rollback();
                    }
                    return false;
                }
                //Update RECORD
                //Set and Chek Data
                String strTRX_STATUS = objTBL.TRX_STATUS;
                // For example, "110000000000000" becomes "110100000000000". A status shorter than
                // 15 characters throws into the catch.
                strTRX_STATUS = strTRX_STATUS.Substring(0, 3) + "1" + strTRX_STATUS.Substring(4, 11);
                objTBL.TRX_STATUS = strTRX_STATUS;
                objTBL.PROCESS = (short)5;//PROCESS_SUP_APPROVED
                objTBL.APPR_ID = strApp_ID;
                // APPR_TIME comes from strCI_Date and the clock.
                objTBL.APPR_TIME = strCI_Date + System.DateTime.Now.ToString("HHmmss");
                if (strESIGN != null)
                {
                    objTBL.E_SIGN = strESIGN;
                }
                // The approver becomes the originator only when none is recorded.
                if (objTBL.ORIG_ID == null)
                {
                    objTBL.ORIG_ID = strApp_ID;
                }
                // Update and Flush before building the message from the ID.
                v_objTBLLETTER_MSGModule.Update(objTBL);
                v_objTBLLETTER_MSGModule.Flush();


                //Create MAC and Update RECORD
                string strMsg = clsCommon.fcnMakeMessage(objTBL.ID);
                // The MAC covers message, status and PROCESS, with empty approver fields.
                string strMAC = clsCommon.fcnCreateMAC(strMsg, objTBL.TRX_STATUS, Convert.ToInt32(objTBL.PROCESS.Value), "", "");
                objTBL.MAC = strMAC;
                // Update returns the entity, which replaces objTBL for the later steps.
                objTBL = v_objTBLLETTER_MSGModule.Update(objTBL);
                // A second Flush writes the new MAC before the message is rebuilt from the ID.
                v_objTBLLETTER_MSGModule.Flush();

                //Create SIGNATURE FILE and Update RECORD
                string strMsg_Append_SIGNATURE = clsCommon.fcnMakeMessage(objTBL.ID);
                // CreateE_Sign receives the message rebuilt after the MAC flush.
                clsCommon.CreateE_Sign(strMsg_Append_SIGNATURE);
                // Computed but not used.
                string strApprTime1 = strCI_Date + System.DateTime.Now.ToString("HHmmss");

                // The queued text is the message rebuilt after the MAC flush, not strMsg.
                clsCommon.fcnPutMessageToQueue("TBLLETTER_MSG", objTBL.ID, strMsg_Append_SIGNATURE, objTBL.CREATE_TIME, Convert.ToInt64(objTBL.R_CI_ID.Value));
                // Audit action 4, with strCI_Date as the date and the rebuilt message as the text.
                clsCommon.fcnAudit(objTBL.ID, Convert.ToInt64(objTBL.O_CI_ID.Value), strApp_ID, long.Parse("4"), strCI_Date, objTBL.TRX_STATUS, objTBL.MAC, strMsg_Append_SIGNATURE, "", "F", (long)objTBL.PROCESS.Value, objTBL.SERIAL_NO, objTBL.TRX_DATE, objTBL.TRX_TYPE);
                v_objTBLLETTER_MSGModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveLetterMsg", ex.Message);
                // Uses the SERIAL_NO of the placeholder if the failure comes before the locked
                // read.
                strMessage = objTBL.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                if (v_objTBLLETTER_MSGModule.HaveTransaction())
                {
                    v_objTBLLETTER_MSGModule.Rollback();
                }
                return false;
            }

        }
        #endregion
        #region fcnApproveLetterMsgX
        /// <summary>
        /// Approval fcnApproveLetterMsgX
        /// </summary>
        public bool fcnApproveLetterMsgX(string strKEY, string strOldMac, string strApp_ID,
            string strCI_Date, string strESIGN, out string strMessage)
        {
            strMessage = "";
            TBLLETTER_MSGXModule v_objTBLLETTER_MSGXModule = new TBLLETTER_MSGXModule();
            TBLLETTER_MSGX objTBL = new TBLLETTER_MSGX();
            try
            {
                v_objTBLLETTER_MSGXModule.BeginTransaction();

                // Locked read of the reply letter by strKEY.
                objTBL = v_objTBLLETTER_MSGXModule.GetById(strKEY, true);
                if (objTBL == null)
                {
                    // The key is shown because no row was found.
                    strMessage = strKEY + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                    if (v_objTBLLETTER_MSGXModule.HaveTransaction())
                    {
                        v_objTBLLETTER_MSGXModule.Rollback();
                    }
                    return false;
                }
                if (objTBL.MAC != strOldMac)
                {
                    strMessage = objTBL.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLLETTER_MSGXModule.HaveTransaction())
                    {
                        v_objTBLLETTER_MSGXModule.Rollback();
                    }
                    return false;
                }
                // The status test runs only when the MAC check passes. Both failures give Trxmsg4.
                if (clsCommon.fcnCheckMAC(objTBL.ID, objTBL.TRX_STATUS, Convert.ToInt32(objTBL.PROCESS.Value), objTBL.MAC, objTBL.APPR_IN_ID, objTBL.APPR_IN_TIME))
                {
                    if (!clsCommon.fcnIsApproval(objTBL.TRX_STATUS))
                    {
                        strMessage = objTBL.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                        if (v_objTBLLETTER_MSGXModule.HaveTransaction())
                        {
                            v_objTBLLETTER_MSGXModule.Rollback();
                        }
                        return false;
                    }
                }
                else
                {
                    strMessage = objTBL.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    if (v_objTBLLETTER_MSGXModule.HaveTransaction())
                    {
                        v_objTBLLETTER_MSGXModule.Rollback();
                    }
                    return false;
                }
                //Update RECORD
                //Set and Chek Data

                objTBL.PROCESS = (short)5;//PROCESS_SUP_APPROVED
                string strTRX_STATUS = objTBL.TRX_STATUS;
                // Index 3 is set to "1" and the other 14 characters are kept.
                strTRX_STATUS = strTRX_STATUS.Substring(0, 3) + "1" + strTRX_STATUS.Substring(4, 11);
                objTBL.TRX_STATUS = strTRX_STATUS;
                if (strESIGN != null)
                {
                    objTBL.E_SIGN = strESIGN;
                }
                objTBL.APPR_ID = strApp_ID;
                objTBL.APPR_TIME = strCI_Date + System.DateTime.Now.ToString("HHmmss");
                // As in fcnApproveLetterMsg, the approver fills ORIG_ID only when it is null.
                if (objTBL.ORIG_ID == null)
                {
                    objTBL.ORIG_ID = strApp_ID;
                }
                v_objTBLLETTER_MSGXModule.Update(objTBL);
                // Flush before the message is built from the ID.
                v_objTBLLETTER_MSGXModule.Flush();

                //Create MAC and Update RECORD
                string strMsg = clsCommon.fcnMakeMessage(objTBL.ID);
                // Unlike fcnApproveLetterMsg, this MAC includes APPR_IN_ID and APPR_IN_TIME.
                string strMAC1 = clsCommon.fcnCreateMAC(strMsg, objTBL.TRX_STATUS, Convert.ToInt32(objTBL.PROCESS.Value), objTBL.APPR_IN_ID, objTBL.APPR_IN_TIME);
                objTBL.MAC = strMAC1;
                // Update returns the entity, which replaces objTBL.
                objTBL = v_objTBLLETTER_MSGXModule.Update(objTBL);
                //Set and chek data for TBLLETTER_MSG
                TBLLETTER_MSG v_objTBLLETTER_MSG = new TBLLETTER_MSG();
                // This module starts no transaction of its own. Every transaction call in this
                // method goes through the reply module.
                TBLLETTER_MSGModule v_TBLLETTER_MSGModule = new TBLLETTER_MSGModule();
                // Looks up the original letter by serial, sending bank, date and type. Every value
                // except O_CI_ID is quote-escaped.
                string strSql_Tblles = "FROM TBLLETTER_MSG WHERE ";
                strSql_Tblles = strSql_Tblles + " SERIAL_NO ='" + (objTBL.LET_SERIAL_NO + "").Replace("'", "''") + "'";
                // LET_O_CI_ID is placed between quotes without escaping.
                strSql_Tblles = strSql_Tblles + " AND O_CI_ID ='" + objTBL.LET_O_CI_ID + "'";
                strSql_Tblles = strSql_Tblles + " AND TRX_DATE ='" + (objTBL.LET_TRX_DATE + "").Replace("'", "''") + "'";
                strSql_Tblles = strSql_Tblles + " AND TRX_TYPE ='" + (objTBL.LET_TRX_TYPE + "").Replace("'", "''") + "'";
                // The lookup runs while the reply row is locked.
                List<TBLLETTER_MSG> lstTBLLETTER_MSG = v_TBLLETTER_MSGModule.GetByQueryString(strSql_Tblles);
                // A missing original letter does not stop the approval.
                if (lstTBLLETTER_MSG.Count > 0)
                {
                    // Only the first match is updated when several rows share these values.
                    v_objTBLLETTER_MSG = lstTBLLETTER_MSG[0];
                    // PROCESS 11 on the original letter, which is then flushed so its message can
                    // be rebuilt from its ID.
                    v_objTBLLETTER_MSG.PROCESS = (short)11;//PROCESS_COM_PROCESSING
                    v_TBLLETTER_MSGModule.Update(v_objTBLLETTER_MSG);
                    v_TBLLETTER_MSGModule.Flush();
                    // The original letter's MAC is recomputed after its PROCESS change and must
                    // follow the Flush above.
                    string strMsg1 = clsCommon.fcnMakeMessage(v_objTBLLETTER_MSG.ID);
                    // The original letter's MAC keeps its own status and approver fields and takes
                    // the new PROCESS.
                    string strMAC2 = clsCommon.fcnCreateMAC(strMsg1, v_objTBLLETTER_MSG.TRX_STATUS, Convert.ToInt32(v_objTBLLETTER_MSG.PROCESS.Value), v_objTBLLETTER_MSG.APPR_IN_ID, v_objTBLLETTER_MSG.APPR_IN_TIME);
                    v_objTBLLETTER_MSG.MAC = strMAC2;
                    v_objTBLLETTER_MSG = v_TBLLETTER_MSGModule.Update(v_objTBLLETTER_MSG);
                }

                //Create SIGNATURE FILE and Update RECORD
                string strMsg_Append_SIGNATURE = clsCommon.fcnMakeMessage(objTBL.ID);
                // The rebuilt message is passed to CreateE_Sign.
                clsCommon.CreateE_Sign(strMsg_Append_SIGNATURE);
                string strApprTime1 = strCI_Date + System.DateTime.Now.ToString("HHmmss");

                // Queued with the rebuilt message and the reply's receiving bank.
                clsCommon.fcnPutMessageToQueue("TBLLETTER_MSGX", objTBL.ID, strMsg_Append_SIGNATURE, objTBL.CREATE_TIME, Convert.ToInt64(objTBL.R_CI_ID.Value));
                // The audit stores MSG_REASON in the field where the other approve methods pass
                // "".
                clsCommon.fcnAudit(objTBL.ID, Convert.ToInt64(objTBL.O_CI_ID.Value), strApp_ID, long.Parse("4"), strCI_Date, objTBL.TRX_STATUS, objTBL.MAC, strMsg_Append_SIGNATURE, objTBL.MSG_REASON, "F", (long)objTBL.PROCESS.Value, objTBL.SERIAL_NO, objTBL.TRX_DATE, objTBL.TRX_TYPE);

                // One Commit on the reply module ends the changes made in this method.
                v_objTBLLETTER_MSGXModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveLetterMsgX", ex.Message);
                strMessage = objTBL.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                if (v_objTBLLETTER_MSGXModule.HaveTransaction())
                {
                    v_objTBLLETTER_MSGXModule.Rollback();
                }
                return false;
            }

        }
        #endregion
        #region fcnApproveFundReturn
        /// <summary>
        /// Approval fcnApproveFundReturn
        /// </summary>
        public bool fcnApproveFundReturn(string strKEY, string strOldMac, string strApp_ID,
            string strCI_Date, string strESIGN, out string strMessage)
        {
            strMessage = "";
            TBLFUND_RETURNModule v_objTBLFUND_RETURNModule = new TBLFUND_RETURNModule();
            try
            {
                //Begin One Transaction
                v_objTBLFUND_RETURNModule.BeginTransaction();

                TBLFUND_RETURN objTBLFUND_RETURN = new TBLFUND_RETURN();
                // Locked read by strKEY, with no retry.
                objTBLFUND_RETURN = v_objTBLFUND_RETURNModule.GetById(strKEY, true);
                if (objTBLFUND_RETURN == null)
                {
                    // Trxmsg100 without key or serial.
                    strMessage = clsCommon.fcnGetMessage("Trxmsg100");
                    if (v_objTBLFUND_RETURNModule.HaveTransaction())
                    {
                        v_objTBLFUND_RETURNModule.Rollback();
                    }
                    return false;
                }

                if (objTBLFUND_RETURN.MAC != strOldMac)
                {
                    // A null SERIAL_NO throws here and is reported through the catch block as
                    // MORG42.
                    strMessage = "(" + objTBLFUND_RETURN.SERIAL_NO.ToString() + ") " + clsCommon.fcnGetMessage("Trxmsg4");
                    if (v_objTBLFUND_RETURNModule.HaveTransaction())
                    {
                        v_objTBLFUND_RETURNModule.Rollback();
                    }
                    return false;
                }

                // The status test runs only after the MAC check passes. Both failures give Trxmsg4
                // with the serial in parentheses.
                if (clsCommon.fcnCheckMAC(objTBLFUND_RETURN.ID, objTBLFUND_RETURN.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURN.PROCESS.Value), objTBLFUND_RETURN.MAC, objTBLFUND_RETURN.APPR_IN_ID, objTBLFUND_RETURN.APPR_IN_TIME))
                {
                    if (!clsCommon.fcnIsApproval(objTBLFUND_RETURN.TRX_STATUS))
                    {
                        strMessage = "(" + objTBLFUND_RETURN.SERIAL_NO.ToString() + ") " + clsCommon.fcnGetMessage("Trxmsg4");
                        if (v_objTBLFUND_RETURNModule.HaveTransaction())
                        {
                            v_objTBLFUND_RETURNModule.Rollback();
                        }
                        return false;
                    }
                }
                else
                {
                    strMessage = "(" + objTBLFUND_RETURN.SERIAL_NO.ToString() + ") " + clsCommon.fcnGetMessage("Trxmsg4");
                    if (v_objTBLFUND_RETURNModule.HaveTransaction())
                    {
                        v_objTBLFUND_RETURNModule.Rollback();
                    }
                    return false;
                }
                //Update RECORD
                //Set and Chek Data
                objTBLFUND_RETURN.APPR_ID = strApp_ID;
                objTBLFUND_RETURN.PROCESS = (short)5;//PROCESS_SUP_APPROVED
                // APPR_TIME comes from strCI_Date and the clock.
                objTBLFUND_RETURN.APPR_TIME = strCI_Date + System.DateTime.Now.ToString("HHmmss");
                // Index 3 is set to "1". Fewer than 15 characters throws into the catch.
                objTBLFUND_RETURN.TRX_STATUS = objTBLFUND_RETURN.TRX_STATUS.Substring(0, 3) + "1" + objTBLFUND_RETURN.TRX_STATUS.Substring(4, 11);
                if (strESIGN != null)
                {
                    objTBLFUND_RETURN.E_SIGN = strESIGN;
                }
                // Update and Flush before the ID-based message build.
                v_objTBLFUND_RETURNModule.Update(objTBLFUND_RETURN);
                v_objTBLFUND_RETURNModule.Flush();


                //Create MAC and Update RECORD
                string strMsg = clsCommon.fcnMakeMessage(objTBLFUND_RETURN.ID);
                // The MAC covers the flushed message and the unchanged APPR_IN fields.
                objTBLFUND_RETURN.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLFUND_RETURN.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURN.PROCESS.Value), objTBLFUND_RETURN.APPR_IN_ID, objTBLFUND_RETURN.APPR_IN_TIME);
                v_objTBLFUND_RETURNModule.Update(objTBLFUND_RETURN);

                // Queued with the receiving bank from R_CI_ID.
                clsCommon.fcnPutMessageToQueue("TBLFUND_RETURN", objTBLFUND_RETURN.ID, strMsg, objTBLFUND_RETURN.CREATE_TIME, Convert.ToInt64(objTBLFUND_RETURN.R_CI_ID.Value));
                // Audit action 4 with strCI_Date as the date.
                clsCommon.fcnAudit(objTBLFUND_RETURN.ID, Convert.ToInt64(objTBLFUND_RETURN.O_CI_ID.Value), strApp_ID, long.Parse("4"), strCI_Date, objTBLFUND_RETURN.TRX_STATUS, objTBLFUND_RETURN.MAC, strMsg, "", "F", (long)objTBLFUND_RETURN.PROCESS.Value, objTBLFUND_RETURN.SERIAL_NO, objTBLFUND_RETURN.TRX_DATE, objTBLFUND_RETURN.TRX_TYPE);

                v_objTBLFUND_RETURNModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveFundReturn", ex.Message);
                // No serial in the exception text.
                strMessage = clsCommon.fcnGetMessage("MORG42");
                if (v_objTBLFUND_RETURNModule.HaveTransaction())
                {
                    v_objTBLFUND_RETURNModule.Rollback();
                }
                return false;
            }

        }
        #endregion

        #region fcnApproveFundReturnX
        /// <summary>
        /// Approval fcnApproveFundReturnX
        /// </summary>
        public bool fcnApproveFundReturnX(string strFR_MSG_KEY, string strFRX_MSG_KEY, string strFRX_OLD_MAC, string strApp_ID,
          string strCI_Date, string strESIGN, out string strMessage)
        {
            strMessage = "";
            TBLFUND_RETURNXModule v_objTBLFUND_RETURNXModule = new TBLFUND_RETURNXModule();
            // The original's module starts no transaction. Begin, commit and rollback all go
            // through the reply module.
            TBLFUND_RETURNModule v_objTBLFUND_RETURNModule = new TBLFUND_RETURNModule();

            try
            {
                //Begin One Transaction
                v_objTBLFUND_RETURNXModule.BeginTransaction();

                TBLFUND_RETURN objTBLFUND_RETURN = new TBLFUND_RETURN();
                TBLFUND_RETURNX objTBLFUND_RETURNX = new TBLFUND_RETURNX();
                // The original is locked before the reply but is never checked for null. A missing
                // original throws at the PROCESS update below and rolls everything back.
                objTBLFUND_RETURN = v_objTBLFUND_RETURNModule.GetById(strFR_MSG_KEY, true);
                // The reply is read second, after the original is locked.
                objTBLFUND_RETURNX = v_objTBLFUND_RETURNXModule.GetById(strFRX_MSG_KEY, true);
                if (objTBLFUND_RETURNX == null)
                {
                    // Trxmsg100 here refers to the reply only.
                    strMessage = clsCommon.fcnGetMessage("Trxmsg100");
                    if (v_objTBLFUND_RETURNXModule.HaveTransaction())
                    {
                        v_objTBLFUND_RETURNXModule.Rollback();
                    }
                    return false;
                }

                // The stored reply MAC must equal strFRX_OLD_MAC.
                if (objTBLFUND_RETURNX.MAC != strFRX_OLD_MAC)
                {
                    strMessage = "(" + objTBLFUND_RETURNX.SERIAL_NO.ToString() + ") " + clsCommon.fcnGetMessage("Trxmsg4");
                    if (v_objTBLFUND_RETURNXModule.HaveTransaction())
                    {
                        v_objTBLFUND_RETURNXModule.Rollback();
                    }
                    return false;
                }

                // The status test runs only when the reply's MAC check passes.
                if (clsCommon.fcnCheckMAC(objTBLFUND_RETURNX.ID, objTBLFUND_RETURNX.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURNX.PROCESS.Value), objTBLFUND_RETURNX.MAC, objTBLFUND_RETURNX.APPR_IN_ID, objTBLFUND_RETURNX.APPR_IN_TIME))
                {
                    if (!clsCommon.fcnIsApproval(objTBLFUND_RETURNX.TRX_STATUS))
                    {
                        strMessage = "(" + objTBLFUND_RETURNX.SERIAL_NO.ToString() + ") " + clsCommon.fcnGetMessage("Trxmsg4");
                        if (v_objTBLFUND_RETURNXModule.HaveTransaction())
                        {
                            v_objTBLFUND_RETURNXModule.Rollback();
                        }
                        return false;
                    }
                }
                else
                {
                    strMessage = "(" + objTBLFUND_RETURNX.SERIAL_NO.ToString() + ") " + clsCommon.fcnGetMessage("Trxmsg4");
                    if (v_objTBLFUND_RETURNXModule.HaveTransaction())
                    {
                        v_objTBLFUND_RETURNXModule.Rollback();
                    }
                    return false;
                }
                //Update RECORD
                //Set and Chek Data
                objTBLFUND_RETURNX.APPR_ID = strApp_ID;
                // A null signature keeps the stored value.
                if (strESIGN != null)
                {
                    objTBLFUND_RETURNX.E_SIGN = strESIGN;
                }
                objTBLFUND_RETURNX.PROCESS = (short)5;//PROCESS_SUP_APPROVED
                // Substring(4) keeps the whole tail, so this status may have any length of 4 or
                // more. For a 15-character status the result is the same as the (4, 11) form
                // elsewhere.
                objTBLFUND_RETURNX.TRX_STATUS = objTBLFUND_RETURNX.TRX_STATUS.Substring(0, 3) + "1" + objTBLFUND_RETURNX.TRX_STATUS.Substring(4);
                // APPR_TIME comes from strCI_Date and the clock.
                objTBLFUND_RETURNX.APPR_TIME = strCI_Date + System.DateTime.Now.ToString("HHmmss");
                // SaveOrUpdate here, where the other methods call Update.
                v_objTBLFUND_RETURNXModule.SaveOrUpdate(objTBLFUND_RETURNX);

                // The original's status stays as it was. Only PROCESS changes before its MAC is
                // rebuilt.
                objTBLFUND_RETURN.PROCESS = 11;
                v_objTBLFUND_RETURNModule.SaveOrUpdate(objTBLFUND_RETURN);
                // A single Flush writes both records before their messages are built from the
                // stored rows.
                v_objTBLFUND_RETURNXModule.Flush();

                //Update MAC and Update RECORD
                string strTBLFUND_RETURN_Mac = clsCommon.fcnMakeMessage(objTBLFUND_RETURN.ID);
                // The original's MAC is built over its flushed message and its unchanged approver
                // fields.
                string strTBLFUND_RETURN_Mac2 = clsCommon.fcnCreateMAC(strTBLFUND_RETURN_Mac, objTBLFUND_RETURN.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURN.PROCESS.Value), objTBLFUND_RETURN.APPR_IN_ID, objTBLFUND_RETURN.APPR_IN_TIME);
                objTBLFUND_RETURN.MAC = strTBLFUND_RETURN_Mac2;
                v_objTBLFUND_RETURNModule.SaveOrUpdate(objTBLFUND_RETURN);

                //Create MAC and Update RECORD
                string strMsg = clsCommon.fcnMakeMessage(objTBLFUND_RETURNX.ID);
                // The reply's MAC is built over its message, status, PROCESS and APPR_IN fields.
                string strMAC1 = clsCommon.fcnCreateMAC(strMsg, objTBLFUND_RETURNX.TRX_STATUS, Convert.ToInt32(objTBLFUND_RETURNX.PROCESS.Value), objTBLFUND_RETURNX.APPR_IN_ID, objTBLFUND_RETURNX.APPR_IN_TIME);
                objTBLFUND_RETURNX.MAC = strMAC1;
                v_objTBLFUND_RETURNXModule.SaveOrUpdate(objTBLFUND_RETURNX);

                // Queued with the reply's receiving bank from R_CI_ID.
                clsCommon.fcnPutMessageToQueue("TBLFUND_RETURNX", objTBLFUND_RETURNX.ID, strMsg, objTBLFUND_RETURNX.CREATE_TIME, Convert.ToInt64(objTBLFUND_RETURNX.R_CI_ID.Value));
                // The audit bank is the original's O_CI_ID, not the reply's.
                clsCommon.fcnAudit(objTBLFUND_RETURNX.ID, Convert.ToInt64(objTBLFUND_RETURN.O_CI_ID.Value), strApp_ID, long.Parse("4"), strCI_Date, objTBLFUND_RETURNX.TRX_STATUS, objTBLFUND_RETURNX.MAC, strMsg, "", "F", (long)objTBLFUND_RETURNX.PROCESS.Value, objTBLFUND_RETURNX.SERIAL_NO, objTBLFUND_RETURNX.TRX_DATE, objTBLFUND_RETURNX.TRX_TYPE);

                // Only the reply module commits.
                v_objTBLFUND_RETURNXModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveFundReturnX", ex.Message);
                strMessage = clsCommon.fcnGetMessage("MORG42");
                if (v_objTBLFUND_RETURNXModule.HaveTransaction())
                {
                    v_objTBLFUND_RETURNXModule.Rollback();
                }
                return false;
            }
        }
        #endregion

        #region fcnApproveRECOVERY
        /// <summary>
        /// Approval RECOVERY
        /// </summary>
        public bool fcnApproveRECOVERY(string i_strMSG_KEY, string i_strOLD_MAC, string i_strSERIAL_NO, string i_strAPP_ID, string i_strESIGN, out string strMessage)
        {
            strMessage = "";
            TBLRECOVERYModule v_objTBLRECOVERYModule = new TBLRECOVERYModule();
            TBLRECOVERY objTBLRECOVERY = new TBLRECOVERY();
            try
            {
                // No retry loop. A lock failure throws into the catch.
                v_objTBLRECOVERYModule.BeginTransaction();
                objTBLRECOVERY = v_objTBLRECOVERYModule.GetById(i_strMSG_KEY, true);
                if (objTBLRECOVERY == null)
                {
                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                    // Rollback without a HaveTransaction check, then Trxmsg100 with the caller's
                    // serial.
                    v_objTBLRECOVERYModule.Rollback();
                    return false;
                }

                if (objTBLRECOVERY.MAC != i_strOLD_MAC)
                {
                    strMessage = objTBLRECOVERY.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLRECOVERYModule.Rollback();
                    return false;
                }
                // Four-argument check over ID, status, PROCESS and the stored MAC, with no
                // approver fields.
                if (!clsCommon.fcnCheckMAC(objTBLRECOVERY.ID, objTBLRECOVERY.TRX_STATUS, Convert.ToInt32(objTBLRECOVERY.PROCESS.Value), objTBLRECOVERY.MAC))
                {
                    strMessage = objTBLRECOVERY.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLRECOVERYModule.Rollback();
                    return false;
                }
                // fcnIsApproval must accept the status.
                if (!clsCommon.fcnIsApproval(objTBLRECOVERY.TRX_STATUS))
                {
                    strMessage = objTBLRECOVERY.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLRECOVERYModule.Rollback();
                    return false;
                }
                //Update RECORD
                //Set and Chek Data
                objTBLRECOVERY.APPR_ID = i_strAPP_ID;
                objTBLRECOVERY.PROCESS = (short)5;//PROCESS_SUP_APPROVED
                // APPR_TIME comes from TRX_DATE and the clock.
                objTBLRECOVERY.APPR_TIME = objTBLRECOVERY.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                // Index 3 is set to "1". Fewer than 15 characters throws into the catch.
                objTBLRECOVERY.TRX_STATUS = objTBLRECOVERY.TRX_STATUS.Substring(0, 3) + "1" + objTBLRECOVERY.TRX_STATUS.Substring(4, 11);
                // Appending "" stores an empty string instead of null when no signature is given.
                objTBLRECOVERY.E_SIGN = i_strESIGN + "";
                v_objTBLRECOVERYModule.Update(objTBLRECOVERY);
                // Flush before fcnMakeMessage(ID).
                v_objTBLRECOVERYModule.Flush();

                string strMsg = clsCommon.fcnMakeMessage(objTBLRECOVERY.ID);
                // Three-argument MAC, the form the four-argument check reads next time.
                objTBLRECOVERY.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLRECOVERY.TRX_STATUS, Convert.ToInt32(objTBLRECOVERY.PROCESS.Value));
                v_objTBLRECOVERYModule.Update(objTBLRECOVERY);

                // Queued with no receiving bank argument.
                clsCommon.fcnPutMessageToQueue("TBLRECOVERY", objTBLRECOVERY.ID, strMsg, objTBLRECOVERY.CREATE_TIME);

                // Audit with APPR_ID and TRX_DATE.
                clsCommon.fcnAudit(objTBLRECOVERY.ID, Convert.ToInt64(objTBLRECOVERY.O_CI_ID.Value), objTBLRECOVERY.APPR_ID, long.Parse("4"), objTBLRECOVERY.TRX_DATE, objTBLRECOVERY.TRX_STATUS, objTBLRECOVERY.MAC, strMsg, "", "F", (long)objTBLRECOVERY.PROCESS.Value, objTBLRECOVERY.SERIAL_NO, objTBLRECOVERY.TRX_DATE, objTBLRECOVERY.TRX_TYPE);

                v_objTBLRECOVERYModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveRECOVERY", ex.Message);
                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                // Rollback without a HaveTransaction check.
                v_objTBLRECOVERYModule.Rollback();
                return false;
            }
        }
        #endregion

        #region fcnApproveREG_WARNING_BALANCE
        /// <summary>
        /// Approval REG_WARNING_BALANCE
        /// </summary>
        public bool fcnApproveREG_WARNING_BALANCE(string i_strMSG_KEY, string i_strOLD_MAC, string i_strSERIAL_NO, string i_strAPP_ID, string i_strESIGN, out string strMessage)
        {
            // Same flow as fcnApproveRECOVERY on this table, except that a null signature keeps
            // the stored E_SIGN.
            strMessage = "";
            TBLREG_WARNING_BALANCEModule v_objTBLREG_WARNING_BALANCEModule = new TBLREG_WARNING_BALANCEModule();
            TBLREG_WARNING_BALANCE objTBLREG_WARNING_BALANCE = new TBLREG_WARNING_BALANCE();
            try
            {
                // No retry loop. A lock failure throws into the catch.
                v_objTBLREG_WARNING_BALANCEModule.BeginTransaction();
                objTBLREG_WARNING_BALANCE = v_objTBLREG_WARNING_BALANCEModule.GetById(i_strMSG_KEY, true);
                if (objTBLREG_WARNING_BALANCE == null)
                {
                    strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg100") + ")";
                    v_objTBLREG_WARNING_BALANCEModule.Rollback();
                    return false;
                }

                if (objTBLREG_WARNING_BALANCE.MAC != i_strOLD_MAC)
                {
                    strMessage = objTBLREG_WARNING_BALANCE.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLREG_WARNING_BALANCEModule.Rollback();
                    return false;
                }
                // Four-argument MAC check with no approver fields.
                if (!clsCommon.fcnCheckMAC(objTBLREG_WARNING_BALANCE.ID, objTBLREG_WARNING_BALANCE.TRX_STATUS, Convert.ToInt32(objTBLREG_WARNING_BALANCE.PROCESS.Value), objTBLREG_WARNING_BALANCE.MAC))
                {
                    strMessage = objTBLREG_WARNING_BALANCE.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLREG_WARNING_BALANCEModule.Rollback();
                    return false;
                }
                if (!clsCommon.fcnIsApproval(objTBLREG_WARNING_BALANCE.TRX_STATUS))
                {
                    strMessage = objTBLREG_WARNING_BALANCE.SERIAL_NO + " (" + clsCommon.fcnGetMessage("Trxmsg4") + ")";
                    v_objTBLREG_WARNING_BALANCEModule.Rollback();
                    return false;
                }
                //Update RECORD
                //Set and Chek Data
                objTBLREG_WARNING_BALANCE.APPR_ID = i_strAPP_ID;
                // PROCESS 5 and APPR_TIME from TRX_DATE.
                objTBLREG_WARNING_BALANCE.PROCESS = (short)5;//PROCESS_SUP_APPROVED
                objTBLREG_WARNING_BALANCE.APPR_TIME = objTBLREG_WARNING_BALANCE.TRX_DATE + System.DateTime.Now.ToString("HHmmss");
                // Index 3 is set to "1". Fewer than 15 characters throws.
                objTBLREG_WARNING_BALANCE.TRX_STATUS = objTBLREG_WARNING_BALANCE.TRX_STATUS.Substring(0, 3) + "1" + objTBLREG_WARNING_BALANCE.TRX_STATUS.Substring(4, 11);
                // A null signature keeps the stored E_SIGN, while an empty string overwrites it.
                if (i_strESIGN != null)
                {
                    objTBLREG_WARNING_BALANCE.E_SIGN = i_strESIGN;
                }
                v_objTBLREG_WARNING_BALANCEModule.Update(objTBLREG_WARNING_BALANCE);
                // Flush before the ID-based message build.
                v_objTBLREG_WARNING_BALANCEModule.Flush();

                string strMsg = clsCommon.fcnMakeMessage(objTBLREG_WARNING_BALANCE.ID);
                // Three-argument MAC over message, status and PROCESS.
                objTBLREG_WARNING_BALANCE.MAC = clsCommon.fcnCreateMAC(strMsg, objTBLREG_WARNING_BALANCE.TRX_STATUS, Convert.ToInt32(objTBLREG_WARNING_BALANCE.PROCESS.Value));
                v_objTBLREG_WARNING_BALANCEModule.Update(objTBLREG_WARNING_BALANCE);

                // Queued with no receiving bank argument.
                clsCommon.fcnPutMessageToQueue("TBLREG_WARNING_BALANCE", objTBLREG_WARNING_BALANCE.ID, strMsg, objTBLREG_WARNING_BALANCE.CREATE_TIME);

                // Audit action 4 with APPR_ID and TRX_DATE.
                clsCommon.fcnAudit(objTBLREG_WARNING_BALANCE.ID, Convert.ToInt64(objTBLREG_WARNING_BALANCE.O_CI_ID.Value), objTBLREG_WARNING_BALANCE.APPR_ID, long.Parse("4"), objTBLREG_WARNING_BALANCE.TRX_DATE, objTBLREG_WARNING_BALANCE.TRX_STATUS, objTBLREG_WARNING_BALANCE.MAC, strMsg, "", "F", (long)objTBLREG_WARNING_BALANCE.PROCESS.Value, objTBLREG_WARNING_BALANCE.SERIAL_NO, objTBLREG_WARNING_BALANCE.TRX_DATE, objTBLREG_WARNING_BALANCE.TRX_TYPE);

                v_objTBLREG_WARNING_BALANCEModule.Commit();
                return true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFileBankCode("clsApproveTransaction.fcnApproveREG_WARNING_BALANCE", ex.Message);
                strMessage = i_strSERIAL_NO + " (" + clsCommon.fcnGetMessage("MORG42") + ")";
                // Rollback without a HaveTransaction check, after the MORG42 text is set.
                v_objTBLREG_WARNING_BALANCEModule.Rollback();
                return false;
            }
        }
        #endregion
    }

}
