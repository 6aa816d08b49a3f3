/*
 * Prepares the transfer-order detail page for one of three modes: entering a new order, modifying
 * one, or viewing it read-only. In INPUT mode it loads the sending bank record by the
 * application-level CI id and uses it to fill the sender, indirect-sender and fee bank fields. It
 * then sets the business date and the login user, clears most other fields, and resets the tax
 * choices and the budget grid. A single readonly flag then locks or unlocks the editable fields
 * for every mode, after which each mode sets its own button states and INPUT picks operation code
 * 1 from the first service code. Fee-bank editability then depends on the bank's class, and
 * fcnInitCompareValue runs last.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Controls;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Common;
namespace CITAD.Modules.TaoLenhChuyenTien.Web
{
    public partial class frmDetailOrg : System.Web.UI.Page
    {
        /// <summary>
        /// Any exception raised here, including those from parsing application values, is written
        /// to the log file under this method's name and then thrown again to the caller.
        /// </summary>
        private void subUpdateUI(CitadDBAction actionID)
        {
            try
            {
                // Starts locked, so READONLY and any action value not matched below leave every
                // listed field read-only.
                bool blnReadonly = true;
                switch (actionID)
                {
                    case CitadDBAction.INPUT:
                        {
                            hidMsg_Key.Value = "";
                            blnReadonly = false;
                            txtRelation_No.Text = "";
                            #region THÔNG TIN NGÂN HÀNG GỬI
                            TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                            TBLCI_LIST objTBLCI_LIST;
                            try
                            {
                                // long.Parse fails if the application CI id is missing or not
                                // numeric, and the failure reaches the outer handler.
                                var lstTBLCI_LIST = objTBLCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString()));
                                // When no row matches, a second full fetch only decides which
                                // message to show: an empty table means the bank code file is not
                                // loaded, otherwise the configured CI id is absent from it. Both
                                // cases return at once, so the field locking, button states and
                                // fcnInitCompareValue below are skipped for this call.
                                if (lstTBLCI_LIST.Count == 0)
                                {
                                    lstTBLCI_LIST = objTBLCI_LISTModule.GetAll();
                                    if(lstTBLCI_LIST.Count == 0)
                                    {
                                        MessageBox1.Show("Chưa nhận đầy đủ file chứng thư số(file bảng mã ngân hàng)");
                                    }
                                    else
                                    {
                                        MessageBox1.Show("Không tồn tại thông tin ngân hàng gửi lệnh. Kiểm tra lại thông tin hệ thống ngân hàng " +
                                    "hoặc cập nhật lại file chứng thư số.");
                                    }
                                    return;
                                }
                                // If several rows match the id, the first one is used.
                                objTBLCI_LIST = lstTBLCI_LIST[0];
                            }
                            catch (Exception)
                            {
                                throw;
                            }
                            // One bank record serves as the sending bank, the indirect sending
                            // bank and the fee-paying bank.
                            txtOCI_Code.Text = objTBLCI_LIST.CI_CODE;
                            lblOCI_Name.Text = objTBLCI_LIST.CI_NAME;
                            hidO_CI_ID.Value = objTBLCI_LIST.ID.ToString();
                            txtO_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                            lblO_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;
                            hidlblO_Indirect_Name.Value = lblO_Indirect_Name.Text;
                            hidO_Indirect_ID.Value = objTBLCI_LIST.ID.ToString();
                            txtFeeCICode.Text = objTBLCI_LIST.CI_CODE;
                            lblFeeCIName.Text = objTBLCI_LIST.CI_NAME;
                            // Copies the indirect name label, which at this point holds the same
                            // CI_NAME as the fee bank label.
                            hidlblFeeCIName.Value = lblO_Indirect_Name.Text;
                            hidFeeCI_ID.Value = objTBLCI_LIST.ID.ToString();
                            #endregion
                            // The application date must be exactly yyyyMMdd; it is shown as
                            // dd/MM/yyyy, and a value in any other form throws here.
                            txtDate.Text = DateTime.ParseExact((string)Application["gstrCI_Date"], "yyyyMMdd",
                                                               new System.Globalization.DateTimeFormatInfo()).ToString("dd/MM/yyyy");
                            dtpTRX_Date.Text = txtDate.Text;
                            txtTime.Text = "";
                            txtRCI_Code.Text = "";
                            lblRCI_Name.Text = "";
                            hidlblRCI_Name.Value = lblRCI_Name.Text;
                            hidR_CI_ID.Value = "";
                            txtUser_ID.Text = (String)Session["gstrLoginID"];
                            txtAmount.Text = "";
                            txtCurrency.Text = "VND";
                            txtSerial_No.Text = "";
                            txtDisplaySDTime.Text = "";
                            txtStatus.Text = clsCommon.fcnGetStatus(1);
                            txtSD_Name.Text = "";
                            txtSD_Code.Text = "";
                            txtSD_ADDR.Text = "";
                            txtSD_ACCNT.Text = "";
                            txtSD_Indentify.Text = "";
                            txtRV_Name.Text = "";
                            txtRV_Code.Text = "";
                            txtRV_ADDR.Text = "";
                            txtRV_ACCNT.Text = "";
                            hidR_Indirect_ID.Value = "";
                            txtR_Indirect_Code.Text = "";
                            lblR_Indirect_Name.Text = "";
                            txtTenCQT.CssClass = "citad-txt";
                            hidlblR_Indirect_Name.Value = lblR_Indirect_Name.Text;
                            txtRV_Indentify.Text = "";
                            txtTax_Code.Text = "";
                            txtReference.Text = "";
                            txtContent.Text = "";
                            // Operation code 2 defaults to "100", and its display name is looked
                            // up at level 2.
                            txtOPRT2.Text = "100";
                            lblDisplay_OP2.Text = clsCommon.fcnGetOperationName("100", 2);
                            hidlblDisplay_OP2.Value = lblDisplay_OP2.Text;
                            cboFee_Flag.SelectedValue = "1";
                            fdsDebit.Visible = false;
                            cboServ_Code.Enabled = true;
                            hidMAC.Value = "";
                            txtTrxType.Text = "";
                            lblTrxType.Text = "";
                            hidlblTrxType.Value = "";
                            txtLaiSuat.Text = "";
                            txtKyHan.Text = "";
                            txtCurrency2.Text = "";
                            lblCurrency.Text = "";
                            hidlblCurrency.Value = "";
                            txtValuablePapers.Text = "";
                            lblValuablePapers.Text = "";
                            hidlblValuablePapers.Value = "";
                            txtReference.Enabled = true;
                            txtOPRT2.Enabled = true;
                            hdf_txtReference.Value = "";
                            // Stores the just-set operation code and its name as the old values,
                            // after the defaults above are in place.
                            F_Old_txtOPRT2.Value = txtOPRT2.Text;
                            F_Old_lblOPRT2.Value = lblDisplay_OP2.Text;
                            txtGovBonds_Code.Text = "";
                            // When chkKBNN is checked, the content starts from the "TGUI: TNHAN:"
                            // template and txtRV_Name keeps whatever ReadOnly state it already
                            // had. Otherwise the receiver name is made editable and the content is
                            // cleared.
                            if (chkKBNN.Checked)
                            {
                                txtContent.Text = "TGUI: TNHAN:";
                            }
                            else
                            {
                                txtRV_Name.ReadOnly = false;
                                txtRV_Name.CssClass = "citad-txt";
                                txtContent.Text = "";
                            }
                            txtSoThamCHieu.Text = "";
                            txtSoCT.Text = "";
                            txtKyHieuCT.Text = "";
                            txtTNT.Text = "";
                            txtDNT.Text = "";
                            txtSD_TaxCode.Text = "";
                            txtMaDBHC.Text = "";
                            txtNNT.Text = "";
                            txtCQT.Text = "";
                            txtTenCQT.Text = "";
                            cboLTH.SelectedIndex = 0;
                            rboNopNSNN.Checked = true;
                            rboTKTamThu.Checked = false;
                            rboTKThuHoi.Checked = false;
                            chkKiemToanNN.Checked = false;
                            chkThanhTraCP.Checked = false;
                            chkThanhTraTC.Checked = false;
                            chkCQKhac.Checked = false;
                            // Runs after cboLTH is reset to its first item, so the dependent
                            // controls match that item; the budget grid is then reset to its
                            // starting row.
                            CBOLTH_SelectedChanged();
                            SetInitialRowToGrid();
                            ScriptManager1.SetFocus(txtRelation_No);
                            break;
                        }
                    // MODIFY and READONLY leave field values as they are and only change
                    // editability and buttons.
                    case CitadDBAction.MODIFY:
                        cboServ_Code.Enabled = true;
                        blnReadonly = false;
                        break;
                    case CitadDBAction.READONLY:
                        cboServ_Code.Enabled = false;
                        blnReadonly = true;
                        break;
                }
                // Applied in every mode, so an INPUT call that returned early never reaches these
                // lines.
                txtRCI_Code.ReadOnly = blnReadonly;
                txtAmount.ReadOnly = blnReadonly;
                txtSD_Name.ReadOnly = blnReadonly;
                txtSD_Code.ReadOnly = blnReadonly;
                txtSD_ADDR.ReadOnly = blnReadonly;
                txtSD_ACCNT.ReadOnly = blnReadonly;
                txtO_Indirect_Code.ReadOnly = blnReadonly;
                txtSD_Indentify.ReadOnly = blnReadonly;
                txtRV_Code.ReadOnly = blnReadonly;
                txtRV_ADDR.ReadOnly = blnReadonly;
                txtRV_ACCNT.ReadOnly = blnReadonly;
                txtR_Indirect_Code.ReadOnly = blnReadonly;
                txtRV_Indentify.ReadOnly = blnReadonly;
                txtTax_Code.ReadOnly = blnReadonly;
                txtTNT.ReadOnly = blnReadonly;
                txtDNT.ReadOnly = blnReadonly;
                txtSD_TaxCode.ReadOnly = blnReadonly;
                txtNNT.ReadOnly = blnReadonly;
                txtCQT.ReadOnly = blnReadonly;
                // txtTenCQT is locked only in READONLY; in INPUT and MODIFY its ReadOnly state is
                // left unchanged.
                if (actionID == CitadDBAction.READONLY)
                {
                    txtTenCQT.ReadOnly = blnReadonly;
                }
                cboLTH.Enabled = !blnReadonly;
                rboNopNSNN.Enabled = !blnReadonly;
                rboTKTamThu.Enabled = !blnReadonly;
                rboTKThuHoi.Enabled = !blnReadonly;
                dgvMLNS.Enabled = !blnReadonly;
                txtReference.ReadOnly = blnReadonly;
                txtContent.ReadOnly = blnReadonly;
                txtFeeCICode.ReadOnly = blnReadonly;
                // Delete and Save first follow the flag, and the mode switch below may override
                // them.
                btnDelete.Enabled = !blnReadonly;
                btnSave.Enabled = !blnReadonly;
                switch (actionID)
                {
                    case CitadDBAction.INPUT:
                        {
                            // A new order cannot be deleted. The counter shows 0 over the number
                            // of items in objCITADSession, for example "0/5" when it holds five.
                            btnDelete.Enabled = false;
                            lblTongSo.Text = "0/" + objCITADSession.Count;
                            subLoadCboServ_Code();
                            if (this.cboServ_Code.Items.Count > 0)
                            {
                                cboServ_Code.SelectedIndex = 0;
                                // Substring(0, 2) throws if the first service item text is shorter
                                // than two characters.
                                string phanloaikt = cboServ_Code.SelectedItem.Text.Substring(0, 2);
                                // PA, PN and HP give operation code 1 = "31", while LF, HF and HN
                                // give "30"; any other prefix leaves txtOPRT1 with its earlier
                                // text, and that text is then used for the name lookup.
                                switch (phanloaikt)
                                {
                                    case "PA":
                                        txtOPRT1.Text = "31";
                                        break;
                                    case "PN":
                                        txtOPRT1.Text = "31";
                                        break;
                                    case "HP":
                                        txtOPRT1.Text = "31";
                                        break;
                                    case "LF":
                                        txtOPRT1.Text = "30";
                                        break;
                                    case "HF":
                                        txtOPRT1.Text = "30";
                                        break;
                                    case "HN":
                                        txtOPRT1.Text = "30";
                                        break;
                                }
                                lblDisplay_OP1.Text = clsCommon.fcnGetOperationName(this.txtOPRT1.Text, 1);
                                hidlblDisplay_OP1.Value = lblDisplay_OP1.Text;
                            }
                            else
                            {
                                this.txtOPRT1.Text = "";
                                lblDisplay_OP1.Text = "";
                                hidlblDisplay_OP1.Value = lblDisplay_OP1.Text;
                            }
                            hidFocusControlName.Value = this.txtRelation_No.ClientID;
                            break;
                        }
                    case CitadDBAction.MODIFY:
                        // In MODIFY, Save stays enabled only when the ORG_READONLY environment
                        // control equals "F".
                        btnSave.Enabled = clsCommon.fcnGetENVControl("ORG_READONLY") == "F";
                        break;
                }
                // Previous and Next are enabled only when objCITADSession holds at least one item.
                btnPrevios.Enabled = btnNext.Enabled = objCITADSession.Count > 0;

                // The fee code is writable only in INPUT and MODIFY, so this lookup is skipped in
                // READONLY.
                if (txtFeeCICode.ReadOnly == false)
                {
                    TBLCI_LISTModule objCIModule = new TBLCI_LISTModule();
                    TBLCI_LIST obj = new TBLCI_LIST();
                    obj = objCIModule.GetById(long.Parse(Application["gstrCI_ID"].ToString()));
                    if (obj != null)
                    {
                        // Only a bank whose class is "S" (any case) may change the fee bank; if no
                        // record is found, the Enabled state is left unchanged.
                        if (obj.CI_CLASS.ToUpper() != "S")
                        {
                            txtFeeCICode.Enabled = false;
                        }
                        else
                        {
                            txtFeeCICode.Enabled = true;
                        }
                    }
                }
                // Called after all values and control states are set, and not reached when the
                // INPUT branch returns early.
                fcnInitCompareValue();
            }
            catch (Exception exh)
            {
                // Only the exception message is logged, not its stack trace.
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.subUpdateUI", exh.Message);
                throw exh;
            }
        }
    }
}
