using System;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;

namespace CITAD.Modules.TaoLenhChuyenTien.Web {
    
    
    public partial class frmDetailOrg {
        private void subShowRecord(CITAD.Core.Domain.TBLTRANSACTIONMSG_ORG tbltrx)
        {
            try
            {
                chkInterbankMarket.Checked = false;
                txtValuablePapers.Enabled = true;
                subUpdateUI(CitadDBAction.INPUT);

                if (!fcnIsSERVICE_CODE(tbltrx.TRX_TYPE))
                {
                    objCITADSession.Remove(tbltrx.ID);
                    MessageBox1.Show("MORG100: " + clsCommon.fcnGetMessage("MORG100") + tbltrx.RELATION_NO, MessageBoxType.Error);
                    return;
                }
                objCITADSession.Add(tbltrx.ID);
                CitadDBAction enumNextAction = CitadDBAction.READONLY;

                if (tbltrx.INPUT_TYPE == "C") //Chuyen tien
                {
                    if (clsCommon.fcnIsEdit((int)pPersonAs, tbltrx.TRX_STATUS))
                    {
                        string _pPerson = "";
                        switch (pPersonAs)
                        {
                            case PersonAs.Conf:
                                _pPerson = tbltrx.CONFIRM_ID + "";
                                break;
                            case PersonAs.Orign:
                                _pPerson = tbltrx.ORIG_ID + "";
                                break;
                        }
                        if (tbltrx.INPUT_TYPE == "H" || tbltrx.INPUT_TYPE == "M")
                        {
                            if (_pPerson == "")
                            {
                                if (tbltrx.PROCESS == 1 || tbltrx.PROCESS == 4 || tbltrx.PROCESS == 6)
                                    enumNextAction = CitadDBAction.MODIFY;
                            }
                            else if (_pPerson == (string)Session["gstrLoginID"])
                            {
                                enumNextAction = CitadDBAction.MODIFY;
                            }
                        }
                        else if (_pPerson == (string)Session["gstrLoginID"] || string.IsNullOrEmpty(tbltrx.ORIG_ID) && tbltrx.PROCESS == 1)
                            enumNextAction = CitadDBAction.MODIFY;

                    }
                }
                else if (clsCommon.fcnCheckMAC(tbltrx) == false)
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                }
                else if (clsCommon.fcnIsEdit((int)pPersonAs, tbltrx.TRX_STATUS))
                {
                    string _pPerson = "";
                    switch (pPersonAs)
                    {
                        case PersonAs.Conf:
                            _pPerson = tbltrx.CONFIRM_ID + "";
                            break;
                        case PersonAs.Orign:
                            _pPerson = tbltrx.ORIG_ID + "";
                            break;
                    }
                    if (tbltrx.INPUT_TYPE == "H" || tbltrx.INPUT_TYPE == "M")
                    {
                        if (_pPerson == "")
                        {
                            if (tbltrx.PROCESS == 1 || tbltrx.PROCESS == 4 || tbltrx.PROCESS == 6)
                                enumNextAction = CitadDBAction.MODIFY;
                        }
                        else if (_pPerson == (string)Session["gstrLoginID"])
                        {
                            enumNextAction = CitadDBAction.MODIFY;
                        }
                    }
                    else if (_pPerson == (string)Session["gstrLoginID"])
                    {
                        enumNextAction = CitadDBAction.MODIFY;
                    }
                }

                switch (enumNextAction)
                {
                    case CitadDBAction.MODIFY:
                        subLoadCboServ_Code();
                        break;
                    case CitadDBAction.READONLY:
                        subLoadCboServ_CodeAll();
                        break;
                }

                
                hidMsg_Key.Value = tbltrx.ID;
                if (tbltrx.TRX_TYPE + "" != "")
                {
                    cboServ_Code.SelectedValue = tbltrx.TRX_TYPE;
                }
                txtRelation_No.Text = tbltrx.RELATION_NO;

                if (tbltrx.O_CI_ID + "" != "")
                {
                    hidO_CI_ID.Value = tbltrx.O_CI_ID.ToString();
                    TBLCI_LIST tCI_List = new TBLCI_LISTModule().GetById(tbltrx.O_CI_ID.Value);
                    txtOCI_Code.Text = tCI_List.CI_CODE;
                    lblOCI_Name.Text = tCI_List.CI_NAME;
                }
                if (tbltrx.TRX_DATE + "" != "")
                {
                    txtDate.Text = clsCommon.fcnShortDateExact(tbltrx.TRX_DATE).ToString("dd/MM/yyyy");
                }
                if (tbltrx.CREATE_TIME + "" != "")
                {
                    txtTime.Text = clsCommon.fcnDateExact(tbltrx.CREATE_TIME).ToString("HH:mm:ss");
                }
                if (tbltrx.R_CI_ID + "" != "")
                {
                    hidR_CI_ID.Value = tbltrx.R_CI_ID.ToString();
                    TBLCI_LIST tCI_List = new TBLCI_LISTModule().GetById(tbltrx.R_CI_ID.Value);
                    txtRCI_Code.Text = tCI_List.CI_CODE;
                    lblRCI_Name.Text = tCI_List.CI_NAME;
                    hidlblRCI_Name.Value = lblRCI_Name.Text;
                }
                txtUser_ID.Text = (string)Session["gstrLoginID"];
                switch (tbltrx.PROCESS)
                {
                    case 1:
                    case 2:
                        txtUser_ID.Text = tbltrx.ORIG_ID;
                        break;
                    case 3:
                    case 4:
                        txtUser_ID.Text = tbltrx.CONFIRM_ID;
                        break;
                    default:
                        txtUser_ID.Text = tbltrx.APPR_ID;
                        break;
                }
                txtAmount.Text = tbltrx.AMOUNT;
                txtCurrency.Text = tbltrx.CURRENCY;
                txtSerial_No.Text = tbltrx.SERIAL_NO;
                if (tbltrx.SD_TIME + "" != "")
                {
                    txtDisplaySDTime.Text = clsCommon.fcnDateExact(tbltrx.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                }
                if (tbltrx.TRX_STATUS + "" != "")
                {
                    txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(tbltrx.ID, "TBLTRANSACTIONMSG_ORG");
                }
                txtSD_Name.Text = tbltrx.SD_NAME;
                txtSD_Code.Text = tbltrx.SD_CODE;
                txtSD_ADDR.Text = tbltrx.SD_ADDR;
                txtSD_ACCNT.Text = tbltrx.SD_ACCNT;


                if (tbltrx.O_INDIRECT_ID + "" != "")
                {
                    hidO_Indirect_ID.Value = tbltrx.O_INDIRECT_ID.ToString();
                    TBLCI_LIST tCI_List = new TBLCI_LISTModule().GetById(tbltrx.O_INDIRECT_ID.Value);
                    txtO_Indirect_Code.Text = tCI_List.CI_CODE;
                    lblO_Indirect_Name.Text = tCI_List.CI_NAME;
                    hidlblO_Indirect_Name.Value = lblO_Indirect_Name.Text;
                }

                txtSD_Indentify.Text = tbltrx.SD_IDENTIFY;

                txtRV_Name.Text = tbltrx.RV_NAME;
                if (tbltrx.RV_CODE != null)
                {
                    TBLCI_LISTModule ci_listModule = new TBLCI_LISTModule();
                    System.Collections.Generic.List<TBLCI_LIST> ci_listList = ci_listModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + tbltrx.RV_CODE.Replace("'", "''") + "'");
                    if (ci_listList.Count > 0)
                    {
                        TBLCI_LIST tCI_List = ci_listList[0];
                        txtRV_Code.Text = tCI_List.CI_CODE;
                    }
                    else
                    {
                        txtRV_Code.Text = tbltrx.RV_CODE;
                    }
                }
                txtRV_ADDR.Text = tbltrx.RV_ADDR;
                txtRV_ACCNT.Text = tbltrx.RV_ACCNT;


                if (tbltrx.R_INDIRECT_ID + "" != "")
                {
                    hidR_Indirect_ID.Value = tbltrx.R_INDIRECT_ID.ToString();
                    TBLCI_LIST tCI_List = new TBLCI_LISTModule().GetById(tbltrx.R_INDIRECT_ID.Value);
                    txtR_Indirect_Code.Text = tCI_List.CI_CODE;
                    lblR_Indirect_Name.Text = tCI_List.CI_NAME;
                    hidlblR_Indirect_Name.Value = lblR_Indirect_Name.Text;
                }

                txtRV_Indentify.Text = tbltrx.RV_IDENTIFY;
                txtTax_Code.Text = tbltrx.TAX_CODE;
                if (string.IsNullOrEmpty(tbltrx.REFERENCE))
                {
                    tbltrx.REFERENCE = "";
                }
                txtReference.Text = tbltrx.REFERENCE;
                txtContent.Text = tbltrx.CONTENT;

                if (tbltrx.OPERT1 + "" != "")
                {
                    txtOPRT1.Text = tbltrx.OPERT1;
                    TBLOPERATION1 tOPERT1 = new TBLOPERATION1Module().GetById(txtOPRT1.Text.Trim());
                    lblDisplay_OP1.Text = tOPERT1.NAME;
                    hidlblDisplay_OP1.Value = lblDisplay_OP1.Text;
                }

                if (tbltrx.OPERT2 + "" != "")
                {
                    txtOPRT2.Text = tbltrx.OPERT2;
                    F_Old_txtOPRT2.Value = txtOPRT2.Text;
                    TBLOPERATION2 tOPERT2 = new TBLOPERATION2Module().GetById(txtOPRT2.Text.Trim());
                    if (tOPERT2 == null)
                    {
                        txtReference.Text = "";
                        txtReference.Enabled = false;
                        txtOPRT2.Enabled = false;
                        string reference = tbltrx.REFERENCE;
                        if (reference.Substring(0, 10) == "VSDGOVBOND")
                        {
                            reference = reference.Substring(25);
                        }
                        string strDate = reference.Substring(0, 8);
                        dtpTRX_Date.Text = strDate.Substring(0, 2) + "/" + strDate.Substring(2, 2) + "/" + strDate.Substring(4, 4);
                        TBLTRX_TYPE tTRX_TYPE = new TBLTRX_TYPEModule().GetById(tbltrx.OPERT2);
                        txtTrxType.Text = tTRX_TYPE.ID;
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblTrxType.Text = tTRX_TYPE.NAME_E;
                        }
                        else
                        {
                            lblTrxType.Text = tTRX_TYPE.NAME_V;
                        }
                        hidlblTrxType.Value = lblTrxType.Text;
                        lblDisplay_OP2.Text = lblTrxType.Text;
                        hidlblDisplay_OP2.Value = lblDisplay_OP2.Text;
                        txtLaiSuat.Text = reference.Substring(8, 5);
                        txtKyHan.Text = reference.Substring(13, 4);

                        TBLCURRENCY tCurrency = new TBLCURRENCYModule().GetById(reference.Substring(17, 2));
                        txtCurrency2.Text = tCurrency.ID;
                        lblCurrency.Text = tCurrency.CURRENCY;
                        hidlblCurrency.Value = lblCurrency.Text;
                        if (tTRX_TYPE.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERS tValuablePapers =
                                    new TBLVALUABLE_PAPERSModule().GetById(reference.Substring(19, reference.Length - 19));
                            txtValuablePapers.Enabled = true;
                            txtValuablePapers.Text = tValuablePapers.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblValuablePapers.Text = tValuablePapers.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = tValuablePapers.NAME_V;
                            }
                            hidlblValuablePapers.Value = lblValuablePapers.Text;
                        }
                        else
                        {
                            txtValuablePapers.Text = "";
                            txtValuablePapers.Enabled = false;
                        }

                    }
                    else
                    {
                        lblDisplay_OP2.Text = tOPERT2.NAME;
                        hidlblDisplay_OP2.Value = lblDisplay_OP2.Text;
                        txtReference.Enabled = true;
                        txtOPRT2.Enabled = true;
                    }
                    F_Old_lblOPRT2.Value = lblDisplay_OP2.Text;
                }

                cboFee_Flag.SelectedValue = tbltrx.FEE_FLAG + "";

                if (tbltrx.FEE_CI_ID + "" != "")
                {
                    hidFeeCI_ID.Value = tbltrx.FEE_CI_ID.ToString();
                    TBLCI_LIST tCI_List = new TBLCI_LISTModule().GetById(tbltrx.FEE_CI_ID.Value);
                    txtFeeCICode.Text = tCI_List.CI_CODE;
                    lblFeeCIName.Text = tCI_List.CI_NAME;
                    hidlblFeeCIName.Value = lblFeeCIName.Text;
                }

                hidMAC.Value = tbltrx.MAC;

                //Debit Info
                switch (cboServ_Code.SelectedItem.Text.Substring(0, 2))
                {
                    case "PA":
                    case "HP":
                        string strQuery = "";
                        strQuery += " FROM TBLPRE_AUTH_DEBITX ";
                        strQuery += " WHERE TRX_DATE_ORG = '" + (tbltrx.TRX_DATE + "").Replace("'", "''") + "' ";
                        strQuery += "     AND SERIAL_NO_ORG = '" + (tbltrx.SERIAL_NO + "").Replace("'", "''") + "' ";
                        strQuery += "     AND O_CI_ID_ORG = " + tbltrx.O_CI_ID;
                        System.Collections.Generic.List<TBLPRE_AUTH_DEBITX> tPRE_AUTH_DEBITXList = mdlTBLPRE_AUTH_DEBITX.GetByQueryString(strQuery);
                        if (tPRE_AUTH_DEBITXList.Count != 0)
                        {
                            TBLPRE_AUTH_DEBITX tTBLPRE_AUTH_DEBITX = tPRE_AUTH_DEBITXList[0];
                            TBLSERVICE_LIST tSERVICE_LIST = mdlTBLSERVICE_LIST.GetById(tTBLPRE_AUTH_DEBITX.TRX_TYPE);
                            switch (tSERVICE_LIST.SERV_CODE)
                            {
                                case "LU":
                                case "HU":
                                    rdbReject.Checked = true;
                                    rdbAccept.Checked = false;
                                    break;
                                case "LA":
                                case "HA":
                                    rdbAccept.Checked = true;
                                    rdbReject.Checked = false;
                                    break;
                            }
                            txtReject_Reason.Text = tTBLPRE_AUTH_DEBITX.REJECT_REASON + "";
                            fdsDebit.Visible = true;
                        }
                        break;
                }
                lblTongSo.Text = (objCITADSession.IndexOf(tbltrx.ID) + 1) + "/" + objCITADSession.Count;
                if (!CitadRegex.IsInteger(tbltrx.AMOUNT))
                {
                    string strMesage = tbltrx.SERIAL_NO + " (" + clsCommon.fcnGetMessage("MSG100") + ") " + tbltrx.AMOUNT;
                    MessageBox1.Show(strMesage, MessageBoxType.Error);
                    enumNextAction = CitadDBAction.READONLY;
                }

                if (tbltrx.REFERENCE.Length > 10 && tbltrx.REFERENCE.ToString().StartsWith("VSDGOVBOND"))
                {
                    chkKBNN.Checked = false;
                    fdsKBNN.Visible = false;
                    chkTPCP.Checked = true;
                    fdsTPCP.Visible = true;
                }
                else
                {
                    fdsTPCP.Visible = false;
                    chkTPCP.Checked = false;
                }
                if (string.Compare(tbltrx.REFERENCE, "IBPSVST000") == 0)
                {
                    if (string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                    {
                        string strMessage = "Giao dịch không đúng cấu trúc.";
                        MessageBox1.Show(strMessage, MessageBoxType.Error);
                        enumNextAction = CitadDBAction.READONLY;
                    }
                    else
                    {
                        chkKBNN.Checked = true;
                        fdsKBNN.Visible = true;

                        lblReference.Visible = false;
                        txtReference.Visible = false;
                        lblTax_Code.Visible = false;
                        txtTax_Code.Visible = false;
                        VST tTAX = new VST();
                        tTAX = clsCommon.DeserializeXMLToObject(tbltrx.CONTENT_EX);

                        txtSoThamCHieu.Text = tTAX.STC;
                        txtSoCT.Text = tTAX.SCT;
                        txtKyHieuCT.Text = tTAX.KCT;
                        txtNNT.Text = clsCommon.subStringToDate(tTAX.NNT);
                        cboLTH.SelectedValue = tTAX.LTH;
                        txtTNT.Text = tTAX.TNT;
                        txtDNT.Text = tTAX.DNT;
                        txtCQT.Text = tTAX.CQT;
                        txtTenCQT.Text = tTAX.TCQ;
                        txtSD_TaxCode.Text = tTAX.MST;
                        txtMaDBHC.Text = tTAX.MDB;
                        if (tTAX.MDT != null && tTAX.MDT != "")
                        {
                            if (tTAX.MDT.Equals("01"))
                            {
                                rboNopNSNN.Checked = true;
                            }
                            if (tTAX.MDT.Equals(PHI_LEPHI_BO_NGANH))
                            {
                                rboTKTamThu.Checked = true;
                            }
                            if (tTAX.MDT.Equals("03"))
                            {
                                rboTKThuHoi.Checked = true;
                            }
                        }
                        if (!string.IsNullOrEmpty(tTAX.KLN + ""))
                        {
                            if (tTAX.KLN.Equals("01"))
                            {
                                chkKiemToanNN.Checked = true;
                            }
                            else if (tTAX.KLN.Equals(PHI_LEPHI_BO_NGANH))
                            {
                                chkThanhTraTC.Checked = true;
                            }
                            else if (tTAX.KLN.Equals("03"))
                            {
                                chkThanhTraCP.Checked = true;
                            }
                            else if (tTAX.KLN.Equals(KHOAN_THU_HAI_QUAN))
                            {
                                chkCQKhac.Checked = true;
                            }
                        }
                        if (tTAX.VSTDs != null && tTAX.VSTDs.Count > 0)
                        {
                            System.Data.DataTable dt = new System.Data.DataTable();
                            dt.Columns.Add(new System.Data.DataColumn("txtSoThongBao", typeof(string)));
                            dt.Columns.Add(new System.Data.DataColumn("txtNgayThongBao", typeof(string)));
                            dt.Columns.Add(new System.Data.DataColumn("txtNoiDungVST", typeof(string)));
                            dt.Columns.Add(new System.Data.DataColumn("txtSTN", typeof(string)));
                            dt.Columns.Add(new System.Data.DataColumn("txtNDKCode", typeof(string)));
                            dt.Columns.Add(new System.Data.DataColumn("txtMCHCode", typeof(string)));
                            foreach (VSTD item in tTAX.VSTDs)
                            {
                                System.Data.DataRow dr = dt.NewRow();
                                dr["txtSoThongBao"] = item.STK;
                                dr["txtNgayThongBao"] = item.NTK;
                                dr["txtNoiDungVST"] = item.NDN;
                                dr["txtNDKCode"] = item.MND;
                                dr["txtMCHCode"] = item.MCH;
                                string msg = clsCommon.fcnFomatAmount(item.STN);
                                dr["txtSTN"] = msg;
                                dt.Rows.Add(dr);
                            }
                            ViewState["CurrentTable"] = dt;
                            dgvMLNS.PageIndex = tTAX.VSTDs.Count;
                            dgvMLNS.DataSource = dt;
                            dgvMLNS.DataBind();
                            CBOLTH_SelectedChanged();
                        }

                    }

                }
                else if (tbltrx.REFERENCE.Length > 10)
                {
                    if (tbltrx.REFERENCE.ToString().StartsWith("VSDGOVBOND"))
                    {
                        lblReference.Visible = false;
                        txtReference.Visible = false;
                        fdsKBNN.Visible = false;
                        chkTPCP.Checked = true;
                        fdsTPCP.Visible = true;
                        txtGovBonds_Code.Text = tbltrx.REFERENCE.Substring(10, 10);
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                        {
                            string strMessage = "Giao dịch không đúng cấu trúc.";
                            MessageBox1.Show(strMessage, MessageBoxType.Error);
                            enumNextAction = CitadDBAction.READONLY;
                        }
                        lblReference.Visible = true;
                        txtReference.Visible = true;
                        lblTax_Code.Visible = true;
                        txtTax_Code.Visible = true;
                        chkKBNN.Checked = false;
                        fdsKBNN.Visible = false;
                        chkTPCP.Checked = false;
                        fdsTPCP.Visible = false;
                    }
                }
                else
                {
                    if (!string.IsNullOrEmpty(tbltrx.CONTENT_EX))
                    {
                        string strMessage = "Giao dịch không đúng cấu trúc.";
                        MessageBox1.Show(strMessage, MessageBoxType.Error);
                        enumNextAction = CitadDBAction.READONLY;
                    }
                    lblReference.Visible = true;
                    txtReference.Visible = true;
                    lblTax_Code.Visible = true;
                    txtTax_Code.Visible = true;
                    chkKBNN.Checked = false;
                    fdsKBNN.Visible = false;
                    chkTPCP.Checked = false;
                    fdsTPCP.Visible = false;
                }
                subUpdateUI(enumNextAction);
                if (txtTrxType.Text.Trim() + "" != "")
                {
                    chkInterbankMarket.Checked = true;
                }
                else
                {
                    hdf_txtReference.Value = txtReference.Text;
                }
                hideshowInterbankMarket();
            }
            catch (Exception exc)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.subShowRecord", exc.Message);
                throw exc;
            }
        }
    }
}
