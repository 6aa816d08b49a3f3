/*
 * Validates the order-transfer form in a single pass. fcnValidForm adds every failing check's
 * message to o_arrErr rather than stopping at the first one, and records in hidFocusControlName
 * the ClientID of the first failing control that sets focus. Along the way it rewrites controls:
 * it trims text, resolves typed bank codes into hidden IDs and names, strips amount separators,
 * and pads the interbank rate and term. These normalized controls are the same ones fcnUpdate
 * later reads when it builds the record. The checks run in sections: relation number, service,
 * banks, amount, parties, other fields, interbank-market data, government bonds, KBNN accounts and
 * state-budget collection with its MLNS grid. It returns true only when no messages were added;
 * exceptions are logged and rethrown.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls.WebParts;
using System.Collections;
using System.Web.UI.HtmlControls;
using System.Collections.Generic;
using System.Globalization;
using System.Web.UI.WebControls;

using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

using System.Text.RegularExpressions;

using CITAD.MaHoa;

namespace CITAD.Modules.TaoLenhChuyenTien.Web
{
    public partial class frmDetailOrg : System.Web.UI.Page
    {
        /// <summary>
        /// The out list is always assigned before any check runs. The result is simply whether that
        /// list is still empty at the end.
        /// </summary>
        private bool fcnValidForm(out ArrayList o_arrErr)
        {
            try
            {
                // One CI list module serves every bank lookup in the method.
                TBLCI_LISTModule cCI_LISTModule = new TBLCI_LISTModule();

                // Cleared so that the first failing check below sets the focus. Every later check
                // writes it only while it is still empty, although some checks add a message
                // without setting focus.
                hidFocusControlName.Value = "";

                o_arrErr = new ArrayList();

                #region "Kiem tra mã giao dịch"
                // The trimmed relation number is written back, so later length checks and the
                // saved record use it.
                this.txtRelation_No.Text = this.txtRelation_No.Text.Trim();
                if (txtRelation_No.Text.Trim() == string.Empty)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Vmsg32"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtRelation_No.ClientID;
                }
                else if (txtRelation_No.Text.Trim().Length > 40)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG09"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtRelation_No.ClientID;
                }
                else
                {
                    string strRelation_No = this.txtRelation_No.Text.Trim();

                    // If the environment control RELATION_NO_FORMAT is "N", the relation number
                    // must be a whole number (MSG515). Any other setting requires
                    // CitadRegex.IsAlphaNumericEx to pass (MSG516).
                    if (clsCommon.fcnGetENVControl("RELATION_NO_FORMAT") == "N")
                    {
                        if (!CitadRegex.IsWholeNumber(strRelation_No))
                        {
                            o_arrErr.Add(clsCommon.fcnGetMessage("MSG515"));
                            if (hidFocusControlName.Value == "")
                                hidFocusControlName.Value = txtRelation_No.ClientID;
                        }
                    }
                    else if (!CitadRegex.IsAlphaNumericEx(strRelation_No))
                    {
                        o_arrErr.Add(clsCommon.fcnGetMessage("MSG516"));
                        if (hidFocusControlName.Value == "")
                            hidFocusControlName.Value = txtRelation_No.ClientID;
                    }
                }
                #endregion

                #region "Kiểm tra SERVICE_CODE"
                if (cboServ_Code.SelectedIndex < 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG07"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = cboServ_Code.ClientID;
                }
                else
                {
                    // Xác định bắt đầu là LNH hay TC
                    string v_strStrBeginService = cboServ_Code.SelectedItem.Text.Substring(0, 2);
                    // Gán giá trị cho txtOPRT1
                    switch (v_strStrBeginService)
                    {
                        // The first two characters of the selected service text decide OPRT1: LF,
                        // HF and HN set "30", and PA, HP and PN set "31". Any other prefix keeps
                        // whatever OPRT1 already holds.
                        case "LF":
                        case "HF":
                        case "HN":
                            this.txtOPRT1.Text = "30";
                            break;
                        case "PA":
                        case "HP":
                        case "PN":
                            this.txtOPRT1.Text = "31";
                            break;
                        default:
                            // Do nothing
                            break;
                    }
                    // Gán giá trị cho Diplay_OP1
                    lblDisplay_OP1.Text = clsCommon.fcnGetOperationName(this.txtOPRT1.Text, 1);
                    // The hidden field keeps a copy of the operation name shown in the label.
                    hidlblDisplay_OP1.Value = lblDisplay_OP1.Text;
                }
                #endregion

                #region "Kiem tra active service"
                // This check runs even when no service is selected, so MORG07 and MORG100 can both
                // be reported.
                if (fcnIsSERVICE_CODE(cboServ_Code.SelectedValue) == false)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG100"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = cboServ_Code.ClientID;
                }
                #endregion

                #region "Ngan hang gui"
                // With no resolved sender ID, a typed code is looked up and its ID stored when
                // found; if it is not found, no message is added here. An empty code adds MORG10.
                // Focus moves to the sender code whenever the hidden ID started empty, even if the
                // lookup succeeded.
                if (hidO_CI_ID.Value.Trim().Length == 0)
                {
                    if (this.txtOCI_Code.Text + "" != "")
                    {
                        IList<TBLCI_LIST> v_O_List = cCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + this.txtOCI_Code.Text.Trim().Replace("'", "''") + "'");
                        if (v_O_List.Count > 0)
                            hidO_CI_ID.Value = v_O_List[0].ID.ToString();
                    }
                    else
                        o_arrErr.Add(clsCommon.fcnGetMessage("MORG10"));

                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtOCI_Code.ClientID;
                }
                #endregion

                #region "Ngân hàng nhận"
                //Neu chua check du lieu song song -> check lai cac tham so trong khung ngan hang
                if (hidR_CI_ID.Value.Trim().Length == 0)
                {
                    // For the receiving bank: an empty code adds Vmsg11, and an unknown code adds
                    // MORG71. A code found with DIRECT_TYPE other than "1" adds MSG512. Only a
                    // code with DIRECT_TYPE "1" fills the code, ID and name controls.
                    if (this.txtRCI_Code.Text.Trim().Length == 0)
                        o_arrErr.Add(clsCommon.fcnGetMessage("Vmsg11"));
                    else
                    {
                        IList<TBLCI_LIST> v_C_List = cCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + this.txtRCI_Code.Text.Trim().Replace("'", "''") + "'");

                        if (v_C_List.Count > 0)
                        {
                            TBLCI_LIST cLST_CINAPPRB = v_C_List[0];
                            if (cLST_CINAPPRB.DIRECT_TYPE != "1")   //1: Trực tiếp
                                o_arrErr.Add(clsCommon.fcnGetMessage("MSG512"));
                            else
                            {
                                this.txtRCI_Code.Text = cLST_CINAPPRB.CI_CODE;
                                this.hidR_CI_ID.Value = cLST_CINAPPRB.ID.ToString();
                                this.lblRCI_Name.Text = cLST_CINAPPRB.CI_NAME;
                                this.hidlblRCI_Name.Value = cLST_CINAPPRB.CI_NAME;
                            }
                        }
                        else
                            o_arrErr.Add(clsCommon.fcnGetMessage("MORG71"));
                    }
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtRCI_Code.ClientID;
                }
                else
                {
                    // When an ID is already resolved, the typed code is looked up again, so a code
                    // edited after selection replaces the hidden ID. If the code is no longer
                    // found, nothing is added and the old ID stays.
                    IList<TBLCI_LIST> v_C_List = cCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + this.txtRCI_Code.Text.Trim().Replace("'", "''") + "'");
                    if (v_C_List.Count > 0)
                    {
                        TBLCI_LIST cLST_CINAPPRB = v_C_List[0];
                        if (cLST_CINAPPRB.DIRECT_TYPE != "1")   //1: Trực tiếp
                            o_arrErr.Add(clsCommon.fcnGetMessage("MSG512"));
                        else
                        {
                            this.txtRCI_Code.Text = cLST_CINAPPRB.CI_CODE;
                            this.hidR_CI_ID.Value = cLST_CINAPPRB.ID.ToString();
                            this.lblRCI_Name.Text = cLST_CINAPPRB.CI_NAME;
                            this.hidlblRCI_Name.Value = cLST_CINAPPRB.CI_NAME;
                        }
                    }
                }

                //Kiem tra Ma NH nhan ngay truoc ma CN nhan voi ma NH duoc phep hoi% song song (CI_SYSTEM_ID)
                if (hidR_CI_ID.Value.Trim().Length > 0)
                {
                    // The sender is this installation's CI from Application "gstrCI_ID", and the
                    // receiver comes from the hidden ID. If both share a CI_SYSTEM_ID and that ID
                    // is not 101, MSG518 is added.
                    TBLCI_LIST cLST_CI_SENDER = new TBLCI_LIST();
                    cLST_CI_SENDER = cCI_LISTModule.GetById(long.Parse(Application["gstrCI_ID"].ToString()));
                    TBLCI_LIST cLST_CI_RECEIVER = new TBLCI_LIST();
                    cLST_CI_RECEIVER = cCI_LISTModule.GetById(long.Parse(hidR_CI_ID.Value.Trim()));
                    if( cLST_CI_SENDER.CI_SYSTEM_ID == cLST_CI_RECEIVER.CI_SYSTEM_ID )
                    {
                        if (cLST_CI_SENDER.CI_SYSTEM_ID != 101)  //lenh ngay gui toi chi nhanh sai he thong
                        {
                            o_arrErr.Add(clsCommon.fcnGetMessage("MSG518"));
                            if (hidFocusControlName.Value == "")
                                hidFocusControlName.Value = txtRCI_Code.ClientID;
                        }
                    }
                }
                #endregion
                #region "So tien"
                if (this.txtAmount.Text.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG11"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtAmount.ClientID;
                }
                else
                {
                    // Commas, dots and underscores are all removed before parsing. For example,
                    // "1.000.000" and "1,000,000" both give 1000000. Text that still fails to
                    // parse adds no message in this section.
                    string strAmount = this.txtAmount.Text.Trim().Replace(",", "").Replace(".", "").Replace("_", "");
                    decimal decAmount = 0;
                    bool bAmount = decimal.TryParse(strAmount, out decAmount);
                    
                    if (bAmount == true)
                    {
                        // Zero adds MORG80. For services whose text starts with LF or PA, amounts
                        // of 500000000 or more add MSG102.
                        if (decAmount == 0)
                        {
                            o_arrErr.Add(clsCommon.fcnGetMessage("MORG80"));
                            if (hidFocusControlName.Value == "")
                                hidFocusControlName.Value = txtAmount.ClientID;
                        }
                        else if ("LF,PA".Contains(cboServ_Code.SelectedItem.Text.Substring(0, 2))
                            && decAmount >= 500000000)
                        {
                            o_arrErr.Add(clsCommon.fcnGetMessage("MSG102"));
                            if (hidFocusControlName.Value == "")
                                hidFocusControlName.Value = txtAmount.ClientID;
                        }

                        // The plain parsed number is written back, even when one of the errors
                        // above was added. For example, "1,000,000" becomes "1000000".
                        txtAmount.Text = decAmount.ToString();
                    }
                }
                #endregion

                #region "Ben nguoi gui tien"
                this.txtSD_Name.Text = this.txtSD_Name.Text.Trim();
                if (this.txtSD_Name.Text.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Vmsg25"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtSD_Name.ClientID;
                }

                this.txtSD_ACCNT.Text = this.txtSD_ACCNT.Text.Trim();
                if (this.txtSD_ACCNT.Text.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG12"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtSD_ACCNT.ClientID;
                }
                #endregion

                #region "Ngan hang gui truc tiep"
                // Resolves the sending direct bank like the receiving bank, but without the
                // DIRECT_TYPE test. An empty code adds MORG13 and an unknown code adds MORG73.
                // Focus moves here whenever the hidden ID started empty.
                if (hidO_Indirect_ID.Value.Trim().Length == 0)
                {
                    if (this.txtO_Indirect_Code.Text.Trim().Length == 0)
                        o_arrErr.Add(clsCommon.fcnGetMessage("MORG13"));
                    else
                    {
                        IList<TBLCI_LIST> v_C_List = cCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + this.txtO_Indirect_Code.Text.Trim().Replace("'", "''") + "'");

                        if (v_C_List.Count > 0)
                        {
                            TBLCI_LIST cLST_CINAPPRB = v_C_List[0];

                            this.txtO_Indirect_Code.Text = cLST_CINAPPRB.CI_CODE;
                            this.hidO_Indirect_ID.Value = cLST_CINAPPRB.ID.ToString();
                            this.lblO_Indirect_Name.Text = cLST_CINAPPRB.CI_NAME;
                            this.hidlblO_Indirect_Name.Value = cLST_CINAPPRB.CI_NAME;
                        }
                        else
                            o_arrErr.Add(clsCommon.fcnGetMessage("MORG73"));
                    }
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtO_Indirect_Code.ClientID;
                }
                else
                {
                    // Looks the typed code up again so that an edited code refreshes the ID and
                    // name. A miss keeps the old values silently.
                    IList<TBLCI_LIST> v_C_List = cCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + this.txtO_Indirect_Code.Text.Trim().Replace("'", "''") + "'");
                    if (v_C_List.Count > 0)
                    {
                        TBLCI_LIST cLST_CINAPPRB = v_C_List[0];

                        this.txtO_Indirect_Code.Text = cLST_CINAPPRB.CI_CODE;
                        this.hidO_Indirect_ID.Value = cLST_CINAPPRB.ID.ToString();
                        this.lblO_Indirect_Name.Text = cLST_CINAPPRB.CI_NAME;
                        this.hidlblO_Indirect_Name.Value = cLST_CINAPPRB.CI_NAME;
                    }
                }
                #endregion

                #region "Ben nguoi nhan tien"
                this.txtRV_Name.Text = this.txtRV_Name.Text.Trim();
                if (this.txtRV_Name.Text.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Vmsg26"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtRV_Name.ClientID;
                }

                this.txtRV_ACCNT.Text = this.txtRV_ACCNT.Text.Trim();
                if (this.txtRV_ACCNT.Text.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG14"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtRV_ACCNT.ClientID;
                }
                #endregion

                #region "Ngan hang nhan truc tiep"
                // Uses the same resolve-or-recheck pattern for the receiving direct bank, with
                // MORG15 for an empty code and MORG74 for an unknown one.
                if (hidR_Indirect_ID.Value.Trim().Length == 0)
                {
                    if (this.txtR_Indirect_Code.Text.Trim().Length == 0)
                        o_arrErr.Add(clsCommon.fcnGetMessage("MORG15"));
                    else
                    {
                        IList<TBLCI_LIST> v_C_List = cCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + this.txtR_Indirect_Code.Text.Trim().Replace("'", "''") + "'");

                        if (v_C_List.Count > 0)
                        {
                            TBLCI_LIST cLST_CINAPPRB = v_C_List[0];
                            this.txtR_Indirect_Code.Text = cLST_CINAPPRB.CI_CODE;
                            this.hidR_Indirect_ID.Value = cLST_CINAPPRB.ID.ToString();
                            this.lblR_Indirect_Name.Text = cLST_CINAPPRB.CI_NAME;
                            this.hidlblR_Indirect_Name.Value = cLST_CINAPPRB.CI_NAME;
                        }
                        else
                            o_arrErr.Add(clsCommon.fcnGetMessage("MORG74"));
                    }
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtR_Indirect_Code.ClientID;
                }
                else
                {
                    IList<TBLCI_LIST> v_C_List = cCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + this.txtR_Indirect_Code.Text.Trim().Replace("'", "''") + "'");
                    if (v_C_List.Count > 0)
                    {
                        TBLCI_LIST cLST_CINAPPRB = v_C_List[0];
                        this.txtR_Indirect_Code.Text = cLST_CINAPPRB.CI_CODE;
                        this.hidR_Indirect_ID.Value = cLST_CINAPPRB.ID.ToString();
                        this.lblR_Indirect_Name.Text = cLST_CINAPPRB.CI_NAME;
                        this.hidlblR_Indirect_Name.Value = cLST_CINAPPRB.CI_NAME;
                    }
                }
                #endregion

                #region "Thong tin khac"

                // Content is required, and it must not contain "IBPS" in any letter case. For
                // example, "ibps ref" adds MORG16.
                this.txtContent.Text = this.txtContent.Text.Trim();
                if (this.txtContent.Text.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Vmsg34"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtContent.ClientID;
                }
                else if (this.txtContent.Text.Trim().ToUpper().Contains("IBPS"))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG16"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtContent.ClientID;
                }

                // The fee bank needs both a typed code and a resolved ID. Either one missing adds
                // MORG81.
                if (this.txtFeeCICode.Text.Trim().Length == 0 || this.hidFeeCI_ID.Value.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG81"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtFeeCICode.ClientID;
                }

                if (this.cboFee_Flag.SelectedValue == "")
                {
                    // This message picks Vietnamese only for "vi-VN", while the inline messages
                    // further down test "en-US". A session language that matches neither gets
                    // English here and Vietnamese there.
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        o_arrErr.Add("Mã loại tính phí không được trống");
                    }
                    else
                    {
                        o_arrErr.Add("Fee code is not null");
                    }

                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = cboFee_Flag.ClientID;
                }


                // OPRT1 must be non-empty and must have a level-1 operation name. Otherwise MSG508
                // is added with the code appended.
                if (this.txtOPRT1.Text.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MSG501"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtOPRT1.ClientID;
                }
                else if (clsCommon.fcnGetOperationName(this.txtOPRT1.Text.Trim(), 1).Length == 0)
                {
                    o_arrErr.Add((clsCommon.fcnGetMessage("MSG508") + this.txtOPRT1.Text.Trim()));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtOPRT1.ClientID;
                }

                if (this.txtOPRT2.Text.Trim().Length == 0)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MSG502"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtOPRT2.ClientID;
                }
                else if (chkInterbankMarket.Checked == false && clsCommon.fcnGetOperationName(this.txtOPRT2.Text.Trim(), 2).Length == 0)
                {
                    o_arrErr.Add((clsCommon.fcnGetMessage("MSG509") + this.txtOPRT2.Text.Trim()));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = txtOPRT2.ClientID;
                }

                // Each control's text is checked with fcnCheckLength against a MaxLength, giving
                // messages MORG82 to MORG95.
                if (!clsCommon.fcnCheckLength(this.txtRelation_No.Text.Trim(), this.txtRelation_No.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG82"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtRelation_No.ClientID;
                }

                if (!clsCommon.fcnCheckLength(this.txtSD_Name.Text.Trim(), this.txtSD_Name.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG83"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtSD_Name.ClientID;
                }

                this.txtSD_Code.Text = this.txtSD_Code.Text.Trim();
                if (!clsCommon.fcnCheckLength(this.txtSD_Code.Text.Trim(), this.txtSD_Code.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG84"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtSD_Code.ClientID;
                }

                if (!clsCommon.fcnCheckLength(this.txtSD_ADDR.Text.Trim(), this.txtSD_ADDR.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG85"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtSD_ADDR.ClientID;
                }

                if (!clsCommon.fcnCheckLength(this.txtSD_ACCNT.Text.Trim(), this.txtSD_ACCNT.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG86"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtSD_ACCNT.ClientID;
                }

                this.txtSD_Indentify.Text = this.txtSD_Indentify.Text.Trim();
                if (!clsCommon.fcnCheckLength(this.txtSD_Indentify.Text.Trim(), this.txtSD_Indentify.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG87"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtSD_Indentify.ClientID;
                }

                if (!clsCommon.fcnCheckLength(this.txtRV_Name.Text.Trim(), this.txtRV_Name.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG88"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtRV_Name.ClientID;
                }

                // Kiểm tra giao dịch Thị trường Liên ngân hàng khi Lenh TT khồn phải LNH
                if (txtRV_Code.Text.Trim().Length > 0
                    && chkInterbankMarket.Checked == false)
                {
                    // The receiver code is optional for non-interbank orders. When it is given, it
                    // must be exactly 8 characters and numeric; both messages can be added, and
                    // neither sets focus.
                    if (txtRV_Code.Text.Trim().Length != 8)
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Receive Code length must equal 8 character!");
                        }
                        else
                        {
                            o_arrErr.Add("Độ dài mã người nhận phải bằng 8 ký tự!");
                        }
                    }

                    if (!CitadRegex.IsNumber(txtRV_Code.Text))
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Receive Code is numeric!");
                        }
                        else
                        {
                            o_arrErr.Add("Mã người nhận phải là kiểu số!");
                        }
                    }
                }

                this.txtRV_ADDR.Text = this.txtRV_ADDR.Text.Trim();
                if (!clsCommon.fcnCheckLength(this.txtRV_ADDR.Text.Trim(), this.txtRV_ADDR.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG90"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtRV_ADDR.ClientID;
                }

                this.txtRV_ACCNT.Text = this.txtRV_ACCNT.Text.Trim();
                if (!clsCommon.fcnCheckLength(this.txtRV_ACCNT.Text.Trim(), this.txtRV_ACCNT.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG91"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtRV_ACCNT.ClientID;
                }

                this.txtRV_Indentify.Text = this.txtRV_Indentify.Text.Trim();
                if (!clsCommon.fcnCheckLength(this.txtRV_Indentify.Text.Trim(), this.txtRV_Indentify.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG92"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtRV_Indentify.ClientID;
                }

                this.txtTax_Code.Text = this.txtTax_Code.Text.Trim();
                if (!clsCommon.fcnCheckLength(this.txtTax_Code.Text.Trim(), this.txtRV_Indentify.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG93"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtTax_Code.ClientID;
                }

                this.txtReference.Text = this.txtReference.Text.Trim();
                if (!clsCommon.fcnCheckLength(this.txtReference.Text.Trim(), this.txtReference.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG94"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtReference.ClientID;
                }

                this.txtContent.Text = this.txtContent.Text.Trim();
                if (!clsCommon.fcnCheckLength(this.txtContent.Text.Trim(), this.txtContent.MaxLength))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("MORG95"));
                    if (hidFocusControlName.Value == "")
                        hidFocusControlName.Value = this.txtContent.ClientID;
                }

                if (cboServ_Code.SelectedItem.Text != ""
                    && txtOCI_Code.Text.Trim().Length > 0 && hidO_CI_ID.Value.Trim().Length > 0
                    && txtRCI_Code.Text.Trim().Length > 0 && hidR_CI_ID.Value.Trim().Length > 0
                    && txtO_Indirect_Code.Text.Trim().Length > 0 && hidO_Indirect_ID.Value.Trim().Length > 0
                    && txtR_Indirect_Code.Text.Trim().Length > 0 && hidR_Indirect_ID.Value.Trim().Length > 0)
                {
                    // Runs only when a service is chosen and all four banks have both a code and a
                    // resolved ID, because the three IDs are parsed as long. A false result from
                    // fcnIsSongBien adds MSG514.
                    bool v_boolSongBien = fcnIsSongBien(long.Parse(hidO_CI_ID.Value.Trim()),
                                        long.Parse(hidR_CI_ID.Value.Trim()),
                                        long.Parse(hidR_Indirect_ID.Value.Trim())
                                        );
                    if (v_boolSongBien == false)
                    {
                        o_arrErr.Add(clsCommon.fcnGetMessage("MSG514"));
                    }
                }

                string current_date = clsCommon.fcnGetVER_DATE();
                //Tang cuong xu ly kiem tra lenh chuyen tien sai quy pelroro chuyen tien vao tai khoan KBNN
                DateTime validDate = clsCommon.fcnShortDateExact(current_date);
                DateTime openDate = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString());
                
                #region Kiem tra Giao dịch Thị trường Liên ngân hàng cho lệnh Có giá trị cao
                // The interbank-market section checks the transaction type, the HF-only service
                // rule, the date, rate, term, currency, papers and receiver code. All of its
                // messages are inline text chosen by session language.
                if (chkInterbankMarket.Checked)
                {
                    // Kiểm tra Trx_Type
                    if (txtTrxType.Text == "")
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Trx_Type in Interbank Market is not null!");
                        }
                        else
                        {
                            o_arrErr.Add("Loại GD trên thị trường LNH không được để trống!");
                        }
                    }

                    // Kiểm tra xem Loại lệnh có phải là Lệnh Có giá trị cao không?
                    // Dịch vụ bắt đầu với HF mới được
                    if (!cboServ_Code.SelectedItem.Text.Substring(0, 2).Equals("HF"))
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Transaction in Interbank Market only for High Value Credit Payment!");
                        }
                        else
                        {
                            o_arrErr.Add("Giao dịch trên thị trường LNH chỉ sử dụng cho Lệnh chuyển có giá trị cao!");
                        }
                    }

                    // Kiểm tra Trx_Date
                    char[] trim2 = { '/', '_', ' ' };
                    // Trailing '/', '_' and spaces are trimmed to tell whether the masked date is
                    // empty. For example, "__/__/____" trims to "" and reports the required-date
                    // message.
                    string str2 = dtpTRX_Date.Text.TrimEnd(trim2);
                    string str4 = dtpTRX_Date.Text.Trim();

                    if (str2.Length == 0)
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Trx_Date in Interbank Market is not null!");
                        }
                        else
                        {
                            o_arrErr.Add("Ngày GD trên thị trường LNH không được để trống!");
                        }
                    }
                    else
                    {
                        dtpTRX_Date.Text = dtpTRX_Date.Text.Trim();

                        // Kiểm tra xem giá trị nhập vào có phải là ngày hợp lệ hay chưa?
                        DateTime v_RVD;

                        // A date that parses exactly as dd/MM/yyyy is rearranged into the
                        // 8-character yyyyMMdd form in str4. An invalid or empty date leaves str4
                        // as typed, which also spoils the length check further down.
                        if (dtpTRX_Date.Text.Trim() != "" && DateTime.TryParseExact(dtpTRX_Date.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out v_RVD) == false)
                        {
                            o_arrErr.Add(clsCommon.fcnGetMessage("Vmsg20"));
                        }
                        else
                        {
                            // Chuyển từ format dd/MM/yyyy sang yyyyMMdd
                            str4 = str4.Substring(6, 4) + str4.Substring(3, 2) + str4.Substring(0, 2);
                        }
                    }

                    // Kiem tra Trx_Type
                    txtTrxType.Text = txtTrxType.Text.Trim();
                    TBLTRX_TYPEModule trxType = new TBLTRX_TYPEModule();
                    // The transaction type is looked up by its trimmed code. When found, its
                    // NAME_V is shown and copied to the hidden field.
                    TBLTRX_TYPE type = trxType.GetById(txtTrxType.Text);
                    if (type == null)
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Transaction type invalid!");
                        }
                        else
                        {
                            o_arrErr.Add("Mã loại giao dịch sai định dạng!");
                        }
                    }
                    else
                    {
                        lblTrxType.Text = type.NAME_V;
                        hidlblTrxType.Value = type.NAME_V;
                    }

                    //Kiểm tra Lãi Suất, nếu < 5 ký tự lẻ 0 vào
                    char[] trim3 = { ',', '_', ' ','-' };
                    // Trailing commas, underscores, spaces and dashes are trimmed only to test
                    // whether the rate is empty.
                    string str5 = txtLaiSuat.Text.TrimEnd(trim3);
                    if (str5.Length == 0)
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Rate in Interbank Market is not null!");
                        }
                        else
                        {
                            o_arrErr.Add("Lãi suất trên thị trường LNH không được để trống!");
                        }
                    }
                    else
                    {
                        //Kiem tra de them so 0 vao cho du 5 ky tu
                        if (txtLaiSuat.Text.Contains('-'))
                        {
                            // Dashes are removed. A rate shorter than 5 characters is then split
                            // at the comma, padded to two digits on each side and rejoined. For
                            // example, "5" becomes "05,00" and "5,5" becomes "05,50". A rate of 5
                            // or more characters is left as typed.
                            txtLaiSuat.Text = txtLaiSuat.Text.Trim().Replace("-","");
                        }
                        if (txtLaiSuat.Text.Length < 5)
                        {
                            string[] sLaisuat = (txtLaiSuat.Text + ",").Split(',');

                            if (sLaisuat[0].Length < 2)
                            {
                                sLaisuat[0] = sLaisuat[0].PadLeft(2, '0');
                            }

                            if (sLaisuat[1].Length < 2)
                            {
                                sLaisuat[1] = sLaisuat[1].PadRight(2, '0');
                            }

                            txtLaiSuat.Text = sLaisuat[0] + "," + sLaisuat[1];
                        }
                    }

                    //Kiểm tra Kỳ hạn
                    txtKyHan.Text = txtKyHan.Text.Trim();
                    // The term must be numeric. Empty and non-numeric terms are reported, and the
                    // term is still left-padded to 4 characters. For example, "30" becomes "0030",
                    // and an empty term becomes "0000".
                    if (txtKyHan.Text + "" != "")
                    {
                        if (!CitadRegex.IsNumber(txtKyHan.Text))
                        {
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                o_arrErr.Add("Term is numeric!");
                            }
                            else
                            {
                                o_arrErr.Add("Kỳ hạn phải nhập kiểu số!");
                            }
                        }
                    }
                    else
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Term is not null!");
                        }
                        else
                        {
                            o_arrErr.Add("Kỳ hạn không được để trống!");
                        }
                    }

                    if (txtKyHan.Text.Length < 4)
                    {
                        txtKyHan.Text = txtKyHan.Text.PadLeft(4, '0');
                    }

                    //Kiểm tra Loại tiền
                    txtCurrency2.Text = txtCurrency2.Text.Trim();
                    // The currency is required and must exist in TBLCURRENCY. When it is found,
                    // its CURRENCY value fills the label and the hidden copy.
                    if (txtCurrency2.Text.Length == 0)
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Currency is not null!");
                        }
                        else
                        {
                            o_arrErr.Add("Giao dịch thị trường LNH: Loại tiền không được để trống!");
                        }
                    }
                    else
                    {
                        TBLCURRENCYModule cCurrency = new TBLCURRENCYModule();
                        TBLCURRENCY Currency = cCurrency.GetById(txtCurrency2.Text);

                        if (Currency == null)
                        {
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                o_arrErr.Add("Currency invalid!");
                            }
                            else
                            {
                                o_arrErr.Add("Mã loại tiền tệ sai định dạng");
                            }
                        }
                        else
                        {
                            lblCurrency.Text = Currency.CURRENCY;
                            hidlblCurrency.Value = Currency.CURRENCY;
                        }
                    }

                    //Kiểm tra Giấy tờ có giá nhập giao dịch trên TTLNH
                    string str3 = str4 + txtLaiSuat.Text + txtKyHan.Text + txtCurrency2.Text;
                    // str3 joins the date, rate, term and currency; its length is checked below.
                    // With an 8-character date, a 5-character rate and a 4-character term, a total
                    // of 19 leaves 2 characters for the currency.
                    txtValuablePapers.Text = txtValuablePapers.Text.Trim();

                    //Nếu Trx_Type là 902
                    if (txtTrxType.Text.Equals("902"))
                    {
                        //Kiểm tra giấy tờ có giá có = null không
                        if (txtValuablePapers.Text.Length == 0)
                        {
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                o_arrErr.Add("Valuable papers invalid! Required if transaction type equal 902");
                            }
                            else
                            {
                                o_arrErr.Add("Mã giấy tờ có giá sai định dạng! Bắt buộc phải nhập trong trường hợp loại giao dịch là 902");
                            }
                            txtValuablePapers.Enabled = true;                            
                            txtOPRT2.Text = txtTrxType.Text;   
                        }
                        else //Nếu khác null thị kiểm tra trong bảng giấy tờ có giá
                        {
                            TBLVALUABLE_PAPERSModule valuable_papers = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS papers = valuable_papers.GetById(txtValuablePapers.Text);
                            if (papers == null)
                            {
                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    o_arrErr.Add("Valuable papers invalid! Required if transaction type equal 902");
                                }
                                else
                                {
                                    o_arrErr.Add("Mã giấy tờ có giá sai định dạng! Bắt buộc phải nhập trong trường hợp loại giao dịch là 902");
                                }
                            }
                            else
                            {
                                lblValuablePapers.Text = papers.NAME_V;
                                hidlblValuablePapers.Value = papers.NAME_V;
                            }
                        }
                        // For type 902, the papers code is appended, and the total must be 23,
                        // which is 4 more characters than the 19 needed without it.
                        str3 += txtValuablePapers.Text;

                        //Kiểm tra xem có đúng định dạng chuỗi Trx_Date + Rate + Term + Currency + Valuable Papers không?
                        if (str3.Length != 23)
                        {
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                o_arrErr.Add("Recheck transaction information in Interbank Market! Not enough length!");
                            }
                            else
                            {
                                o_arrErr.Add("Kiểm tra lại thông tin nhập giao dịch trên thị trường LNH! Không đủ độ dài thông tin!");
                            }
                        }
                    }
                    else if (str3.Length != 19) //Nếu Trx_Type khac 902 thi str3 chi gồm Trx_Date + Rate + Term + Currency
                    {
                        //Kiểm tra xem có đúng định dạng chuỗi Trx_Date + Rate + Term + Currency không?
                        if (str3.Length != 19)
                        {
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                o_arrErr.Add("Recheck transaction information in Interbank Market! Not enough length!");
                            }
                            else
                            {
                                o_arrErr.Add("Kiểm tra lại thông tin nhập giao dịch trên thị trường LNH! Không đủ độ dài thông tin!");
                            }
                        }
                    }


                    //Kiểm tra Mã người nhận khi LNH
                    txtRV_Code.Text = txtRV_Code.Text.Trim();
                    // For interbank orders the receiver code is mandatory, and it must be 8
                    // characters and numeric.
                    if (txtRV_Code.Text.Trim().Length > 0)
                    {
                        if (txtRV_Code.Text.Trim().Length != 8)
                        {
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                o_arrErr.Add("Receive Code length must equal 8 character!");
                            }
                            else
                            {
                                o_arrErr.Add("Giao dịch thị trường LNH: Độ dài mã người nhận phải bằng 8 ký tự!");
                            }
                        }

                        if (!CitadRegex.IsNumber(txtRV_Code.Text))
                        {
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                o_arrErr.Add("Receive Code is numeric!");
                            }
                            else
                            {
                                o_arrErr.Add("Giao dịch thị trường LNH: Mã người nhận phải là kiểu số!");
                            }
                        }
                    }
                    else
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Receive Code is not null!");
                        }
                        else
                        {
                            o_arrErr.Add("Giao dịch thị trường LNH: Mã người nhận không được để trống!");
                        }
                    }
                }
                #endregion

                // Government-bond orders need an HF service and a bond code of exactly 10
                // characters; an empty code reports both the empty and the length messages. The
                // receiving bank code must be "01101014".
                if (chkTPCP.Checked)
                {
                    if (!cboServ_Code.SelectedItem.Text.Substring(0, 2).Equals("HF"))
                    {
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            o_arrErr.Add("Transaction in Government bonds only for High Value Credit Payment!");
                        }
                        else
                        {
                            o_arrErr.Add("Giao dịch trái phiếu chính phủ chỉ sử dụng cho Lệnh chuyển có giá trị cao!");
                        }

                    }

                    if (string.IsNullOrEmpty(txtGovBonds_Code.Text.Trim()))
                    {
                        o_arrErr.Add("Mã giao dịch trái phiếu chính phủ không được để trống!");
                    }

                    if (txtGovBonds_Code.Text.Trim().Length != 10)
                    {
                        o_arrErr.Add("Mã giao dịch trái phiếu chính phủ phải có độ dài là 10 ký tự!");
                    }

                    if (txtRCI_Code.Text.Trim() != "01101014")
                    {
                        o_arrErr.Add("Giao dịch trái phiếu chính phủ, mã ngân hàng nhận phải là Sở giao dịch - NHNN (01101014)!");
                    }
                }

                // Compares characters 3 to 5 of either receiving code with "701". PadRight(5)
                // keeps Substring from throwing on short codes; for example, "12" becomes "12   "
                // and compares as "   ".
                if (txtRCI_Code.Text.PadRight(5).Substring(2, 3) == "701" || txtR_Indirect_Code.Text.PadRight(5).Substring(2, 3) == "701")
                {
                    // Kiểm tra sử dụng ngày hiện tại làm mốc ngày hiệu lực
                    if (!chkKBNN.Checked && validDate <= openDate)
                    {
                        // Lenh khong dien KBNN
                        if (clsCommon.fcnCheckTaiKhoanKBNN(txtRV_ACCNT.Text.Trim()) == false)  // kiểm tra tài khoản của KBNN
                        {
                            // Applies only when KBNN is not ticked and validDate is on or before
                            // openDate. An account that fcnCheckTaiKhoanKBNN rejects must match
                            // one of two shapes of letters or digits: 4.1.7, as in
                            // "ABCD.1.1234567", or 4.1.7.5. An account it accepts instead adds the
                            // message requiring budget collection data.
                            String patternB3 = "^[a-zA-Z0-9]{4}[.][a-zA-Z0-9]{1}[.][a-zA-Z0-9]{7}$";
                            String patternNTBYBD = "^[a-zA-Z0-9]{4}[.][a-zA-Z0-9]{1}[.][a-zA-Z0-9]{7}[.][a-zA-Z0-9]{5}$";
                            if (!Regex.IsMatch(txtRV_ACCNT.Text.Trim(), patternB3) && !Regex.IsMatch(txtRV_ACCNT.Text.Trim(), patternNTBYBD))
                            {
                                o_arrErr.Add("Tài khoản NH phục vụ người nhận thuộc hệ thống KBNN không đúng định dạng: \n      Định dạng (1): “xxxx.x.xxxxxxx” \n      Định dạng (2): “xxxx.x.xxxxxxx.xxxxx”.");
                            }
                        }
                        else
                        {
                            o_arrErr.Add("Ngân hàng phục vụ người nhận thuộc KBNN, số tài khoản là tài khoản KBNN: bắt buộc phải nhập thông tin thu NSNN!");
                        }
                    }
                }

                //Kiểm tra các thông tin về Thu ngan sach
                if (chkKBNN.Checked)
                {
                    // v_Count adds up the MLNS row amounts and v_Amount is the order amount,
                    // stripped the same way as above. The two totals are compared after the grid
                    // has been checked.
                    decimal v_Count = 0;
                    decimal v_Amount = 0;
                    decimal.TryParse(txtAmount.Text.Trim().Replace(",", "").Replace(".", "").Replace("_", ""), out v_Amount);

                    //Ngay giao dich
                    DateTime v_TRXDate = Convert.ToDateTime(txtDate.Text);

                    //Kiem tra tai khoan NH phoc vu thuoc hoac khong thuoc KBNN
                    if (txtR_Indirect_Code.Text.PadRight(5).Substring(2, 3) == "701" || txtRCI_Code.Text.PadRight(5).Substring(2, 3) == "701")
                    {
                        // A receiving account outside KBNN is an error here, unless the tax type
                        // is the ministry fee, which is allowed as an ordinary order.
                        if (clsCommon.fcnCheckTaiKhoanKBNN(txtRV_ACCNT.Text.Trim()) == false)
                        //Truong hop tai khoan NH phuc vu nguoi nhan khong thuoc KBNN
                        {
                            //Cho phep lam lenh thuong cho phi le phi truong hop nay
                            if (cboLTH.SelectedValue != PHI_LEPHI_BO_NGANH)
                            {
                                o_arrErr.Add("Tài khoản NH phục vụ người nhận không thuộc hệ thống KBNN. Đề nghị kiểm tra lại");
                            }
                        }
                    }

                    #region "Kiem tra thong tin thu NSNN"
                    //Kiem tra thong tin ve chung tu
                    if (string.IsNullOrEmpty(txtSoCT.Text.Trim()))
                    {
                        // Document number, document symbol, payer name and payer address are each
                        // required.
                        o_arrErr.Add("Số chứng từ không được để trống !!!");
                    }



                    if (string.IsNullOrEmpty(txtKyHieuCT.Text.Trim()))
                    {
                        o_arrErr.Add("Ký hiệu chứng từ không được để trống !!!");
                    }

                    //Kiem tra thong tin ve Nguoi nop tien
                    if (string.IsNullOrEmpty(txtTNT.Text.Trim()))
                    {
                        o_arrErr.Add("Người nộp thuế không được để trống !!!");
                    }

                    if (string.IsNullOrEmpty(txtDNT.Text.Trim()))
                    {
                        o_arrErr.Add("Địa chỉ người nộp thuế không được để trống !!!");
                    }

                    if (string.IsNullOrEmpty(txtNNT.Text.Trim()))
                    {
                        o_arrErr.Add("Ngày nộp thuế không được để trống !!!");
                    }
                    else
                    {
                        DateTime v_NNT;

                        // The payment date is parsed with DateTime.TryParse in the current
                        // culture, and it must not be later than the transaction date read from
                        // txtDate.
                        if (!DateTime.TryParse(txtNNT.Text, out v_NNT))
                        {
                            o_arrErr.Add(clsCommon.fcnGetMessage("Vmsg20"));
                        }
                        else if (v_TRXDate < v_NNT)
                        {
                            o_arrErr.Add("Ngày nộp thuế phải nhỏ hơn hoặc bằng ngày giao dịch !!!");
                        }
                    }

                    #region _Kiem tra ma so thue
                    // The tax code is required and must be at least 10 characters. No upper limit
                    // is enforced here.
                    if (string.IsNullOrEmpty(txtSD_TaxCode.Text.Trim()))
                    {
                        o_arrErr.Add("Mã số thuế không được để trống !!! (Trong trường hợp không xác định được mã số thuế thì để mặc định là 0106680443)");
                    }
                    else
                    {
                        if (this.txtSD_TaxCode.Text.Trim().Length < 10)
                        {
                            o_arrErr.Add("Sai độ dài Mã số thuế !!! (Độ dài Mã số thuế từ 10 - 14 ký tự)");
                        }
                    }
                    #endregion

                    if (string.IsNullOrEmpty(txtMaDBHC.Text.Trim()))
                    {
                        o_arrErr.Add("Mã địa bàn hành chính không được để trống !!!");
                    }
                    else
                    {
                        // The administrative-area code must pass CheckTonTaiDBHC.
                        if (CheckTonTaiDBHC(txtMaDBHC.Text.Trim()) == false)
                        {
                            o_arrErr.Add("Không tồn tại Mã địa bàn hành chính trong danh mục");
                        }
                    }



                    if (!string.IsNullOrEmpty(txtCQT.Text.Trim()))
                    {
                        // A collecting agency, when given, must exist together with its name. An
                        // empty agency adds its own message in the next block.
                        bool o_bVal = CheckOrganizationIsExist(txtCQT.Text, txtTenCQT.Text);
                       
                        if (o_bVal == false)
                        {
                            o_arrErr.Add("Không tồn tại Cơ quan thu hoặc Tên cơ quan thu trong danh mục");
                        }
                    }
                    if (string.IsNullOrEmpty(txtCQT.Text.Trim()))
                    {
                        o_arrErr.Add("Không được để trống Cơ quan thu ");
                    }
                    else
                    {
                        #region Phục vụ việc thu phí bộ ngành
                        // For "701" receivers, the receiver name is replaced by the agency name,
                        // cut to 70 characters. For longer names, the text from index 71 onward is
                        // appended to the content after a space.
                        if (txtRCI_Code.Text.PadRight(5).Substring(2, 3) == "701" || txtR_Indirect_Code.Text.PadRight(5).Substring(2, 3) == "701")
                        {
                            //TRUONG HOP PHOI HOP THU NSNN THI LAY MOT PHAN TEN CO QUAN THU VAO TEN NGUOI NHAN 
                            string v_str;
                            if (txtTenCQT.Text.Length > 70)
                            {
                                v_str = txtTenCQT.Text.Substring(0, 70);
                                txtContent.Text = txtContent.Text + " " + txtTenCQT.Text.Substring(71);
                            }
                            else
                            {
                                v_str = txtTenCQT.Text;
                            }

                            txtRV_Name.Text = v_str;
                        }
                        #endregion
                    }

                    //Kiem tra thong tin ve Loai thue
                    if (string.IsNullOrEmpty(cboLTH.SelectedValue))
                    {
                        o_arrErr.Add("Loại thuế không được để trống !!!");
                    }

                    //Kiem tra thong tin ve Muc dich thu
                    if (!rboNopNSNN.Checked && !rboTKTamThu.Checked && !rboTKThuHoi.Checked)
                    {
                        // One of the three collection-purpose radio buttons must be chosen.
                        o_arrErr.Add("Phải chọn một trong những thông tin ở Mục đích thu !!!");
                    }

                    //Kiem tra thong tin MLNS
                    if (dgvMLNS.Rows != null || dgvMLNS.Rows.Count > 0)
                    {
                        string v_boolLoai_Thue = cboLTH.SelectedValue.ToString();
                        // The 11 error slots each keep only the first message of their kind across
                        // all rows, so each kind is reported once. Slots 0, 1 and 5 to 10 are
                        // filled in the loop. Date-format and empty-content messages go straight
                        // to o_arrErr for every row that has them.
                        string[] v_Arr_Error_MLNS = new string[11];
                        foreach (GridViewRow v_dgvRow in dgvMLNS.Rows)
                        {
                            #region "So thong bao"
                            TextBox v_txtSTB = (TextBox)v_dgvRow.FindControl("txtSoThongBao");
                            // The notice number is required only when the tax type is
                            // KHOAN_THU_HAI_QUAN.
                            if (string.IsNullOrEmpty(v_txtSTB.Text.Trim()) && v_boolLoai_Thue == KHOAN_THU_HAI_QUAN)
                            {
                                if (string.IsNullOrEmpty(v_Arr_Error_MLNS[0]))
                                    v_Arr_Error_MLNS[0] = "Số thông báo không được để trống";
                            }
                            #endregion

                            #region Ngay thong bao
                            //Kiem tra thong tin ngay thong bao
                            TextBox v_txtNTB = (TextBox)v_dgvRow.FindControl("txtNgayThongBao");

                            //Kiem tra voi loai thue la phi le phi bo nganh
                            Boolean check_v_boolBNganh = string.Compare(cboLTH.SelectedValue, PHI_LEPHI_BO_NGANH) == 0 ? true : false;

                            // The empty-date message is worded as a dossier date for the ministry
                            // fee type and as a notice date otherwise.
                            if (string.IsNullOrEmpty(v_txtNTB.Text.Trim()))
                            {
                                if (string.IsNullOrEmpty(v_Arr_Error_MLNS[1]))
                                {
                                    if (check_v_boolBNganh)
                                    {
                                        v_Arr_Error_MLNS[1] = "Ngày hồ sơ không được để trống";
                                    }
                                    else
                                    {
                                        v_Arr_Error_MLNS[1] = "Ngày thông báo không được để trống";
                                    }
                                }
                            }
                            else
                            {
                                // Checks only the shape: two, two and four letters or digits
                                // separated by slashes. The value is not parsed as a date here.
                                String patternB3 = "^[a-zA-Z0-9]{2}[/][a-zA-Z0-9]{2}[/][a-zA-Z0-9]{4}$";
                                if (!Regex.IsMatch(v_txtNTB.Text.Trim(), patternB3))
                                {
                                    if (check_v_boolBNganh)
                                    {
                                        o_arrErr.Add("Ngày hồ sơ không đúng định dạng: \n      Định dạng (1): “DD/MM/YYYY”.");
                                    }
                                    else
                                    {
                                        o_arrErr.Add("Ngày thông báo không đúng định dạng: \n      Định dạng (1): “DD/MM/YYYY”.");
                                    }
                                }
                            }
                            #endregion

                            #region Ni dung cac khoan nop
                            //Kiem tra thong tin noi dung cac khoan nop
                            TextBox v_txtIDCK = (TextBox)v_dgvRow.FindControl("txtNoiDungVST");
                            if (string.IsNullOrEmpty(v_txtIDCK.Text.Trim()) && string.IsNullOrEmpty(v_Arr_Error_MLNS[4]))
                            {
                                //Kiem tra voi loai thue la phi le phi bo nganh
                                Boolean check_l_boolBNganh = string.Compare(cboLTH.SelectedValue, PHI_LEPHI_BO_NGANH) == 0 ? true : false;
                                if (check_l_boolBNganh)
                                    o_arrErr.Add("Tên phí, lệ phí không được để trống");
                                else
                                    o_arrErr.Add("Nội dung các khoản nộp không được để trống");

                            }
                            #endregion

                            #region "Thêm mã Tiểu mục, Mã chương"

                            //Neu phoi hop thu
                            if (fcnCheckPhoiHopThu(txtOCI_Code.Text.Trim(), txtO_Indirect_Code.Text.Trim()) && v_boolLoai_Thue != PHI_LEPHI_BO_NGANH)
                            {
                                //Kiem tra thong tin ve Ma tieu muc
                                TextBox v_txtMTCode = (TextBox)v_dgvRow.FindControl("txtNDKCode");
                                // The sub-item and chapter codes are checked only when
                                // fcnCheckPhoiHopThu holds for the sending bank codes and the tax
                                // type is not the ministry fee. Each code must be non-empty and
                                // must exist in its list.
                                if (string.IsNullOrEmpty(v_txtMTCode.Text.Trim()))
                                {
                                    if (string.IsNullOrEmpty(v_Arr_Error_MLNS[5]))
                                        v_Arr_Error_MLNS[5] = "Mã tiểu mục không được để trống";
                                }
                                else
                                {
                                    bool o_bVal = CheckEComContentIsExist(v_txtMTCode.Text);
                                    if (o_bVal == false && String.IsNullOrEmpty(v_Arr_Error_MLNS[6]))
                                    {
                                        v_Arr_Error_MLNS[6] = string.Format("Mã tiểu mục '{0}' không tồn tại trong danh mục", v_txtMTCode.Text);
                                    }
                                }
                                //Kiem tra thong tin ve Ma chuong
                                TextBox v_txtMCode = (TextBox)v_dgvRow.FindControl("txtMCHCode");
                                if (string.IsNullOrEmpty(v_txtMCode.Text.Trim()))
                                {
                                    if (string.IsNullOrEmpty(v_Arr_Error_MLNS[7]))
                                        v_Arr_Error_MLNS[7] = "Mã chương không được để trống";
                                }
                                else
                                {
                                    bool o_bVal = CheckChapterIsExist(v_txtMCode.Text);
                                    if (o_bVal == false && string.IsNullOrEmpty(v_Arr_Error_MLNS[8]))
                                    {
                                        v_Arr_Error_MLNS[8] = string.Format("Mã chương '{0}' không tồn tại trong danh mục", v_txtMCode.Text);
                                    }
                                }
                            }

                            #endregion

                            //Kiem tra chi tiet so tien
                            TextBox v_txtSTN = (TextBox)v_dgvRow.FindControl("txtSTN");
                            // Row amounts lose their commas, dots and underscores. Text that fails
                            // to parse counts as 0, which triggers the must-be-positive message.
                            // Every non-empty row still adds to v_Count.
                            string v_strSTN = v_txtSTN.Text.Trim().Replace(",", "").Replace(".", "").Replace("_", "");
                            if (!string.IsNullOrEmpty(v_strSTN))
                            {
                                decimal v_decSTN = 0;
                                decimal.TryParse(v_strSTN, out v_decSTN);
                                if (v_decSTN <= 0 && string.IsNullOrEmpty(v_Arr_Error_MLNS[9]))
                                    v_Arr_Error_MLNS[9] = "Chi tiết số tiền phải lớn hơn 0";
                                v_Count = v_Count + v_decSTN;

                            }
                            else if (string.IsNullOrEmpty(v_Arr_Error_MLNS[10]))
                            {
                                v_Arr_Error_MLNS[10] = string.Format("Chi tiết số tiền không được để trống");
                            }
                        }

                        // The collected slot messages are added in slot order after the loop.
                        foreach (string v_strMLNS_Error in v_Arr_Error_MLNS)
                        {
                            if (!string.IsNullOrEmpty(v_strMLNS_Error))
                            {
                                o_arrErr.Add(v_strMLNS_Error);
                            }
                        }
                    }
                    // For example, rows of 300000 and 200000 match an order amount of 500000. An
                    // empty grid leaves v_Count at 0, so any non-zero amount fails.
                    if (v_Count != v_Amount)
                    {
                        o_arrErr.Add("Tổng số tiền của các dòng MLNS phải bằng số tiền của giao dịch");
                    }
                    
                    //kiem tra thong tin cua CQ thu
                    loadInfoTaxType_02();
                    #endregion Kiem tra thong tin thu NSNN
                }

                #endregion // "Thong tin khac"

                // True only when no check added a message.
                return o_arrErr.Count == 0 ? true : false;
            }
            catch (Exception ex)
            {
                // The exception message is logged under this method's name and then rethrown to
                // the caller.
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnValidForm", ex.Message);
                throw ex;
            }
        }

    }

}
