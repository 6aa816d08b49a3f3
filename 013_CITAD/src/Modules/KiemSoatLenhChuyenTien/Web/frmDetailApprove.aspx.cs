/*
 * Lets a checker step through a list of outgoing payment messages one at a time and approve,
 * return or reject each one. The list of message keys lives in a CITADSession object stored under
 * C_arrID. Page_Load shows the first key. Prev and Next move through the list, and a relation
 * number typed into the form loads a single message. subShowRecord fills the form from a
 * TBLTRANSACTIONMSG_ORG row and works out which action is allowed; subUpdateUI then turns that
 * action into button states. Each action button checks the key again with fcnIsAllowedKey and runs
 * fcnApprove, fcnReturn or fcnReject, which re-read the row, write it back, recompute its MAC and
 * redisplay it.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using System.Globalization;
using CITAD.Web;

namespace CITAD.Modules.KiemSoatLenhChuyenTien.Web
{
    /// <summary>
    /// Code-behind for the approval detail form; the protected control fields below are bound by
    /// name to the page markup, and the hidden fields carry the displayed message's identity
    /// between postbacks because a new page instance is built for every request.
    /// </summary>
    public class frmDetailApprove : System.Web.UI.Page
    {
        /// <summary>
        /// Mô tả loại action có thể thực hiện trên giao dịch
        /// </summary>
        public struct CitadActionRole
        {
            /// <summary>
            /// Xác nhận giao dịch
            /// </summary>
            public const string C_CONFIRM = "C_CONFIRM";
            /// <summary>
            /// Hủy giao dịch
            /// </summary>
            public const string C_REJECT = "C_REJECT";
            /// <summary>
            /// Duyệt giao dịch nhập liệu.
            /// </summary>
            public const string A_APPROVE = "A_APPROVE";
            /// <summary>
            /// Xóa giao dịch nhập liệu
            /// </summary>
            public const string A_REJECT = "A_REJECT";
            /// <summary>
            /// Duyệt bởi ngân hàng nhận
            /// </summary>
            public const string A_APPROVE_RCI = "A_APPROVE_RCI";
        }

        /// <summary>
        /// Data modules kept as fields and reused by the lookup methods; fcnReturn and fcnReject
        /// declare a local TBLTRANSACTIONMSG_ORGModule with the same name, so their transactions
        /// run on that local instance, not on this field.
        /// </summary>
        private CITAD.Data.TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new CITAD.Data.TBLSERVICE_LISTModule();
        private CITAD.Data.TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new CITAD.Data.TBLTRANSACTIONMSG_ORGModule();
        private CITAD.Data.TBLPRE_AUTH_DEBITXModule mdlTBLPRE_AUTH_DEBITX = new CITAD.Data.TBLPRE_AUTH_DEBITXModule();
        /// <summary>
        /// Compared against the cboLTH selection and against the MDT and KLN codes read from the
        /// structured tax content in subShowRecord.
        /// </summary>
        private const string PHI_LEPHI_BO_NGANH = "02";

        /// <summary>
        /// Passed as an int to clsCommon.fcnIsReject both when the form decides whether to offer
        /// Reject and when fcnReject re-checks it.
        /// </summary>
        CITAD.Common.PersonAs pPersonAs = CITAD.Common.PersonAs.App;
        /// <summary>
        /// Loại action có thể sảy ra trên giao dịch
        /// </summary>
        private enum CitadDBAction
        {
            /// <summary>
            /// APPROVE enables Approve and Return, RETURN enables only Return, REJECT enables only
            /// Reject, READONLY disables all three, and INPUT also clears the form; subUpdateUI
            /// maps each value to those button states.
            /// </summary>
            APPROVE,
            RETURN,
            REJECT,
            READONLY,
            INPUT
        }
        /// <summary>
        /// Name under which CITADSession stores the navigable list of message keys; Page_Load
        /// rebuilds the wrapper from this name on every request.
        /// </summary>
        private const string C_arrID = "arrID_KIEMSOATLENHCHUYENTIEN";
        private static ISession NHibernateSession
        {
            // Returns the NHibernate session from the shared session manager on each access;
            // fcnReject uses it to delete queue rows and then commits through the same manager.
            get { return CITAD.Data.NHibernateSessionManager.Instance.GetSession(); }
        }
        /// <summary>
        /// Reset from the USE_ESIGN environment control in every Page_Load, which runs before the
        /// button handlers, so fcnApprove and subShowRecord see the current setting.
        /// </summary>
        private bool USE_ESIGN = false;
        /// <summary>
        /// Created in Page_Load on every request; every method that adds, removes, counts or
        /// navigates keys depends on it already being set.
        /// </summary>
        private CITAD.Common.CITADSession objCITADSession;

        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel5;
        protected Label lblRelation_No;
        protected TextBox txtRelation_No;
        protected Label lblServ_Code;
        protected DropDownList cboServ_Code;
        protected Label lblO_CI_ID;
        protected TextBox txtOCI_Code;
        protected Label lblOCI_Name;
        protected Label lblDate;
        protected TextBox txtDate;
        protected TextBox txtTime;
        protected Label lblRCI_ID;
        protected TextBox txtRCI_Code;
        protected Label lblRCI_Name;
        protected Label lblUser_ID;
        protected TextBox txtUser_ID;
        protected Label lblAmount;
        protected TextBox txtAmount;
        protected TextBox txtCurrency;
        protected Label lblSerial_No;
        protected TextBox txtSerial_No;
        protected Label lblSD_Time;
        protected TextBox txtDisplaySDTime;
        protected Label lblTrx_Status;
        protected TextBox txtStatus;
        protected Label GroupBox1;
        protected Label lblSD_Name;
        protected TextBox txtSD_Name;
        protected Label lblSD_ADDR;
        protected TextBox txtSD_ADDR;
        protected Label lblSD_ACCNT;
        protected TextBox txtSD_ACCNT;
        protected Label lblSD_Code;
        protected TextBox txtSD_Code;
        protected Label lblO_Indirect;
        protected TextBox txtO_Indirect_Code;
        protected Label lblO_Indirect_Name;
        protected HtmlGenericControl fdsTPCP;
        protected Label lblGovBonds_Code;
        protected TextBox txtGovBonds_Code;
        protected Label GroupBox2;
        protected Label lblRV_Name;
        protected TextBox txtRV_Name;
        protected Label lblRV_ADDR;
        protected TextBox txtRV_ADDR;
        protected Label lblRV_ACCNT;
        protected TextBox txtRV_ACCNT;
        protected Label lblRV_Code;
        protected TextBox txtRV_Code;
        protected Label lblR_Indirect_ID;
        protected TextBox txtR_Indirect_Code;
        protected Label lblR_Indirect_Name;
        protected Label lblTax_Code;
        protected TextBox txtTax_Code;
        protected Label lblReference;
        protected TextBox txtReference;
        protected Label lblContent;
        protected TextBox txtContent;
        protected HtmlGenericControl fdsInterbankMarket;
        protected Label lblLNH;
        protected Label lblNgayGiaoDich;
        protected TextBox dtpTRX_Date;
        protected Label lblLoaiGiaoDich;
        protected TextBox txtTrxType;
        protected Label lblTrxType;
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
        protected HtmlGenericControl fdsKBNN;
        protected Label lblThongTinDanhChoKBNN;
        protected Label lblSoThamChieu;
        protected TextBox txtSoThamCHieu;
        protected Label lblSoCT;
        protected TextBox txtSoCT;
        protected Label lblKyHieuCT;
        protected TextBox txtKyHieuCT;
        protected Label Label10;
        protected TextBox txtTNT;
        protected Label Label16;
        protected TextBox txtDNT;
        protected Label lblSD_TaxCode;
        protected TextBox txtSD_TaxCode;
        protected Label lblDBHC;
        protected TextBox txtMaDBHC;
        protected Label lblTitleCQT;
        protected TextBox txtCQT;
        protected Label lblTenCQT;
        protected TextBox txtTenCQT;
        protected Label lblNNT;
        protected TextBox txtNNT;
        protected Label lblLTH;
        protected DropDownList cboLTH;
        protected Label lblDichThu;
        protected RadioButton rboNopNSNN;
        protected RadioButton rboTKTamThu;
        protected RadioButton rboTKThuHoi;
        protected Label lblTheoQD;
        protected CheckBox chkKiemToanNN;
        protected CheckBox chkThanhTraTC;
        protected CheckBox chkThanhTraCP;
        protected CheckBox chkCQKhac;
        protected GridView dgvMLNS;
        protected Label lblOPRT1;
        protected TextBox txtOPRT1;
        protected Label lblDisplay_OP1;
        protected Label lblOPRT2;
        protected TextBox txtOPRT2;
        protected Label lblDisplay_OP2;
        protected Label lblFee_Flag;
        protected DropDownList cboFee_Flag;
        protected Label lblFeeCI;
        protected TextBox txtFeeCICode;
        protected Label lblFeeCIName;
        protected HtmlGenericControl fdsDebit;
        protected Label lblDebit;
        protected RadioButton rdbAccept;
        protected RadioButton rdbReject;
        protected TextBox txtReject_Reason;
        protected Button btnApprove;
        protected Button btnReturn;
        protected Button btnReject;
        protected Button btnPrevios;
        protected Button btnNext;
        protected Button btnClose;
        protected Label lblCount;
        protected Label lblTongSo;
        protected Label lblSD_Indentify;
        protected TextBox txtSD_Indentify;
        protected Label lblRV_Indentify;
        protected TextBox txtRV_Indentify;
        protected HiddenField hidCIDate;
        protected HiddenField hidVersionDate;
        protected HiddenField hidO_CI_ID;
        protected HiddenField hidTrx_Type;
        protected HiddenField hidTrx_Date;
        protected HiddenField hidR_CI_ID;
        protected HiddenField hidSD_Time;
        protected HiddenField hidTrx_Status;
        protected HiddenField hidO_Indirect_ID;
        protected HiddenField hidR_Indirect_ID;
        protected HiddenField hidFeeCI_ID;
        /// <summary>
        /// Key of the message currently shown; the Approve, Return and Reject handlers act on this
        /// value, and Next and Prev move from it.
        /// </summary>
        protected HiddenField hidMsg_Key;
        protected HiddenField hidTAD_ID;
        /// <summary>
        /// MAC of the displayed row, sent back to the approve call so that it can be compared with
        /// the stored row.
        /// </summary>
        protected HiddenField hidMAC;
        protected HiddenField hidMsg_Type;
        protected HiddenField hidInput_Type;
        protected HiddenField hidE_Sign;
        protected HiddenField hidProcess;
        /// <summary>
        /// Reason text written by the client; fcnReturn and fcnReject store it in MSG_REASON after
        /// passing it through fcnFomatContent.
        /// </summary>
        protected HiddenField hidMsg_Reason;
        protected HiddenField hidReference;
        protected CITAD.Controls.MessageBox MessageBox1;
        /// <summary>
        /// Filled by subShowRecord with the content the client must sign; the signed result comes
        /// back in hidESIGN_CONTENT and fcnApprove reads it from there.
        /// </summary>
        protected HiddenField hidESIGN_MESSAGE;
        protected HiddenField hidESIGN_CONTENT;

        #region Page functions
        /// <summary>
        /// Khởi tạo nội dung combobox
        /// </summary>
        private void subLoadCboServ_Code()
        {
            try
            {
                CITAD.Data.clsDAL objDAL = new CITAD.Data.clsDAL();
                // The language value "vi-VN" selects the NAME_V column and any other value selects
                // NAME_E; the column name is placed straight into the select list.
                string strNAME = ((string)Session["gstrLanguage"]).ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
                string strQueryServ_Code = "";
                // MSSQL joins strings with +, while the other database types use ||; both forms
                // build a display text such as "CODE - name".
                if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    strQueryServ_Code = " SELECT TRX_TYPE, SERV_CODE + ' - ' + " + strNAME + " AS SERV_CODE_NAME ";
                }
                else
                {
                    strQueryServ_Code = " SELECT TRX_TYPE, SERV_CODE || ' - ' || " + strNAME + " AS SERV_CODE_NAME ";
                }
                strQueryServ_Code += " FROM TBLSERVICE_LIST ";
                // Only these six service codes are loaded; subShowRecord later selects a message's
                // TRX_TYPE in this list and reads the first two characters of the chosen text as
                // the service code.
                strQueryServ_Code += " WHERE SERV_CODE IN ('LF','HF','HP','PA','HN','PN') ";
                DataSet dsServ_Code = objDAL.fcnExecQuery(strQueryServ_Code);
                this.cboServ_Code.Items.Clear();
                this.cboServ_Code.DataSource = dsServ_Code;
                this.cboServ_Code.DataValueField = "TRX_TYPE";
                this.cboServ_Code.DataTextField = "SERV_CODE_NAME";
                this.cboServ_Code.DataBind();
                // A blank first entry means nothing is selected until a record is shown.
                this.cboServ_Code.Items.Insert(0, new ListItem("", ""));
            }
            catch (Exception ex)
            {
                // The error is logged and then rethrown, so the caller's catch decides what the
                // user sees; from Page_Load that is MSG001.
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.subLoadCboServ_Code", ex.Message);
                throw ex;
            }
        }
        private void subLoadCboFee_Flag()
        {
            cboFee_Flag.Items.Clear();
            CITAD.Data.TBLFEEModule mdlTBLFEE = new CITAD.Data.TBLFEEModule();
            IList<TBLFEE> listeResult = mdlTBLFEE.GetAll();
                this.cboFee_Flag.DataValueField = "ID";
                if ((((string)Session["gstrLanguage"]).ToString() == "vi-VN"))
                {
                    this.cboFee_Flag.DataTextField = "FEE_NAME_V";
                }
                else
                {
                    this.cboFee_Flag.DataTextField = "FEE_NAME_E";
                }
                this.cboFee_Flag.DataSource = listeResult;
                this.cboFee_Flag.DataBind();
            cboFee_Flag.Items.Insert(0, new ListItem("", ""));
        }

        /// <summary>
        /// Check xem dịch vụ được xử lý trên menu này có đc cho phép xử lý trên session của
        /// người sử dụng không
        /// </summary>
        /// <param name="i_strTRX_TYPE">Mã dịch vụ cần check</param>
        /// <returns>Cho phép xử lý hay không</returns>
        private bool fcnIsSERVICE_CODE(string i_strTRX_TYPE)
        {
            try
            {
                string strLoginID = (string)Session["gstrLoginID"];
                // Fetches the transaction types this login may handle on this menu; the result is
                // used as a single string.
                string strMenuAccess = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.KiemSoatLenhChuyenTien);
                // Plain substring test: it returns true when the type text occurs anywhere in the
                // access string, so the result depends on how fcnGetTRX_TYPE_Access lays that
                // string out.
                return strMenuAccess.Contains(i_strTRX_TYPE.ToString());
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.fcnIsSERVICE_CODE", ex.Message);
                throw ex;
            }
        }
        private bool fcnIsAllowedKey(string i_strMSG_KEY)
        {
            // A key that is not in the session list is refused before any database read, so a
            // posted hidden key cannot reach a message that was never listed for this user.
            if (objCITADSession.IndexOf(i_strMSG_KEY) < 0)
            {
                return false;
            }
            IList<TBLTRANSACTIONMSG_ORG> lstMsg = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString
                ("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "' ");
            // When no row matches, the key is allowed through and the action method itself reports
            // the missing message; when a row exists, its service type must pass
            // fcnIsSERVICE_CODE.
            return lstMsg.Count == 0 || fcnIsSERVICE_CODE(lstMsg[0].TRX_TYPE);
        }
        private void CBOLTH_SelectedChanged()
        {
            // Compares the selected tax type with PHI_LEPHI_BO_NGANH as an ordinal string
            // comparison.
            bool blnIsPhi = string.Compare(this.cboLTH.SelectedValue, PHI_LEPHI_BO_NGANH) == 0;
            if (blnIsPhi)
            {
                // For that type, grid columns 3 and 4 are hidden and the first three headers are
                // retitled from local resources; HeaderRow exists only after the grid has been
                // bound.
                this.dgvMLNS.Columns[3].Visible = false;
                this.dgvMLNS.Columns[4].Visible = false;
                this.dgvMLNS.HeaderRow.Cells[0].Text = (string)GetLocalResourceObject("lblTitleSoHoSoResource1.Text");
                this.dgvMLNS.HeaderRow.Cells[1].Text = (string)GetLocalResourceObject("lblTitleNgayHoSoResource1.Text");
                this.dgvMLNS.HeaderRow.Cells[2].Text = (string)GetLocalResourceObject("lblTitlePhiResource1.Text");
            }
            else
            {
                // In the other branch only columns 3 and 4 are shown again; the header texts
                // changed above stay as they are until the grid is bound again.
                this.dgvMLNS.Columns[3].Visible = true;
                this.dgvMLNS.Columns[4].Visible = true;
            }
        }

        #region Function Execute
        /// <summary>
        /// Hàm thực hiện chức năng duyệt giao dịch
        /// </summary>
        /// <param name="i_strMSG_KEY">Khóa giao dịch</param>
        private void fcnApprove(string i_strMSG_KEY)
        {
            try
            {
                clsApproveTransaction objApprove = new clsApproveTransaction();
                string strError = "", strError2 = "", strError3 = "", strError4 = "", strError5 = "", strError6 = "";
                // Signature text written into the hidden field by the client signing script; it
                // can be empty when e-signing is off.
                string eSign = hidESIGN_CONTENT.Value.ToString();

                if (USE_ESIGN)
                {
                    // With e-signing on, a trimmed signature shorter than 172 characters is
                    // refused with MSG262 and the method returns without redisplaying the record.
                    if (eSign.Trim().Length < 172)
                    {
                        this.MessageBox1.Show(clsCommon.fcnGetMessage("MSG262"));
                        CITAD.Common.clsCommon.fcnWriteLogFileBankCode("Telvotix:frmDetailApprove", " Lỗi chữ ký rỗng");
                        return;
                    }
                    // strError6 holds no error here: it receives the ID of the user's certificate,
                    // which is appended to the signature below; with e-signing off it stays empty.
                    strError6 = clsCommon.fcnGetUSER_CERT((string)Session["gstrLoginID"], ((string)Application["gstrCI_ID"])).ID;
                }

                string strRCI_CODE = this.txtRCI_Code.Text;
                string strR_Indirect_Code = this.txtR_Indirect_Code.Text;
                string strCI_Date = ((string)Application["gstrCI_Date"]).ToString();

                // When fcnCheck_EsignDouble reports the signature for this CI date as already
                // used, approval is skipped and only a log line is written; the user sees no
                // message, but the record is still redisplayed.
                if (!clsCommon.fcnCheck_EsignDouble(eSign.Trim(), strCI_Date))
                {
                    // Appends the CI date, the current time as HHmmss and the certificate ID; for
                    // example, with e-signing off at 14:25:30 and CI date D, an empty signature
                    // becomes D followed by 142530.
                    eSign = eSign + ((string)Application["gstrCI_Date"]).ToString() + DateTime.Now.ToString("HHmmss") + strError6;
                    // The ref arguments follow the order strError2, strError4, strError5,
                    // strError3, which is not the numeric order of the variable names; match them
                    // by position when changing the call.
                    if (!objApprove.fcnApproveTRANSACTIONMSG_ORG(i_strMSG_KEY, hidMAC.Value, this.txtSerial_No.Text, (string)Session["gstrLoginID"],
                        eSign, out strError, ref strError2, ref strError4, ref strError5, ref strError3))
                    {
                        // strError2 is shown on its own, and the chain below still runs after it,
                        // so one failure can raise two message boxes; the generic strError is
                        // shown and logged only when strError4, strError3 and strError5 are all
                        // empty.
                        if (!string.IsNullOrEmpty(strError2))
                        {
                            strError2 += " : Tài khoản NH phục vụ người nhận thuộc hệ thống KBNN không đúng định dạng: \n      Định dạng (1): “xxxx.x.xxxxxxx” \n      Định dạng (2): “xxxx.x.xxxxxxx.xxxxx”.";
                            this.MessageBox1.Show(strError2);
                        }
                        if (!string.IsNullOrEmpty(strError4))
                        {
                            strError4 += ": Ngân hàng phục vụ người nhận thuộc KBNN, số tài khoản có 4 ký tự đầu là 7111 : bắt buộc phải nhập thông tin thu NSNN!";
                            this.MessageBox1.Show(strError4);
                        }
                        else if (!string.IsNullOrEmpty(strError3))
                        {
                            strError3 += " :Giao dịch có thông tin thu NSNN \n Tài khoản NH phục vụ người nhận phải thuộc hệ thống KBNN!";
                            this.MessageBox1.Show(strError3);
                        }

                        else if (!string.IsNullOrEmpty(strError5))
                        {
                            strError5 += " : GD có thông tin thu NSNN và NH phục vụ người nhận phải thuộc hệ thống KBNN : Số tài khoản phải = 7111";
                            this.MessageBox1.Show(strError5);
                        }


                        else
                        {
                            MessageBox1.Show(strError);
                            CITAD.Common.clsCommon.fcnWriteLogFileBankCode("Telvotix:fcnApproveTRANSACTIONMSG_ORG", " Duyệt lỗi:" + strError);
                        }
                    }
                }
                else
                {
                    CITAD.Common.clsCommon.fcnWriteLogFileBankCode("Telvotix:frmDetailApprove.fcnCheck_EsignDouble", " Lỗi trùng chữ ký");
                }
                // The record is redisplayed whatever the outcome, so the status and the button
                // states come from the row as now stored.
                this.subShowRecord(i_strMSG_KEY);
            }
            catch (Exception ex)
            {
                // Unlike the other methods this one logs through fcnWriteLogFileBankCode; the
                // rethrow reaches btnApprove_Click, which shows MSG001.
                clsCommon.fcnWriteLogFileBankCode("KiemSoatLenhChuyenTien.frmDetailApprove.fcnApprove", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Thực hiện chôn trả giao dịch
        /// </summary>
        /// <param name="i_strMSG_KEY">Khóa giao dịch</param>
        private void fcnReturn(string i_strMSG_KEY)
        {
            // Local module with its own transaction; every exit below must call Rollback or Commit
            // on this instance.
            TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
            mdlTBLTRANSACTIONMSG_ORG.BeginTransaction();
            TBLTRANSACTIONMSG_ORG msgTable = new TBLTRANSACTIONMSG_ORG();
            msgTable = mdlTBLTRANSACTIONMSG_ORG.GetById(i_strMSG_KEY, true);
            // The row no longer exists: the key is dropped from the session list, the form is
            // cleared and the transaction is rolled back.
            if (msgTable == null)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                subUpdateUI(CitadDBAction.INPUT);
                mdlTBLTRANSACTIONMSG_ORG.Rollback();
                return;
            }
            // Permission is decided again from the freshly read row, not from the button state.
            // For input type "C" with no EX_E_SIGN, Return is always allowed; with EX_E_SIGN it is
            // allowed when ERR_STATUS is "11", or when the MAC checks and the status is
            // approvable. Other input types need a valid MAC and an approvable status. Unlike
            // subShowRecord, this check does not look at PROCESS or the e-sign setting.
            CitadDBAction iActionID = CitadDBAction.READONLY;
            if (msgTable.INPUT_TYPE == "C")
            {
                if (string.IsNullOrEmpty(msgTable.EX_E_SIGN))
                {
                    iActionID = CitadDBAction.APPROVE;
                }
                else
                {
                    if (string.Compare(msgTable.ERR_STATUS, "11") == 0)
                    {
                        // giao dịch check số không đúng,
                        iActionID = CitadDBAction.APPROVE;
                    }
                    else
                    {
                        if (clsCommon.fcnCheckMAC(msgTable) && clsCommon.fcnIsApproval(msgTable.TRX_STATUS))
                        {
                            iActionID = CitadDBAction.APPROVE;
                        }
                    }
                }
            }
            else
            {
                // các giao dịch nhập gián tiếp
                if (clsCommon.fcnCheckMAC(msgTable) && clsCommon.fcnIsApproval(msgTable.TRX_STATUS))
                {
                    iActionID = CitadDBAction.APPROVE;
                }
            }
            // Any other outcome shows Trxmsg4, redisplays the row as read and rolls back without
            // writing.
            if (iActionID != CitadDBAction.APPROVE)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                subShowRecord(msgTable);
                mdlTBLTRANSACTIONMSG_ORG.Rollback();
                return;
            }
            try
            {
                msgTable.APPR_ID = (string)Session["gstrLoginID"];
                // Marks the row as sent back by the checker and clears E_SIGN so that a new
                // signature is needed later.
                msgTable.PROCESS = (short)clsCommon.enumTransactionType.CHECKERBACKING;
                msgTable.MSG_REASON = clsCommon.fcnFomatContent(this.hidMsg_Reason.Value);
                // Replaces the character at index 4 with '1' and keeps characters 5 to 14; for
                // example, "ABCD0EFGHIJKLMN" becomes "ABCD1EFGHIJKLMN". The status must be at
                // least 15 characters long, and anything after index 14 is dropped.
                msgTable.TRX_STATUS = msgTable.TRX_STATUS.Substring(0, 4) + "1" + msgTable.TRX_STATUS.Substring(5, 10);
                msgTable.E_SIGN = string.Empty;
                mdlTBLTRANSACTIONMSG_ORG.Update(msgTable);
                // The changed fields are written and flushed first. The message text is then built
                // from the ID, and the MAC is computed over that text together with the new
                // status, the process, APPR_IN_ID and APPR_IN_TIME, then saved by a second flush.
                mdlTBLTRANSACTIONMSG_ORG.Flush();

                string strMakeMessage = clsCommon.fcnMakeMessage(msgTable.ID);
                msgTable.MAC = clsCommon.fcnCreateMAC(strMakeMessage, msgTable.TRX_STATUS, (int)msgTable.PROCESS,
                    msgTable.APPR_IN_ID, msgTable.APPR_IN_TIME);
                mdlTBLTRANSACTIONMSG_ORG.Update(msgTable);
                mdlTBLTRANSACTIONMSG_ORG.Flush();
                subShowRecord(msgTable);
                // Writes an audit entry of type CHECKERBACKING with the message text, the new MAC
                // and the reason, before the transaction commits.
                clsCommon.fcnAudit(msgTable.ID, (long)msgTable.O_CI_ID, (string)Session["gstrLoginID"],
                    long.Parse(((int)clsCommon.enumTransactionType.CHECKERBACKING).ToString()),
                    ((string)Application["gstrCI_Date"]), msgTable.TRX_STATUS, msgTable.MAC, strMakeMessage, msgTable.MSG_REASON, "F", (long)msgTable.PROCESS,
                    msgTable.SERIAL_NO, msgTable.TRX_DATE, msgTable.TRX_TYPE);
                mdlTBLTRANSACTIONMSG_ORG.Commit();
            }
            catch (Exception ex)
            {
                // Any failure after the checks rolls back both updates and is rethrown to
                // btnReturn_Click, which logs it and shows MSG001.
                mdlTBLTRANSACTIONMSG_ORG.Rollback();
                throw ex;
            }

        }
        /// <summary>
        /// Hàm thực hiện chức năng hủy giao dịch chờ duyệt
        /// </summary>
        /// <param name="i_strMSG_KEY">Khóa giao dịch</param>
        private void fcnReject(string i_strMSG_KEY)
        {
            // Same transaction pattern as fcnReturn: a local module, with Rollback or Commit on
            // every exit.
            TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
            mdlTBLTRANSACTIONMSG_ORG.BeginTransaction();
            TBLTRANSACTIONMSG_ORG msgTable = new TBLTRANSACTIONMSG_ORG();
            msgTable = mdlTBLTRANSACTIONMSG_ORG.GetById(i_strMSG_KEY, true);
            if (msgTable == null)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                subUpdateUI(CitadDBAction.INPUT);
                mdlTBLTRANSACTIONMSG_ORG.Rollback();
                return;
            }
            CitadDBAction iActionID = CitadDBAction.READONLY;
            // Reject is allowed only when the MAC checks, fcnIsReject accepts the status for
            // pPersonAs, and APPR_ID equals the current login.
            if (clsCommon.fcnCheckMAC(msgTable) && clsCommon.fcnIsReject((int)pPersonAs, msgTable.TRX_STATUS))
            {
                if (msgTable.APPR_ID == (string)Session["gstrLoginID"])
                {
                    iActionID = CitadDBAction.REJECT;
                }
            }
            if (iActionID != CitadDBAction.REJECT)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                subShowRecord(msgTable);
                mdlTBLTRANSACTIONMSG_ORG.Rollback();
                return;
            }
            try
            {
                msgTable.APPR_ID = (string)Session["gstrLoginID"];
                msgTable.PROCESS = (short)clsCommon.enumTransactionType.CHECKERBACKING;
                msgTable.MSG_REASON = clsCommon.fcnFomatContent(this.hidMsg_Reason.Value);
                // Applies the same status edit as fcnReturn: index 4 becomes '1' and the status
                // must be at least 15 characters long.
                msgTable.TRX_STATUS = msgTable.TRX_STATUS.Substring(0, 4) + "1" + msgTable.TRX_STATUS.Substring(5, 10);
                msgTable.E_SIGN = string.Empty;
                mdlTBLTRANSACTIONMSG_ORG.SaveOrUpdate(msgTable);
                mdlTBLTRANSACTIONMSG_ORG.Flush();

                string strMakeMessage = clsCommon.fcnMakeMessage(msgTable.ID);
                // The MAC is recomputed after the first flush, in the same order as in fcnReturn,
                // and saved by a second SaveOrUpdate and Flush.
                msgTable.MAC = clsCommon.fcnCreateMAC(strMakeMessage, msgTable.TRX_STATUS, (int)msgTable.PROCESS,
                    msgTable.APPR_IN_ID, msgTable.APPR_IN_TIME);
                mdlTBLTRANSACTIONMSG_ORG.SaveOrUpdate(msgTable);
                mdlTBLTRANSACTIONMSG_ORG.Flush();
                subShowRecord(msgTable);
                // Removes every TBLMESSAGE_QUEUE row for this key, passing the key as a parameter,
                // and commits through the session manager before the audit entry is written.
                NHibernateSession.Delete(" FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = ? ", i_strMSG_KEY, NHibernateUtil.String);
                NHibernateSessionManager.Instance.Commit();
                // The audit entry uses the DELETE_BY_CHECKER type, while the PROCESS value stored
                // on the row is CHECKERBACKING.
                clsCommon.fcnAudit(msgTable.ID, (long)msgTable.O_CI_ID, (string)Session["gstrLoginID"],
                    long.Parse(((int)clsCommon.enumTransactionType.DELETE_BY_CHECKER).ToString()),
                    ((string)Application["gstrCI_Date"]), msgTable.TRX_STATUS, msgTable.MAC, strMakeMessage, msgTable.MSG_REASON, "F", (long)msgTable.PROCESS,
                    msgTable.SERIAL_NO, msgTable.TRX_DATE, msgTable.TRX_TYPE);
                mdlTBLTRANSACTIONMSG_ORG.Commit();
            }
            catch (Exception ex)
            {
                mdlTBLTRANSACTIONMSG_ORG.Rollback();
                throw ex;
            }
        }
        #endregion
        /// <summary>
        /// Hiển thị giao dịch có khóa i_strMSG_KEY
        /// </summary>
        /// <param name="i_strMSG_KEY">Khóa giao dịch</param>
        private void subShowRecord(string i_strMSG_KEY)
        {
            // Trims the key and doubles any single quote before putting it into the query text.
            i_strMSG_KEY = i_strMSG_KEY.Trim();
            IList<TBLTRANSACTIONMSG_ORG> lstMsgTable = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString
                ("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "' ");
            // A missing row removes the key from the navigation list, shows Trxmsg4 and leaves the
            // form cleared.
            if (lstMsgTable.Count == 0)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                subUpdateUI(CitadDBAction.INPUT);
                return;
            }
            subShowRecord(lstMsgTable[0]);
        }
        /// <summary>
        /// Hiển thị giao dịch trên form
        /// </summary>
        /// <param name="tbltrx">Giao dịch cần hiển thị</param>
        private void subShowRecord(TBLTRANSACTIONMSG_ORG tbltrx)
        {
            try
            {
                // Clears every field first, so a field that the record below does not set cannot
                // keep a value from the previous record.
                subUpdateUI(CitadDBAction.INPUT);
                // A message of a service type the user may not handle is removed from the list and
                // reported with MORG100 plus its relation number; the form stays cleared.
                if (!fcnIsSERVICE_CODE(tbltrx.TRX_TYPE))
                {
                    objCITADSession.Remove(tbltrx.ID);
                    MessageBox1.Show(clsCommon.fcnGetMessage("MORG100") + tbltrx.RELATION_NO);
                    return;
                }
                // The shown message's ID is added to the session list, so a message found by
                // relation number can also be reached with Prev and Next.
                objCITADSession.Add(tbltrx.ID);
                // Selects the service entry whose value is TRX_TYPE; the switch further down reads
                // that entry's text.
                cboServ_Code.SelectedValue = tbltrx.TRX_TYPE;
                this.hidTrx_Type.Value = tbltrx.TRX_TYPE;
                this.txtRelation_No.Text = tbltrx.RELATION_NO;
                this.hidO_CI_ID.Value = tbltrx.O_CI_ID.ToString();
                CITAD.Data.TBLCI_LISTModule mdlTBLCI_LIST = new CITAD.Data.TBLCI_LISTModule();
                CITAD.Core.Domain.TBLCI_LIST ntable = mdlTBLCI_LIST.GetById(tbltrx.O_CI_ID.Value);
                this.txtOCI_Code.Text = ntable.CI_CODE;
                this.lblOCI_Name.Text = ntable.CI_NAME;
                // Appending "" turns null into an empty string, so this one test skips both null
                // and empty dates.
                if ((tbltrx.TRX_DATE + "") != "")
                {
                    hidTrx_Date.Value = tbltrx.TRX_DATE;
                    this.txtDate.Text = clsCommon.fcnShortDateExact(tbltrx.TRX_DATE).ToString("dd/MM/yyyy");
                }
                if ((tbltrx.CREATE_TIME + "") != "")
                {
                    this.txtTime.Text = clsCommon.fcnDateExact(tbltrx.CREATE_TIME).ToString("HH:mm:ss");
                }
                this.hidR_CI_ID.Value = tbltrx.R_CI_ID.ToString();
                CITAD.Data.TBLCI_LISTModule mdlTBLCI_LIST1 = new CITAD.Data.TBLCI_LISTModule();
                CITAD.Core.Domain.TBLCI_LIST ntable1 = mdlTBLCI_LIST1.GetById(tbltrx.R_CI_ID.Value);
                this.txtRCI_Code.Text = ntable1.CI_CODE;
                this.lblRCI_Name.Text = ntable1.CI_NAME;
                txtUser_ID.Text = (string)Session["gstrLoginID"];
                // The user shown depends on PROCESS: CONFIRM and CONFIRMBACKING show ORIG_ID,
                // SORTING and SORTINGBACKING show CONFIRM_ID, and every other value, including a
                // null PROCESS read as 0, shows APPR_ID. The login assigned just above is
                // therefore always replaced.
                switch ((CITAD.Common.clsCommon.enumTransactionType)tbltrx.PROCESS.GetValueOrDefault())
                {
                    case CITAD.Common.clsCommon.enumTransactionType.CONFIRM:
                    case CITAD.Common.clsCommon.enumTransactionType.CONFIRMBACKING:
                        txtUser_ID.Text = tbltrx.ORIG_ID;
                        break;
                    case CITAD.Common.clsCommon.enumTransactionType.SORTING:
                    case CITAD.Common.clsCommon.enumTransactionType.SORTINGBACKING:
                        txtUser_ID.Text = tbltrx.CONFIRM_ID;
                        break;
                    case CITAD.Common.clsCommon.enumTransactionType.DELETE_BY_ORG:
                    case CITAD.Common.clsCommon.enumTransactionType.APPROVE_BY_CHECKER:
                    case CITAD.Common.clsCommon.enumTransactionType.CHECKERBACKING:
                    case CITAD.Common.clsCommon.enumTransactionType.AUTO_DELETE_BY_SYSTEM:
                    case CITAD.Common.clsCommon.enumTransactionType.DELETE_BY_CHECKER:
                    default:
                        txtUser_ID.Text = tbltrx.APPR_ID;
                        break;
                }
                this.txtAmount.Text = CITAD.Common.clsCommon.fcnFomatAmount(tbltrx.AMOUNT);
                this.txtCurrency.Text = tbltrx.CURRENCY;
                this.txtSerial_No.Text = tbltrx.SERIAL_NO;
                if ((tbltrx.SD_TIME + "") != "")
                {
                    this.hidSD_Time.Value = tbltrx.SD_TIME;
                    this.txtDisplaySDTime.Text = clsCommon.fcnDateExact(tbltrx.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }
                this.hidTrx_Status.Value = tbltrx.TRX_STATUS;
                this.txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(tbltrx.ID, "TBLTRANSACTIONMSG_ORG");
                this.txtSD_Name.Text = tbltrx.SD_NAME;
                this.txtSD_Code.Text = tbltrx.SD_CODE;
                this.txtSD_ADDR.Text = tbltrx.SD_ADDR;
                this.txtSD_ACCNT.Text = tbltrx.SD_ACCNT;
                this.hidO_Indirect_ID.Value = tbltrx.O_INDIRECT_ID.ToString();
                CITAD.Data.TBLCI_LISTModule mdlTBLCI_LIST2 = new CITAD.Data.TBLCI_LISTModule();
                CITAD.Core.Domain.TBLCI_LIST ntable2 = mdlTBLCI_LIST2.GetById(tbltrx.O_INDIRECT_ID.Value);
                this.txtO_Indirect_Code.Text = ntable2.CI_CODE;
                this.lblO_Indirect_Name.Text = ntable2.CI_NAME;
                this.txtSD_Indentify.Text = tbltrx.SD_IDENTIFY;
                this.txtRV_Name.Text = tbltrx.RV_NAME;
                // Looks up RV_CODE as a bank CI_CODE; whether or not a bank is found, the code
                // shown comes from either the matched CI_CODE or the raw RV_CODE.
                if (tbltrx.RV_CODE != null)
                {
                    TBLCI_LISTModule mdlCI_LIST = new TBLCI_LISTModule();
                    IList<TBLCI_LIST> lstCI = mdlCI_LIST.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + tbltrx.RV_CODE.Replace("'", "''") + "'");
                    if (lstCI.Count > 0)
                    {
                        TBLCI_LIST tblCI = lstCI[0];
                        txtRV_Code.Text = tblCI.CI_CODE;
                    }
                    else
                    {
                        txtRV_Code.Text = tbltrx.RV_CODE;
                    }
                }
                this.txtRV_ADDR.Text = tbltrx.RV_ADDR;
                this.txtRV_ACCNT.Text = tbltrx.RV_ACCNT;
                this.hidR_Indirect_ID.Value = tbltrx.R_INDIRECT_ID.ToString();
                CITAD.Data.TBLCI_LISTModule mdlTBLCI_LIST3 = new CITAD.Data.TBLCI_LISTModule();
                CITAD.Core.Domain.TBLCI_LIST ntable3 = mdlTBLCI_LIST3.GetById(tbltrx.R_INDIRECT_ID.Value);
                this.txtR_Indirect_Code.Text = ntable3.CI_CODE;
                this.lblR_Indirect_Name.Text = ntable3.CI_NAME;
                this.txtRV_Indentify.Text = tbltrx.RV_IDENTIFY;
                this.txtTax_Code.Text = tbltrx.TAX_CODE;
                // Null REFERENCE is replaced with an empty string on the entity, so the Length,
                // Compare and Substring calls further down do not run on null.
                if (String.IsNullOrEmpty(tbltrx.REFERENCE))
                {
                    tbltrx.REFERENCE = "";
                }
                this.txtReference.Text = tbltrx.REFERENCE;
                this.hidReference.Value = tbltrx.REFERENCE;
                this.txtContent.Text = tbltrx.CONTENT;
                if ((tbltrx.OPERT1 + "") != "")
                {
                    this.txtOPRT1.Text = tbltrx.OPERT1;
                    this.lblDisplay_OP1.Text = CITAD.Common.clsCommon.fcnGetOperationName(tbltrx.OPERT1, 1);
                }
                if ((tbltrx.OPERT2 + "") != "")
                {
                    this.txtOPRT2.Text = tbltrx.OPERT2;
                    // OPERT2 is first looked up in TBLOPERATION2; when no row is found, the
                    // reference is read as fixed-position fields and shown in the interbank-market
                    // section.
                    TBLOPERATION2 tblOperation2 = new TBLOPERATION2Module().GetById(this.txtOPRT2.Text.Trim());
                    if (tblOperation2 == null)
                    {
                        // The raw reference is hidden from the general box because its parts
                        // appear in their own fields below.
                        this.txtReference.Text = "";
                        string refence = tbltrx.REFERENCE;
                        // Drops a leading VSDGOVBOND block of 25 characters, the 10-character
                        // prefix and 15 more, before parsing. The reference must therefore hold at
                        // least 10 characters for this test.
                        if (refence.Substring(0, 10) == "VSDGOVBOND")
                        {
                            refence = refence.Substring(25);
                        }
                        // The first 8 characters are read as DDMMYYYY and shown as DD/MM/YYYY;
                        // characters 8 to 12 are the rate, 13 to 16 the term, 17 and 18 the
                        // currency ID, and from 19 onward the valuable-paper ID.
                        string tradingDateString = refence.Substring(0, 8);
                        this.dtpTRX_Date.Text = tradingDateString.Substring(0, 2) + "/"
                                                + tradingDateString.Substring(2, 2)    + "/"
                                                + tradingDateString.Substring(4, 4);
                        TBLTRX_TYPEModule mdlTBLTRX_TYPE = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE tblTRX_TYPE = mdlTBLTRX_TYPE.GetById(tbltrx.OPERT2);
                        this.txtTrxType.Text = tblTRX_TYPE.ID;
                        // Here only "en-US" selects the English name and every other language
                        // selects NAME_V, whereas the combo loaders pick NAME_V only for "vi-VN".
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            this.lblTrxType.Text = tblTRX_TYPE.NAME_E;
                        }
                        else
                        {
                            this.lblTrxType.Text = tblTRX_TYPE.NAME_V;
                        }
                        
                        this.lblDisplay_OP2.Text = this.lblTrxType.Text;
                        this.txtLaiSuat.Text = refence.Substring(8, 5);
                        this.txtKyHan.Text = refence.Substring(13, 4);
                        TBLCURRENCYModule mdlTBLCURRENCY = new TBLCURRENCYModule();
                        TBLCURRENCY tblCurrency = mdlTBLCURRENCY.GetById(refence.Substring(17, 2));
                        this.txtCurrency2.Text = tblCurrency.ID;
                        this.lblCurrency.Text = tblCurrency.CURRENCY;

                        // Only transaction type "902" carries a valuable-paper ID after position
                        // 19, which is looked up in TBLVALUABLE_PAPERS.
                        if (tblTRX_TYPE.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule mdltblVALUABLE_PAPERS = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS tblVALUABLE_PAPERS = mdltblVALUABLE_PAPERS.GetById(refence.Substring(19, refence.Length - 19));
                            this.txtValuablePapers.Text = tblVALUABLE_PAPERS.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                this.lblValuablePapers.Text = tblVALUABLE_PAPERS.NAME_E;
                            }
                            else
                            {
                                this.lblValuablePapers.Text = tblVALUABLE_PAPERS.NAME_V;
                            }
                        }
                    }
                    else
                    {
                        // When OPERT2 is a known operation, only its name is shown and the
                        // reference is left in the general box.
                        this.lblDisplay_OP2.Text = tblOperation2.NAME;
                    }
                }
                if ((tbltrx.FEE_FLAG + "") != "")
                {
                    this.cboFee_Flag.SelectedValue = tbltrx.FEE_FLAG;
                }
                if ((tbltrx.FEE_CI_ID + "") != "")
                {
                    this.hidFeeCI_ID.Value = tbltrx.FEE_CI_ID.ToString();
                    CITAD.Data.TBLCI_LISTModule mdlTBLCI_LIST4 = new CITAD.Data.TBLCI_LISTModule();
                    CITAD.Core.Domain.TBLCI_LIST ntable4 = mdlTBLCI_LIST4.GetById(tbltrx.FEE_CI_ID.Value);
                    this.txtFeeCICode.Text = ntable4.CI_CODE;
                    this.lblFeeCIName.Text = ntable4.CI_NAME;
                }
                // The hidden fields receive the row's key, MAC, type, input type, signature and
                // process; the action buttons and the navigation read these on the next postback.
                this.hidMsg_Key.Value = tbltrx.ID;
                this.hidTAD_ID.Value = tbltrx.TAD_ID;
                this.hidMAC.Value = tbltrx.MAC;
                this.hidMsg_Type.Value = tbltrx.MSG_TYPE;
                this.hidInput_Type.Value = tbltrx.INPUT_TYPE;
                this.hidE_Sign.Value = tbltrx.E_SIGN;
                this.hidProcess.Value = tbltrx.PROCESS.ToString();
                // NHẬN DIỆN GIAO DỊCH GHI NỢ THU NSNN QUA NH THU
                switch (cboServ_Code.SelectedItem.Text.Substring(0,2))
                {
                    case "PA":
                    case "HP":
                        string sqlCmd = "" ;
                        sqlCmd += " FROM TBLPRE_AUTH_DEBITX ";
                        // For PA and HP messages, finds the linked pre-authorised debit by
                        // original date, serial and sending bank, doubling quotes in the string
                        // values and writing O_CI_ID unquoted as a number.
                        sqlCmd += " WHERE TRX_DATE_ORG = '" + (tbltrx.TRX_DATE + "").Replace("'", "''") + "' ";
                        sqlCmd += "     AND SERIAL_NO_ORG = '" + (tbltrx.SERIAL_NO + "").Replace("'", "''") + "' ";
                        sqlCmd += "     AND O_CI_ID_ORG = " + tbltrx.O_CI_ID ;
                        var lstmdlTBLPRE_AUTH_DEBITX = mdlTBLPRE_AUTH_DEBITX.GetByQueryString(sqlCmd);
                        if (lstmdlTBLPRE_AUTH_DEBITX.Count > 0)
                        {
                            TBLPRE_AUTH_DEBITX tblPRE_AUTH_DEBITX = lstmdlTBLPRE_AUTH_DEBITX[0];
                            var mdlTBLServiceList = mdlTBLSERVICE_LIST.GetById(tblPRE_AUTH_DEBITX.TRX_TYPE);

                            // The service code of the debit record sets the answer shown: LU and
                            // HU tick Reject, LA and HA tick Accept, and any other code leaves
                            // both radios unchanged.
                            switch (mdlTBLServiceList.SERV_CODE)
                            {
                                case "LU":
                                case "HU":
                                    this.rdbReject.Checked = true;
                                    this.rdbAccept.Checked = false;
                                    break;
                                case "LA":
                                case "HA":
                                    this.rdbAccept.Checked = true;
                                    this.rdbReject.Checked = false;
                                    break;
                                default:
                                    break;
                            }
                            this.txtReject_Reason.Text = tblPRE_AUTH_DEBITX.REJECT_REASON + "";
                            // The debit section appears only when a linked record was found; the
                            // INPUT reset at the start of this method hides it again for other
                            // messages.
                            this.fdsDebit.Visible = true;
                        }
                        break;
                    default:
                        break;
                }
                // Position in the navigation list, counted from 1; for example, the third of five
                // keys shows "3/5".
                this.lblTongSo.Text = (objCITADSession.IndexOf(tbltrx.ID) + 1).ToString() + "/" + objCITADSession.Count.ToString();
                // Starts at READONLY; only the branches below raise it. Approve is offered when
                // fcnIsApproval accepts the status; Reject is offered only when approval is not
                // possible, fcnIsReject accepts the status and APPR_ID equals the current login.
                CitadDBAction iActionID = CitadDBAction.READONLY;
                if (tbltrx.INPUT_TYPE == "C")
                {
                    // For input type "C", messages in SORTING follow this branch; messages in any
                    // other PROCESS go to the MAC-gated branch further down.
                    if (tbltrx.PROCESS == (short)clsCommon.enumTransactionType.SORTING)
                    {
                        if (!string.IsNullOrEmpty(tbltrx.EX_E_SIGN))
                        {
                            // Here a MAC mismatch only shows Trxmsg4, and not when ERR_STATUS is
                            // "11"; the approve and reject checks still run afterwards.
                            if (string.Compare(tbltrx.ERR_STATUS, "11") != 0 && !clsCommon.fcnCheckMAC(tbltrx))
                            {
                                MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                            }
                            if (clsCommon.fcnIsApproval(tbltrx.TRX_STATUS))
                            {
                                if (USE_ESIGN)
                                {
                                    // ESIGN_IS_APPROVE is stored as an int by
                                    // fcnInitESIGN_FUNCTION, so ToString gives "1" for a user
                                    // allowed to sign; other users get only Return.
                                    if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                                    {
                                        // Builds the content the client signs and places it in the
                                        // hidden field; fcnApprove later reads the signed form
                                        // from hidESIGN_CONTENT.
                                        hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(tbltrx.ID);
                                        iActionID = CitadDBAction.APPROVE;
                                    }
                                    else
                                    {
                                        iActionID = CitadDBAction.RETURN;
                                    }
                                }
                                else
                                {
                                    iActionID = CitadDBAction.APPROVE;
                                }
                            }
                            else
                            {
                                if (clsCommon.fcnIsReject((int)pPersonAs, tbltrx.TRX_STATUS) && tbltrx.APPR_ID == (string)Session["gstrLoginID"])
                                {
                                    iActionID = CitadDBAction.REJECT;
                                }
                            }
                        }
                        else
                        {
                            // Without EX_E_SIGN no MAC check is made in this branch, and the
                            // status alone decides between Approve, Return and Reject.
                            if (clsCommon.fcnIsApproval(tbltrx.TRX_STATUS))
                            {
                                if (USE_ESIGN)
                                {
                                    if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                                    {
                                        hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(tbltrx.ID);
                                        iActionID = CitadDBAction.APPROVE;
                                    }
                                    else
                                    {
                                        iActionID = CitadDBAction.RETURN;
                                    }
                                }
                                else
                                {
                                    iActionID = CitadDBAction.APPROVE;
                                }
                            }
                            else
                            {
                                if (clsCommon.fcnIsReject((int)pPersonAs, tbltrx.TRX_STATUS) && tbltrx.APPR_ID == (string)Session["gstrLoginID"])
                                {
                                    iActionID = CitadDBAction.REJECT;
                                }
                            }
                        }
                    }
                    else
                    {
                        // if giao dịch đc tạo mới, hủy ở phía KH nhập, ngân hàng dc phép hủy, duyệt giao dịch
                        if (!clsCommon.fcnCheckMAC(tbltrx))
                        {
                            MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                        }
                        else if (clsCommon.fcnIsApproval(tbltrx.TRX_STATUS))
                        {
                            if (USE_ESIGN)
                            {
                                if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                                {
                                    hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(tbltrx.ID);
                                    iActionID = CitadDBAction.APPROVE;
                                }
                                else
                                {
                                    iActionID = CitadDBAction.RETURN;
                                }
                            }
                            else
                            {
                                iActionID = CitadDBAction.APPROVE;
                            }
                        }
                        else
                        {
                            if (clsCommon.fcnIsReject((int)pPersonAs, tbltrx.TRX_STATUS) && tbltrx.APPR_ID == (string)Session["gstrLoginID"])
                            {
                                iActionID = CitadDBAction.REJECT;
                            }
                        }
                    }
                }
                else
                {
                    // giao dịch nhập gián tiếp
                    if (!clsCommon.fcnCheckMAC(tbltrx))
                    {
                        MessageBox1.Show(clsCommon.fcnGetMessage("Trxmsg4"));
                    }
                    else if (clsCommon.fcnIsApproval(tbltrx.TRX_STATUS))
                    {
                        if (USE_ESIGN)
                        {
                            if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                            {
                                hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(tbltrx.ID);
                                iActionID = CitadDBAction.APPROVE;
                            }
                            else
                            {
                                iActionID = CitadDBAction.RETURN;
                            }
                        }
                        else
                        {
                            iActionID = CitadDBAction.APPROVE;
                        }
                    }
                    else
                    {
                        if (clsCommon.fcnIsReject((int)pPersonAs, tbltrx.TRX_STATUS) && tbltrx.APPR_ID == (string)Session["gstrLoginID"])
                        {
                            iActionID = CitadDBAction.REJECT;
                        }
                    }
                }

                // Kiem tra so tien hop le hay khong
                if (!CitadRegex.IsInteger(tbltrx.AMOUNT))
                {
                    string strMsg = tbltrx.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG100") + ") " + tbltrx.AMOUNT;
                    MessageBox1.Show(strMsg, CITAD.Common.MessageBoxType.Error);
                    iActionID = CitadDBAction.READONLY;
                }
                //Neu thong tin cau truc khong hop le
                if (string.Compare(tbltrx.REFERENCE, "IBPSVST000") == 0)
                {
                    if (string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                    {
                        string strMsg = "Giao dịch không đúng cấu trúc.";
                        MessageBox1.Show(strMsg, CITAD.Common.MessageBoxType.Error);
                        iActionID = CitadDBAction.READONLY;
                    }
                    else
                    {
                        fdsKBNN.Visible = true;
                        fdsTPCP.Visible = false;
                        lblReference.Visible = false;
                        txtReference.Visible = false;
                        txtSD_TaxCode.Visible = true;
                        lblSD_TaxCode.Visible = true;
                        lblTax_Code.Visible = false;
                        txtTax_Code.Visible = false;
                        // Deserializes CONTENT_EX into a VST object and copies its fields into the
                        // tax section, which replaces the reference and receiver tax-code boxes.
                        CITAD.Common.VST objVST = clsCommon.DeserializeXMLToObject(tbltrx.CONTENT_EX);
                        this.txtSoThamCHieu.Text = objVST.STC;
                        this.txtSoCT.Text = objVST.SCT;
                        this.txtKyHieuCT.Text = objVST.KCT;
                        this.txtNNT.Text = clsCommon.subStringToDate(objVST.NNT);
                        this.cboLTH.SelectedValue = objVST.LTH;
                        this.txtTNT.Text = objVST.TNT;
                        this.txtDNT.Text = objVST.DNT;
                        this.txtCQT.Text = objVST.CQT;
                        this.txtTenCQT.Text = objVST.TCQ;
                        txtSD_TaxCode.Text = objVST.MST;
                        this.txtMaDBHC.Text = objVST.MDB;
                        // MDT values "01", PHI_LEPHI_BO_NGANH and "03" each tick one radio; any
                        // other value leaves all three unticked.
                        if (objVST.MDT != null && objVST.MDT != "")
                        {
                            if (objVST.MDT == "01")
                            {
                                this.rboNopNSNN.Checked = true;
                            }
                            if (objVST.MDT == PHI_LEPHI_BO_NGANH)
                            {
                                this.rboTKTamThu.Checked = true;
                            }
                            if (objVST.MDT == "03")
                            {
                                this.rboTKThuHoi.Checked = true;
                            }
                        }
                        
                        // When KLN is present, all four checkboxes are cleared and at most one is
                        // ticked, for codes "01", PHI_LEPHI_BO_NGANH, "03" or "04".
                        if (!string.IsNullOrEmpty(objVST.KLN))
                        {
                            this.chkKiemToanNN.Checked = false;
                            this.chkThanhTraTC.Checked = false;
                            this.chkThanhTraCP.Checked = false;
                            this.chkCQKhac.Checked = false;
                            if (objVST.KLN == "01")
                            {
                                this.chkKiemToanNN.Checked = true;
                            }
                            if (objVST.KLN == PHI_LEPHI_BO_NGANH)
                            {
                                this.chkThanhTraTC.Checked = true;
                            }
                            if (objVST.KLN == "03")
                            {
                                this.chkThanhTraCP.Checked = true;
                            }
                            if (objVST.KLN == "04")
                            {
                                this.chkCQKhac.Checked = true;
                            }

                        }
                        // Builds a six-column string table from the detail rows, formats each STN
                        // amount with fcnFomatAmount and keeps the table in ViewState under
                        // "CurrentTable".
                        if (objVST.VSTDs != null && objVST.VSTDs.Count > 0)
                        {
                            DataTable dt = new DataTable();
                            dt.Columns.Add(new DataColumn("txtSoThongBao", typeof(System.String)));
                            dt.Columns.Add(new DataColumn("txtNgayThongBao", typeof(System.String)));
                            dt.Columns.Add(new DataColumn("txtNoiDungVST", typeof(System.String)));
                            dt.Columns.Add(new DataColumn("txtSTN", typeof(System.String)));
                            dt.Columns.Add(new DataColumn("txtNDKCode", typeof(System.String)));
                            dt.Columns.Add(new DataColumn("txtMCHCode", typeof(System.String)));
                            foreach (CITAD.Common.VSTD vstd in objVST.VSTDs)
                            {
                                DataRow dr = dt.NewRow();
                                dr["txtSoThongBao"] = vstd.STK;
                                dr["txtNgayThongBao"] = vstd.NTK;
                                dr["txtNoiDungVST"] = vstd.NDN;
                                dr["txtNDKCode"] = vstd.MND;
                                dr["txtMCHCode"] = vstd.MCH;
                                string STN = CITAD.Common.clsCommon.fcnFomatAmount(vstd.STN);

                                dr["txtSTN"] = STN;
                                dt.Rows.Add(dr);
                            }

                            this.ViewState["CurrentTable"] = dt;
                            this.dgvMLNS.PageIndex = objVST.VSTDs.Count;
                            this.dgvMLNS.DataSource = dt;
                            this.dgvMLNS.DataBind();
                            //check is Phi
                            CBOLTH_SelectedChanged();

                        }


                    }
                }
                else
                {
                    // Longer references are split further: a VSDGOVBOND prefix switches to the
                    // government-bond section, where characters 10 to 19 are shown as the bond
                    // code, so such a reference needs at least 20 characters.
                    if (tbltrx.REFERENCE.Length > 10)
                    {
                        if (tbltrx.REFERENCE.ToString().StartsWith("VSDGOVBOND"))
                        {
                            lblReference.Visible = false;
                            txtReference.Visible = false;
                            fdsKBNN.Visible = false;
                            fdsTPCP.Visible = true;
                            txtGovBonds_Code.Text = tbltrx.REFERENCE.Substring(10, 10);
                        }
                        else
                        {
                            // Outside the structured reference, any CONTENT_EX counts as malformed
                            // and forces READONLY.
                            if (!string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                            {
                                string strMsg = "Giao dịch không đúng cấu trúc.";
                                MessageBox1.Show(strMsg, CITAD.Common.MessageBoxType.Error);
                                iActionID = CitadDBAction.READONLY;
                            }
                            lblReference.Visible = true;
                            txtReference.Visible = true;
                            lblTax_Code.Visible = true ;
                            txtTax_Code.Visible = true;
                            fdsKBNN.Visible = false;
                            fdsTPCP.Visible = false;
                        }
                    }
                    else
                    {
                        // References of 10 characters or fewer also hide the sender tax-code box
                        // that the structured layout uses; the longer non-bond branch above leaves
                        // that box as it was.
                        if (!string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                        {
                            string strMsg = "Giao dịch không đúng cấu trúc.";
                            MessageBox1.Show(strMsg, CITAD.Common.MessageBoxType.Error);
                            iActionID = CitadDBAction.READONLY;
                        }
                        fdsKBNN.Visible = false;
                        fdsTPCP.Visible = false;
                        lblReference.Visible = true;
                        txtReference.Visible = true;
                        txtSD_TaxCode.Visible = false;
                        lblSD_TaxCode.Visible = false;
                        lblTax_Code.Visible = true;
                        txtTax_Code.Visible = true;
                    }
                }
                // Button states are applied only after every check, so a later check can lower an
                // action chosen earlier; this call never uses INPUT, so the fields just filled are
                // kept.
                subUpdateUI(iActionID);
                // txtTrxType is filled only by the OPERT2 reference parsing, so the
                // interbank-market section appears only for those messages.
                if (string.IsNullOrEmpty(this.txtTrxType.Text.Trim()) == false)
                {
                    this.fdsInterbankMarket.Visible = true;
                }
                else
                {
                    this.fdsInterbankMarket.Visible = false;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.subShowRecord", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Hàm update giao diện tùy theo actionID người sử dụng có quyền thực hiện.
        /// </summary>
        /// <param name="actionID">actionID</param>
        private void subUpdateUI(CitadDBAction actionID)
        {
            try
            {
                switch (actionID)
                {
                    // Approve and Return are both enabled; Reject is disabled and hidden.
                    case CitadDBAction.APPROVE:
                        btnApprove.Enabled = true;
                        btnReturn.Enabled = true;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        ScriptManager1.SetFocus(btnApprove);
                        break;
                    // Only Return is usable; this is the state for e-signing users who are not
                    // allowed to sign approvals.
                    case CitadDBAction.RETURN:
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = true;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        ScriptManager1.SetFocus(btnReturn);
                        break;
                    // Only Reject is shown; Return is hidden as well as disabled.
                    case CitadDBAction.REJECT:
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = false;
                        btnReject.Enabled = true;
                        btnReject.Visible = true;
                        ScriptManager1.SetFocus(btnReject);
                        break;
                    // Clears the record fields and hidden identity, resets the counter to "0/N"
                    // and disables all actions. txtRelation_No, txtCurrency, the service combo,
                    // the fee combo and several tax-section fields are not cleared here.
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
                        txtAmount.Text = "";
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
                        txtSD_Indentify.Text = "";
                        txtRV_Code.Text = "";
                        txtRV_Name.Text = "";
                        txtRV_ADDR.Text = "";
                        txtRV_ACCNT.Text = "";
                        hidR_Indirect_ID.Value = "";
                        txtR_Indirect_Code.Text = "";
                        lblR_Indirect_Name.Text = "";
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
                        this.fdsInterbankMarket.Visible = false;
                        this.dtpTRX_Date.Text = "";
                        this.txtTrxType.Text = "";
                        this.lblTrxType.Text = "";
                        this.txtLaiSuat.Text = "";
                        this.txtKyHan.Text = "";
                        this.txtCurrency2.Text = "";
                        this.lblCurrency.Text = "";
                        this.txtValuablePapers.Text = "";
                        this.lblValuablePapers.Text = "";
                        this.fdsDebit.Visible = false;
                        lblTongSo.Text = "0/" + objCITADSession.Count.ToString();
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        // Resetting the tax type to the first entry needs cboLTH to be loaded,
                        // which Page_Load does through SubLoadCboTax before it first calls this
                        // method.
                        this.cboLTH.SelectedIndex = 0;
                        this.txtTNT.Text = "";
                        this.txtDNT.Text = "";
                        // Recomputes the grid columns for the reset tax type.
                        this.CBOLTH_SelectedChanged();
                        this.txtCQT.Text = "";
                        this.txtTenCQT.Text = "";
                        this.txtSD_TaxCode.Text = "";
                        ScriptManager1.SetFocus(txtRelation_No);
                        break;
                    // Leaves every field as it is and only disables the actions, so a message that
                    // cannot be acted on stays readable.
                    case CitadDBAction.READONLY:
                        btnApprove.Enabled = false;
                        btnReturn.Enabled = false;
                        btnReturn.Visible = true;
                        btnReject.Enabled = false;
                        btnReject.Visible = false;
                        ScriptManager1.SetFocus(txtRelation_No);
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.subUpdateUI", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Tải giao dịch dựa vào số tham khảo là RELATION_NO
        /// </summary>
        /// <param name="i_strRELATION_NO">Số tham khảo trên giao dịch</param>
        private void subGetTrxByRELATION_NO(string i_strRELATION_NO)
        {
            try
            {
                // A relation number that is empty after trimming does nothing at all.
                i_strRELATION_NO = i_strRELATION_NO.Trim();
                if (i_strRELATION_NO != "")
                {
                    TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
                    string strSql = " FROM TBLTRANSACTIONMSG_ORG ";
                    // The search is limited to the bank's own CI_ID and the current CI date from
                    // application state; only the relation number has its quotes doubled.
                    strSql += " WHERE O_CI_ID = " + ((string)Application["gstrCI_ID"]);
                    strSql += "   AND TRX_DATE = '" + ((string)Application["gstrCI_Date"]) + "' ";
                    strSql += "   AND RELATION_NO = '" + i_strRELATION_NO.Replace("'", "''") + "' ";
                    IList<TBLTRANSACTIONMSG_ORG> lstMsgTable = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strSql);
                    if (lstMsgTable.Count > 0)
                    {
                        // When several rows match, the first one returned is shown.
                        subShowRecord(lstMsgTable[0]);
                    }
                    else
                    {
                        // The form is cleared only if a record was on screen, and then the typed
                        // number is put back before the VMSG4 error is shown.
                        if (hidMsg_Key.Value.Length != 0)
                        {
                            subUpdateUI(CitadDBAction.INPUT);
                        }
                        this.txtRelation_No.Text = i_strRELATION_NO;
                        MessageBox1.Show(clsCommon.fcnGetMessage("VMSG4"), CITAD.Common.MessageBoxType.Error);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.subGetTrxByRELATION_NO", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Lấy giao dịch kế trên lưới kế tiếp dựa trên giá trị hidMsg_Key
        /// </summary>
        private void subNext()
        {
            try
            {
                // Moves to the key after the current one; when NextItem gives an empty string and
                // the list is not empty, it wraps to the first key.
                string strMsgKey_New = objCITADSession.NextItem(hidMsg_Key.Value.Trim());
                if ((strMsgKey_New.Length == 0) && (objCITADSession.Count > 0))
                {
                    strMsgKey_New = objCITADSession.Item(0);
                }
                if (strMsgKey_New.Length > 0)
                {
                    subShowRecord(strMsgKey_New);
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.subNext", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Lấy giao dịch tiếp trên lưới kế tiếp dựa trên giá trị hidMsg_Key
        /// </summary>
        private void subPrev()
        {
            try
            {
                // Moves to the key before the current one; its fallback is also the first key, not
                // the last.
                string strMsgKey_New = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim());
                if ((strMsgKey_New.Length == 0) && (objCITADSession.Count > 0))
                {
                    strMsgKey_New = objCITADSession.Item(0);
                }
                if (strMsgKey_New.Length > 0)
                {
                    subShowRecord(strMsgKey_New);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.subPrev", ex.Message);
                throw ex;
            }
        }
       
        private void SubLoadCboTax()
        {
            try
            {
                // Loads the tax types marked USED = 'U' in code order, shown as "CODE - name" and
                // built with the same database-specific concatenation as the service combo.
                this.cboLTH.Items.Clear();
                CITAD.Data.clsDAL objDAL = new CITAD.Data.clsDAL();
                string strNAME = ((string)Session["gstrLanguage"]).ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
                string strCode = "";
                if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    strCode = " SELECT CODE, CODE + ' - ' + " + strNAME + " AS TAX_CODE_NAME ";
                }
                else
                {
                    strCode = " SELECT CODE, CODE || ' - ' || " + strNAME + " AS TAX_CODE_NAME ";
                }
                strCode += " FROM TBLVST_TAX ";
                strCode += " WHERE USED = 'U'";
                strCode += " ORDER BY CODE ASC ";
                objDAL.fcnCheckConnection();
                DataSet dtCode = objDAL.fcnExecQuery(strCode);
                // If no table comes back, the combo is left empty after the Clear above.
                if (dtCode.Tables[0] == null)
                {
                    return;
                }
                this.cboLTH.DataSource = dtCode.Tables[0];
                this.cboLTH.DataValueField = "CODE";
                this.cboLTH.DataTextField = "TAX_CODE_NAME";
                this.cboLTH.DataBind();
            }
            catch (Exception e)
            {
                // Errors are only logged and not rethrown, so Page_Load goes on with an empty tax
                // combo.
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.SubLoadCboTax", e.Message);
            }
        }
        #endregion

        #region Events
        /// <summary>
        /// Hàm xử lý sự kiện khởi tạo trang page load
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // The message box needs the page's script manager before any code below can show a
                // message.
                MessageBox1.ScriptManager1 = this.ScriptManager1;
                objCITADSession = new CITADSession(C_arrID);
                USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";
                // On the first request, the e-sign setup runs first so that ESIGN_IS_APPROVE is in
                // session before subShowRecord reads it. The two combos are loaded before a record
                // is shown because subShowRecord selects in them and subUpdateUI sets the tax
                // combo's index.
                if (!Page.IsPostBack)
                {
                    if(USE_ESIGN)
                    {
                        fcnInitESIGN_FUNCTION();
                    }
                    subLoadCboServ_Code();
                    this.SubLoadCboTax();
                    if (objCITADSession.Count > 0)
                    {
                        // Shows the first key in the list, or clears the form when the list is
                        // empty.
                        subShowRecord(objCITADSession.Item(0));
                    }
                    else
                    {
                        subUpdateUI(CitadDBAction.INPUT);
                    }
                    // Writes the CI date and the version date into hidden fields for the client
                    // side.
                    hidCIDate.Value = ((string)Application["gstrCI_Date"]).ToString();
                    hidVersionDate.Value = clsCommon.fcnGetVER_DATE();
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.Page_Load", ex.Message);
                // Any failure during loading is logged and reported as MSG001, and the page is
                // still rendered.
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        /// <summary>
        /// Hàm xử lý sự kiện khởi tạo trang page preload
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int iMenuID = (int)CitadMenuID.KiemSoatLenhChuyenTien;
                // Wraps the menu list in commas so that only whole entries match; for example,
                // "3,15,150" becomes ",3,15,150,", which contains ",15," but not ",1,".
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strMenuAccess.Contains("," + iMenuID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception ex)
            {
                // Any error while reading access rights also sends the user to the default page.
                Response.Redirect("~/Default.aspx");
            }
        }
        /// <summary>
        /// Duyệt giao dịch
        /// </summary>
        protected void btnApprove_Click(object sender, EventArgs e)
        {
            // Acts only on a non-empty key from the hidden field that fcnIsAllowedKey accepts;
            // otherwise MORG46 is shown and nothing is written.
            if (hidMsg_Key.Value.Trim().Length > 0 && fcnIsAllowedKey(hidMsg_Key.Value.Trim()))
            {
                try
                {
                    fcnApprove(hidMsg_Key.Value.Trim());
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.btnApprove_Click", ex.Message);
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
                }
            }
            else
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MORG46"));
            }
        }
        /// <summary>
        /// Trả giao dịch
        /// </summary>
        protected void btnReturn_Click(object sender, EventArgs e)
        {
            // Same guard as Approve, with MORG49 when it fails; errors from fcnReturn are logged
            // and shown as MSG001.
            if (hidMsg_Key.Value.Trim().Length > 0 && fcnIsAllowedKey(hidMsg_Key.Value.Trim()))
            {
                try
                {
                    fcnReturn(hidMsg_Key.Value.Trim());
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.btnReturn_Click", ex.Message);
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
                }
            }
            else
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MORG49"));
            }
        }
        /// <summary>
        /// Hủy giao dịch
        /// </summary>
        protected void btnReject_Click(object sender, EventArgs e)
        {
            // Same guard with MORG51; fcnReject then re-checks the APPR_ID and status rules
            // against the stored row.
            if (hidMsg_Key.Value.Trim().Length > 0 && fcnIsAllowedKey(hidMsg_Key.Value.Trim()))
            {
                try
                {
                    fcnReject(hidMsg_Key.Value.Trim());
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.btnReject_Click", ex.Message);
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
                }
            }
            else
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MORG51"));
            }
        }
        /// <summary>
        /// Lấy giao dịch tiếp trên lưới
        /// </summary>
        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            try
            {
                // Errors are shown as MSG001 without being logged.
                subPrev();
            }
            catch (Exception ex)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }

        }
        /// <summary>
        /// Lấy giao dịch kế trên lưới
        /// </summary>
        protected void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                subNext();
            }
            catch (Exception ex)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));

            }
        }
        /// <summary>
        /// Đóng form
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            try
            {
                // The key list is disposed before leaving; passing false to Redirect lets the
                // request finish normally instead of ending it at once.
                objCITADSession.Dispose();
                Response.Redirect("frmApprove.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.btnClose_Click", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        /// <summary>
        /// Sự kiện thay đổi số trang
        /// </summary>
        protected void dgvMLNS_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            this.dgvMLNS.PageIndex = e.NewPageIndex;
        }

        /// <summary>
        /// Sự kiện nhấn nút Enter trên txRelation_No
        /// </summary>
        protected void txtRelation_No_TextChanged(object sender, EventArgs e)
        {
            try
            {
                // Handles a relation number typed into the box: a non-empty value starts a search
                // and an empty value clears the form.
                string strRELATION_NO = this.txtRelation_No.Text.Trim();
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
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.txtRelation_No_TextChanged", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        #endregion
        #region Multi Languages
        /// <summary>
        /// Khởi tạo ngôn ngữ cho Object
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                // Applies the session language to both the formatting and the resource culture
                // before the controls are built. An invalid culture name makes CultureInfo throw,
                // and that error is rethrown keeping only its message.
                if ((Session["gstrLanguage"]) != null)
                {
                    string strLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo arCulture = new System.Globalization.CultureInfo(strLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = arCulture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = arCulture;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion
        private void fcnInitESIGN_FUNCTION()
        {
            string USER_ID = (string)Session["gstrLoginID"];
            string CI_ID = (string)Application["gstrCI_ID"];
            string CI_DATE = (string)Application["gstrCI_Date"];
            // The result of fcnIsApprove_ESIGN is computed once per session and then reused for
            // every page and record.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int eResult = clsCommon.fcnIsApprove_ESIGN(USER_ID, CI_ID);
                Session["ESIGN_IS_APPROVE"] = eResult;
            }
            // Each code from -1 to -5 shows its own error message; any other value other than 1
            // shows none but still blocks approval below.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG275"), CITAD.Common.MessageBoxType.Error);                    
                    break;
                case -2:
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG276"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -3:
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG271"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -4:
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG272"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -5:
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG273"), CITAD.Common.MessageBoxType.Error);
                    break;
            }
            // A user not allowed to sign has the Approve button's client click cancelled, and no
            // signing script is registered.
            if(((int)Session["ESIGN_IS_APPROVE"]) != 1)
            {
                btnApprove.Attributes.Add("onclick", "return false");
                return;
            }
            // Registers the client object script from fcnGetIKEY_OBJECT and sends Approve clicks
            // to onBtnConfirm_Click.
            ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
            string initScript = "";
            btnApprove.Attributes.Add("onclick", "return onBtnConfirm_Click()");
            bool hasServCodePermission = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), (int)clsCommon.enumMenuID.KiemSoatLenhChuyenTien, "PV");
            // The signing script gets the client IDs of the two hidden e-sign fields, which lets
            // it read the content to sign and write back the signature; it also receives whether
            // the user has the "PV" service permission.
            initScript = clsCommon.fcnRegisterFunctionSIGN(USER_ID, CI_ID, CI_DATE, hidESIGN_MESSAGE.ClientID, hidESIGN_CONTENT.ClientID, hasServCodePermission);
            
            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", initScript);
        }
    }
}
