/*
 * Builds the parameter set for the printed report "rptTaoLenhTraSoat.rpt" from a TBLLETTER_MSG
 * record, starting either from that record's key (PrintLETTER_MSG) or from the key of its
 * TBLLETTER_MSGX reply (PrintLETTER_MSGX). Each method loads the letter, its original
 * TBLTRANSACTIONMSG_ORG transfer and the reply through query strings built by concatenation. It
 * then fills two 41-slot arrays whose matching indexes pair a report parameter name with its text,
 * and finally sets Param, ParamValue and ReportName. When a record is missing, the method sets
 * Error and returns early, leaving those three fields as they were. Callers should therefore check
 * Success before printing.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Data;
using CITAD.Data;
using CITAD.Common;

namespace CITAD.Web
{
    /// <summary>
    /// Callers run one Print method and then read the result fields. The constructor starts the
    /// object in the success state, with an empty message.
    /// </summary>
    public class CitadPrint
    {
        /// <summary>
        /// Param and ParamValue are parallel arrays: ParamValue[i] is the text for the parameter
        /// named Param[i]. After a successful Print call both hold 41 entries and no value is null.
        /// </summary>
        public string[] Param;
        public string[] ParamValue;
        public string ReportName;
        public DataSet Data;
        public bool Success;
        public string MessageError;

        public CitadPrint()
        {
            Success = true;
            MessageError = "";
        }

        /// <summary>
        /// Setting "" marks success. Any other value, such as "x" or even null, sets Success to
        /// false and stores the value as the message.
        /// </summary>
        public string Error
        {
            set
            {
                Success = value == "";
                MessageError = value;
            }
            get
            {
                return MessageError;
            }
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a '...' SQL literal: O'Hara
        /// becomes O''Hara. Null stays null, and concatenating null yields an empty literal ''.
        /// </summary>
        private static string fcnSqlValue(string i_strValue)
        {
            return i_strValue == null ? null : i_strValue.Replace("'", "''");
        }

        /// <summary>
        /// Follows the path letter key, then letter, then original transfer, then optional reply,
        /// and fills every parameter slot. An exception is logged, stored in Error and rethrown.
        /// </summary>
        public void PrintLETTER_MSG(string i_strMSG_KEY)
        {
            try
            {
                var param = new string[41];
                var values = new string[41];
                var objLETTER_MSG = new TBLLETTER_MSGModule();
                var objTBLLETTER_MSG = new global::CITAD.Core.Domain.TBLLETTER_MSG();
                objTBLLETTER_MSG = objLETTER_MSG.GetById(i_strMSG_KEY);
                // A null result means no letter has this key. Error is set and the method returns
                // before Param, ParamValue or ReportName change.
                if (objTBLLETTER_MSG == null)
                {
                    Error = "Không tồn tài lệnh tra soát id:" + i_strMSG_KEY;
                    return;
                }
                var objTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                // Finds the original transfer by the four _ORG fields kept on the letter. If
                // several rows match, only the first is used; none aborts the print.
                string _strWhere = " FROM TBLTRANSACTIONMSG_ORG WHERE ";
                _strWhere = _strWhere + " TRX_TYPE = '" + fcnSqlValue(objTBLLETTER_MSG.TRX_TYPE_ORG) + "'";
                _strWhere = _strWhere + " AND TRX_DATE = '" + fcnSqlValue(objTBLLETTER_MSG.TRX_DATE_ORG) + "'";
                _strWhere = _strWhere + " AND O_CI_ID = '" + objTBLLETTER_MSG.O_CI_ID_ORG + "'";
                _strWhere = _strWhere + " AND SERIAL_NO = '" + fcnSqlValue(objTBLLETTER_MSG.SERIAL_NO_ORG) + "'";
                var objTRANSACTIONMSG_ORG_Lst = objTRANSACTIONMSG_ORGModule.GetByQueryString(_strWhere);
                if (objTRANSACTIONMSG_ORG_Lst.Count == 0)
                {
                    Error = "Không tồn tài lệnh chuyển tiền serial_no:" + objTBLLETTER_MSG.SERIAL_NO_ORG;
                    return;
                }
                var objTRANSACTIONMSG_ORG = objTRANSACTIONMSG_ORG_Lst[0];
                var objLetter_MSGX = new TBLLETTER_MSGXModule();
                // Finds the reply by matching the letter's own serial, CI, date and type against
                // the LET_ columns. Finding no reply is allowed and leaves the reply slots blank.
                var _strWhereLMX = " FROM TBLLETTER_MSGX WHERE ";
                _strWhereLMX = _strWhereLMX + " LET_SERIAL_NO='" + fcnSqlValue(objTBLLETTER_MSG.SERIAL_NO) + "'";
                _strWhereLMX = _strWhereLMX + " AND LET_O_CI_ID='" + objTBLLETTER_MSG.O_CI_ID + "'";
                _strWhereLMX = _strWhereLMX + " AND LET_TRX_DATE='" + fcnSqlValue(objTBLLETTER_MSG.TRX_DATE) + "'";
                _strWhereLMX = _strWhereLMX + " AND LET_TRX_TYPE='" + fcnSqlValue(objTBLLETTER_MSG.TRX_TYPE) + "'";
                var objLetter_MSGX_Lst = objLetter_MSGX.GetByQueryString(_strWhereLMX);
                Core.Domain.TBLLETTER_MSGX objLetter_MSGX_Reply = null;
                if (objLetter_MSGX_Lst.Count > 0)
                {
                    objLetter_MSGX_Reply = objLetter_MSGX_Lst[0];
                }
                //Hiển thị đầu report
                param[0] = "pr_LM_SerialNo";
                values[0] = objTBLLETTER_MSG.SERIAL_NO;
                param[1] = "pr_LM_TrxDate";
                param[4] = "pr_LM_TrxDate2";
                // Only a 14-character CREATE_TIME is parsed by fcnDateExact and shown as
                // dd/MM/yyyy HH:mm:ss. Any other length blanks slots 1 and 4. In the 14-character
                // case, slot 4 stays null until the blanking loop turns it into "".
                string strCreateTime = objTBLLETTER_MSG.CREATE_TIME.ToString();
                if (strCreateTime.Length == 14)
                {
                    values[1] = clsCommon.fcnDateExact(strCreateTime).ToString("dd/MM/yyyy HH:mm:ss");
                }
                else
                {
                    values[1] = "";
                    values[4] = "";
                }
                param[2] = "pr_LM_OCIName";
                values[2] = clsCommon.fcnGetCIName_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
                param[3] = "pr_LM_LetterContent";
                values[3] = objTBLLETTER_MSG.LETTER_CONTENT;
                //Hien thong tin lenh tra soat
                param[5] = "pr_LM_OCIID";
                values[5] = clsCommon.fcnGetCICode_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
                param[6] = "pr_ORG_RelationNo";
                values[6] = objTBLLETTER_MSG.SERIAL_NO_ORG;
                var dtTransaction = clsCommon.fcnShortDateExact(objTBLLETTER_MSG.TRX_DATE_ORG);
                param[7] = "pr_ORG_TrxDate";
                values[7] = dtTransaction.ToString("dd/MM/yyyy");
                param[8] = "pr_ORG_OCIName";
                // The CI names and codes in slots 8 to 11 come from the transfer record, while
                // slots 2 and 5 come from the letter itself.
                values[8] = clsCommon.fcnGetCIName_ByCI_ID(objTRANSACTIONMSG_ORG.O_CI_ID.ToString());
                param[9] = "pr_ORG_RCIName";
                values[9] = clsCommon.fcnGetCIName_ByCI_ID(objTRANSACTIONMSG_ORG.R_CI_ID.ToString());
                param[10] = "pr_ORG_OCIID";
                values[10] = clsCommon.fcnGetCICode_ByCI_ID(objTRANSACTIONMSG_ORG.O_CI_ID.ToString());
                param[11] = "pr_ORG_RCIID";
                values[11] = clsCommon.fcnGetCICode_ByCI_ID(objTRANSACTIONMSG_ORG.R_CI_ID.ToString());
                // Slots 12 to 28 hold label texts from fcnGetMessage, some upper-cased. They
                // depend only on message keys, not on the loaded records.
                param[12] = "pr_lbl_O_CI_Name";
                values[12] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
                param[13] = "pr_lbl_Report_Title";
                values[13] = clsCommon.fcnGetMessage("rptDienTraSoat").ToUpper();
                param[14] = "pr_lbl_Serial_No_LM";
                values[14] = clsCommon.fcnGetMessage("rptSoDienTraSoat");
                param[15] = "pr_lbl_Trx_Date_LM";
                values[15] = clsCommon.fcnGetMessage("rptNgayGioLap");
                param[16] = "pr_lbl_Trx_Date_2_LM";
                values[16] = clsCommon.fcnGetMessage("rptGioLap");

                param[17] = "pr_lbl_R_CI_Name_LM";
                values[17] = clsCommon.fcnGetMessage("rptNganHangGui");
                param[18] = "pr_lbl_TransactionMsg";
                values[18] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");
                param[19] = "pr_lbl_Relation_No";
                values[19] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
                param[20] = "pr_lbl_Trx_Date_ORG";
                values[20] = clsCommon.fcnGetMessage("rptNgayGiaoDich");
                param[21] = "pr_lbl_O_CI_Name_ORG";
                values[21] = clsCommon.fcnGetMessage("rptNganHangGui");
                param[22] = "pr_lbl_R_CI_Name_ORG";
                values[22] = clsCommon.fcnGetMessage("rptNganHangNhan");
                param[23] = "pr_lbl_Letter_Content";
                string strContent = clsCommon.fcnGetMessage("rptNoiDungYeuCauTraSoat").Trim();
                // Removes one trailing colon from the label. If the trimmed text is empty,
                // Substring(-1, 1) throws ArgumentOutOfRangeException, which ends in the catch
                // block below.
                if (strContent.Substring(strContent.Length - 1, 1) == ":")
                {
                    strContent = strContent.Remove(strContent.Length - 1, 1);
                }
                values[23] = strContent;
                param[24] = "pr_lbl_KeToan";
                values[24] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
                param[25] = "pr_lbl_KiemSoat";
                values[25] = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper();
                param[26] = "pr_lbl_ChuTaiKhoan";
                values[26] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();
                param[27] = "lblDienTraLoiTraSoat";
                values[27] = clsCommon.fcnGetMessage("rptDienTraLoiTraSoat").ToUpper();
                param[28] = "lblSoDienTraLoi";
                values[28] = clsCommon.fcnGetMessage("rptSoDienTraLoi");
                // Slots 29 to 32 and 34 get their names here but their values only when a reply
                // exists. Otherwise they stay null until the blanking loop sets them to "".
                param[30] = "KTCoTraLoi";
                param[29] = "txtSoDienTraLoi";
                param[31] = "txtNgayLapTL";
                param[32] = "txtGioLapTL";


                param[34] = "txtNoiDungTraLoi";

                param[37] = "prMau08";
                param[38] = "prMau09";
                values[37] = "TTLNH-08";
                values[38] = "TTLNH-09";
                // KTCoTraLoi receives "CoTraLoi" only in this branch, so its value differs between
                // letters with and without a reply.
                if (objLetter_MSGX_Reply != null)
                {
                    values[30] = "CoTraLoi";
                    values[29] = objLetter_MSGX_Reply.SERIAL_NO;
                    strCreateTime = objLetter_MSGX_Reply.CREATE_TIME;
                    // The reply's CREATE_TIME follows the same 14-character rule as the letter's.
                    // Slot 32 is only ever set, to "", in the other branch.
                    if (strCreateTime.Length == 14)
                    {
                        values[31] = clsCommon.fcnDateExact(strCreateTime).ToString("dd/MM/yyyy HH:mm:ss");
                    }
                    else
                    {
                        values[31] = "";
                        values[32] = "";
                    }

                    values[34] = objLetter_MSGX_Reply.LETTER_CONTENT;
                }
                param[33] = "lblNoiDungTraLoi";
                string strContent2 = clsCommon.fcnGetMessage("rptNoiDungTraLoi").Trim();
                // Same trailing-colon removal as for slot 23, with the same exception on an empty
                // label.
                if (strContent2.Substring(strContent2.Length - 1, 1) == ":")
                {
                    strContent2 = strContent2.Remove(strContent2.Length - 1, 1);
                }
                values[33] = strContent2;

                param[35] = "pr_lbl_Amount";
                values[35] = clsCommon.fcnGetMessage("GWRpt016");
                // This is the reverse of the label trimming: it appends a colon when the trimmed
                // label lacks one. The test trims, but the colon goes onto the untrimmed text, so
                // "Amount " becomes "Amount :".
                if (values[35].Trim().Substring(values[35].Trim().Length - 1, 1) != ":")
                    values[35] += ":";
                param[36] = "pr_Amount";
                values[36] = clsCommon.fcnFomatAmount(objTRANSACTIONMSG_ORG.AMOUNT);
                // Turns every slot still null into "" so the report gets text for all 41
                // parameters. Slots 39 and 40 are filled after this loop, but they cannot be null:
                // 39 falls back to "" and 40 is a trimmed string.
                for (int i = 0; i < values.Length; i++)
                {
                    if (values[i] == null) values[i] = "";
                }

                param[39] = "pr_SoButToan";
                values[39] = objTRANSACTIONMSG_ORG.RELATION_NO != null ? objTRANSACTIONMSG_ORG.RELATION_NO : "";

                param[40] = "pr_lbl_SoButToan";
                values[40] = clsCommon.fcnGetMessage("rptSoButToan").Trim();

                // Assigned only at the end, so an early return or an exception leaves the previous
                // Param, ParamValue and ReportName untouched.
                this.Param = param;
                this.ParamValue = values;
                this.ReportName = "rptTaoLenhTraSoat.rpt";
            }
            catch (Exception ex)
            {
                // Stores the message in Error, which sets Success to false, and logs it under the
                // tag given. It then rethrows, so the caller both gets the exception and can read
                // Error.
                Error = ex.Message;
                clsCommon.fcnWriteLogFile("clsPrintTransaction.PrintLETTER_MSG",
                    ex.Message);
                throw ex;
            }

        }
        /// <summary>
        /// Takes the opposite path: reply key, then reply, then the letter it answers, then that
        /// letter's transfer, filling the same 41 slots. Unlike PrintLETTER_MSG it has no catch, so
        /// exceptions reach the caller with Error unchanged.
        /// </summary>
        public void PrintLETTER_MSGX(string i_strMSG_KEY)
        {
            var param = new string[41];
            var values = new string[41];
            var objLetter_MSGX = new TBLLETTER_MSGXModule();
            var objLetter_MSGX_Reply = new global::CITAD.Core.Domain.TBLLETTER_MSGX();
            objLetter_MSGX_Reply = objLetter_MSGX.GetById(i_strMSG_KEY);
            if (objLetter_MSGX_Reply == null)
            {
                Error = "Không tồn tại lệnh trả lời tra soát id:" + i_strMSG_KEY;
                return;
            }
            var objTBLLETTER_MSGModule = new TBLLETTER_MSGModule();
            var objTBLLETTER_MSG_lst = new List<global::CITAD.Core.Domain.TBLLETTER_MSG>();
            String strWhere = "";
            strWhere += " FROM TBLLETTER_MSG";
            // Finds the letter by the serial, date and CI stored in the reply's LET_ fields; the
            // letter type is not part of this match. Only the first row found is used.
            strWhere += " WHERE SERIAL_NO = '" + fcnSqlValue(objLetter_MSGX_Reply.LET_SERIAL_NO) + "' ";
            strWhere += "   AND TRX_DATE = '" + fcnSqlValue(objLetter_MSGX_Reply.LET_TRX_DATE) + "' ";
            strWhere += "   AND O_CI_ID = " + objLetter_MSGX_Reply.LET_O_CI_ID;
            objTBLLETTER_MSG_lst = objTBLLETTER_MSGModule.GetByQueryString(strWhere);
            if (objTBLLETTER_MSG_lst.Count == 0)
            {
                Error = "Không tồn tại lệnh tra soát gốc serial_no: " + objLetter_MSGX_Reply.LET_SERIAL_NO;
                return;
            }
            var objTBLLETTER_MSG = new global::CITAD.Core.Domain.TBLLETTER_MSG();
            objTBLLETTER_MSG = objTBLLETTER_MSG_lst[0];

            var objTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            // Same four-field transfer match as in PrintLETTER_MSG, with the conditions in a
            // different order.
            strWhere = "FROM TBLTRANSACTIONMSG_ORG WHERE ";
            strWhere = strWhere + " TRX_DATE = '" + fcnSqlValue(objTBLLETTER_MSG.TRX_DATE_ORG) + "'";
            strWhere = strWhere + " AND O_CI_ID = " + objTBLLETTER_MSG.O_CI_ID_ORG + "";
            strWhere = strWhere + " AND TRX_TYPE = '" + fcnSqlValue(objTBLLETTER_MSG.TRX_TYPE_ORG) + "'";
            strWhere = strWhere + " AND SERIAL_NO = '" + fcnSqlValue(objTBLLETTER_MSG.SERIAL_NO_ORG) + "'";
            var objTRANSACTIONMSG_ORG_Lst = objTRANSACTIONMSG_ORGModule.GetByQueryString(strWhere);
            if (objTRANSACTIONMSG_ORG_Lst.Count == 0)
            {
                Error = "Không tồn tại lệnh chuyển tiền gốc SERIAL_NO " + objTBLLETTER_MSG.SERIAL_NO_ORG;
                return;
            }
            var objTRANSACTIONMSG_ORG = new Core.Domain.TBLTRANSACTIONMSG_ORG();
            objTRANSACTIONMSG_ORG = objTRANSACTIONMSG_ORG_Lst[0];
            //Hien thong tin lenh tra soat
            param[0] = "pr_LM_SerialNo";
            values[0] = objTBLLETTER_MSG.SERIAL_NO;
            param[1] = "pr_LM_TrxDate";
            param[4] = "pr_LM_TrxDate2";
            // Same 14-character rule as in PrintLETTER_MSG: slots 1 and 4 are blanked for any
            // other length.
            string strCreateTime = objTBLLETTER_MSG.CREATE_TIME.ToString();
            if (strCreateTime.Length == 14)
            {
                values[1] = clsCommon.fcnDateExact(strCreateTime).ToString("dd/MM/yyyy HH:mm:ss");
            }
            else
            {
                values[1] = "";
                values[4] = "";
            }
            param[2] = "pr_LM_OCIName";
            values[2] = clsCommon.fcnGetCIName_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
            param[3] = "pr_LM_LetterContent";
            values[3] = objTBLLETTER_MSG.LETTER_CONTENT;
            //Hien thong tin lenh tra soat
            param[5] = "pr_LM_OCIID";
            values[5] = clsCommon.fcnGetCICode_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
            param[6] = "pr_ORG_RelationNo";
            values[6] = objTBLLETTER_MSG.SERIAL_NO_ORG;
            var dtTransaction = clsCommon.fcnShortDateExact(objTBLLETTER_MSG.TRX_DATE_ORG);
            param[7] = "pr_ORG_TrxDate";
            values[7] = dtTransaction.ToString("dd/MM/yyyy");
            param[8] = "pr_ORG_OCIName";
            values[8] = clsCommon.fcnGetCIName_ByCI_ID(objTRANSACTIONMSG_ORG.O_CI_ID.ToString());
            param[9] = "pr_ORG_RCIName";
            values[9] = clsCommon.fcnGetCIName_ByCI_ID(objTRANSACTIONMSG_ORG.R_CI_ID.ToString());
            param[10] = "pr_ORG_OCIID";
            values[10] = clsCommon.fcnGetCICode_ByCI_ID(objTRANSACTIONMSG_ORG.O_CI_ID.ToString());
            param[11] = "pr_ORG_RCIID";
            values[11] = clsCommon.fcnGetCICode_ByCI_ID(objTRANSACTIONMSG_ORG.R_CI_ID.ToString());
            param[12] = "pr_lbl_O_CI_Name";
            values[12] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
            param[13] = "pr_lbl_Report_Title";
            values[13] = clsCommon.fcnGetMessage("rptDienTraSoat").ToUpper();
            param[14] = "pr_lbl_Serial_No_LM";
            values[14] = clsCommon.fcnGetMessage("rptSoDienTraSoat");
            param[15] = "pr_lbl_Trx_Date_LM";
            values[15] = clsCommon.fcnGetMessage("rptNgayGioLap");
            param[16] = "pr_lbl_Trx_Date_2_LM";
            values[16] = clsCommon.fcnGetMessage("rptGioLap");

            param[17] = "pr_lbl_R_CI_Name_LM";
            values[17] = clsCommon.fcnGetMessage("rptNganHangGui");
            param[18] = "pr_lbl_TransactionMsg";
            values[18] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");
            param[19] = "pr_lbl_Relation_No";
            values[19] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
            param[20] = "pr_lbl_Trx_Date_ORG";
            values[20] = clsCommon.fcnGetMessage("rptNgayGiaoDich");
            param[21] = "pr_lbl_O_CI_Name_ORG";
            values[21] = clsCommon.fcnGetMessage("rptNganHangGui");
            param[22] = "pr_lbl_R_CI_Name_ORG";
            values[22] = clsCommon.fcnGetMessage("rptNganHangNhan");
            param[23] = "pr_lbl_Letter_Content";
            // Throws ArgumentOutOfRangeException on an empty trimmed label. With no catch here,
            // the exception reaches the caller directly.
            string strContent = clsCommon.fcnGetMessage("rptNoiDungYeuCauTraSoat").Trim();
            if (strContent.Substring(strContent.Length - 1, 1) == ":")
            {
                strContent = strContent.Remove(strContent.Length - 1, 1);
            }
            values[23] = strContent;
            param[24] = "pr_lbl_KeToan";
            values[24] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
            param[25] = "pr_lbl_KiemSoat";
            values[25] = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper();
            param[26] = "pr_lbl_ChuTaiKhoan";
            values[26] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();
            param[27] = "lblDienTraLoiTraSoat";
            values[27] = clsCommon.fcnGetMessage("rptDienTraLoiTraSoat").ToUpper();
            param[28] = "lblSoDienTraLoi";
            values[28] = clsCommon.fcnGetMessage("rptSoDienTraLoi");
            param[30] = "KTCoTraLoi";
            param[29] = "txtSoDienTraLoi";
            param[31] = "txtNgayLapTL";
            param[32] = "txtGioLapTL";


            param[34] = "txtNoiDungTraLoi";

            param[37] = "prMau08";
            param[38] = "prMau09";
            values[37] = "TTLNH-08";
            values[38] = "TTLNH-09";

            param[39] = "pr_SoButToan";
            values[39] = objTRANSACTIONMSG_ORG.RELATION_NO != null ? objTRANSACTIONMSG_ORG.RELATION_NO : "";

            param[40] = "pr_lbl_SoButToan";
            values[40] = clsCommon.fcnGetMessage("rptSoButToan").Trim();

            // The reply was already checked for null above, so this branch always runs and slots
            // 29, 30, 31 and 34 always come from the reply.
            if (objLetter_MSGX_Reply != null)
            {
                values[30] = "CoTraLoi";
                values[29] = objLetter_MSGX_Reply.SERIAL_NO;
                strCreateTime = objLetter_MSGX_Reply.CREATE_TIME;
                if (strCreateTime.Length == 14)
                {
                    values[31] = clsCommon.fcnDateExact(strCreateTime).ToString("dd/MM/yyyy HH:mm:ss");
                }
                else
                {
                    values[31] = "";
                    values[32] = "";
                }

                values[34] = objLetter_MSGX_Reply.LETTER_CONTENT;
            }
            param[33] = "lblNoiDungTraLoi";
            string strContent2 = clsCommon.fcnGetMessage("rptNoiDungTraLoi").Trim();
            if (strContent2.Substring(strContent2.Length - 1, 1) == ":")
            {
                strContent2 = strContent2.Remove(strContent2.Length - 1, 1);
            }
            values[33] = strContent2;

            param[35] = "pr_lbl_Amount";
            values[35] = clsCommon.fcnGetMessage("GWRpt016");
            // Appends a colon to the untrimmed label when its trimmed form does not already end in
            // one.
            if (values[35].Trim().Substring(values[35].Trim().Length - 1, 1) != ":")
                values[35] += ":";
            param[36] = "pr_Amount";
            values[36] = clsCommon.fcnFomatAmount(objTRANSACTIONMSG_ORG.AMOUNT);
            // Runs after every slot is assigned, so here it also covers slots 39 and 40.
            for (int i = 0; i < values.Length; i++)
            {
                if (values[i] == null) values[i] = "";
            }


            // Same report file and slot layout as PrintLETTER_MSG, so either entry point feeds one
            // report definition.
            this.Param = param;
            this.ParamValue = values;
            this.ReportName = "rptTaoLenhTraSoat.rpt";
        }
    }
}
