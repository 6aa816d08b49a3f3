/*
 * Code-behind for a Web Forms page whose shown part prepares the client side of a transfer-order
 * form and fills its service list. fcnInitClientEvent binds browser script calls to inputs and
 * buttons and sets the character filters on the filtered text boxes, choosing the reference-number
 * filter from an environment setting. It also registers a startup block of script globals that
 * holds localized messages and operation names. subLoadCboServ_Code reads the login ID and
 * language from Session, builds a SQL query limited to the user's permitted transaction types and
 * binds the result to cboServ_Code. Both methods write the exception message to the log file and
 * rethrow, so a failure still reaches the caller.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Collections.Generic;

using CITAD.Common;
using CITAD.Core;
using CITAD.Data;
using BRIVANEX.PREFIX;
using CITAD.MaHoa;

namespace CITAD.Modules.TaoLenhChuyenTien.Web
{
    public partial class frmDetailOrg : System.Web.UI.Page
    {
        private const string C_arrID = "arrID_TAOLENHCHUYENTIEN";
        private const string C_RelationNo = "RELATION_NO_TAOLENHCHUYENTIEN";

        /* Values for cboSERV_Code */
        private const string C_ARR_SERV_CODE = "'LF','HF','HP','PA','HN','PN'";

        private const string PHI_LEPHI_BO_NGANH = "02";
        private const string KHOAN_THU_HAI_QUAN = "04";
        private const string TAX_CODE_DEFAULT = "";

        /// <summary>
        /// Each protected field is bound by ASP.NET to the markup control whose ID matches its
        /// name, so renaming a field without renaming the control leaves the field null at run
        /// time.
        /// </summary>
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel5;
        protected CheckBox chkInterbankMarket;
        protected CheckBox chkKBNN;
        protected CheckBox chkTPCP;
        protected Label lblRelation_No;
        protected TextBox txtRelation_No;
        protected Label Label1;
        protected Label lblServ_Code;
        protected DropDownList cboServ_Code;
        protected Label Label2;
        protected Label lblO_CI_ID;
        protected TextBox txtOCI_Code;
        protected Label lblOCI_Name;
        protected Label lblDate;
        protected TextBox txtDate;
        protected TextBox txtTime;
        protected Label lblRCI_ID;
        protected TextBox txtRCI_Code;
        protected Label Label3;
        protected Label lblRCI_Name;
        protected Label lblUser_ID;
        protected TextBox txtUser_ID;
        protected Label lblAmount;
        protected TextBox txtAmount;
        protected Label Label4;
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
        protected Label Label5;
        protected Label lblSD_ADDR;
        protected TextBox txtSD_ADDR;
        protected Label lblSD_ACCNT;
        protected TextBox txtSD_ACCNT;
        protected Label Label7;
        protected Label lblSD_Code;
        protected TextBox txtSD_Code;
        protected Label lblO_Indirect;
        protected TextBox txtO_Indirect_Code;
        protected Label Label15;
        protected Label lblO_Indirect_Name;
        protected HtmlGenericControl fdsTPCP;
        protected Label lblGovBonds_Code;
        protected TextBox txtGovBonds_Code;
        protected Label Label18;
        protected Label GroupBox2;
        protected Label lblRV_Name;
        protected TextBox txtRV_Name;
        protected Label Label6;
        protected Label lblRV_ADDR;
        protected TextBox txtRV_ADDR;
        protected Label lblRV_ACCNT;
        protected TextBox txtRV_ACCNT;
        protected Label Label8;
        protected Label lblRV_Code;
        protected TextBox txtRV_Code;
        protected Label lblMaKH;
        protected Label lblRV_Code_Name;
        protected Label lblR_Indirect_ID;
        protected TextBox txtR_Indirect_Code;
        protected Label Label14;
        protected Label lblR_Indirect_Name;
        protected Label lblTax_Code;
        protected TextBox txtTax_Code;
        protected Label lblReference;
        protected TextBox txtReference;
        protected Label lblContent;
        protected TextBox txtContent;
        protected Label Label9;
        protected HtmlGenericControl fdsInterbankMarket;
        protected Label lblLNH;
        protected Label lblNgayGiaoDich;
        protected TextBox dtpTRX_Date;
        protected AjaxControlToolkit.MaskedEditExtender mee;
        protected AjaxControlToolkit.MaskedEditValidator MaskedEditValidator5;
        protected Label lblLoaiGiaoDich;
        protected TextBox txtTrxType;
        protected Label lblTrxType;
        protected Label lblLaiSuat;
        protected TextBox txtLaiSuat;
        protected Label lblNam;
        protected AjaxControlToolkit.MaskedEditExtender meeLaiSuat;
        protected AjaxControlToolkit.MaskedEditValidator MaskedEditValidator1;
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
        protected Label Label21;
        protected Label lblKyHieuCT;
        protected TextBox txtKyHieuCT;
        protected Label Label20;
        protected Label Label10;
        protected TextBox txtTNT;
        protected Label Label12;
        protected Label Label16;
        protected TextBox txtDNT;
        protected Label Label17;
        protected Label lblSD_TaxCode;
        protected TextBox txtSD_TaxCode;
        protected Label lblValidSD_TaxCode;
        protected Label lblDBHC;
        protected TextBox txtMaDBHC;
        protected Label Label22;
        protected Label lblErrDBHC;
        protected Label lblTitleCQT;
        protected TextBox txtCQT;
        protected Label lblValidCQT;
        protected Label lblTenCQT;
        protected TextBox txtTenCQT;
        protected Label lblValidTenCQT;
        protected Label lblNNT;
        protected TextBox txtNNT;
        protected Label lb;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected AjaxControlToolkit.MaskedEditValidator MaskedEditValidator2;
        protected Label lblLTH;
        protected DropDownList cboLTH;
        protected Label Label19;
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
        protected Button btnAddRow;
        protected Label lblOPRT1;
        protected TextBox txtOPRT1;
        protected Label lblDisplay_OP1;
        protected Label lblOPRT2;
        protected TextBox txtOPRT2;
        protected Label Label11;
        protected Label lblDisplay_OP2;
        protected Label lblFee_Flag;
        protected DropDownList cboFee_Flag;
        protected Label lblFeeCI;
        protected TextBox txtFeeCICode;
        protected Label Label13;
        protected Label lblFeeCIName;
        protected HtmlGenericControl fdsDebit;
        protected Label lblDebit;
        protected RadioButton rdbAccept;
        protected RadioButton rdbReject;
        protected TextBox txtReject_Reason;
        protected Label lblReqField;
        protected Button btnNew;
        protected Button btnSave;
        protected Button btnDelete;
        protected Button btnPrevios;
        protected Button btnNext;
        protected Button btnClose;
        protected Label lblCount;
        protected Label lblTongSo;
        protected Button btnImport;
        protected Label lblRV_Indentify;
        protected TextBox txtRV_Indentify;
        protected Label lblSD_Indentify;
        protected TextBox txtSD_Indentify;
        protected HiddenField hidMsg_Key;
        protected HiddenField hidMAC;
        protected HiddenField hidO_CI_ID;
        protected HiddenField hidR_CI_ID;
        protected HiddenField hidO_Indirect_ID;
        protected HiddenField hidRV_Code_ID;
        protected HiddenField hidR_Indirect_ID;
        protected HiddenField hidFeeCI_ID;
        protected HiddenField hidlblRCI_Name;
        protected HiddenField hidlblO_Indirect_Name;
        protected HiddenField hidlblRV_Code_Name;
        protected HiddenField hidlblR_Indirect_Name;
        protected HiddenField hidlblFeeCIName;
        protected HiddenField hidlblDisplay_OP1;
        protected HiddenField hidlblDisplay_OP2;
        protected HiddenField hidlblTrxType;
        protected HiddenField hidlblValuablePapers;
        protected HiddenField hidlblCurrency;
        protected HiddenField hidFocusControlName;
        protected HiddenField hidlblCQT;
        protected HiddenField hidlblMCH;
        protected HiddenField hidlblXNK;
        protected HiddenField hidCIDate;
        protected HiddenField hidVersionDate;
        protected HiddenField hidLTHCode;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender2;
        /// <summary>
        /// The filter on txtRelation_No is not fixed in markup: fcnInitClientEvent sets its
        /// ValidChars at run time from the RELATION_NO_FORMAT environment setting.
        /// </summary>
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbRelation_No;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbRCI_Code;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbO_Indirect_Code;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbR_Indirect_Code;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbFeeCICode;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbCQT;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbSD_Name;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbRV_Name;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbSD_ADDR;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbRV_ADDR;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbSD_Indentify;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbRV_Indentify;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbSD_ACCNT;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbRV_ACCNT;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbSD_Code;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbRV_Code;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbTax_Code;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbReference;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbContent;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbOPRT1;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbOPRT2;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbTrxType;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbCurrency;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbValuablePapers;
        protected AjaxControlToolkit.FilteredTextBoxExtender ftbKyHan;
        protected CITAD.Controls.MessageBox MessageBox1;
        protected HiddenField hidButtonName;
        protected HiddenField F_cboServ_Code;
        protected HiddenField F_txtRCI_Code;
        protected HiddenField F_txtAmount;
        protected HiddenField F_txtSD_Name;
        protected HiddenField F_txtSD_ADDR;
        protected HiddenField F_txtSD_ACCNT;
        protected HiddenField F_txtO_Indirect_Code;
        protected HiddenField F_txtSD_Indentify;
        protected HiddenField F_txtSD_Code;
        protected HiddenField F_txtRV_Name;
        protected HiddenField F_txtRV_ADDR;
        protected HiddenField F_txtRV_ACCNT;
        protected HiddenField F_txtR_Indirect_Code;
        protected HiddenField F_txtRV_Indentify;
        protected HiddenField F_txtRV_Code;
        protected HiddenField F_txtTax_Code;
        protected HiddenField F_txtReference;
        protected HiddenField F_txtContent;
        protected HiddenField F_txtOPRT1;
        protected HiddenField F_txtOPRT2;
        protected HiddenField F_cboFee_Flag;
        protected HiddenField F_txtFeeCICode;
        protected HiddenField F_Old_txtOPRT2;
        protected HiddenField F_Old_lblOPRT2;
        protected HiddenField hdf_txtReference;
        protected HiddenField hdf_dtpTRX_Date;
        protected HiddenField hdf_txtTrxType;
        protected HiddenField hdf_lblTrxType;
        protected HiddenField hdf_txtLaiSuat;
        protected HiddenField hdf_txtKyHan;
        protected HiddenField hdf_txtCurrency2;
        protected HiddenField hdf_lblCurrency;
        protected HiddenField hdf_txtValuablePapers;
        protected HiddenField hdf_lblValuablePapers;
        protected HiddenField hdf_txtCQT;
        protected HiddenField F_txtCQT;
        /// <summary>
        /// Each RequiredFieldValidator is paired with a ValidatorCalloutExtender that shows that
        /// validator's message as a popup beside the field rather than as inline text.
        /// </summary>
        protected RequiredFieldValidator rfvRelation_No;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceRelation_No;
        protected RequiredFieldValidator rfvServ_Code;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceServ_Code;
        protected RequiredFieldValidator rfvRCI_Code;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceRCI_Code;
        protected RequiredFieldValidator rfvAmount;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceAmount;
        protected RequiredFieldValidator rfvSD_Name;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceSD_Name;
        protected RequiredFieldValidator rfvSD_ACCNT;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceSD_ACCNT;
        protected RequiredFieldValidator rfvO_Indirect_Code;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceO_Indirect_Code;
        protected RequiredFieldValidator rfvRV_Name;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceRV_Name;
        protected RequiredFieldValidator rfvRV_ACCNT;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceRV_ACCNT;
        protected RequiredFieldValidator rfvR_Indirect_Code;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceR_Indirect_Code;
        protected RequiredFieldValidator rfvContent;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceContent;
        protected RequiredFieldValidator rfvOPRT1;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceOPRT1;
        protected RequiredFieldValidator rfvOPRT2;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceOPRT2;
        protected RequiredFieldValidator rfvFee_Flag;
        protected AjaxControlToolkit.ValidatorCalloutExtender vceFee_Flag;
        protected RequiredFieldValidator rfvFeeCICode;
        protected AjaxControlToolkit.ValidatorCalloutExtender cveFeeCICode;
        protected RequiredFieldValidator rfvValidCQT;
        protected RequiredFieldValidator rfvValidTenCQT;

        #region event handler
        
        
        private CITAD.Common.PersonAs pPersonAs;
        private CITAD.Common.CITADSession objCITADSession;

        #region fcnInitClientEvent

        /// <summary>
        /// Attaches client handlers and input filters to the form controls and emits the script
        /// globals those handlers use. Each attribute key (onkeydown, onblur, onkeyup, onclick,
        /// onchange) is added at most once per control, because adding the same key again would
        /// replace the earlier handler.
        /// </summary>
        private void fcnInitClientEvent()
        {
            /* Attributes forControl */
            try
            {
                txtRelation_No.Attributes.Add("onblur", "javascript:onTxtRelation_No_blur();");
                // The onclick returns the result of confirm, so choosing Cancel in the dialog
                // stops the delete postback. The dialog text comes from clsCommon.fcnGetMessage
                // using the message key.
                btnDelete.Attributes.Add("onclick", "javascript:return confirm('" + clsCommon.fcnGetMessage("MSRPC1") + "');");

                /* Show CI List */
                txtRCI_Code.Attributes.Add("onkeydown", "javascript:fcnShowCIList('" + txtRCI_Code.ClientID + "');");
                // The pattern here repeats for each code box: onkeydown opens a pick list and
                // onblur looks up the typed code. ClientID is passed instead of the server ID
                // because the rendered element ID can differ when the control sits inside a naming
                // container such as an UpdatePanel.
                txtRCI_Code.Attributes.Add("onblur", "javascript:fcnShowCIListOnChange('" + txtRCI_Code.ClientID + "');");

                /* chuyển tiền đi */
                txtO_Indirect_Code.Attributes.Add("onkeydown", "javascript:fcnShowCIList('" + txtO_Indirect_Code.ClientID + "');");
                txtO_Indirect_Code.Attributes.Add("onblur", "javascript:fcnShowCIListOnChange('" + txtO_Indirect_Code.ClientID + "');");
                txtRV_Code.Attributes.Add("onkeydown", "javascript:fcnShowCIList('" + txtRV_Code.ClientID + "');");
                txtRV_Code.Attributes.Add("onblur", "javascript:fcnShowCIListOnChange('" + txtRV_Code.ClientID + "');");
                /* chuyển tiền đến */
                txtR_Indirect_Code.Attributes.Add("onkeydown", "javascript:fcnShowCIList('" + txtR_Indirect_Code.ClientID + "');");
                txtR_Indirect_Code.Attributes.Add("onblur", "javascript:fcnShowCIListOnChange('" + txtR_Indirect_Code.ClientID + "');");

                /* Phí */
                txtFeeCICode.Attributes.Add("onkeydown", "javascript:fcnShowCIList('" + txtFeeCICode.ClientID + "');");
                txtFeeCICode.Attributes.Add("onblur", "javascript:fcnShowCIListOnChange('" + txtFeeCICode.ClientID + "');");

                /* Nội dung thanh toán */
                txtOPRT2.Attributes.Add("onkeydown", "javascript:fcnShowOPList('" + txtOPRT2.ClientID + "');");
                // txtOPRT2 also gets an onkeyup handler further down. It therefore has three
                // separate handlers: the list on keydown, the lookup on blur and the common key-up
                // routine on keyup.
                txtOPRT2.Attributes.Add("onblur", "javascript:fcnShowOprt2();");

                /* Thông tin về TPCP - Loại GD */
                txtTrxType.Attributes.Add("onkeydown", "javascript:fcnShowTrxTypeList('" + txtTrxType.ClientID + "');");
                // The government-bond fields (transaction type, currency, paper type) each follow
                // the same keydown-list and blur-lookup pairing, but each blur call takes no
                // ClientID argument.
                txtTrxType.Attributes.Add("onblur", "javascript:fcnShowTrxType();");

                /* Thông tin về TPCP - Loại tiền */
                txtCurrency2.Attributes.Add("onkeydown", "javascript:fcnShowCurrencyList('" + txtCurrency2.ClientID + "');");
                txtCurrency2.Attributes.Add("onblur", "javascript:fcnShowCurrency();");

                /* Thông tin về TPCP - Loại giao dịch chứng khoán */
                txtValuablePapers.Attributes.Add("onkeydown", "javascript:fcnShowValuablePapersList('" + txtValuablePapers.ClientID + "');");
                txtValuablePapers.Attributes.Add("onblur", "javascript:fcnShowValuablePapers();");

                /* Thông tin danh cho KBNN */
                txtCQT.Attributes.Add("onkeydown", "javascript:fcnShowCQTList('" + txtCQT.ClientID + "');");
                txtCQT.Attributes.Add("onblur", "javascript:fcnShowCQT();");

                /* Đơn vị hành chính */
                txtMaDBHC.Attributes.Add("onkeydown", "javascript:fcnShowDBHCList('" + txtMaDBHC.ClientID + "');");
                // The administrative-unit code box uses the same pairing as the tax-office box
                // above it.
                txtMaDBHC.Attributes.Add("onblur", "javascript:fcnShowDBHC();");

                /* Khi thay đổi nội dung thì gọi javascript fcnKyHanOnblur() */
                txtKyHan.Attributes.Add("onblur", "javascript:fcnKyHanOnblur();");

                /* Khi thay đổi nội dung thì gọi javascript */
                txtReference.Attributes.Add("onkeyup", "javascript:onKeyUpCommon('refer');");
                // onKeyUpCommon receives a tag ('refer' or 'oprt') instead of a control ID, so one
                // client routine serves both the reference box and the payment-content box.
                txtOPRT2.Attributes.Add("onkeyup", "javascript:onKeyUpCommon('oprt');");

                /* Button */
                btnNew.Attributes.Add("onclick", "return checkFormChange(this);");
                // Each of New, Next, Previous and Close returns the result of
                // checkFormChange(this). A false result cancels that button's postback, and
                // passing this lets the script tell which button was pressed. btnSave and
                // btnDelete do not go through this check.
                btnNext.Attributes.Add("onclick", "return checkFormChange(this);");
                btnPrevios.Attributes.Add("onclick", "return checkFormChange(this);");
                btnClose.Attributes.Add("onclick", "return checkFormChange(this);");


                // The comparison is an exact, case-sensitive string match. Only the value "N"
                // restricts the reference number to digits, while any other value, including a
                // missing setting, allows letters, digits, '-' and '_'. For example, "AB-12" is
                // filtered out under "N" and accepted otherwise.
                if (clsCommon.fcnGetENVControl("RELATION_NO_FORMAT") == "N")
                {
                    ftbRelation_No.ValidChars = "0123456789";
                    // The regex attribute is rendered as a custom attribute on the input. It is a
                    // single-character pattern that matches the same set as ValidChars, so the two
                    // must be changed together.
                    txtRelation_No.Attributes.Add("regex", @"\d");
                }
                else
                {
                    ftbRelation_No.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ-_";
                    txtRelation_No.Attributes.Add("regex", @"[-_a-zA-Z0-9]");
                }

                // For names, addresses and identity fields only '#' is blocked, and every other
                // character, including accented letters, stays allowed.
                ftbSD_Name.InvalidChars = "#";
                ftbRV_Name.InvalidChars = "#";
                ftbSD_ADDR.InvalidChars = "#";
                ftbRV_ADDR.InvalidChars = "#";
                ftbSD_Indentify.InvalidChars = "#";
                ftbRV_Indentify.InvalidChars = "#";

                // The reference and payment-content boxes block '#' in the same way.
                ftbReference.InvalidChars = "#";
                ftbContent.InvalidChars = "#";

                // The code boxes instead use an allow-list of ASCII letters, digits, space and - _
                // . , ( ). Any accented or other non-ASCII character is dropped as it is typed.
                ftbRCI_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbO_Indirect_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbR_Indirect_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbFeeCICode.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";

                /* Số tài khoản KH chuyển - KH nhận | Mã KH chuyển - KH nhận */
                ftbSD_ACCNT.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbRV_ACCNT.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbSD_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbRV_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                ftbTax_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";

                //=Tiếp nhận hàm JS=
                cboServ_Code.Attributes.Add("onchange", "javascript:onCboTRX_TYPEChange();");

                //=Client Script=
                string strScript =
                @"
                <script>
                    var MSG900 = '" + CITAD.Common.clsCommon.fcnGetMessage("MSG900") + @"';
                    var BASE_URL = '" + clsCommon.GetBaseURL(Request) + @"';
                    var opDEBIT = '31';
                    var opCREDIT = '30';
                    var opDEBITname = '" + CITAD.Common.clsCommon.fcnGetOperationName("31", 1) + @"';
                    var opCREDITname = '" + CITAD.Common.clsCommon.fcnGetOperationName("30", 1) + @"';
                    var Vmsg32 = '" + clsCommon.fcnGetMessage("Vmsg32") + @"';
                </script>
                ";

                // RegisterStartupScript with this type-and-key overload does not add script tags,
                // which is why the string contains its own script element. The block is rendered
                // at the end of the form, so the globals exist before later script runs. If the
                // same type and key are registered again in the same request, only the first
                // registration is kept. The message and name values are placed straight into
                // single-quoted script literals.
                ClientScript.RegisterStartupScript(this.Page.GetType(), "CboTRX_TYPEChange", strScript);

            }
            catch (Exception objEx)
            {
                // Only the exception message is logged, under the qualified method name. The
                // exception is then rethrown so the page's error handling still sees the failure.
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnInitClientEvent", objEx.Message);
                throw objEx;
            }
        }

        #endregion

        #region subLoadCboS

        /// <summary>
        /// Fills cboServ_Code with the services whose code is in C_ARR_SERV_CODE and whose
        /// transaction type the logged-in user may access on this menu. Each item's value is
        /// TRX_TYPE and its text is "SERV_CODE - name", in the session language.
        /// </summary>
        private void subLoadCboServ_Code()
        {
            try
            {
                clsDAL objDAL = new clsDAL();

                // The access list arrives comma-separated. Single quotes are doubled first, and
                // then each comma becomes ',' so that the outer quotes added to the IN clause
                // below close the list. For example, "A,B" becomes A','B and ends up as IN
                // ('A','B'). The cast requires gstrLoginID to be a string or null.
                string strTRX_TYPE = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)CitadMenuID.TaoLenhChuyenTien).Replace("'", "''").Replace(",", "','");
                // The comparison is exact: only "vi-VN" selects NAME_V, and any other language
                // selects NAME_E. A missing gstrLanguage entry makes ToString throw, and that
                // exception is logged and rethrown by the catch below.
                string strNameField = Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E";

                string strSQL = "";
                // The two branches differ only in the string-concatenation operator: '+' for SQL
                // Server and '||' for other database types. Both produce text such as "CODE -
                // Name" in the SERV_CODE_NAME column.
                if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                    strSQL = " SELECT TRX_TYPE, SERV_CODE + ' - ' + " + strNameField + " AS SERV_CODE_NAME ";
                else
                    strSQL = " SELECT TRX_TYPE, SERV_CODE || ' - ' || " + strNameField + " AS SERV_CODE_NAME ";
                strSQL += " FROM TBLSERVICE_LIST ";
                // C_ARR_SERV_CODE already holds quoted, comma-separated literals, so it is
                // inserted without further quoting. Changing the service set means editing that
                // constant in the same quoted form.
                strSQL += " WHERE SERV_CODE IN (" + C_ARR_SERV_CODE + ") ";
                strSQL += " AND TRX_TYPE IN ('" + strTRX_TYPE + "') ";
                // Items appear sorted by service code, and the first row becomes the default
                // selection after binding.
                strSQL += " ORDER BY SERV_CODE ASC ";

                // fcnExecQuery returns a DataSet. With no DataMember set, the list binds to the
                // DataSet's first table.
                DataSet ds = objDAL.fcnExecQuery(strSQL);

                // Clearing first ensures the list holds only the rows of this query, even if it is
                // reloaded on a later request.
                cboServ_Code.Items.Clear();

                cboServ_Code.DataSource = ds;
                // The value field is TRX_TYPE, so code that reads SelectedValue gets a transaction
                // type. The service code is available only inside the display text.
                cboServ_Code.DataValueField = "TRX_TYPE";
                cboServ_Code.DataTextField = "SERV_CODE_NAME";
                cboServ_Code.DataBind();



            }
            catch (Exception objEx)
            {
                // The catch follows the same log-and-rethrow pattern as fcnInitClientEvent,
                // logging under this method's qualified name.
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.subLoadCboServ_Code", objEx.Message);
                throw objEx;
            }
        }

        #endregion

        #endregion

    }
}
