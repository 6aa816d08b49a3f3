/*
 * Server-side handlers and lookups for the frmDetailOrg order entry form. Checkbox and radio
 * handlers show or hide groups of fields, reset the related inputs and keep a set of four
 * checkboxes mutually exclusive; many of them end by calling loadInfoTaxType_02 to relabel the
 * dgvMLNS grid headers. The grid's rows are read back from their textboxes into a DataTable, which
 * is saved in ViewState["CurrentTable"] and bound again, so values typed in the rows carry across
 * postbacks. Static [WebMethod] lookups answer calls from the browser with small string arrays:
 * slot 0 holds the accepted code or stays empty, and slot 1 holds a display name or an error text
 * in the session language. Private helpers build the relation number from the FORMAT_RELATION_NO
 * setting, turn a VST object into an XML string with escaped values, and check two bank codes
 * against tblvst_pht.
 */
namespace CITAD.Modules.TaoLenhChuyenTien.Web
{
    using System;
    using System.Globalization;
    using System.Threading;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data.SqlClient;
    using System.Globalization;
    using System.Threading;
    using System.Timers;
    using System.Web;
    using System.Web.Services;
    using System.Web.UI.WebControls;

    using AjaxControlToolkit;
    using NHibernate;
    using NHibernate.Cfg;
    using CITAD.Common;
    using CITAD.Controls;
    using CITAD.Core.Domain;
    using CITAD.Data;
    using BRIVANEX.PREFIX;
    using System.Collections.Generic;
    using System.Data;

        public partial class frmDetailOrg : System.Web.UI.Page
        {
            #region Variables used
            /// <summary>
            /// Data modules created with each page instance. The static web methods further down
            /// cannot reach these fields because they have no page instance, so each of them
            /// creates its own module.
            /// </summary>
            private TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
            //Service & Message module
            private TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
            private TBLPRE_AUTH_DEBITXModule mdlTBLPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITXModule();
            #endregion

            #region Enum
    /// <summary>
    /// Mode argument for subUpdateUI. In this part of the class only INPUT is passed, when the
    /// relation number is cleared.
    /// </summary>
    private enum CitadDBAction { INPUT, MODIFY, READONLY }
            #endregion

            /// <summary>
            /// The actual row removal happens in dgvMLNS_RowCommand. For a "Delete" command the
            /// GridView also raises RowDeleting, and when the grid is not bound to a data source
            /// control it throws if this event has no handler. This handler only reapplies the
            /// header labels.
            /// </summary>
            protected void dgvMLNS_RowDeleting(object sender, GridViewDeleteEventArgs e)
            {
                loadInfoTaxType_02();
            }

            protected void chkKBNN_CheckedChanged(object sender, EventArgs e)
            {
                // Checking KBNN shows its fieldset and hides the reference and tax-code inputs. It
                // also unticks and hides the interbank and TPCP sections, because these sections
                // are not used together.
                if (chkKBNN.Checked)
                {
                    this.fdsKBNN.Visible = true;
                    this.lblReference.Visible = false;
                    this.txtReference.Visible = false;
                    this.lblTax_Code.Visible = false;
                    this.txtTax_Code.Visible = false;
                    this.txtNNT.Text = "";
                    this.chkInterbankMarket.Checked = false;
                    this.fdsInterbankMarket.Visible = false;
                    this.chkTPCP.Checked = false;
                    this.fdsTPCP.Visible = false;
                    // OPRT2 and its hidden copy F_Old_txtOPRT2 are set to the same value, so later
                    // checks that compare the two see no user change.
                    this.txtOPRT2.Text = "100";
                    this.F_Old_txtOPRT2.Value = this.txtOPRT2.Text;
                    // An empty receiver name is replaced by a single space so the field is not
                    // empty. A name the user already typed is kept.
                    txtRV_Name.Text = (String.IsNullOrEmpty(txtRV_Name.Text) == true) ? " " : txtRV_Name.Text;
                    this.txtContent.Text = "TGUI: TNHAN:";

                    Label6.Visible = false;
                    return;
                }
                else
                {
                    // Unchecking restores the reference and tax-code inputs and clears the content
                    // text. It does not undo the OPRT2 value or the cleared NNT text from the
                    // checked branch.
                    this.fdsKBNN.Visible = false;
                    this.lblReference.Visible = true;
                    this.txtReference.Visible = true;
                    this.lblTax_Code.Visible = true;
                    this.txtTax_Code.Visible = true;
                    this.txtContent.Text = "";
                    // The reference is cleared only when it is exactly this literal. Any other
                    // reference the user typed is left in place.
                    if (String.Compare(this.txtReference.Text, "IBPSVST000") == 0)
                    {
                        this.txtReference.Text = string.Empty;
                    }

                    Label6.Visible = true;
                }
            }

            /// <summary>
            /// Handles row deletion for the MLNS grid. The current text of every row is first
            /// copied into a new DataTable, so edits in the rows that are kept are not lost when
            /// the grid is rebound.
            /// </summary>
            protected void dgvMLNS_RowCommand(object sender, GridViewCommandEventArgs e)
            {
                try
                {
                    if (e.CommandName == "Delete")
                    {
                        // The row index comes from the NamingContainer of the ImageButton that
                        // raised the command. If the command source is not an ImageButton the cast
                        // throws, and the catch below logs the error.
                        GridViewRow row = (GridViewRow)((ImageButton)e.CommandSource).NamingContainer;
                        int rowID = row.RowIndex;
                        DataTable dt = new DataTable();
                        dt.Columns.Add(new DataColumn("txtSoThongBao", typeof(string)));
                        dt.Columns.Add(new DataColumn("txtNgayThongBao", typeof(string)));
                        dt.Columns.Add(new DataColumn("txtNoiDungVST", typeof(string)));
                        dt.Columns.Add(new DataColumn("txtSTN", typeof(string)));
                        dt.Columns.Add(new DataColumn("txtNDKCode", typeof(string)));
                        dt.Columns.Add(new DataColumn("txtMCHCode", typeof(string)));
                        DataRow dr;
                        TextBox txtSoThongBao, txtNgayThongBao, txtNoiDungVST, txtSTN, txtNDKCode, txtMCHCode;
                        string txxSTN;
                        foreach (GridViewRow rows in dgvMLNS.Rows)
                        {
                            dr = dt.NewRow();
                            txtSoThongBao = (TextBox)rows.FindControl("txtSoThongBao");
                            txtNgayThongBao = (TextBox)rows.FindControl("txtNgayThongBao");
                            txtNoiDungVST = (TextBox)rows.FindControl("txtNoiDungVST");
                            txtSTN = (TextBox)rows.FindControl("txtSTN");
                            txtNDKCode = (TextBox)rows.FindControl("txtNDKCode");
                            txtMCHCode = (TextBox)rows.FindControl("txtMCHCode");
                            dr["txtSoThongBao"] = txtSoThongBao.Text;
                            dr["txtNgayThongBao"] = txtNgayThongBao.Text;
                            dr["txtNoiDungVST"] = txtNoiDungVST.Text;
                            dr["txtNDKCode"] = txtNDKCode.Text;
                            dr["txtMCHCode"] = txtMCHCode.Text;
                            // Thousand and decimal separators and mask underscores are stripped
                            // before storage. For example, "1.000.000" becomes "1000000", and
                            // "2,500_" becomes "2500".
                            txxSTN = txtSTN.Text.Trim().Replace(",", "").Replace(".", "").Replace("_", "");
                            dr["txtSTN"] = txxSTN;
                            dt.Rows.Add(dr);
                        }

                        // The grid must keep at least one row. With a single row the delete is
                        // refused and the grid is left as it was.
                        if (dt.Rows.Count == 1)
                        {
                            MessageBox1.Show("Không xóa được !!!");
                            return;
                        }
                        
                        // rowID is the GridView row index. Rows were added to dt in the same
                        // order, so it points at the same row in the table.
                        dt.Rows.RemoveAt(rowID);

                    ////Store the current data to ViewState
                    ViewState["CurrentTable"] = dt;
                    // Rebinding from the saved table redraws the grid without the deleted row.
                    // Later postbacks can reload the same table from ViewState["CurrentTable"].
                    dgvMLNS.DataSource = dt;
                    dgvMLNS.DataBind();
                    }
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.grvListMLNS_RowUpdating", ex.Message);
                }
            }

            protected void dgvMLNS_RowDataBound(object sender, GridViewRowEventArgs e)
            {
                object objMessage = e.Row.DataItem;
                DataControlRowType rowType = e.Row.RowType;
            }

            protected void chkTPCP_CheckedChanged(object sender, EventArgs e)
            {
                // Checking TPCP unticks and hides the KBNN section and hides the reference input.
                // Both branches leave txtRV_Name editable with the plain style.
                if (chkTPCP.Checked)
                {
                    this.fdsTPCP.Visible = true;
                    this.chkKBNN.Checked = false;
                    this.fdsKBNN.Visible = false;
                    this.lblReference.Visible = false;
                    this.txtReference.Visible = false;
                    txtRV_Name.CssClass = "citad-txt";
                    txtRV_Name.ReadOnly = false;
                }
                else
                {
                    this.fdsTPCP.Visible = false;
                   
                    this.lblReference.Visible = true;
                    this.txtReference.Visible = true;
                    this.lblTax_Code.Visible = true;
                    this.txtTax_Code.Visible = true;
                    this.txtRV_Name.CssClass = "citad-txt";
                    this.txtRV_Name.ReadOnly = false;
                    // The same rule as in chkKBNN_CheckedChanged: only this exact reference
                    // literal is cleared when the section is turned off.
                    if (String.Compare(this.txtReference.Text, "IBPSVST000") == 0)
                    {
                        this.txtReference.Text = string.Empty;
                    }

                    Label6.Visible = true;
                }
            }

            protected void chkKiemToanNN_CheckedChanged(object sender, EventArgs e)
            {
                // These four checkboxes behave like a radio group: ticking one clears the other
                // three. Unticking leaves all four cleared. Each of the four handlers then
                // refreshes the grid headers.
                if (chkKiemToanNN.Checked)
                {
                    chkThanhTraTC.Checked = false;
                    chkThanhTraCP.Checked = false;
                    chkCQKhac.Checked = false;
                }
                this.loadInfoTaxType_02();
            }

            protected void chkThanhTraTC_CheckedChanged(object sender, EventArgs e)
            {
                if (chkThanhTraTC.Checked)
                {
                    chkKiemToanNN.Checked = false;
                    chkThanhTraCP.Checked = false;
                    chkCQKhac.Checked = false;
                }
                this.loadInfoTaxType_02();
            }

            protected void chkThanhTraCP_CheckedChanged(object sender, EventArgs e)
            {
                if (chkThanhTraCP.Checked)
                {
                    chkKiemToanNN.Checked = false;
                    chkThanhTraTC.Checked = false;
                    chkCQKhac.Checked = false;
                }
                this.loadInfoTaxType_02();
            }

            protected void chkCQKhac_CheckedChanged(object sender, EventArgs e)
            {
                if (chkCQKhac.Checked)
                {
                    chkKiemToanNN.Checked = false;
                    chkThanhTraTC.Checked = false;
                    chkThanhTraCP.Checked = false;
                }
                this.loadInfoTaxType_02();
            }

            protected void txtRelation_No_TextChanged(object sender, EventArgs e)
            {
                try
                {
                    // The relation number is trimmed and uppercased in the box itself, so the user
                    // sees the normalized value.
                    this.txtRelation_No.Text = this.txtRelation_No.Text.Trim().ToUpper();

                    // An empty number with a loaded record (hidMsg_Key not empty) puts the form
                    // back into INPUT mode. With hidMsg_Key empty, only the focus moves back to
                    // the box.
                    if (this.txtRelation_No.Text.Trim().Length == 0)
                    {
                        if (this.hidMsg_Key.Value.Length != 0)
                        {
                            subUpdateUI(CitadDBAction.INPUT);
                        }

                        this.hidFocusControlName.Value = this.txtRelation_No.ClientID;
                        this.ScriptManager1.SetFocus(txtRelation_No);
                        return;
                    }

                    string sRELATION_NO = this.txtRelation_No.Text.Trim();

                    // The RELATION_NO_FORMAT setting selects the check. "N" allows digits only and
                    // shows MSG515 on failure. Any other value uses the extended alphanumeric
                    // check and shows MSG516. In both cases the lookup below does not run when the
                    // check fails.
                    if (clsCommon.fcnGetENVControl("RELATION_NO_FORMAT") == "N")
                    {
                        if (!CitadRegex.IsWholeNumber(sRELATION_NO))
                        {
                            this.MessageBox1.Show(clsCommon.fcnGetMessage("MSG515"));
                            return;
                        }
                    }
                    else
                    {
                        if (!CitadRegex.IsAlphaNumericEx(sRELATION_NO))
                        {
                            this.MessageBox1.Show(clsCommon.fcnGetMessage("MSG516"));
                            return;
                        }
                    }

                    this.subGetTrxByRELATION_NO(this.txtRelation_No.Text.Trim().ToUpper());

                    // hidFocusControlName is always pointed at the service code list. Server-side
                    // focus moves there only when the list is enabled.
                    this.hidFocusControlName.Value = this.cboServ_Code.ClientID;

                    if (this.cboServ_Code.Enabled == true)
                    {
                        this.ScriptManager1.SetFocus(cboServ_Code);
                    }
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.txtRelation_No_TextChanged", ex.Message);
                    MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
                }
            }

            protected void cboServ_Code_SelectedIndexChanged(object sender, EventArgs e)
            {
                try
                {
                    // An empty selection clears the level-1 operation code, its display label and
                    // the hidden copy of that label, then stops.
                    if (this.cboServ_Code.SelectedValue == "")
                    {
                        this.txtOPRT1.Text = "";
                        this.lblDisplay_OP1.Text = "";
                        this.hidlblDisplay_OP1.Value = this.lblDisplay_OP1.Text;
                        this.ScriptManager1.SetFocus(cboServ_Code);
                        return;
                    }

                    #region Thuế/Phí
                    // The level-1 operation code is chosen from the first two characters of the
                    // item text. PN, PA and HP give 30, and LF, HF and HN give 31. Any other
                    // prefix keeps the code already in txtOPRT1. Item text shorter than two
                    // characters makes Substring throw, which ends in the MSG001 message.
                    switch (this.cboServ_Code.SelectedItem.Text.Substring(0, 2))
                    {
                        case "PN":
                        case "PA":
                        case "HP":
                            this.txtOPRT1.Text = "30";
                            break;
                        default:
                            break;
                    }
                    #endregion

                    #region Chuyển có giá trị cao
                    switch (this.cboServ_Code.SelectedItem.Text.Substring(0, 2))
                    {
                        case "LF":
                        case "HF":
                        case "HN":
                            this.txtOPRT1.Text = "31";
                            break;
                        default:
                            break;
                    }
                    #endregion

                    #region Kiểm tra giao dịch qua thị trường liên ngân hàng
                    //Kiem soat phi dich vu voi truong hop transaction: Interbank market
                    if (this.chkInterbankMarket.Checked == true && this.cboServ_Code.SelectedItem.Text.Substring(0, 2).Equals("HF") == false)
                    {
                        // A missing gstrLanguage session value throws here and ends in the general
                        // MSG001 error.
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            this.MessageBox1.Show("Transaction in Interbank Market only for High Value Credit Payment!", CITAD.Common.MessageBoxType.Error);
                        }
                        else
                        {
                            this.MessageBox1.Show("Giao dịch trên thị trường LNH chỉ sử dụng cho Lệnh chuyển có giá trị cao!", CITAD.Common.MessageBoxType.Error);
                        }
                    }
                    #endregion

                    // Looks up the level-1 operation name for the current code. The label text is
                    // also copied into hidlblDisplay_OP1.
                    this.lblDisplay_OP1.Text = clsCommon.fcnGetOperationName(this.txtOPRT1.Text, 1);
                    this.hidlblDisplay_OP1.Value = this.lblDisplay_OP1.Text;

                    //focus 
                    this.ScriptManager1.SetFocus(cboServ_Code);

                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.cboServ_Code_SelectedIndexChanged", ex.Message);
                    MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
                }
            }

            protected void cboLTH_SelectedIndexChanged(object sender, EventArgs e)
            {
                CBOLTH_SelectedChanged();
            }

            #region WebMethod
            /// <summary>
            /// Hiển thị trạng thái CI
            /// </summary>
            [WebMethod]
            public static string[] fcnGetCI(string i_strCI_Code, string i_strDirect)
            {
                // Returns ["", ""] for a blank code, [ID, CI_NAME] for a match, or ["", message]
                // on error. The search covers only rows with USED = 'U', and single quotes in the
                // code are doubled before they go into the query text. When several rows match,
                // the first one is used.
                string[] arr;
                try
                {
                    arr = new string[2] { "", "" };
                    if (i_strCI_Code.Trim().Length > 0)
                    {
                        TBLCI_LISTModule module = new TBLCI_LISTModule();
                        string sQuery = " FROM TBLCI_LIST WHERE USED = 'U' ";
                        sQuery += " AND CI_CODE ='" + i_strCI_Code.Trim().Replace("'", "''") + "'";
                        IList<TBLCI_LIST> dsCI = module.GetByQueryString(sQuery);

                        if (dsCI.Count > 0)
                        {
                            TBLCI_LIST objCI = dsCI[0];
                            // When the caller asks for direct ("1"), the bank must have
                            // DIRECT_TYPE "1". Otherwise the result carries MSG512 and no ID.
                            if (i_strDirect == "1" && objCI.DIRECT_TYPE != "1")
                            {
                                //Loi: khong chon sai chi nhanh nhan voi Rel trang la er
                                arr[1] = clsCommon.fcnGetMessage("MSG512", (string)HttpContext.Current.Session["gstrLanguage"]);
                            }
                            else
                            {
                                arr[0] = objCI.ID.ToString();
                                arr[1] = objCI.CI_NAME;
                            }
                        }
                        else
                        {
                            arr[1] = clsCommon.fcnGetMessage("MSG510", (string)HttpContext.Current.Session["gstrLanguage"]);
                        }

                    }
                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetCI", ex.Message);
                    // The lookup error is logged, and the caller gets only the generic MSG001
                    // text.
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            [WebMethod(true)]
            public static string fcnCheckExistRV_Code(string strRV_Code)
            {
                // Returns the text "true" or "false", not a bool. Unlike fcnGetCI, this query has
                // no USED filter, so a code matches whatever its USED value. A blank code gives
                // "false" without a query.
                string strresult = "false";
                if (strRV_Code.Trim().Length > 0)
                {
                    TBLCI_LISTModule module = new TBLCI_LISTModule();
                    string sQuery = " FROM TBLCI_LIST WHERE  ";
                    sQuery += "  CI_CODE ='" + strRV_Code.Trim().Replace("'", "''") + "'";
                    
                    IList<TBLCI_LIST> dsCI = module.GetByQueryString(sQuery);

                    if (dsCI.Count > 0)
                    {
                        strresult = "true"; //Exist CI_CODE;
                    }
                    else
                    {
                        strresult = "false"; //Not exist CI_CODE;
                    }
                }
                return strresult;
            }

            [WebMethod(true)]
            public static string[] fcnGetNDK(string i_ID, string controlID)
            {
                try
                {
                    // arr[1] echoes controlID unchanged, so the caller can match the reply to the
                    // input it came from. arr[0] is i_ID only when a record with that ID exists,
                    // and empty otherwise.
                    string[] arr = new string[2] { "", "" };
                    arr[1] = controlID;
                    TBLVST_NDK objNDK = new TBLVST_NDKModule().GetById(i_ID);
                    if (objNDK == null)
                        arr[0] = "";
                    else
                        arr[0] = i_ID;

                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetNDK", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            [WebMethod(true)]
            public static string[] fcnGetMCH(string i_ID, string controlID)
            {
                try
                {
                    // Same pattern as fcnGetNDK, except that the array has a third slot that is
                    // always returned empty.
                    string[] arr = new string[3] { "", "", "" };
                    arr[1] = controlID;
                    TBLVST_MCH objMCH = new TBLVST_MCHModule().GetById(i_ID);
                    if (objMCH == null)
                        arr[0] = "";
                    else
                        arr[0] = i_ID;

                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetMCH", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            /// <summary>
            /// Hiển thị tên giao dịch Operation1
            /// </summary>
            [WebMethod]
            public static string[] fcnGetOprt1(string i_ID)
            {
                try
                {
                    // Returns ["", ""] for an empty ID. When no record is found and GetById yields
                    // null, reading NAME throws. The inner catch turns that into ["", MORG19 text
                    // followed by the ID]. An exception from GetById itself goes to the outer
                    // catch.
                    string[] arr = new string[2] { "", "" };
                    if (i_ID.Length > 0)
                    {
                        TBLOPERATION1Module module = new TBLOPERATION1Module();
                        TBLOPERATION1 objOprt = module.GetById(i_ID);

                        try
                        {
                            arr[1] = objOprt.NAME;
                            arr[0] = i_ID;
                        }
                        catch (Exception ex)
                        {
                            arr[1] = clsCommon.fcnGetMessage("MORG19", (string)HttpContext.Current.Session["gstrLanguage"]) + " " + i_ID;
                        }
                    }
                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetOprt1", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            /// <summary>
            /// Hiển thị tên giao dịch Operation2
            /// </summary>
            [WebMethod]
            public static string[] fcnGetOprt2(string i_ID)
            {
                try
                {
                    // Same flow as fcnGetOprt1, but using the level-2 operation table.
                    string[] arr = new string[2] { "", "" };
                    if (i_ID.Length > 0)
                    {
                        TBLOPERATION2Module module = new TBLOPERATION2Module();
                        TBLOPERATION2 objOprt = module.GetById(i_ID);

                        try
                        {
                            arr[1] = objOprt.NAME;
                            arr[0] = i_ID;
                        }
                        catch (Exception ex)
                        {
                            arr[1] = clsCommon.fcnGetMessage("MORG19", (string)HttpContext.Current.Session["gstrLanguage"]) + " " + i_ID;
                        }
                    }
                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetOprt2", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            /// <summary>
            /// Hiển thị diễn giải loại giao dịch
            /// </summary>
            [WebMethod(true)]
            public static string[] fcnGetTrxType(string i_ID)
            {
                try
                {
                    // The name column follows the session language: NAME_E for "en-US" and NAME_V
                    // for any other value. A missing record or a missing language value ends in
                    // the inner catch with the fixed "Nhập sai mã" text plus the ID.
                    string[] arr = new string[2] { "", "" };
                    if (i_ID.Length > 0)
                    {
                        TBLTRX_TYPEModule module = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE objTRX = module.GetById(i_ID);
                        try
                        {
                            if (HttpContext.Current.Session["gstrLanguage"].ToString() == "en-US")
                            {
                                arr[1] = objTRX.NAME_E;
                            }
                            else
                            {
                                arr[1] = objTRX.NAME_V;
                            }
                            arr[0] = i_ID;
                        }
                        catch (Exception ex)
                        {
                            arr[1] = "Nhập sai mã " + i_ID;
                        }
                    }
                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetTrxType", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            /// <summary>
            /// Hiển thị diễn giải loại tiền tệ
            /// </summary>
            [WebMethod]
            public static string[] fcnGetCurrency(string i_ID)
            {
                try
                {
                    // On a match, slot 1 holds the CURRENCY field of the record. When no record is
                    // found, the result is ["", "Nhập sai mã " + ID].
                    string[] arr = new string[2] { "", "" };
                    if (i_ID.Length > 0)
                    {
                        TBLCURRENCYModule module = new TBLCURRENCYModule();
                        TBLCURRENCY obj = module.GetById(i_ID);
                        try
                        {
                            arr[1] = obj.CURRENCY;
                            arr[0] = i_ID;
                        }
                        catch (Exception ex)
                        {
                            arr[1] = "Nhập sai mã " + i_ID;
                        }
                    }

                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetCurrency", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            [WebMethod(true)]
            public static string[] fcnGetValuablePapers(string i_ID)
            {
                try
                {
                    // Same lookup pattern as fcnGetTrxType, but reading the valuable-papers table.
                    string[] arr = new string[2] { "", "" };
                    if (i_ID.Length > 0)
                    {
                        TBLVALUABLE_PAPERSModule module = new TBLVALUABLE_PAPERSModule();
                        TBLVALUABLE_PAPERS objAL = module.GetById(i_ID);
                        try
                        {
                            if (HttpContext.Current.Session["gstrLanguage"].ToString() == "en-US")
                            {
                                arr[1] = objAL.NAME_E;
                            }
                            else
                            {
                                arr[1] = objAL.NAME_V;
                            }
                            arr[0] = i_ID;
                        }
                        catch (Exception ex)
                        {
                            arr[1] = "Nhập sai mã " + i_ID;
                        }
                    }
                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetValuablePaper", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            /// <summary>
            /// Returns the collecting-office name, or "" when no row matches or any error occurs.
            /// The column is NAME_V only for "vi-VN" and NAME_E otherwise. fcnGetCQT instead tests
            /// for "en-US", so any other language value, such as "fr-FR", gets the English name
            /// here and the Vietnamese name there.
            /// </summary>
            private string fcnGetCQTName(string sCode)
            {
                string sName = "";

                try
                {
                    clsDAL objDAL = new clsDAL();
                    string sColCQT_NAME = Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
                    string strQuery = "";
                    strQuery = " SELECT " + sColCQT_NAME + " AS NAME ";
                    strQuery += " FROM TBLVST_CQT ";
                    strQuery += " WHERE MA_CQTHU='" + sCode.Replace("'", "''") + "'";
                    strQuery += " ORDER BY MA_CQTHU ASC ";

                    DataSet ds = objDAL.fcnExecQuery(strQuery);
                    sName = ds.Tables[0].Rows[0]["NAME"].ToString();

                    return sName;
                }
                catch (Exception ex)
                {
                    return sName;
                }
            }

            [WebMethod(true)]
            public static string[] fcnGetCQT(string i_ID)
            {
                try
                {
                    string[] arr = new string[2] { "", "" };
                    // The ID "0000000" is treated like an empty ID: the result is ["", ""] and no
                    // query runs.
                    if (i_ID.Length > 0 && i_ID != "0000000")
                    {
                        try
                        {
                            clsDAL objDAL = new clsDAL();
                            string strQuery = " SELECT MA_CQTHU,NAME_V,NAME_E,CQT_ID FROM TBLVST_CQT ";
                            strQuery = strQuery + " WHERE MA_CQTHU = '" + i_ID.Replace("'", "''") + "'";

                            DataSet ds = objDAL.fcnExecQuery(strQuery);
                            DataTable dtCQTs = ds.Tables[0];

                            if (HttpContext.Current.Session["gstrLanguage"].ToString() == "en-US")
                            {
                                // When no row matches, Rows[0] throws. The inner catch then
                                // returns the "Nhập sai mã" text with the ID.
                                arr[1] = dtCQTs.Rows[0]["NAME_E"].ToString();
                            }
                            else
                            {
                                arr[1] = dtCQTs.Rows[0]["NAME_V"].ToString();
                            }
                            arr[0] = i_ID;
                        }
                        catch (Exception ex)
                        {
                            arr[1] = "Nhập sai mã " + i_ID;
                        }
                    }

                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetCQT", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }

            [WebMethod(true)]
            public static string[] fcnGetDBHC(string i_ID)
            {
                try
                {
                    string[] arr = new string[2] { "", "" };
                    if (i_ID.Length > 0)
                    {
                        TBLVST_XNKModule module = new TBLVST_XNKModule();
                        // When no record is found and obj is null, reading the name throws. The
                        // inner catch then sets the "Nhập sai mã" text.
                        TBLVST_XNK obj = module.GetById(i_ID);

                        try
                        {
                            if (HttpContext.Current.Session["gstrLanguage"].ToString() == "en-US")
                            {
                                arr[1] = obj.NAME_E.ToString();
                            }
                            else
                            {
                                arr[1] = obj.NAME_V.ToString();
                            }
                            arr[1] = "";
                            arr[0] = i_ID;
                        }
                        catch (Exception ex)
                        {
                            arr[1] = "Nhập sai mã " + i_ID;
                        }
                    }
                    return arr;
                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnGetXNK", ex.Message);
                    throw new Exception(clsCommon.fcnGetMessage("MSG001"));
                }
            }
            #endregion
            #region InitializeCulture
            /// <summary>
            /// Thiết lập ngôn ngữ hiển thị: English | Vietnamess
            /// </summary>
            protected override void InitializeCulture()
            {
                try
                {
                    // The thread culture and UI culture are set from the session before
                    // base.InitializeCulture, so formatting and local resources follow the user's
                    // language. A value that is not a valid culture name makes CultureInfo throw,
                    // and the exception is passed on.
                    if (Session["gstrLanguage"] != null)
                    {
                        string lang = (string)Session["gstrLanguage"];
                        CultureInfo ci = new CultureInfo(lang);
                        Thread.CurrentThread.CurrentCulture = ci;
                        Thread.CurrentThread.CurrentUICulture = ci;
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
            /// With FORMAT_RELATION_NO empty, the input is returned exactly as given and is not
            /// uppercased. Otherwise clsRelationNO.MakeValue formats it with a timestamp.
            /// </summary>
            private string fcnGenRELATION_NO(string i_strRELATION_NO)
            {
                string strResult = "";
                string sFormatRelationNO = clsCommon.fcnGetENVControl("FORMAT_RELATION_NO");
                if (sFormatRelationNO == "")
                {
                    return i_strRELATION_NO;
                }
                string strNgayGio = "";
                // The timestamp joins the application's CI date string with the current clock time
                // as HHmmss. For example, at 14:05:09 the string ends in "140509".
                // clsCommon.fcnDateExact then parses the joined string.
                strNgayGio = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                DateTime dtInputDate = clsCommon.fcnDateExact(strNgayGio);

                clsRelationNO objRelationNO = new clsRelationNO();
                strResult = objRelationNO.MakeValue(sFormatRelationNO, i_strRELATION_NO, dtInputDate);

                // An empty formatted result falls back to the input. Whichever string is kept is
                // then uppercased.
                if (strResult.Length == 0)
                {
                    strResult = i_strRELATION_NO;
                }

                return strResult.ToUpper();
            }

            /// <summary>
            /// Builds the XML by string concatenation in a fixed element order. Every value passes
            /// through fcnXmlEscape. On any exception the error is logged and an empty string is
            /// returned, so callers must treat "" as failure.
            /// </summary>
            private string fcnCreateXMLString(CITAD.Common.VST objVst)
            {
                string sXMLString = "";
                try
                {
                    sXMLString = "<?xml" + " version=\"1.0\" ?>";
                    sXMLString += "<VST>";
                    sXMLString += "<STC>" + fcnXmlEscape(objVst.STC) + "</STC>";
                    sXMLString += "<SCT>" + fcnXmlEscape(objVst.SCT) + "</SCT>";
                    sXMLString += "<KCT>" + fcnXmlEscape(objVst.KCT) + "</KCT>";
                    sXMLString += "<TNT>" + fcnXmlEscape(objVst.TNT) + "</TNT>";
                    sXMLString += "<DNT>" + fcnXmlEscape(objVst.DNT) + "</DNT>";
                    sXMLString += "<MST>" + fcnXmlEscape(objVst.MST) + "</MST>";
                    sXMLString += "<MDB>" + fcnXmlEscape(objVst.MDB) + "</MDB>";
                    sXMLString += "<CQT>" + fcnXmlEscape(objVst.CQT) + "</CQT>";
                    sXMLString += "<TCQ>" + fcnXmlEscape(objVst.TCQ) + "</TCQ>";
                    sXMLString += "<NNT>" + fcnXmlEscape(objVst.NNT) + "</NNT>";
                    sXMLString += "<LTH>" + fcnXmlEscape(objVst.LTH) + "</LTH>";
                    sXMLString += "<TKN>" + fcnXmlEscape(objVst.MDT) + "</TKN>";
                    sXMLString += "<KLN>" + fcnXmlEscape(objVst.KLN) + "</KLN>";

                    // One VSTD element is appended for each detail line. When VSTDs is null or
                    // empty, the document has header elements only.
                    if (objVst.VSTDs != null && objVst.VSTDs.Count > 0)
                    {
                        foreach (CITAD.Common.VSTD objVstd in objVst.VSTDs)
                        {
                            sXMLString += "<VSTD>";
                            sXMLString += "<STK>" + fcnXmlEscape(objVstd.STK) + "</STK>";
                            sXMLString += "<NTK>" + fcnXmlEscape(objVstd.NTK) + "</NTK>";
                            sXMLString += "<NDN>" + fcnXmlEscape(objVstd.NDN) + "</NDN>";
                            sXMLString += "<MCH>" + fcnXmlEscape(objVstd.MCH) + "</MCH>";
                            sXMLString += "<MND>" + fcnXmlEscape(objVstd.MND) + "</MND>";
                            sXMLString += "<STN>" + fcnXmlEscape(objVstd.STN) + "</STN>";
                            sXMLString += "</VSTD>";
                        }
                    }
                    sXMLString += "</VST>";
                    return sXMLString;
                }
                catch (Exception ex)
                {
                    sXMLString = "";
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.CreateXMLString", ex.Message);
                    return sXMLString;
                }
            }

            /// <summary>
            /// A null value becomes "". Otherwise the value's ToString result is escaped with
            /// SecurityElement.Escape, which replaces &lt;, &gt;, &amp;, " and ' with entities. For
            /// example, "A&amp;B" becomes "A&amp;amp;B".
            /// </summary>
            private static string fcnXmlEscape(object oValue)
            {
                if (oValue == null)
                {
                    return "";
                }
                return System.Security.SecurityElement.Escape(oValue.ToString());
            }

            /// <summary>
            /// Returns true when either code's three-character system part has a row in tblvst_pht
            /// with USED = 'U'. The CI code is checked first, and the indirect code only when the
            /// CI code finds nothing.
            /// </summary>
            private bool fcnCheckPhoiHopThu(string sO_CI_CODE, string sO_INDIRECT_CODE)
            {
                try
                {
                    clsDAL objDAL = new clsDAL();
                    string sMode = "";
                    // The system part is Substring(2, 3). For example, "01201001" gives "201". A
                    // code shorter than five characters, or a null code, throws and ends in the
                    // catch, which returns false.
                    string sO_SYSTEM_CODE = sO_CI_CODE.Substring(2, 3);
                    sMode = "select * from tblvst_pht where used='U' and ci_system_id='" + sO_SYSTEM_CODE.Replace("'", "''") + "'";
                    DataSet ds = objDAL.fcnExecQuery(sMode);
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        return true;
                    }

                    sO_SYSTEM_CODE = sO_INDIRECT_CODE.Substring(2, 3);
                    sMode = "select * from tblvst_pht where used='U' and ci_system_id='" + sO_SYSTEM_CODE.Replace("'", "''") + "'";
                    ds = objDAL.fcnExecQuery(sMode);
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        return true;
                    }

                    return false;

                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnCheckPhoiHopThu", ex.Message);
                    return false;
                }
            }

            private void loadInfoTaxType_02()
            {
                // The first three grid header cells are relabelled from local resources only when
                // cboLTH holds the PHI_LEPHI_BO_NGANH value. For any other value the headers are
                // left unchanged.
                bool isPhi_Le_Phi = string.Compare(cboLTH.SelectedValue, PHI_LEPHI_BO_NGANH) == 0;
                if (isPhi_Le_Phi == true)
                {
                    dgvMLNS.HeaderRow.Cells[0].Text = (string)GetLocalResourceObject("lblTitleSoHoSoResource1.Text");
                    dgvMLNS.HeaderRow.Cells[1].Text = (string)GetLocalResourceObject("lblTitleNgayHoSoResource1.Text");
                    dgvMLNS.HeaderRow.Cells[2].Text = (string)GetLocalResourceObject("lblTitlePhiResource1.Text");
                }
            }

    protected void txtTenCQT_TextChanged(object sender, EventArgs e)
    {
        // An empty office name gets the plain style, and txtRV_Name is made editable. A non-empty
        // name gets the read-only style class only. The ReadOnly property of txtTenCQT is not
        // changed here.
        if (string.IsNullOrEmpty(txtTenCQT.Text) == true)
        {
            txtTenCQT.CssClass = "citad-txt";
            txtRV_Name.ReadOnly = false;

        }
        else
        {
            txtTenCQT.CssClass = "citad-txt citad-txtReadonly";
        }
    }

    protected void rboNopNSNN_CheckedChanged(object sender, EventArgs e)
    {
        // Each of these three radio handlers only reapplies the grid header labels for the
        // selected tax type.
        loadInfoTaxType_02();
    }

    protected void rboTKTamThu_CheckedChanged(object sender, EventArgs e)
    {
        loadInfoTaxType_02();
    }

    protected void rboTKThuHoi_CheckedChanged(object sender, EventArgs e)
    {
        loadInfoTaxType_02();
    }
}
}
