/*
 * Drives an ASP.NET page where an operator reviews TBLFUND_RETURN records one at a time, each
 * together with the matching TBLFUND_RETURNX reply row, and then approves, returns or prints the
 * reply. Page_Load picks what to show: either the single id in the query string, or position 0 of
 * the id list held in Session["arrFR_ID"]. prcLoadFund_Return fills the form, stores the record
 * ids, the MAC and the list position in hidden fields, and decides which buttons are enabled. The
 * click handlers read those hidden fields back on postback, so a record must be loaded before
 * approve, return or print can act. Approval is handed to clsApproveTransaction, while a return
 * updates both records, recomputes their MACs and writes an audit entry inside one transaction.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Web;
using CrystalDecisions.Shared;

namespace CITAD.Modules.DuyetTraLoiYeuCauHoanChuyenDen.Web
{
    /// <summary>
    /// Each request gets a new instance of this page, so state between postbacks lives in the
    /// hidden fields, the controls' view state and Session, not in instance fields.
    /// </summary>
    public class frmTrx_FR_Approve : System.Web.UI.Page
    {
        /// <summary>
        /// Recomputed from the USE_ESIGN environment control at the start of every Page_Load, so it
        /// is only meaningful after Page_Load has run; prcLoadFund_Return and bolApprove both read
        /// it.
        /// </summary>
        bool USE_ESIGN; 

        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Label lblTrxType;
        protected TextBox txtTrx_Type;
        protected Label lblTrx_TypeName;
        protected Label lblSerial_NO;
        protected TextBox txtSerial_NO;
        protected Label lblO_CI_ID;
        protected TextBox txtO_CI_Code;
        protected Label lblO_CI_Name;
        protected Label lblTrx_Date;
        protected TextBox txtTrx_Date;
        protected Label lblR_CI_ID;
        protected TextBox txtR_CI_Code;
        protected Label lblR_CI_Name;
        protected Label lblTrx_DateX;
        protected TextBox txtTrx_DateX;
        protected Label lblSD_TIMEX;
        protected TextBox txtSD_TIMEX;
        protected Label lblUser_ID;
        protected TextBox txtUser_ID;
        protected Label lblTrxStatus;
        protected TextBox txtTrxStatus;
        protected Label lblReply;
        protected RadioButton rdbAccept;
        protected RadioButton rdbReject;
        protected Label lblReject_Reason;
        protected TextBox txtReject_Reason;
        protected Label lblOrgTrxInfo;
        protected Label lblSD_CI_ID_ORG;
        protected TextBox txtSD_CI_CODE_ORG;
        protected Label lblSD_CI_ORG_Name;
        protected Label lblSerial_No_ORG;
        protected TextBox txtSerial_No_ORG;
        protected Label lblRV_CI_ID_ORG;
        protected TextBox txtRV_CI_Code_ORG;
        protected Label lblRV_CI_ORG_Name;
        protected Label lblSD_TIME_ORG;
        protected TextBox txtSD_TIME_ORG;
        protected Label lblAmount;
        protected TextBox txtAmount;
        protected Label lblSD_Time;
        protected TextBox txtSendingTime;
        protected Label lblReturn_Reason;
        protected TextBox txtReturn_Reason;
        protected Label GroupBox1;
        protected Label lblSD_Name;
        protected TextBox txtSD_Name;
        protected Label lblSD_Code;
        protected TextBox txtSD_Code;
        protected Label lblSD_Accnt;
        protected TextBox txtSD_Accnt;
        protected Label lblO_Indirect_Id;
        protected TextBox txtO_Indirect_Code;
        protected Label lblO_Indirect_Name;
        protected Label lblReceiverInfor;
        protected Label lblRV_Name;
        protected TextBox txtRV_Name;
        protected Label lblRV_Code;
        protected TextBox txtRV_Code;
        protected Label lblRV_Code_Name;
        protected Label lblRV_Accnt;
        protected TextBox txtRV_Accnt;
        protected Label lblR_Indirect_Id;
        protected TextBox txtR_Indirect_Code;
        protected Label lblR_Indirect_Name;
        /// <summary>
        /// Shown only when the original message has an OPERT2 value that is not found in
        /// TBLOPERATION2; its fields are then cut out of the original message's REFERENCE string.
        /// </summary>
        protected HtmlGenericControl fdsInterbankMarket;
        protected Label lblLNH;
        protected Label lblNgayGiaoDich;
        protected TextBox dtpTRX_Date;
        protected Label lblLoaiGiaoDich;
        protected TextBox txtTrxType;
        protected Label lblTrxTypeName;
        protected Label lblLaiSuat;
        protected TextBox txtLaiSuat;
        protected Label lblNam;
        protected Label lblKyHan;
        protected TextBox txtKyHan;
        protected Label lblNgay;
        protected Label lblLoaiTien;
        protected TextBox txtCurrency2;
        protected Label lblCurrency;
        protected Label lblLoaiGTCG;
        protected TextBox txtValuablePapers;
        protected Label lblValuablePapers;
        protected Button btnApprove;
        protected Button btnReturn;
        protected Button btnPrevious;
        protected Button btnNext;
        protected Button btnPrint;
        protected Button btnReturnList;
        protected Label lblIndexOf;
        /// <summary>
        /// Shows the one-based position and the list size, for example "2/5".
        /// </summary>
        protected Label lblIndex;
        /// <summary>
        /// Page_Load attaches ScriptManager1 to this control on every request, before any code
        /// calls Show.
        /// </summary>
        protected CITAD.Controls.MessageBox MessageBox1;
        protected Button hiddenTargetControlForModalPopup;
        protected HiddenField hidFocusControlName;
        /// <summary>
        /// Holds the reply record's MAC as read at load time; it is written only after both MAC
        /// checks and the approval-state check pass, and bolApprove passes it to
        /// fcnApproveFundReturnX.
        /// </summary>
        protected HiddenField hidMAC;
        /// <summary>
        /// Must be non-empty for btnReturn_Click to go on; bolReturn stores it, passed through
        /// fcnFomatString, in MSG_REASON and clears it only after a successful return.
        /// </summary>
        protected HiddenField hidMsg_Reason;
        protected HiddenField hidTrx_Type;
        protected HiddenField hidO_CI_ID;
        /// <summary>
        /// Zero-based position of the displayed record in Session["arrFR_ID"]; btnNext_Click and
        /// btnPrevious_Click step it by one before reloading.
        /// </summary>
        protected HiddenField hidIndex;
        protected HiddenField hidUser_ID;
        /// <summary>
        /// Id of the TBLFUND_RETURNX reply row for the displayed record; bolApprove and bolReturn
        /// use it to read the row again.
        /// </summary>
        protected HiddenField hidFRX_ID;
        /// <summary>
        /// Id of the displayed TBLFUND_RETURN record; an empty value makes subPrint do nothing.
        /// </summary>
        protected HiddenField hidFR_ID;
        protected HiddenField hidR_CI_ID;
        protected HiddenField hidTrx_Status;
        protected HiddenField hidFRX_STATUS;
        protected HiddenField hidO_Indirect_ID;
        protected HiddenField hidR_Indirect_ID;
        /// <summary>
        /// Receives the content from fcnMakeESIGN_CONTENT for the loaded reply; its client id is
        /// built into the generated sign function.
        /// </summary>
        protected HiddenField hidESIGN_MESSAGE;
        /// <summary>
        /// Posted back with the signature content; bolApprove refuses approval when signing is on
        /// and this field is empty.
        /// </summary>
        protected HiddenField hidESIGN_CONTENT;

        /// <summary>
        /// Shortcut to the NHibernate session held by the shared NHibernateSessionManager instance;
        /// it is fetched anew on each access.
        /// </summary>
        NHibernate.ISession NHibernateSession
        {
            get
            {
                return Data.NHibernateSessionManager.Instance.GetSession();
            }
        }

        #region Chuyển từ ngày sang chuỗi

        /// <summary>
        /// Reorders a compact digit string into display form by its length: 14 characters are read
        /// as yyyyMMddHHmmss and 8 as yyyyMMdd, so "12345678" becomes "78/56/1234". A null or any
        /// other length gives an empty string, and the characters are not checked to be digits.
        /// </summary>
        private string strConvertDateTime(string strDate)
        {
            if (strDate != null)
            {
                if (strDate.Length == 14)
                {
                    // Example: "12345678901234" becomes "78/56/1234 90:12:34".
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4) + " " + strDate.Substring(8, 2) + ":" + strDate.Substring(10, 2) + ":" + strDate.Substring(12, 2);
                }

                if (strDate.Length == 8)
                {
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);
                }

                return "";
            }

            return "";
        }
        #endregion

        /// <summary>
        /// Doubles each single quote so a value can sit between quotes in the query strings built
        /// below, so "a'b" becomes "a''b". A null stays null, which string concatenation then
        /// renders as empty text.
        /// </summary>
        private string strEscapeQuote(object value)
        {
            if (value == null)
            {
                return null;
            }
            return value.ToString().Replace("'", "''");
        }

        #region Kiểm tra điều kiện xử lý hàm sessign
        /// <summary>
        /// Hàm kiểm tra xem có thể thêm mới thành công hay không
        /// </summary>
        /// <param name="strERR">Dò lệnh điện</param>
        /// <returns>true: Thêm mới thành công; false: thêm mới không thành công</returns>
        private bool fcnIsAction(TBLFUND_RETURNX frxInfo, out string strERR)
        {
            // Checks run in a fixed order and the first failure wins: a missing reply row, a MAC
            // that fcnCheckMAC rejects, the fourteenth status character already "1", then
            // fcnIsApproval rejecting the status. Each failure fills strERR from the message
            // table. Success leaves strERR empty, and callers use that to decide whether to show
            // anything.
            if (frxInfo == null)
            {
                strERR = clsCommon.fcnGetMessage("IGB00R3"); // Lệnh trả lời hoàn chuyển đã bị xóa
                return false;
            }

            // PROCESS goes through ToString and int.Parse, so it must print as a whole number
            // within int range.
            if (clsCommon.fcnCheckMAC(frxInfo.ID, frxInfo.TRX_STATUS, int.Parse(frxInfo.PROCESS.ToString()), frxInfo.MAC, frxInfo.APPR_IN_ID, frxInfo.APPR_IN_TIME) == false)
            {
                strERR = clsCommon.fcnGetMessage("Trxmsg4"); // Lệnh trả lời hoàn chuyển này đã bị thay đổi.
                return false;
            }

            // Substring(13, 1) needs TRX_STATUS to be at least 14 characters long; a shorter
            // status throws ArgumentOutOfRangeException.
            if (frxInfo.TRX_STATUS.Substring(13, 1) == "1")
            {
                strERR = clsCommon.fcnGetMessage("Trxmsg60"); // Lệnh trả lời hoàn chuyển này đã duyệt bạn không thể duyệt nó nữa.
                return false;
            }
            if (clsCommon.fcnIsApproval(frxInfo.TRX_STATUS) == false)
            {
                strERR = clsCommon.fcnGetMessage("Trxmsg4"); // Lệnh trả lời hoàn chuyển này đã bị thay đổi.
                return false;
            }

            strERR = "";
            return true;
        }
        #endregion

        private bool fcnCanReturn(TBLFUND_RETURN frInfo, TBLFUND_RETURNX frxInfo)
        {
            // Each key pair is compared after appending "", so null and empty count as equal; for
            // example, a null RET_SERIAL_NO matches a SERIAL_NO of "". This method sets no
            // message, so when only it fails, bolReturn refuses without explanation. It reads
            // frxInfo without a null check, and bolReturn calls it only after fcnIsAction has
            // already rejected a null reply.
            if (frInfo == null || frxInfo.RET_TRX_TYPE + "" != frInfo.TRX_TYPE + "" || frxInfo.RET_TRX_DATE + "" != frInfo.TRX_DATE + ""
                || frxInfo.RET_O_CI_ID + "" != frInfo.O_CI_ID + "" || frxInfo.RET_SERIAL_NO + "" != frInfo.SERIAL_NO + "")
            {
                return false;
            }
            // The service row is looked up with the reply's TRX_TYPE, not the TRX_TYPE of the
            // fund-return record.
            TBLSERVICE_LIST objService = new TBLSERVICE_LISTModule().GetByUniqueField("ID", frxInfo.TRX_TYPE);
            if (objService == null || frInfo.ID == null || frInfo.ID.Length < 2)
            {
                return false;
            }
            string strServ = objService.SERV_CODE.ToUpper();
            string strPrefix = frInfo.ID.Substring(0, 2);
            // Accepted pairs are service HE or HT with an id starting "HR", and LE or LT with an
            // id starting "LR"; for example, service LT with prefix "HR" fails. Only the service
            // code is upper-cased before comparing; the prefix is compared as it is.
            if (!(((strServ == "HE" || strServ == "HT") && strPrefix == "HR") || ((strServ == "LE" || strServ == "LT") && strPrefix == "LR")))
            {
                return false;
            }
            // The last gate is a per-login access check for this service code, using the menu
            // number 49 passed to fcnGetSERV_CODE_Access.
            return clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 49, strServ);
        }

        #region Nạp thông tin 1 bản ghi hoàn chuyển đến
        /// <summary>
        /// Nạp và hiển 1 lệnh hoàn chuyển đến.
        /// </summary>
        /// <param name="index"> Vị trí trong mảng cần lấy ra</param>
        private void prcLoadFund_Return(int index)
        {
            // Loads entry index of Session["arrFR_ID"], its reply row and the original message,
            // then decides which actions are allowed. Any exception is only logged. The operator
            // then sees a partly filled form with no message, and the buttons keep whatever state
            // they had reached.
            try
            {
                // Clears every field and disables navigation, Approve and Return first, so an
                // early return below leaves a blank form rather than the previous record.
                prcResetValueofControl();
                if (Session["arrFR_ID"] == null)
                {
                    return;
                }
                ArrayList arrFR_ID = new ArrayList();

                arrFR_ID = (ArrayList)Session["arrFR_ID"];

                if (arrFR_ID.Count == 0)
                {
                    return;
                }
                // Next is enabled only when another id follows. With 3 ids, index 1 enables it (3
                // > 2), and index 2 disables it (3 > 2 is replaced by 3 > 3, which is false).
                if (arrFR_ID.Count > index + 1)
                {
                    btnNext.Enabled = true;
                }
                else
                {
                    btnNext.Enabled = false;
                }
                if (index != 0)
                {
                    btnPrevious.Enabled = true;
                }
                else
                {
                    btnPrevious.Enabled = false;
                }

                // index is not range-checked here; an index past the end makes arrFR_ID[index]
                // throw, and the catch below only logs it.
                hidIndex.Value = index.ToString();
                // The display is one-based, so index 0 of 4 ids shows "1/4".
                lblIndex.Text = (index + 1).ToString() + "/" + arrFR_ID.Count.ToString();
                string id = arrFR_ID[index].ToString();
                TBLFUND_RETURNModule tblFund_ReturnModule = new TBLFUND_RETURNModule();
                TBLFUND_RETURN tblFund_RTurnInfo = new TBLFUND_RETURN();

                tblFund_RTurnInfo = tblFund_ReturnModule.GetById(id);
                // The action buttons are switched on here and may be switched off again by the
                // checks that follow; Approve and Return are finally decided by the access loop
                // near the end.
                btnApprove.Enabled = true;
                btnReturn.Enabled = true;
                btnPrint.Enabled = true;

                // A failed MAC on the fund-return record shows a warning and disables the buttons,
                // but loading continues so the details are still displayed.
                if (!clsCommon.fcnCheckMAC(tblFund_RTurnInfo.ID, tblFund_RTurnInfo.TRX_STATUS, int.Parse(tblFund_RTurnInfo.PROCESS.ToString()), tblFund_RTurnInfo.MAC, tblFund_RTurnInfo.APPR_IN_ID, tblFund_RTurnInfo.APPR_IN_TIME))
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Info);
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    btnPrint.Enabled = false;
                }
                // This status text is replaced by the reply row's status once that row is found.
                txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(tblFund_RTurnInfo.ID, "TBLFUND_RETURN");
                if (tblFund_RTurnInfo.SD_TIME_ORG != null)
                {
                    txtSD_TIME_ORG.Text = strConvertDateTime(tblFund_RTurnInfo.SD_TIME_ORG);
                }
                // SD_TIME is compared with string.Empty, not null; a null SD_TIME passes this
                // test, and strConvertDateTime then returns an empty string.
                if (tblFund_RTurnInfo.SD_TIME != string.Empty)
                {
                    txtSendingTime.Text = strConvertDateTime(tblFund_RTurnInfo.SD_TIME);
                }
                if (tblFund_RTurnInfo.TRX_DATE != null)
                {
                    txtTrx_Date.Text = strConvertDateTime(tblFund_RTurnInfo.TRX_DATE);
                }

                txtSerial_No_ORG.Text = tblFund_RTurnInfo.SERIAL_NO_ORG;

                TBLCI_LISTModule tblCI_ListModule = new TBLCI_LISTModule();
                TBLCI_LIST tblCI_ListInfo = new TBLCI_LIST();

                // CI ids go through ToString and int.Parse before the TBLCI_LIST lookup, so each
                // one must print as a whole number within int range.
                tblCI_ListInfo = tblCI_ListModule.GetById(int.Parse(tblFund_RTurnInfo.O_CI_ID_ORG.ToString()));
                txtSD_CI_CODE_ORG.Text = tblCI_ListInfo.CI_CODE;
                lblSD_CI_ORG_Name.Text = tblCI_ListInfo.CI_NAME;
                tblCI_ListInfo = null;
                tblCI_ListInfo = tblCI_ListModule.GetById(int.Parse(tblFund_RTurnInfo.R_CI_ID_ORG.ToString()));
                lblRV_CI_ORG_Name.Text = tblCI_ListInfo.CI_NAME;
                txtRV_CI_Code_ORG.Text = tblCI_ListInfo.CI_CODE;
                txtAmount.Text = clsCommon.fcnFomatAmount(tblFund_RTurnInfo.AMOUNT_ORG);
                // bolApprove, bolReturn and subPrint use hidFR_ID to find the same record again on
                // a later postback.
                hidFR_ID.Value = tblFund_RTurnInfo.ID;
                hidTrx_Type.Value = tblFund_RTurnInfo.TRX_TYPE;
                hidTrx_Status.Value = tblFund_RTurnInfo.TRX_STATUS;

                hidR_Indirect_ID.Value = tblFund_RTurnInfo.R_INDIRECT_ORG.ToString();
                hidR_CI_ID.Value = tblFund_RTurnInfo.R_CI_ID.ToString();
                hidO_Indirect_ID.Value = tblFund_RTurnInfo.O_INDIRECT_ORG.ToString();
                hidO_CI_ID.Value = tblFund_RTurnInfo.O_CI_ID.ToString();

                #region Nạp các thông tin liên quan đến đối tác
                TBLSERVICE_LISTModule tblServive_ListModule = new TBLSERVICE_LISTModule();
                TBLSERVICE_LIST tblSERVICE_LISTInfo = new TBLSERVICE_LIST();
                // Thông tin ngân hàng 
                tblCI_ListInfo = tblCI_ListModule.GetById((long)int.Parse(tblFund_RTurnInfo.O_CI_ID.ToString()));
                txtO_CI_Code.Text = tblCI_ListInfo.CI_CODE;
                lblO_CI_Name.Text = tblCI_ListInfo.CI_NAME;

                tblCI_ListInfo = tblCI_ListModule.GetById((long)int.Parse(tblFund_RTurnInfo.R_CI_ID.ToString()));
                txtR_CI_Code.Text = tblCI_ListInfo.CI_CODE;
                lblR_CI_Name.Text = tblCI_ListInfo.CI_NAME;

                tblCI_ListInfo = tblCI_ListModule.GetById((long)int.Parse(tblFund_RTurnInfo.O_INDIRECT_ORG.ToString()));
                txtO_Indirect_Code.Text = tblCI_ListInfo.CI_CODE;
                lblO_Indirect_Name.Text = tblCI_ListInfo.CI_NAME;

                tblCI_ListInfo = tblCI_ListModule.GetById((long)int.Parse(tblFund_RTurnInfo.R_INDIRECT_ORG.ToString()));
                txtR_Indirect_Code.Text = tblCI_ListInfo.CI_CODE;
                lblR_Indirect_Name.Text = tblCI_ListInfo.CI_NAME;

                #endregion

                txtSerial_NO.Text = tblFund_RTurnInfo.SERIAL_NO;
                txtSerial_No_ORG.Text = tblFund_RTurnInfo.SERIAL_NO_ORG;

                // The approver shown depends on PROCESS: 7 shows APPR_IN_ID, and any other value
                // shows APPR_ID. A null id leaves the box empty, as the reset left it.
                if (tblFund_RTurnInfo.PROCESS == 7)
                {
                    if (tblFund_RTurnInfo.APPR_IN_ID != null)
                    {
                        txtUser_ID.Text = tblFund_RTurnInfo.APPR_IN_ID;
                    }
                }

                else if (tblFund_RTurnInfo.PROCESS == 8)
                {
                    if (tblFund_RTurnInfo.APPR_ID != null)
                    {
                        txtUser_ID.Text = tblFund_RTurnInfo.APPR_ID;
                    }
                }
                else if (tblFund_RTurnInfo.PROCESS == 9)
                {
                    if (tblFund_RTurnInfo.APPR_ID != null)
                    {
                        txtUser_ID.Text = tblFund_RTurnInfo.APPR_ID;
                    }
                }
                else if (tblFund_RTurnInfo.APPR_ID != null)
                {
                    txtUser_ID.Text = tblFund_RTurnInfo.APPR_ID;
                }

                //// TỰ ĐỘNG HIỂN THỊ CÁC THÔNG TIN TRONG LỆNH GỐC
                TBLTRANSACTIONMSG_ORGModule tblTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                TBLTRANSACTIONMSG_ORG tblTRANSACTIONMSG_ORGInfo = new TBLTRANSACTIONMSG_ORG();

                // Finds the original message by type, date, serial number and sending CI taken
                // from the *_ORG fields. Only the first match is used, and when there is no match
                // this whole section is skipped.
                IList lstTRANSACTIONMSG_ORG = tblTRANSACTIONMSG_ORGModule.GetByQueryString("FROM TBLTRANSACTIONMSG_ORG where  TRX_TYPE = '" + strEscapeQuote(tblFund_RTurnInfo.TRX_TYPE_ORG) + "' AND TRX_DATE = '" + strEscapeQuote(tblFund_RTurnInfo.TRX_DATE_ORG) + "' AND SERIAL_NO='" + strEscapeQuote(tblFund_RTurnInfo.SERIAL_NO_ORG) + "' AND O_CI_ID='" + tblFund_RTurnInfo.O_CI_ID_ORG + "'");
                if (lstTRANSACTIONMSG_ORG.Count > 0)
                {
                    tblTRANSACTIONMSG_ORGInfo = (TBLTRANSACTIONMSG_ORG)lstTRANSACTIONMSG_ORG[0];

                    tblSERVICE_LISTInfo = tblServive_ListModule.GetById(tblTRANSACTIONMSG_ORGInfo.TRX_TYPE);
                    txtTrx_Type.Text = tblSERVICE_LISTInfo.SERV_CODE;
                    // The language is chosen by an exact comparison with "vi-VN"; any other value,
                    // including "en-US", shows the English name.
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        lblTrx_TypeName.Text = tblSERVICE_LISTInfo.NAME_V;
                    }
                    else
                    {
                        lblTrx_TypeName.Text = tblSERVICE_LISTInfo.NAME_E;
                    }

                    // Appending "" turns a null OPERT2 into empty text, so this section runs only
                    // for a non-empty OPERT2.
                    if ((tblTRANSACTIONMSG_ORGInfo.OPERT2 + "") != "")
                    {
                        TBLOPERATION2 objOPERATION2 = new TBLOPERATION2Module().GetById(tblTRANSACTIONMSG_ORGInfo.OPERT2.ToString());

                        // The REFERENCE parsing path runs only when OPERT2 has no TBLOPERATION2
                        // row; when a row is found, the section is hidden instead.
                        if (objOPERATION2 == null)
                        {

                            #region doc_thong_tin_he_thong_dot2
                            // REFERENCE is read as fixed-width pieces: characters 0-7 go to
                            // dtpTRX_Date, 8-12 to txtLaiSuat, 13-16 to txtKyHan, 17-18 are the
                            // TBLCURRENCY id, and from 19 to the end the TBLVALUABLE_PAPERS id. A
                            // REFERENCE shorter than 19 characters makes Substring throw into the
                            // catch below.
                            string referenceInfo = tblTRANSACTIONMSG_ORGInfo.REFERENCE;

                            string trxDateStr = referenceInfo.Substring(0, 8);

                            // The first eight characters are split 2/2/4 with slashes and are not
                            // reordered, so "12345678" shows as "12/34/5678".
                            dtpTRX_Date.Text = trxDateStr.Substring(0, 2) + "/"
                                            + trxDateStr.Substring(2, 2) + "/"
                                            + trxDateStr.Substring(4, 4);

                            TBLTRX_TYPEModule objTRX_TYPEModule = new TBLTRX_TYPEModule();
                            // TBLTRX_TYPE is looked up with the same OPERT2 value that had no
                            // TBLOPERATION2 row.
                            TBLTRX_TYPE objTRX_TYPE = objTRX_TYPEModule.GetById(tblTRANSACTIONMSG_ORGInfo.OPERT2.ToString());
                            txtTrxType.Text = objTRX_TYPE.ID;
                            // Here the test is for "en-US", so any other language, not only
                            // "vi-VN", shows the NAME_V text.
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTrxTypeName.Text = objTRX_TYPE.NAME_E;
                            }
                            else
                            {
                                lblTrxTypeName.Text = objTRX_TYPE.NAME_V;
                            }

                            txtLaiSuat.Text = referenceInfo.Substring(8, 5);
                            txtKyHan.Text = referenceInfo.Substring(13, 4);

                            TBLCURRENCYModule objCURRENCYModule = new TBLCURRENCYModule();
                            TBLCURRENCY objCURRENCY = objCURRENCYModule.GetById(referenceInfo.Substring(17, 2));

                            txtCurrency2.Text = objCURRENCY.ID;

                            lblCurrency.Text = objCURRENCY.CURRENCY;

                            // Only type id "902" reads the valuable-paper part; for other types
                            // the paper fields stay blank from the reset.
                            if (objTRX_TYPE.ID.Equals("902"))
                            {
                                TBLVALUABLE_PAPERSModule objVALUABLE_PAPERSModule = new TBLVALUABLE_PAPERSModule();
                                TBLVALUABLE_PAPERS objPAPERS = objVALUABLE_PAPERSModule.GetById(referenceInfo.Substring(19, referenceInfo.Length - 19));

                                txtValuablePapers.Text = objPAPERS.ID;

                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblValuablePapers.Text = objPAPERS.NAME_E;
                                }
                                else
                                {
                                    lblValuablePapers.Text = objPAPERS.NAME_V;
                                }
                            }

                            fdsInterbankMarket.Visible = true;
                            #endregion

                        } //end if check OPERATION2
                        else
                        {
                            fdsInterbankMarket.Visible = false;
                        }
                    } // end if tblTRANSACTIONMSG_ORGInfo.OPERT2 != null
                } // end if lstTRANSACTIONMSG_ORG.Count            
                txtReturn_Reason.Text = tblFund_RTurnInfo.RETURN_REASON;

                txtSD_Name.Text = tblFund_RTurnInfo.SD_NAME_ORG;
                txtSD_Accnt.Text = tblFund_RTurnInfo.SD_ACCNT_ORG;
                txtSD_Code.Text = tblFund_RTurnInfo.SD_CODE_ORG;

                txtRV_Accnt.Text = tblFund_RTurnInfo.RV_ACCNT_ORG;
                txtRV_Name.Text = tblFund_RTurnInfo.RV_NAME_ORG;
                // The original receiver code is shown with a bank name when it matches a CI_CODE
                // in TBLCI_LIST. Otherwise the raw code is shown with an empty name, and a null or
                // empty code leaves both blank.
                if (tblFund_RTurnInfo.RV_CODE_ORG + "" != "")
                {
                    TBLCI_LISTModule objCI_LISTModule = new TBLCI_LISTModule();
                    System.Collections.Generic.List<TBLCI_LIST> lstCI_LIST = objCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + strEscapeQuote(tblFund_RTurnInfo.RV_CODE_ORG) + "'");
                    if (lstCI_LIST.Count > 0)
                    {
                        TBLCI_LIST objCI_LIST = lstCI_LIST[0];

                        txtRV_Code.Text = objCI_LIST.CI_CODE;
                        lblRV_Code_Name.Text = objCI_LIST.CI_NAME;
                    }
                    else
                    {
                        txtRV_Code.Text = tblFund_RTurnInfo.RV_CODE_ORG;
                        lblRV_Code_Name.Text = "";
                    }
                }

                // Nạp dữ liệu cho thông tin của EXCHANGE Table
                TBLFUND_RETURNXModule tblFund_RTurnXModule = new TBLFUND_RETURNXModule();
                TBLFUND_RETURNX tblFund_RTurnXInfo = new TBLFUND_RETURNX();

                // The reply row is found through its RET_* fields, which must equal the
                // fund-return record's type, date, sending CI and serial number; only the first
                // match is used.
                string strSql = "From TBLFUND_RETURNX WHERE RET_TRX_TYPE ='" + strEscapeQuote(tblFund_RTurnInfo.TRX_TYPE) + "' AND RET_TRX_DATE = '" + strEscapeQuote(tblFund_RTurnInfo.TRX_DATE) + "' AND RET_O_CI_ID = '" + tblFund_RTurnInfo.O_CI_ID + "' AND RET_SERIAL_NO = '" + strEscapeQuote(tblFund_RTurnInfo.SERIAL_NO) + "'";
                System.Collections.Generic.IList<TBLFUND_RETURNX> lstResults = tblFund_RTurnXModule.GetByQueryString(strSql);

                // Without a reply row there is nothing to approve or return, so all three action
                // buttons are disabled and loading stops, leaving the fund-return details on
                // screen.
                if (lstResults.Count == 0)
                {
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    btnPrint.Enabled = false;
                    return;
                }

                tblFund_RTurnXInfo = lstResults[0];

                hidFRX_ID.Value = tblFund_RTurnXInfo.ID;

                // Overwrites the status shown from the fund-return record with the reply row's
                // status.
                txtTrxStatus.Text = clsCommon.fcnGetStatus_S_Trx(tblFund_RTurnXInfo.ID, "TBLFUND_RETURNX");

                txtTrx_Date.Text = strConvertDateTime(tblFund_RTurnXInfo.TRX_DATE);

                hidFRX_ID.Value = tblFund_RTurnXInfo.ID;

                if (tblFund_RTurnXInfo.O_CI_ID != null)
                {
                    tblCI_ListInfo = tblCI_ListModule.GetById((long)int.Parse(tblFund_RTurnXInfo.O_CI_ID.ToString()));
                    txtO_CI_Code.Text = tblCI_ListInfo.CI_CODE;
                    lblO_CI_Name.Text = tblCI_ListInfo.CI_NAME;

                }

                if (tblFund_RTurnXInfo.R_CI_ID != null)
                {
                    tblCI_ListInfo = tblCI_ListModule.GetById((long)int.Parse(tblFund_RTurnXInfo.R_CI_ID.ToString()));
                    txtR_CI_Code.Text = tblCI_ListInfo.CI_CODE;
                    lblR_CI_Name.Text = tblCI_ListInfo.CI_NAME;
                }

                // The reply's CREATE_TIME fills txtTrx_DateX and is formatted by length like every
                // other time field.
                txtTrx_DateX.Text = strConvertDateTime(tblFund_RTurnXInfo.CREATE_TIME);
                if (tblFund_RTurnXInfo.SD_TIME != null)
                {
                    txtSD_TIMEX.Text = strConvertDateTime(tblFund_RTurnXInfo.SD_TIME);
                }

                // PROCESS is compared as text. A value of 3 shows the originator ORIG_ID, and 5 or
                // 6 shows APPR_ID; either replaces the id chosen from the fund-return record, and
                // other values keep that earlier choice.
                if (tblFund_RTurnXInfo.PROCESS.ToString() == "3")
                {
                    txtUser_ID.Text = tblFund_RTurnXInfo.ORIG_ID;
                }
                else if (tblFund_RTurnXInfo.PROCESS.ToString() == "5" || tblFund_RTurnXInfo.PROCESS.ToString() == "6")
                {
                    txtUser_ID.Text = tblFund_RTurnXInfo.APPR_ID;
                }

                if (tblFund_RTurnXInfo.REJECT_REASON != string.Empty)
                {
                    txtReject_Reason.Text = tblFund_RTurnXInfo.REJECT_REASON;
                }

                #region Nap loai thanh toan 

                tblSERVICE_LISTInfo = null;
                // This first query only finds whether any service row has this TRX_TYPE. The row
                // actually used is fetched right after by ID equal to the same TRX_TYPE value.
                string strSql1 = "From TBLSERVICE_LIST WHERE TRX_TYPE='" + strEscapeQuote(tblFund_RTurnXInfo.TRX_TYPE) + "'";
                System.Collections.Generic.IList<TBLSERVICE_LIST> lstResuluts = tblServive_ListModule.GetByQueryString(strSql1);
                // Lay thong tin him de hien phan dong y hoac tu choi
                if (lstResuluts.Count > 0)
                {
                    tblSERVICE_LISTInfo = lstResuluts[0];
                    tblSERVICE_LISTInfo = tblServive_ListModule.GetByUniqueField("ID", tblFund_RTurnXInfo.TRX_TYPE);
                    // Sets the default reply from the reply's service code. LE and HE preselect
                    // Accept, clear the reason and lock its box; LT and HT preselect Reject and
                    // open the box. Any other code leaves both radio buttons unchecked from the
                    // reset.
                    switch (tblSERVICE_LISTInfo.SERV_CODE.ToUpper())
                    {
                        case "LE": // Thanh toan khong tham gia thanh toan RTGS
                            rdbAccept.Checked = true;
                            rdbReject.Checked = false;
                            txtReject_Reason.Text = "";
                            txtReject_Reason.Enabled = false;
                            break;
                        case "LT": // Thanh toan khong tham gia RTGS bằng dien tu
                            rdbReject.Checked = true;
                            rdbAccept.Checked = false;
                            txtReject_Reason.Enabled = true;
                            break;
                        case "HE": // Thanh toan tham gia RTGS
                            rdbAccept.Checked = true;
                            rdbReject.Checked = false;
                            txtReject_Reason.Text = "";
                            txtReject_Reason.Enabled = false;
                            break;
                        case "HT": // Thanh toan tham gia RTGS bằng dien tu
                            rdbReject.Checked = true;
                            rdbAccept.Checked = false;
                            txtReject_Reason.Enabled = true;
                            break;
                    }
                }
                #endregion

                // This second MAC check covers the reply row. Unlike the first check, a failure
                // here stops loading, so hidMAC stays empty and the access loop below does not
                // run.
                if (!clsCommon.fcnCheckMAC(tblFund_RTurnXInfo.ID, tblFund_RTurnXInfo.TRX_STATUS, int.Parse(tblFund_RTurnXInfo.PROCESS.ToString()), tblFund_RTurnXInfo.MAC, tblFund_RTurnXInfo.APPR_IN_ID, tblFund_RTurnXInfo.APPR_IN_TIME))
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Info);
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    btnPrint.Enabled = false;
                    return;
                }
                // A status that fcnIsApproval rejects locks the radio buttons and the action
                // buttons and stops before hidMAC is set; Print keeps its earlier state.
                if (clsCommon.fcnIsApproval(tblFund_RTurnXInfo.TRX_STATUS) == false)
                {
                    rdbAccept.Enabled = false;
                    rdbReject.Enabled = false;
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    return;
                }

                // hidMAC is written only after both checks above pass, and it is the value
                // bolApprove later hands to fcnApproveFundReturnX.
                hidMAC.Value = tblFund_RTurnXInfo.MAC;

                # region CùNG PHONG
                // The text returned by fcnGetTRX_TYPE_Access is placed directly inside IN ( ... ),
                // so it must already be a list in query syntax. The query yields the services this
                // login may act on under this page's menu id.
                string strARTransType = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.DuyetTraLoiYeuCauHoanChuyenDen);// kiem soat nha cung phong
                TBLSERVICE_LISTModule tblTRX_TYPEModule = new TBLSERVICE_LISTModule();
                System.Collections.Generic.IList<TBLSERVICE_LIST> lstTRX_TYPE = tblTRX_TYPEModule.GetByQueryString("FROM TBLSERVICE_LIST WHERE TRX_TYPE IN (" + strARTransType + ")");
                #endregion

                // Everything is disabled first, and Approve and Return come back on only through a
                // matching entry. A match needs the permitted service code, the reply's service
                // code and the fund-return id prefix to agree. For example, permitted HT, reply
                // service HT and an id starting "HR" enable both. The radio buttons stay disabled
                // in every case.
                rdbAccept.Enabled = false;
                rdbReject.Enabled = false;
                btnApprove.Enabled = false;
                btnReturn.Enabled = false;
                foreach (TBLSERVICE_LIST tblTRX_TYPE in lstTRX_TYPE)
                {
                    if (tblTRX_TYPE.SERV_CODE.ToUpper() == "HE" & tblFund_RTurnInfo.ID.Substring(0, 2) == "HR" & tblSERVICE_LISTInfo.SERV_CODE.ToUpper() == "HE")
                    {
                        btnApprove.Enabled = true;
                        btnReturn.Enabled = true;
                    }
                    if (tblTRX_TYPE.SERV_CODE.ToUpper() == "HT" & tblFund_RTurnInfo.ID.Substring(0, 2) == "HR" & tblSERVICE_LISTInfo.SERV_CODE.ToUpper() == "HT")
                    {
                        btnApprove.Enabled = true;
                        btnReturn.Enabled = true;
                    }
                    if (tblTRX_TYPE.SERV_CODE.ToUpper() == "LE" & tblFund_RTurnInfo.ID.Substring(0, 2) == "LR" & tblSERVICE_LISTInfo.SERV_CODE.ToUpper() == "LE")
                    {
                        btnApprove.Enabled = true;
                        btnReturn.Enabled = true;

                    }
                    if (tblTRX_TYPE.SERV_CODE.ToUpper() == "LT" & tblFund_RTurnInfo.ID.Substring(0, 2) == "LR" & tblSERVICE_LISTInfo.SERV_CODE.ToUpper() == "LT")
                    {
                        btnApprove.Enabled = true;
                        btnReturn.Enabled = true;
                    }

                }

                // With signing on, Approve stays available only when Session["ESIGN_IS_APPROVE"]
                // prints as "1" (the int 1 stored by fcnInitESIGN_FUNCTION does). In that case the
                // content from fcnMakeESIGN_CONTENT for the reply id goes into hidESIGN_MESSAGE;
                // any other value disables Approve and Return.
                if (USE_ESIGN && btnApprove.Enabled)
                {
                    if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                    {
                        hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(tblFund_RTurnXInfo.ID);
                    }
                    else
                    {
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                    }
                }
            }

            catch (Exception W)
            {
                // Errors are only written to the log file; nothing is shown to the operator.
                clsCommon.fcnWriteLogFile("DuyetYeuCauHoanChuyenDen.prcLoadFund_Return", W.Message);
            }

        }
        #endregion

        #region Nạp thông tin 1 bản ghi hoàn chuyển đến
        /// <summary>
        /// Nạp và hiển thi một lệnh hoàn chuyển đến.
        /// </summary>
        /// <param name="strId">Mã lệnh cần nạp</param>
        private void prcLoadFund_Return(string strId)
        {
            // Wraps a single id in a one-element list so the index-based loader can be reused,
            // then removes the list from Session again. With one entry at index 0, Next and
            // Previous both end up disabled.
            ArrayList arrFR_ID = new ArrayList();
            arrFR_ID.Add(strId);
            Session["arrFR_ID"] = arrFR_ID;
            prcLoadFund_Return(0);
            Session["arrFR_ID"] = null;
        }
        #endregion

        #region Duyet 1 bản ghi
        /// <summary>
        /// Duyệt 1 lệnh hoàn chuyển
        /// </summary>
        private bool bolApprove()
        {
            // Delegates approval to fcnApproveFundReturnX with both record ids, the MAC captured
            // at load time, the login, the CI date and the signature content. On success it
            // refreshes the status and approver boxes and disables both action buttons, which
            // prevents a second submit from this view.
            try
            {
                string strESIGN_APPROVE_CONTENT = hidESIGN_CONTENT.Value;
                string USER_CERT_ID = "";

                if (USE_ESIGN)
                {
                    // With signing on, an empty hidESIGN_CONTENT means no signature content was
                    // posted back, so approval stops with warning MSG262.
                    if (strESIGN_APPROVE_CONTENT.Length == 0)
                    {
                        MessageBox1.Show("MSG262: " + clsCommon.fcnGetMessage("MSG262"), MessageBoxType.Warning);
                        return false;
                    }

                    // USER_CERT_ID is the ID of the certificate record that fcnGetUSER_CERT
                    // returns for this login and the application's gstrCI_ID.
                    USER_CERT_ID = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString()).ID;
                }

                // The CI date, the server's current HHmmss time and the certificate id are always
                // appended, even with signing off, when the content starts empty and USER_CERT_ID
                // is "". For example, a date string "X" at 10:15:00 with no certificate gives
                // "X101500".
                strESIGN_APPROVE_CONTENT = strESIGN_APPROVE_CONTENT + Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss") + USER_CERT_ID;

                clsApproveTransaction objApproveTransaction = new clsApproveTransaction();
                string strERR = "";

                if (!objApproveTransaction.fcnApproveFundReturnX(hidFR_ID.Value.Trim(), hidFRX_ID.Value, hidMAC.Value, (string)Session["gstrLoginID"], (string)Application["gstrCI_Date"], strESIGN_APPROVE_CONTENT, out strERR))
                {
                    // A failure with an empty strERR returns false without showing anything.
                    if (strERR != "") MessageBox1.Show(strERR);
                    return false;
                }

                txtTrxStatus.Text = clsCommon.fcnGetStatus_S_Trx(hidFRX_ID.Value.Trim(), "TBLFUND_RETURNX");
                txtUser_ID.Text = Session["gstrLoginID"].ToString();
                btnReturn.Enabled = false;
                btnApprove.Enabled = false;

                return true;
            }
            catch (Exception ex)
            {
                // Errors are logged and rethrown, so unlike bolReturn an exception here reaches
                // the page.
                clsCommon.fcnWriteLogFile("KiemSoatLenhHoanChuyen.frmFundReturnApprove.fcnApprove", ex.Message);
                throw ex;
            }

        }
        #endregion

        #region Trả về 1 bản ghi
        /// <summary>
        /// Trả về 1 bản ghi
        /// </summary>
        private bool bolReturn()
        {
            // The whole return runs inside one transaction opened on the reply-row module. Both
            // records are saved and then committed or rolled back through that module's
            // transaction calls.
            TBLFUND_RETURNXModule tblFund_RTurnXModule = new TBLFUND_RETURNXModule();
            tblFund_RTurnXModule.BeginTransaction();

            try
            {
                TBLFUND_RETURNX tblFund_RTurnXInfo = new TBLFUND_RETURNX();

                // Both records are read again by the ids in the hidden fields, so the checks run
                // against the currently stored values rather than what was displayed.
                tblFund_RTurnXInfo = tblFund_RTurnXModule.GetById(hidFRX_ID.Value, true);

                TBLFUND_RETURN tblFund_RTurnInfo = new TBLFUND_RETURN();
                TBLFUND_RETURNModule tblFund_ReturnModule = new TBLFUND_RETURNModule();
                tblFund_RTurnInfo = tblFund_ReturnModule.GetById(hidFR_ID.Value, true);

                string strERR;
                // fcnIsAction runs first and && short-circuits, so fcnCanReturn never receives a
                // null reply. When only fcnCanReturn fails, strERR is still "", and the buttons
                // are disabled with no message.
                bool bolIsAction = fcnIsAction(tblFund_RTurnXInfo, out strERR) && fcnCanReturn(tblFund_RTurnInfo, tblFund_RTurnXInfo);
                if (!bolIsAction)
                {
                    // Nothing has been changed yet, so committing here only ends the transaction.
                    tblFund_RTurnXModule.Commit();
                    btnApprove.Enabled = false;
                    btnReturn.Enabled = false;
                    if (strERR != "") MessageBox1.Show(strERR);
                    return false;
                }

                // Duyệt bảng TBLTRANSACTIONMSG 
                tblFund_RTurnXInfo.APPR_ID = Session["gstrLoginID"].ToString();
                tblFund_RTurnXInfo.PROCESS = 6;//Duyet ban ghi.                
                // Sets the fifth status character (index 4) to "1" and keeps the rest, so
                // "ABCDEFG" becomes "ABCD1FG"; TRX_STATUS must be at least five characters long.
                tblFund_RTurnXInfo.TRX_STATUS = tblFund_RTurnXInfo.TRX_STATUS.Substring(0, 4) + "1" + tblFund_RTurnXInfo.TRX_STATUS.Substring(5);

                tblFund_RTurnXInfo.MSG_REASON = clsCommon.fcnFomatString(hidMsg_Reason.Value);
                // APPR_TIME is the CI working-date string followed by the server clock's HHmmss.
                tblFund_RTurnXInfo.APPR_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                tblFund_RTurnXModule.SaveOrUpdate(tblFund_RTurnXInfo);

                // Cập nhật trạng thái trong bảng  lệnh chuyển trả
                tblFund_RTurnInfo.PROCESS = 12;
                tblFund_ReturnModule.SaveOrUpdate(tblFund_RTurnInfo);
                // Flush pushes the pending updates to the database before fcnMakeMessage builds
                // each message from nothing but a record id.
                tblFund_RTurnXModule.Flush();

                // Tạo MAC         
                string strMessage = clsCommon.fcnMakeMessage(tblFund_RTurnInfo.ID);
                // Each MAC is computed after the status and process changes above, from the
                // rebuilt message plus TRX_STATUS, PROCESS, APPR_IN_ID and APPR_IN_TIME, and is
                // then saved back. These are the same fields that fcnCheckMAC receives when the
                // record is loaded again.
                string strMAC = clsCommon.fcnCreateMAC(strMessage, tblFund_RTurnInfo.TRX_STATUS, int.Parse(tblFund_RTurnInfo.PROCESS.ToString()), tblFund_RTurnInfo.APPR_IN_ID, tblFund_RTurnInfo.APPR_IN_TIME);
                tblFund_RTurnInfo.MAC = strMAC;
                tblFund_ReturnModule.SaveOrUpdate(tblFund_RTurnInfo);

                string strMessageX = clsCommon.fcnMakeMessage(tblFund_RTurnXInfo.ID);
                string strMACX = clsCommon.fcnCreateMAC(strMessageX, tblFund_RTurnXInfo.TRX_STATUS, int.Parse(tblFund_RTurnXInfo.PROCESS.ToString()), tblFund_RTurnXInfo.APPR_IN_ID, tblFund_RTurnXInfo.APPR_IN_TIME);
                tblFund_RTurnXInfo.MAC = strMACX;
                tblFund_RTurnXModule.SaveOrUpdate(tblFund_RTurnXInfo);

                //Luu Log
                if (clsCommon.fcnAudit(tblFund_RTurnXInfo.ID, (long)tblFund_RTurnInfo.O_CI_ID, Session["gstrLoginID"].ToString(), 6, Application["gstrCI_Date"].ToString(), tblFund_RTurnXInfo.TRX_STATUS, strMACX, strMessageX, string.Empty, "F", 6, tblFund_RTurnXInfo.SERIAL_NO, tblFund_RTurnXInfo.TRX_DATE, tblFund_RTurnXInfo.TRX_TYPE))
                {
                    tblFund_RTurnXModule.Commit();

                    btnReturn.Enabled = false;
                    btnApprove.Enabled = false;

                    txtTrxStatus.Text = clsCommon.fcnGetStatus_S_Trx(tblFund_RTurnXInfo.ID, "TBLFUND_RETURNX");
                    txtUser_ID.Text = tblFund_RTurnXInfo.APPR_ID;
                }
                else
                {
                    tblFund_RTurnXModule.Rollback();
                    return false;
                }
                // hidMsg_Reason is cleared only on success, so after a failure the same reason is
                // posted again with the next attempt.
                hidMsg_Reason.Value = "";
                return true;
            }

            catch (Exception ex)
            {
                // Any exception rolls back, is logged and becomes a false result. btnReturn_Click
                // ignores that result, so the operator sees no message.
                tblFund_RTurnXModule.Rollback();
                clsCommon.fcnWriteLogFile("DuyetYeuCauHoanChuyenDen.bolReturn", ex.Message);
                return false;
            }
        }
        #endregion

        #region Xóa trắng thông tin

        /// <summary>
        /// Xóa trắng toàn bộ thông tin
        /// </summary>
        private void prcResetValueofControl()
        {
            // Blanks the displayed and hidden fields of the current record, hides the interbank
            // section and disables navigation, Approve and Return. btnPrint, hidMAC, hidIndex,
            // hidMsg_Reason, lblIndex and the Enabled state of the radio buttons and the reason
            // box are left as they were.
            try
            {
                // Xoá trắng thông tin ngầm
                hidFRX_ID.Value = "";
                hidFR_ID.Value = "";
                hidTrx_Type.Value = "";
                hidTrx_Status.Value = "";
                hidR_Indirect_ID.Value = "";
                hidR_CI_ID.Value = "";
                hidO_Indirect_ID.Value = "";
                hidO_CI_ID.Value = "";

                // Xoa thong tin Fr
                txtTrx_Type.Text = "";
                lblTrx_TypeName.Text = "";
                txtO_CI_Code.Text = "";
                lblO_CI_Name.Text = "";
                txtR_CI_Code.Text = "";
                lblR_CI_Name.Text = "";
                txtO_Indirect_Code.Text = "";
                lblO_Indirect_Name.Text = "";
                txtR_Indirect_Code.Text = "";
                lblR_Indirect_Name.Text = "";
                txtSerial_NO.Text = "";
                txtTrx_DateX.Text = "";
                txtSD_TIMEX.Text = "";
                txtSendingTime.Text = "";
                txtReject_Reason.Text = "";
                txtTrx_Date.Text = "";
                txtUser_ID.Text = "";
                txtTrxStatus.Text = "";
                txtSerial_No_ORG.Text = "";
                txtSD_TIME_ORG.Text = "";
                txtAmount.Text = "";
                txtReturn_Reason.Text = "";
                txtSD_Name.Text = "";
                txtSD_Accnt.Text = "";
                txtSD_Code.Text = "";
                txtRV_Accnt.Text = "";
                txtRV_Name.Text = "";
                txtRV_Code.Text = "";
                lblRV_Code_Name.Text = "";

                //Xoa thong tin LNH
                fdsInterbankMarket.Visible = false;
                dtpTRX_Date.Text = "";
                txtTrxType.Text = "";
                lblTrxTypeName.Text = "";
                txtLaiSuat.Text = "";
                txtKyHan.Text = "";
                txtCurrency2.Text = "";
                lblCurrency.Text = "";
                txtValuablePapers.Text = "";
                lblValuablePapers.Text = "";
                hidFRX_ID.Value = "";
                btnNext.Enabled = false;
                btnPrevious.Enabled = false;
                btnApprove.Enabled = false;
                btnReturn.Enabled = false;
                rdbAccept.Checked = false;
                rdbReject.Checked = false;
            }
            catch (Exception)
            {
                // Any exception while clearing sends the browser to warning.aspx.
                Response.Redirect("warning.aspx");
            }
        }
        #endregion

        #region IN
        private void subPrint()
        {
            try
            {
                // Nothing is printed unless a record is loaded, which a non-empty hidFR_ID shows.
                if (hidFR_ID.Value.Trim() == "")
                {
                    return;
                }

                string strFR_ID = hidFR_ID.Value.Trim();

                TBLFUND_RETURNModule tblFund_ReturnModule = new TBLFUND_RETURNModule();
                TBLFUND_RETURN tblFundReturn = new TBLFUND_RETURN();

                tblFundReturn = tblFund_ReturnModule.GetById(strFR_ID);

                TBLFUND_RETURNX tblFund_RTurnXInfo = new TBLFUND_RETURNX();
                TBLFUND_RETURNXModule objFundReturnXModule = new TBLFUND_RETURNXModule();
                // Finds the reply row by the same four RET_* fields the loader uses; printing
                // stops without a message when none exists.
                string strsql1 = "FROM TBLFUND_RETURNX WHERE RET_TRX_TYPE ='" + strEscapeQuote(tblFundReturn.TRX_TYPE) + "' AND RET_TRX_DATE = '" + strEscapeQuote(tblFundReturn.TRX_DATE) + "' AND RET_O_CI_ID = " + tblFundReturn.O_CI_ID + " AND RET_SERIAL_NO = '" + strEscapeQuote(tblFundReturn.SERIAL_NO) + "'";
                System.Collections.Generic.IList<TBLFUND_RETURNX> lstResults = objFundReturnXModule.GetByQueryString(strsql1);
                if (lstResults.Count == 0)
                {
                    return;
                }

                tblFund_RTurnXInfo = lstResults[0];

                TBLTRANSACTIONMSG_ORGModule tblTranMsgORG = new TBLTRANSACTIONMSG_ORGModule();
                // Matches the original message on date, sending CI and serial number only, without
                // the type filter the loader uses. With no match, a fixed message is shown and
                // nothing is printed.
                string strSql = "FROM TBLTRANSACTIONMSG_ORG WHERE  TRX_DATE = '" + strEscapeQuote(tblFundReturn.TRX_DATE_ORG) + "' AND O_CI_ID = " + tblFundReturn.O_CI_ID_ORG + " AND SERIAL_NO = '" + strEscapeQuote(tblFundReturn.SERIAL_NO_ORG) + "'";
                System.Collections.Generic.IList<TBLTRANSACTIONMSG_ORG> lstTRANSACTIONMSGORG = tblTranMsgORG.GetByQueryString(strSql);
                if (lstTRANSACTIONMSGORG.Count == 0)
                {
                    MessageBox1.Show("Khong ton tai lenh chuyen tien goc");
                    return;
                }
                TBLTRANSACTIONMSG_ORG tblTranSactionMsg = lstTRANSACTIONMSGORG[0];


                // Report parameters travel as two parallel arrays: TenPara[i] names a parameter
                // and GiaTriPara[i] holds its value, so both must keep the same length and order.
                // Names starting "prv" (indexes 25-47) carry record values; most of the others
                // carry label texts from fcnGetMessage.
                string[] TenPara = new string[58];
                string[] GiaTriPara = new string[58];

                TenPara[0] = "prThanhToanDienTuLienNganHang";
                TenPara[1] = "prSoHieuGiaoDich";
                TenPara[2] = "prNgayLap";
                TenPara[3] = "prGioLap";
                TenPara[4] = "prNganHangGuiLenh";
                TenPara[5] = "prLyDo";

                //Thong tin giao dich goc
                TenPara[6] = "prCacThongTinGiaoDichGoc";
                TenPara[7] = "prSoHieuGiaoDich_Goc";
                TenPara[8] = "prNganHangGui_Goc";
                TenPara[9] = "prNganHangNhan_Goc";
                TenPara[10] = "prNguoiPhatLenh_Goc";
                TenPara[11] = "prNguoiPhatLenh_CMND";
                TenPara[12] = "prNguoiPhatLenh_TaiKhoan";
                TenPara[13] = "prNguoiNhanLenh_Goc";
                TenPara[14] = "prNguoiNhanLenh_CMND";
                TenPara[15] = "prNguoiNhanLenh_TaiKhoan";
                TenPara[16] = "prSoTienBangSo";
                TenPara[17] = "prSoTienBangChu";
                TenPara[18] = "prNgayLap_Goc";
                TenPara[19] = "prGioLap_Goc";
                TenPara[20] = "prNguoiPhatLenh_NganHang";
                TenPara[21] = "prNguoiNhanLenh_NganHang";

                TenPara[22] = "prKeToan";
                TenPara[23] = "prTPKeToan";
                TenPara[24] = "prChuTaiKhoan";

                TenPara[25] = "prvSoHieuGiaoDich";
                TenPara[26] = "prvNgayLap";
                TenPara[27] = "prvGioLap";
                TenPara[28] = "prvNganHangGuiLenh";
                TenPara[29] = "prvLyDo";

                TenPara[30] = "prvSoHieuGiaoDich_Goc";
                TenPara[31] = "prvNganHangGui_Goc";
                TenPara[32] = "prvNganHangNhan_Goc";
                TenPara[33] = "prvNguoiPhatLenh_Goc";
                TenPara[34] = "prvNguoiPhatLenh_CMND";
                TenPara[35] = "prvNguoiPhatLenh_TaiKhoan";
                TenPara[36] = "prvNguoiNhanLenh_Goc";
                TenPara[37] = "prvNguoiNhanLenh_CMND";
                TenPara[38] = "prvNguoiNhanLenh_TaiKhoan";
                TenPara[39] = "prvSoTienBangSo";
                TenPara[40] = "prvSoTienBangChu";
                TenPara[41] = "prvNgayLap_Goc";
                TenPara[42] = "prvGioLap_Goc";
                TenPara[43] = "prvNguoiPhatLenh_NganHang";
                TenPara[44] = "prvNguoiNhanLenh_NganHang";

                TenPara[45] = "prvKeToan";
                TenPara[46] = "prvTPKeToan";
                TenPara[47] = "prvChuTaiKhoan";

                TenPara[48] = "prLenhYeuCauHoanChuyen";
                TenPara[49] = "prCoTraLoi";
                TenPara[50] = "prTitleTraLoi";
                TenPara[51] = "prLyDoTuChoi";
                TenPara[52] = "prlblLyDoTuChoi";
                TenPara[53] = "prlblNoiDungYeuCau";
                TenPara[54] = "prNgayLapTL";
                TenPara[55] = "prGioLapTL";

                //De lay mau
                GiaTriPara[0] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
                GiaTriPara[1] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
                GiaTriPara[2] = clsCommon.fcnGetMessage("rptNgayGioLap");
                GiaTriPara[3] = clsCommon.fcnGetMessage("rptGioLap");
                GiaTriPara[4] = clsCommon.fcnGetMessage("rptNganHangGui");
                GiaTriPara[5] = clsCommon.fcnGetMessage("rptLyDo");

                //Thong tin giao dich goc
                if (clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc") != null)
                {
                    GiaTriPara[6] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");
                }
                else GiaTriPara[6] = "";
                GiaTriPara[7] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
                GiaTriPara[8] = clsCommon.fcnGetMessage("rptNganHangGui");
                GiaTriPara[9] = clsCommon.fcnGetMessage("rptNganHangNhan");
                GiaTriPara[10] = clsCommon.fcnGetMessage("rptNguoiPhatLenh");
                GiaTriPara[11] = clsCommon.fcnGetMessage("rptDiaChi");
                GiaTriPara[12] = clsCommon.fcnGetMessage("rptTaiKhoan");
                GiaTriPara[13] = clsCommon.fcnGetMessage("rptNguoiNhanLenh");
                GiaTriPara[14] = clsCommon.fcnGetMessage("rptDiaChi");
                GiaTriPara[15] = clsCommon.fcnGetMessage("rptTaiKhoan");
                GiaTriPara[16] = clsCommon.fcnGetMessage("rptSoTienBangSo");
                GiaTriPara[17] = clsCommon.fcnGetMessage("rptSoTienBangChu");
                GiaTriPara[18] = clsCommon.fcnGetMessage("rptThoiDiemTrungTamXL");
                GiaTriPara[19] = clsCommon.fcnGetMessage("rptNgayGioLap");
                GiaTriPara[20] = clsCommon.fcnGetMessage("rptTaiNganHang");
                GiaTriPara[21] = clsCommon.fcnGetMessage("rptTaiNganHang");

                GiaTriPara[22] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
                GiaTriPara[23] = clsCommon.fcnGetMessage("rptTruongPhongKeToan").ToUpper();
                GiaTriPara[24] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();

                GiaTriPara[25] = tblFund_RTurnXInfo.SERIAL_NO.ToString();
                string strCreateTime = tblFund_RTurnXInfo.CREATE_TIME.ToString();
                // A 14-character CREATE_TIME is split into a dd/MM/yyyy date and an HH:mm:ss time,
                // so "12345678901234" gives "78/56/1234" and "90:12:34". Any other length leaves
                // both blank.
                if (strCreateTime.Length == 14)
                {
                    GiaTriPara[26] = strCreateTime.Substring(6, 2) + '/' + strCreateTime.Substring(4, 2) + '/' + strCreateTime.Substring(0, 4);
                    GiaTriPara[27] = strCreateTime.Substring(8, 2) + ':' + strCreateTime.Substring(10, 2) + ':' + strCreateTime.Substring(12, 2);

                }
                else
                {
                    GiaTriPara[26] = "";
                    GiaTriPara[27] = "";
                }
                // Entry 28 is the raw O_CI_ID number, not a "code - name" pair like entries 31 and
                // 32.
                GiaTriPara[28] = tblFund_RTurnXInfo.O_CI_ID.ToString(); ;
                GiaTriPara[29] = tblFundReturn.RETURN_REASON.ToString();
                GiaTriPara[30] = tblFundReturn.SERIAL_NO_ORG.ToString();
                GiaTriPara[31] = clsCommon.fcnGetCICode_ByCI_ID(tblFundReturn.O_CI_ID_ORG.ToString()) + " - " + clsCommon.fcnGetCIName_ByCI_ID(tblFundReturn.O_CI_ID_ORG.ToString());
                GiaTriPara[32] = clsCommon.fcnGetCICode_ByCI_ID(tblFundReturn.R_CI_ID_ORG.ToString()) + " - " + clsCommon.fcnGetCIName_ByCI_ID(tblFundReturn.R_CI_ID_ORG.ToString());
                GiaTriPara[33] = tblFundReturn.SD_NAME_ORG.ToString();
                GiaTriPara[34] = tblTranSactionMsg.SD_ADDR;
                GiaTriPara[35] = tblFundReturn.SD_ACCNT_ORG.ToString();
                GiaTriPara[36] = tblFundReturn.RV_NAME_ORG.ToString();
                GiaTriPara[37] = tblTranSactionMsg.RV_ADDR;
                GiaTriPara[38] = tblFundReturn.RV_ACCNT_ORG.ToString();
                GiaTriPara[39] = clsCommon.fcnFomatAmount(tblFundReturn.AMOUNT_ORG);

                // Amount in words: the Vietnamese spelling with " đồng" for vi-VN, otherwise the
                // "ENGLISH" spelling with " VNĐ"; both pass through fcnFormatMoneyChar.
                if (Session["gstrlanguage"].ToString() == "vi-VN")
                {
                    GiaTriPara[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Convert.ToDecimal(tblFundReturn.AMOUNT_ORG))) + " đồng";
                }
                else
                {
                    GiaTriPara[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Convert.ToDecimal(tblFundReturn.AMOUNT_ORG), "ENGLISH")) + " VNĐ";
                }

                // The original message's CREATE_TIME is parsed by fcnDateExact; entry 41 keeps
                // only the date, and entry 42 keeps the full date and time.
                DateTime dtCreateTime = clsCommon.fcnDateExact(tblTranSactionMsg.CREATE_TIME);
                GiaTriPara[41] = dtCreateTime.ToString("dd/MM/yyyy");
                GiaTriPara[42] = dtCreateTime.ToString("dd/MM/yyyy HH:mm:ss");

                // The indirect participants come from the form's text boxes rather than the
                // database, so they match what prcLoadFund_Return displayed.
                GiaTriPara[43] = txtO_Indirect_Code.Text.Trim() + " - " + lblO_Indirect_Name.Text.Trim();
                GiaTriPara[44] = txtR_Indirect_Code.Text.Trim() + " - " + lblR_Indirect_Name.Text.Trim();

                GiaTriPara[45] = "";
                GiaTriPara[46] = "";
                GiaTriPara[47] = "";

                GiaTriPara[48] = clsCommon.fcnGetMessage("rptYeuCauHoanChuyen");
                GiaTriPara[49] = "COTRALOI";

                // The reply title and reason follow the radio buttons' current state. With neither
                // checked, entries 50 and 51 stay null and are blanked by the loop below.
                if (rdbAccept.Checked == true)
                {
                    GiaTriPara[50] = clsCommon.fcnGetMessage("rptChapNhan").ToUpper();
                    GiaTriPara[51] = "";
                }
                else if (rdbReject.Checked == true)
                {
                    GiaTriPara[50] = clsCommon.fcnGetMessage("rptTuChoi").ToUpper();
                    GiaTriPara[51] = txtReject_Reason.Text.Trim();
                }
                GiaTriPara[52] = clsCommon.fcnGetMessage("rptLyDoTuChoi");
                GiaTriPara[53] = clsCommon.fcnGetMessage("rptNoiDungYeuCau");
                string strCreateTime1 = tblFund_RTurnXInfo.CREATE_TIME.ToString();
                // Entry 54 gets the full date and time from the reply's CREATE_TIME. Entry 55 is
                // assigned only when the length is not 14; otherwise the loop below turns its null
                // into "".
                if (strCreateTime1.Length == 14)
                {
                    GiaTriPara[54] = clsCommon.fcnDateExact(strCreateTime1).ToString("dd/MM/yyyy HH:mm:ss");
                }
                else
                {
                    GiaTriPara[54] = "";
                    GiaTriPara[55] = "";
                }
                // The last two names and values are set here; both arrays were sized 58 to hold
                // them.
                TenPara[56] = "prMau06";
                TenPara[57] = "prMau07";

                GiaTriPara[56] = "TTLNH-06";
                GiaTriPara[57] = "TTLNH-07";

                // Turns every remaining null value into "", so no report parameter is passed as
                // null.
                for (int i = 0; i < GiaTriPara.Length; i++)
                {
                    if (GiaTriPara[i] == null)
                    {
                        GiaTriPara[i] = "";
                    }
                }
                // The names, values, report file name and return URL are handed to the report page
                // through Session. Redirect with false lets the current request finish instead of
                // ending the response with an exception.
                Session["TenPara"] = TenPara;
                Session["GiaTriPara"] = GiaTriPara;
                Session["TenBaoCao"] = "rptTraLoiHoanChuyen.rpt";
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception ex)
            {
                // Errors are logged and rethrown as a new Exception that carries only the original
                // message.
                clsCommon.fcnWriteLogFile("CITAD.Modules.TaoTraLoiYeuCauHoanChuyenDen.TaoTraLoiYeuCauHoanChuyenDen.btnPrint", ex.Message);
                throw new Exception(ex.Message);
            }
        }
        #endregion
        #region Phan su kien

        /// <summary>
        /// Nạp giá trị các biến khi load form.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        protected void Page_Load(object sender, EventArgs e)
        {
            // Runs on first loads and postbacks alike, so USE_ESIGN is set before any click
            // handler reads it.
            MessageBox1.ScriptManager1 = ScriptManager1;
            USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";

            // Only the first load sets up signing and loads a record; postbacks rely on the hidden
            // fields and the controls' view state.
            if (!Page.IsPostBack)
            {
                if (USE_ESIGN)
                {
                    fcnInitESIGN_FUNCTION();
                }

                MessageBox1.OnOKScript = "onMBoxOK_Click()";

                // txtUser_ID shows the login here, but prcLoadFund_Return clears it and may fill
                // it from the record.
                hidUser_ID.Value = Session["gstrLoginID"].ToString();
                txtUser_ID.Text = hidUser_ID.Value;
                // A strId in the query string shows only that record; otherwise the list already
                // in Session["arrFR_ID"] is opened at position 0.
                if (Request.QueryString["strId"] != null)
                {
                    string strId = Request.QueryString["strId"].Trim();
                    prcLoadFund_Return(strId);
                }
                else
                {
                    prcLoadFund_Return(0);
                }

                btnApprove.Focus();
            }
        }

        protected void btnReturn_Click(object sender, EventArgs e)
        {
            // A return needs a reason in hidMsg_Reason; without one, message Vmsg22 is shown and
            // nothing changes.
            if (hidMsg_Reason.Value == "")
            {
                MessageBox1.Show("VMSG22: " + clsCommon.fcnGetMessage("Vmsg22"), MessageBoxType.Info);
                return;
            }

            bolReturn();

        }

        protected void btnReturnList_Click(object sender, EventArgs e)
        {
            // Clears the id list before redirecting to frmTrx_FR_A.aspx; Redirect with false lets
            // this request finish normally.
            Session["arrFR_ID"] = null;
            Response.Redirect("frmTrx_FR_A.aspx", false);
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            // hidIndex is parsed as a short, which limits positions to 32767. The new position is
            // stored before loading, and Next is enabled only while another entry follows.
            int index = short.Parse(hidIndex.Value) + 1;
            hidIndex.Value = index.ToString();
            prcLoadFund_Return(index);
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            // Previous is enabled only when the current index is above 0, so the new index stays
            // at 0 or more.
            int index = short.Parse(hidIndex.Value) - 1;
            hidIndex.Value = index.ToString();
            prcLoadFund_Return(index);
        }

        protected void btnApprove_Click(object sender, EventArgs e)
        {
            // The result is not used here; bolApprove has already shown any failure message.
            bolApprove();
        }

        protected void btnPrint_Click(object sender, EventArgs e)
        {
            subPrint();
        }
        #endregion

        #region Change language
        /// <summary>
        /// ASP.NET calls this early in the page lifecycle. Setting both thread cultures from
        /// Session["gstrLanguage"] makes formatting and resource lookups for this request follow
        /// that language. A name that CultureInfo does not accept throws here and is rethrown.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string strLanguage = (string)Session["gstrLanguage"];
                    CultureInfo culture = new CultureInfo(strLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
                }

                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        #endregion

        /// <summary>
        /// Sets up client-side signing on the first load. The result of fcnIsApprove_ESIGN is
        /// cached in Session["ESIGN_IS_APPROVE"] as an int, so it is computed once per session. The
        /// values -1 to -5 each show their own warning, and any other value shows none.
        /// </summary>
        private void fcnInitESIGN_FUNCTION()
        {
            string userId = (string)Session["gstrLoginID"];
            string ciCode = (string)Application["gstrCI_ID"];
            string ciDate = (string)Application["gstrCI_Date"];
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int rs = clsCommon.fcnIsApprove_ESIGN(userId, ciCode);
                Session["ESIGN_IS_APPROVE"] = rs;
            }
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1: MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Warning); break;
                case -2: MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Warning); break;
                case -3: MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), MessageBoxType.Warning); break;
                case -4: MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Warning); break;
                case -5: MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Warning); break;
            }

            // Any result other than 1 makes the Approve button's client click return false, so
            // that button never posts back.
            if ((int)Session["ESIGN_IS_APPROVE"] != 1) //Chua cau hinh xong
            {
                btnApprove.Attributes.Add("onclick", "return false");
                return;
            }

            // With a usable setup, the script from fcnGetIKEY_OBJECT is registered and Approve's
            // click returns the result of fcnSign(). The postback therefore happens only when that
            // function returns true.
            Page.ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
            btnApprove.Attributes.Add("onclick", "return fcnSign();");

            // pv is this login's access to service code "PV" under menu 49; it is passed into the
            // generated sign function.
            bool pv = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 49, "PV");
            //Tao than ham Sign
            string strSignFunc = clsCommon.fcnRegisterFunctionSIGN(userId, ciCode, ciDate, hidESIGN_MESSAGE.ClientID, hidESIGN_CONTENT.ClientID, pv);
            Page.ClientScript.RegisterStartupScript(typeof(Page), "JS_function", strSignFunc);

        }

        protected void rdbAccept_CheckedChanged(object sender, EventArgs e)
        {

        }
    }
}
