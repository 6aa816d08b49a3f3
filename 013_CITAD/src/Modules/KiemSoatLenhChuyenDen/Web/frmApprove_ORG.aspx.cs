/*
 * Shows one incoming transaction message at a time from a list of message keys, and lets a user
 * approve it or step through the list. The first request builds the tax-type list, sets up
 * electronic signing when the "ESGNCHK" control value is "1", and shows the first key in the list.
 * Each record is read by key, checked against its MAC and its status, and then copied into the
 * form. The form switches between a treasury-tax layout, a bond layout and a default layout based
 * on the reference text. The key and MAC of the shown record are held in hidden fields across
 * postbacks, so the approve, previous and next buttons act on that record. The approve button
 * sends the record, with any signature data the browser wrote into hidden fields, to the approval
 * routine, and then reloads the record.
 */
namespace CITAD.Modules.KiemSoatLenhChuyenDen.Web
{
    using AjaxControlToolkit;
    using CITAD.Common;
    using CITAD.Controls;
    using CITAD.Core.Domain;
    using CITAD.Data;
    using CITAD.Web;
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Data;
    using System.Threading;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.HtmlControls;
    using System.Web.UI.WebControls;

    public class frmApprove_ORG : System.Web.UI.Page
    {
        protected ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Label lblRelation_No;
        protected TextBox txtRelation_No;
        protected Label lblTRX_TYPE;
        protected TextBox txtServ_code;
        protected Label lblTrxTypeName;
        protected Label lblO_CI_ID;
        protected TextBox txtO_CI_Code;
        protected Label lblO_CI_Name;
        protected Label lblTrx_Date;
        protected TextBox txtTrx_Date;
        protected Label lblR_CI_ID;
        protected TextBox txtR_CI_Code;
        protected Label lblReceivingBank;
        protected Label lblTellerID;
        protected TextBox txtUser_ID;
        protected Label lblAmount;
        protected TextBox txtAmount;
        protected TextBox txtCurrency;
        protected Label lblSerialNo;
        protected TextBox txtSerial_No;
        protected Label lblSD_Time;
        protected TextBox txtSD_Time;
        protected Label lblStatus;
        protected TextBox txtStatus;
        protected Label grbSendingInfo;
        protected Label lblSD_Name;
        protected TextBox txtSD_Name;
        protected Label lblSD_Addr;
        protected TextBox txtSD_Addr;
        protected Label lblSD_Accnt;
        protected TextBox txtSD_Accnt;
        protected Label lblSD_Code;
        protected TextBox txtSD_Code;
        protected Label lblO_Indirect_Id;
        protected TextBox txtO_Indirect_Code;
        protected Label lblO_Indirect_Name;
        protected HtmlGenericControl fdsTPCP;
        protected Label lblGovBonds_Code;
        protected TextBox txtGovBonds_Code;
        protected HtmlGenericControl Fieldset3;
        protected Label grbReceivingInfo;
        protected Label lblRV_Name;
        protected TextBox txtRV_Name;
        protected Label lblRV_Addr;
        protected TextBox txtRV_Addr;
        protected Label lblRV_Accnt;
        protected TextBox txtRV_Accnt;
        protected Label lblRV_Code;
        protected TextBox txtRV_Code;
        protected Label lblRV_At;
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
        protected Label lblEIS_OP1;
        protected TextBox txtEIS_OP1;
        protected Label lblEIS_OP1Name;
        protected Label lblEIS_OP2;
        protected TextBox txtEIS_OP2;
        protected Label lblEIS_OP2Name;
        protected Label lblFee_Flag;
        protected TextBox txtFee_Flag;
        protected Label lblFee_CI_ID;
        protected TextBox txtFee_CI_Code;
        protected Label lblFee_CI_Name;
        protected Button btnApprove;
        protected Button btnPrevious;
        protected Button btnNext;
        protected Button btnClose;
        protected Label Label30;
        protected Label lblTotal;
        protected Label lblSD_Identify;
        protected TextBox txtSD_Identify;
        protected TextBox txtRV_Identify;
        protected Label lblRV_Identify;
        /// <summary>
        /// Holds the key of the record on screen; previous, next and approve all start from this
        /// value after a postback.
        /// </summary>
        protected HiddenField hidMsg_Key;
        /// <summary>
        /// Holds the MAC read with the record, which is passed back with the key when the record is
        /// approved.
        /// </summary>
        protected HiddenField hidMAC;
        protected MessageBox MessageBox1;

        /// <summary>
        /// These four hidden fields are filled on the server for the signing script in the browser,
        /// and the approve postback reads them back.
        /// </summary>
        protected HiddenField hidUSER_CERT_APPR;
        protected HiddenField hidESIGN_CONTENT;
        protected HiddenField hidESIGN_MESSAGE;
        protected HiddenField hidRESULT_VALID_ESIGN;
        /// <summary>
        /// Set from the "ESGNCHK" control value at the start of every request, so it is never
        /// carried over between requests.
        /// </summary>
        private bool USE_ESIGN = false;

        NHibernate.ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }

        /// <summary>
        /// Data modules used to read transaction, bank and service rows by id or by query string.
        /// </summary>
        private TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
        private TBLCI_LISTModule mdlCI_LIST = new TBLCI_LISTModule();
        private TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();

        /// <summary>
        /// Recreated in each Page_Load from the name "pstrTrxList"; it supplies the ordered keys
        /// that navigation, the position counter and the approve check use.
        /// </summary>
        private CITADSession objCITADSession;

        /// <summary>
        /// Compared with the selected tax type and with the MDT and KLN codes of the tax data; when
        /// the tax type matches, two fee-grid columns are hidden.
        /// </summary>
        private const string PHI_LEPHI_BO_NGANH = "02";

        /// <summary>
        /// Chooses the button state in subUpdateUI: APPROVE enables approve, READONLY disables it,
        /// and INPUT clears the form and disables it.
        /// </summary>
        private enum CitadDBAction
        {
            APPROVE = 0,
            READONLY = 1,
            INPUT = 2
        }

        /// <summary>
        /// Two values are read on every request: the key list and the e-sign switch. Only the first
        /// request sets up signing, fills the tax list and shows the first key; on postbacks the
        /// button handlers take over. Any error is logged and shown as the generic MSG001 message
        /// instead of being thrown.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                objCITADSession = new CITADSession("pstrTrxList");
                this.USE_ESIGN = clsCommon.fcnGetENVControl("ESGNCHK") == "1";
                if (!Page.IsPostBack)
                {
                    if (this.USE_ESIGN)
                    {
                        this.fcnInitESIGN_FUNCTION_INCOME();
                    }
                    SubLoadCboTax();
                    // An empty key list leaves the form blank; nothing is looked up.
                    if (objCITADSession.Count > 0)
                    {
                        subShowRecord(objCITADSession.Item(0));
                    }
                }
            }
            catch(Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_ORG.Page_Load", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
          

        /// <summary>
        /// Uses cboLTH.SelectedValue, not a grid value, to decide the fee-grid layout. When it
        /// equals "02", columns 3 and 4 are hidden and header cells 0 to 2 get their titles from
        /// local resources; for any other value both columns are shown again. HeaderRow is read, so
        /// the grid must already be bound.
        /// </summary>
        private void CBOLTH_SelectedChanged()
        {
            if (string.Compare(cboLTH.SelectedValue, PHI_LEPHI_BO_NGANH) == 0)
            {
                dgvMLNS.Columns[3].Visible = false;
                dgvMLNS.Columns[4].Visible = false;
                dgvMLNS.HeaderRow.Cells[0].Text = (String)GetLocalResourceObject("lblTitleSoHoSoResource1.Text");
                dgvMLNS.HeaderRow.Cells[1].Text = (String)GetLocalResourceObject("lblTitleNgayHoSoResource1.Text");
                dgvMLNS.HeaderRow.Cells[2].Text = (String)GetLocalResourceObject("lblTitlePhiResource1.Text");
            }
            else
            {
                dgvMLNS.Columns[3].Visible = true;
                dgvMLNS.Columns[4].Visible = true;
            }
        }

        /// <summary>
        /// PreviousItem returns an empty string when no earlier key is found, and the code then
        /// falls back to the first key in the list. For example, with keys A, B and C and A on
        /// screen, the result is Item(0), which is A again.
        /// </summary>
        private void subPrevious()
        {
            try
            {
                string strID = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim());
                if (strID.Length == 0 && objCITADSession.Count > 0)
                    strID = objCITADSession.Item(0);

                // When the list is empty, strID stays empty and the form is left as it is.
                if (strID.Length > 0)
                    subShowRecord(strID);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_ORG.subPrevious", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Same as subPrevious, but in the other direction: when NextItem returns an empty string,
        /// the first key is shown. With keys A, B and C and C on screen, the result is Item(0), so
        /// the list wraps back to A.
        /// </summary>
        private void subNext()
        {
            try
            {
                string strID = objCITADSession.NextItem(hidMsg_Key.Value.Trim());
                if (strID.Length == 0 && objCITADSession.Count > 0)
                    strID = objCITADSession.Item(0);

                if (strID.Length > 0)
                    subShowRecord(strID);

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_ORG.subNext", ex.Message);
                throw ex;
            }
        }


        /// <summary>
        /// Sets the buttons for the chosen action. Next and Previous are enabled only when the list
        /// holds two or more keys. The INPUT case also empties the main fields and hides the
        /// interbank section, so a record shown next does not keep values from the one before.
        /// </summary>
        private void subUpdateUI(CitadDBAction actionID)
        {
            try
            {
                this.btnNext.Enabled = this.btnPrevious.Enabled = (objCITADSession.Count > 1);
                switch (actionID)
                {
                    case CitadDBAction.APPROVE:
                        this.btnApprove.Enabled = true;
                        break;
                    case CitadDBAction.INPUT:
                        hidMsg_Key.Value = "";
                        this.txtServ_code.Text = "";
                        this.lblTrxTypeName.Text = "";
                        this.txtO_CI_Code.Text = "";
                        this.lblO_CI_Name.Text = "";
                        this.txtR_CI_Code.Text = "";
                        this.lblReceivingBank.Text = "";
                        this.txtAmount.Text = "";
                        this.txtCurrency.Text = "";
                        this.txtRelation_No.Text = "";
                        this.txtTrx_Date.Text = "";
                        this.txtUser_ID.Text = "";
                        this.txtSerial_No.Text = "";
                        this.txtSD_Name.Text = "";
                        this.txtSD_Code.Text = "";
                        this.txtSD_Addr.Text = "";
                        this.txtSD_Accnt.Text = "";
                        this.txtSD_Identify.Text = "";
                        this.txtO_Indirect_Code.Text = "";
                        this.lblO_Indirect_Name.Text = "";
                        this.txtRV_Name.Text = "";
                        this.txtRV_Code.Text = "";
                        this.txtRV_Addr.Text = "";
                        this.txtRV_Accnt.Text = "";
                        this.txtRV_Identify.Text = "";
                        this.txtTax_Code.Text = "";
                        this.txtR_Indirect_Code.Text = "";
                        this.lblR_Indirect_Name.Text = "";
                        this.txtReference.Text = "";
                        this.txtContent.Text = "";
                        this.txtEIS_OP1.Text = "";
                        this.lblEIS_OP1Name.Text = "";
                        this.txtEIS_OP2.Text = "";
                        this.lblEIS_OP2Name.Text = "";
                        this.txtFee_Flag.Text = "";
                        this.txtFee_CI_Code.Text = "";
                        this.lblFee_CI_Name.Text = "";
                        this.lblTotal.Text = "";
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

                        this.btnApprove.Enabled = false;
                        break;
                        
                    case CitadDBAction.READONLY:
                        this.btnApprove.Enabled = false;
                        break;
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_ORG.subUpdateUI", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Loads a record by key. Single quotes in the key are doubled before it goes into the
        /// query string, so "A'B" is sent as 'A''B'. When no row matches, the key is removed from
        /// the list, Trxmsg4 is shown and the form is cleared.
        /// </summary>
        private void subShowRecord(string i_strMSG_KEY)
        {
            i_strMSG_KEY = i_strMSG_KEY.Trim();
            List<TBLTRANSACTIONMSG_ORG> arrTrans = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "' ");
            if (arrTrans.Count == 0)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                subUpdateUI(CitadDBAction.INPUT);
                return;
            }
            // Only the first match is shown when the query returns more than one row.
            subShowRecord(arrTrans[0]);
        }

        /// <summary>
        /// Fills the form from one transaction. The order of steps matters. The form is cleared
        /// first. The id is then added to the key list so the counter can find it. The approval
        /// state is worked out next, all fields are filled, and subUpdateUI is called last with
        /// that state, because the earlier INPUT call had disabled approve. Errors are logged and
        /// thrown again to the caller.
        /// </summary>
        private void subShowRecord(TBLTRANSACTIONMSG_ORG tbltrx)
        {
            try
            {
                subUpdateUI(CitadDBAction.INPUT);

                objCITADSession.Add(tbltrx.ID);

                // Approval is allowed only when three things hold: the MAC check passes, the sixth
                // status character (index 5) is "0", and either signing is off or the cached
                // e-sign permission in Session is 1. In every other case the record stays
                // read-only.
                CitadDBAction eAction = CitadDBAction.READONLY;

                if (clsCommon.fcnCheckMAC(tbltrx))
                {
                    if (tbltrx.TRX_STATUS.Substring(5, 1) == "0")
                    {
                        if (this.USE_ESIGN)
                        {
                            //Check Quyen duyet tren iKeY
                            if (Session["ESIGN_IS_APPROVE"] != null && ((int)Session["ESIGN_IS_APPROVE"]) == 1)
                            {
                                // Fills the hidden signing fields for this record before approve
                                // is enabled; its bool result is not used here.
                                this.fcnINIT_VALID_ESIGN_INFO(tbltrx.ID, tbltrx.E_SIGN);
                                eAction = CitadDBAction.APPROVE;
                            }
                        }
                        else
                        {
                            eAction = CitadDBAction.APPROVE;
                        }
                    }
                }
                else
                {
                    // A failed MAC check shows Trxmsg4 but still goes on to show the record, in
                    // read-only mode.
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                }

                this.hidMsg_Key.Value = tbltrx.ID;
                this.hidMAC.Value = tbltrx.MAC;
                TBLSERVICE_LIST trxService = mdlTBLSERVICE_LIST.GetById(tbltrx.TRX_TYPE);
                this.txtServ_code.Text = trxService.SERV_CODE;
                this.lblTrxTypeName.Text = clsCommon.fcnGetServiceNameByID(tbltrx.TRX_TYPE);
                TBLCI_LIST ci = mdlCI_LIST.GetById((Int64)(tbltrx.O_CI_ID));
                this.txtO_CI_Code.Text = ci.CI_CODE;
                this.lblO_CI_Name.Text = ci.CI_NAME;
                ci = mdlCI_LIST.GetById((Int64)(tbltrx.R_CI_ID));
                this.txtR_CI_Code.Text = ci.CI_CODE;
                this.lblReceivingBank.Text = ci.CI_NAME;
                this.txtAmount.Text = clsCommon.fcnFomatAmount(tbltrx.AMOUNT);
                this.txtCurrency.Text = tbltrx.CURRENCY;
                this.txtRelation_No.Text = tbltrx.RELATION_NO;
                this.txtTrx_Date.Text = clsCommon.fcnShortDateExact(tbltrx.TRX_DATE).ToString("dd/MM/yyyy");

                String sRepDesc = clsCommon.fcnGetReponseDescription(tbltrx.RESPONSE_CODE);
                this.txtStatus.Text = clsCommon.fcnGetStatus_R_Trx(tbltrx.ID, "TBLTRANSACTIONMSG_ORG") + " ( " + sRepDesc + " )";
                // PROCESS values 8 and 13 show APPR_ID as the user; every other value shows
                // APPR_IN_ID.
                switch (tbltrx.PROCESS.Value)
                {
                    case 8: case 13:
                        this.txtUser_ID.Text = tbltrx.APPR_ID;
                        break;
                    default:
                        this.txtUser_ID.Text = tbltrx.APPR_IN_ID;
                        break;
                }
                
                this.txtSerial_No.Text = tbltrx.SERIAL_NO;
                // Appending "" turns a null SD_TIME into an empty string, so the date is parsed
                // and shown only when a value is present.
                if ((tbltrx.SD_TIME + "") != "")
                {
                    DateTime dtm = clsCommon.fcnDateExact(tbltrx.SD_TIME);
                    this.txtSD_Time.Text = dtm.ToString("dd/MM/yyyy HH:mm:ss");
                }
                this.txtSD_Name.Text = tbltrx.SD_NAME;
                this.txtSD_Code.Text = tbltrx.SD_CODE;
                this.txtSD_Addr.Text = tbltrx.SD_ADDR;
                this.txtSD_Accnt.Text = tbltrx.SD_ACCNT;
                this.txtSD_Identify.Text = tbltrx.SD_IDENTIFY;
                ci = mdlCI_LIST.GetById((Int64)(tbltrx.O_INDIRECT_ID));
                this.txtO_Indirect_Code.Text = ci.CI_CODE;
                this.lblO_Indirect_Name.Text = ci.CI_NAME;
                this.txtRV_Name.Text = tbltrx.RV_NAME;
                // When the receiver code matches a bank row, that row's CI_CODE is shown;
                // otherwise the raw RV_CODE is kept. When RV_CODE is null, the field stays as
                // subUpdateUI left it.
                if (tbltrx.RV_CODE != null)
                {
                    TBLCI_LISTModule ciModule = new TBLCI_LISTModule();
                    IList<TBLCI_LIST> lstCi = ciModule.GetByQueryString(@"FROM TBLCI_LIST WHERE CI_CODE = '" + tbltrx.RV_CODE.Replace("'", "''") + "'");
                    if (lstCi.Count > 0)
                    {
                        TBLCI_LIST objCi = (TBLCI_LIST)lstCi[0];
                        this.txtRV_Code.Text = objCi.CI_CODE;
                    }
                    else
                    {
                        this.txtRV_Code.Text = tbltrx.RV_CODE;
                    }
                }
                this.txtRV_Addr.Text = tbltrx.RV_ADDR;
                this.txtRV_Accnt.Text = tbltrx.RV_ACCNT;
                this.txtRV_Identify.Text = tbltrx.RV_IDENTIFY;
                this.txtTax_Code.Text = tbltrx.TAX_CODE;
                ci = mdlCI_LIST.GetById((Int64)(tbltrx.R_INDIRECT_ID));
                this.txtR_Indirect_Code.Text = ci.CI_CODE;
                this.lblR_Indirect_Name.Text = ci.CI_NAME;
                // REFERENCE is turned from null into "" on the record itself, so the later Compare
                // and Length checks work on a string.
                if (string.IsNullOrEmpty(tbltrx.REFERENCE))
                {
                    tbltrx.REFERENCE = "";
                }
                this.txtReference.Text = tbltrx.REFERENCE;
                this.txtContent.Text = tbltrx.CONTENT;
                if ((tbltrx.OPERT1 + "") != "")
                {
                    this.txtEIS_OP1.Text = tbltrx.OPERT1;
                    this.lblEIS_OP1Name.Text = clsCommon.fcnGetOperationName(tbltrx.OPERT1, 1);
                }
                // When OPERT2 has no TBLOPERATION2 row, the reference text is read as fixed-width
                // interbank data instead of showing an operation name.
                if (tbltrx.OPERT2 != null && tbltrx.OPERT2.Trim() != "")
                {
                    this.txtEIS_OP2.Text = tbltrx.OPERT2;
                    TBLOPERATION2 operation2 = new TBLOPERATION2Module().GetById(this.txtEIS_OP2.Text);
                    //20150502: Neu ko tim thay OPERT2 => goi giao dich boc tach
                    if (operation2 == null)
                    {
                        //Bỏ prefix phần tổng hợp VSDGOVBOND4402 để tránh ảnh hưởng đến kiểu tính như giao dịch liên ngân hàng
                        string tmpContent = txtReference.Text;
                        // The reference box is emptied for this case, but tbltrx.REFERENCE keeps
                        // its value for the layout checks further down.
                        txtReference.Text = "";

                        //Xóa prefix của giao dịch in từ deposorg
                        if (tmpContent.Substring(0, 10) == "VSDGOVBOND")
                        {
                            // With the "VSDGOVBOND" prefix, the first 25 characters are dropped,
                            // and what follows is read with the layout below.
                            tmpContent = tmpContent.Substring(25);
                        }
                        // Fixed layout after the prefix: characters 0–7 are the date as ddMMyyyy,
                        // 8–12 the rate, 13–16 the term, 17–18 the currency id, and from 19 onward
                        // the paper id. The date is shown by putting slashes after the second and
                        // fourth characters.
                        string TRX_DATE = tmpContent.Substring(0, 8);
                        this.dtpTRX_Date.Text = TRX_DATE.Substring(0, 2) + "/" + TRX_DATE.Substring(2, 2) + "/" + TRX_DATE.Substring(4, 4);                        
                        var tblTrxType = new TBLTRX_TYPEModule();
                        var objTrxType = tblTrxType.GetById(this.txtEIS_OP2.Text);

                        // Setting txtTrxType here is what makes the interbank fieldset visible at
                        // the end of subShowRecord.
                        this.txtTrxType.Text = objTrxType.ID;
                        // "en-US" picks the English name; any other language value picks NAME_V.
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            this.lblTrxType.Text = objTrxType.NAME_E;
                        }
                        else
                        {
                            this.lblTrxType.Text = objTrxType.NAME_V;
                        }
                        this.lblEIS_OP2Name.Text = this.lblTrxType.Text;
                        this.txtLaiSuat.Text = tmpContent.Substring(8, 5);
                        this.txtKyHan.Text = tmpContent.Substring(13, 4);
                        var tblCURRENCY = new TBLCURRENCYModule();
                        var objCurrency = tblCURRENCY.GetById(tmpContent.Substring(17, 2));
                        this.txtCurrency2.Text = objCurrency.ID;
                        this.lblCurrency.Text = objCurrency.CURRENCY;
                        //Trái phiếu chuyển đổi
                        if (objTrxType.ID.Equals("902"))
                        {
                            var tblVALUABLE_PAPERS = new TBLVALUABLE_PAPERSModule();
                            var objValuablePaper = tblVALUABLE_PAPERS.GetById(tmpContent.Substring(19, tmpContent.Length - 19));
                            this.txtValuablePapers.Text = objValuablePaper.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                this.lblValuablePapers.Text = objValuablePaper.NAME_E;
                            }
                            else
                            {
                                this.lblValuablePapers.Text = objValuablePaper.NAME_V;
                            }
                        }
                    }
                    else 
                    {
                        this.lblEIS_OP2Name.Text = operation2.NAME;
                    }
                }
                this.txtFee_Flag.Text = tbltrx.FEE_FLAG;
                // Layout is chosen by reference text. An exact "IBPSVST000" shows the fdsKBNN
                // block and the sender tax code. A reference longer than 10 characters that starts
                // with "VSDGOVBOND" shows the fdsTPCP block. Every other reference shows the plain
                // reference and tax-code fields.
                if (String.Compare(tbltrx.REFERENCE, "IBPSVST000") == 0)
                {
                    this.fdsKBNN.Visible = true;
                    this.fdsTPCP.Visible = false;
                    lblReference.Visible = false;
                    txtReference.Visible = false;
                    txtSD_TaxCode.Visible = true;
                    lblSD_TaxCode.Visible = true;
                    lblTax_Code.Visible = false;
                    txtTax_Code.Visible = false;
                    if (!String.IsNullOrEmpty(tbltrx.CONTENT_EX))
					{
                        // CONTENT_EX holds XML that becomes a VST object; its fields fill the
                        // fdsKBNN inputs, and its LTH value becomes the selected tax type.
                        VST tmpIBPVST = clsCommon.DeserializeXMLToObject(tbltrx.CONTENT_EX);
						txtSoThamCHieu.Text = tmpIBPVST.STC;
						txtSoCT.Text = tmpIBPVST.SCT;
						txtKyHieuCT.Text = tmpIBPVST.KCT;
						txtNNT.Text = clsCommon.subStringToDate(tmpIBPVST.NNT);
						cboLTH.SelectedValue = tmpIBPVST.LTH;
						txtTNT.Text = tmpIBPVST.TNT;
						txtDNT.Text = tmpIBPVST.DNT;
						txtCQT.Text = tmpIBPVST.CQT;
						txtTenCQT.Text = tmpIBPVST.TCQ;
                        txtSD_TaxCode.Text = tmpIBPVST.MST;
						txtMaDBHC.Text = tmpIBPVST.MDB;
						// Each MDT code ticks at most one radio button: "01", "02" or "03". Any
						// other code leaves them all unticked.
						if (tmpIBPVST.MDT != null && tmpIBPVST.MDT != "")
						{
							if (tmpIBPVST.MDT == "01")
							{
								rboNopNSNN.Checked = true;								
							}
							if (tmpIBPVST.MDT == PHI_LEPHI_BO_NGANH)
							{
								rboTKTamThu.Checked = true;
							}
							if (tmpIBPVST.MDT == "03")
							{
								rboTKThuHoi.Checked = true;
							}
						}
						// All four check boxes are cleared first, and then only the one matching
						// the KLN code ("01" to "04") is ticked. A code outside these leaves all
						// four unticked.
						if (!String.IsNullOrEmpty(tmpIBPVST.KLN))
						{
							chkKiemToanNN.Checked = false;
							chkThanhTraTC.Checked = false;
							chkThanhTraCP.Checked = false;
							chkCQKhac.Checked = false;
							if (tmpIBPVST.KLN == "01")
							{
								chkKiemToanNN.Checked = true;
							}
							if (tmpIBPVST.KLN == PHI_LEPHI_BO_NGANH)
							{
								chkThanhTraTC.Checked = true;
							}
							if (tmpIBPVST.KLN == "03")
							{
								chkThanhTraCP.Checked = true;
							}
							if (tmpIBPVST.KLN == "04")
							{
								chkCQKhac.Checked = true;
							}
						}
						// Each VSTD item becomes one grid row, with its amount formatted; the
						// table is also kept in ViewState under "CurrentTable".
						if (tmpIBPVST.VSTDs != null && tmpIBPVST.VSTDs.Count > 0)
						{
							DataTable dt = new DataTable();
							dt.Columns.Add(new DataColumn("txtSoThongBao", typeof(string)));
							dt.Columns.Add(new DataColumn("txtNgayThongBao", typeof(string)));							
							dt.Columns.Add(new DataColumn("txtNoiDungVST", typeof(string)));							
							dt.Columns.Add(new DataColumn("txtSTN", typeof(string)));							
							dt.Columns.Add(new DataColumn("txtNDKCode", typeof(string)));
							dt.Columns.Add(new DataColumn("txtMCHCode", typeof(string)));

                            foreach (VSTD vST in tmpIBPVST.VSTDs)
							{
								DataRow dr = dt.NewRow();
								dr["txtSoThongBao"] = vST.STK;
								dr["txtNgayThongBao"] = vST.NTK;
								dr["txtNoiDungVST"] = vST.NDN;
								dr["txtNDKCode"] = vST.MND;
								dr["txtMCHCode"] = vST.MCH;
								String v = clsCommon.fcnFomatAmount(vST.STN);
								dr["txtSTN"] =v;
								dt.Rows.Add(dr);
							}
							ViewState["CurrentTable"] = dt;
							dgvMLNS.PageIndex = tmpIBPVST.VSTDs.Count;
							dgvMLNS.DataSource = dt;							
							dgvMLNS.DataBind();
                            // Called after DataBind so HeaderRow exists, and after LTH has set
                            // cboLTH, so the columns follow this record's tax type.
                            CBOLTH_SelectedChanged();// Set lai column thong bao phi
						}
					}
				}
				else if (tbltrx.REFERENCE.Length > 10)
				{
					if (tbltrx.REFERENCE.ToString().StartsWith("VSDGOVBOND") == true)
					{
						this.lblReference.Visible = false;
						this.txtReference.Visible = false;
						this.fdsKBNN.Visible = false;
						this.fdsTPCP.Visible = true;
						// Characters 10 to 19, the ten after the 10-character prefix, are shown as
						// the bond code.
						this.txtGovBonds_Code.Text = tbltrx.REFERENCE.Substring(10, 10);
					}
					else
					{
						this.fdsKBNN.Visible = false;
						this.fdsTPCP.Visible = false;
						this.lblReference.Visible = true;
						this.txtReference.Visible = true;
						this.txtSD_TaxCode.Visible = false;
						this.lblSD_TaxCode.Visible = false;
						this.txtTax_Code.Visible = true;
						this.lblTax_Code.Visible = true;
					}
				}
				else
				{
					this.fdsKBNN.Visible = false;
					this.fdsTPCP.Visible = false;
					this.lblReference.Visible = true;
					this.txtReference.Visible = true;
					this.txtSD_TaxCode.Visible = false;
					this.lblSD_TaxCode.Visible = false;
					this.lblTax_Code.Visible = true;
					this.txtTax_Code.Visible = true;
				}

                // FEE_CI_ID is checked through string concatenation, so a null id skips the
                // fee-bank lookup.
                if ((tbltrx.FEE_CI_ID + "") != "")
                {
                    ci = mdlCI_LIST.GetById((Int64)(tbltrx.FEE_CI_ID));
                    this.txtFee_CI_Code.Text = ci.CI_CODE;
                    this.lblFee_CI_Name.Text = ci.CI_NAME;
                }
                // Shows a one-based position, so the third of five keys (index 2) reads "3/5".
                this.lblTotal.Text = (objCITADSession.IndexOf(tbltrx.ID) + 1) + "/" + objCITADSession.Count;

                subUpdateUI(eAction);
                // The interbank fieldset is shown only when the OPERT2 parsing branch set a
                // transaction type.
                if(txtTrxType.Text.Trim()+"" != "")
                {
                    fdsInterbankMarket.Visible = true;
                }
                else
                {
                   fdsInterbankMarket.Visible = false;
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_ORG.subShowRecord", ex.Message);
                throw ex;
            }
        }

		/// <summary>
		/// Fills the tax-type list from TBLVST_TAX rows marked USED = 'U', sorted by code. Each
		/// item's text is "CODE - name". The name comes from NAME_V when the language is "vi-VN"
		/// and from NAME_E otherwise. Errors are logged and not thrown, which leaves the list
		/// empty.
		/// </summary>
		private void SubLoadCboTax()
		{
			try
			{
				cboLTH.Items.Clear();
				clsDAL objDAL = new clsDAL();
				string gstrLanguage = Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
				string sql = "";
				// String joining is written as + for MSSQL and as || for other database types.
				if (objDAL.DataBaseType == eDataBaseType.MSSQL)
				{
					sql = @" SELECT CODE, CODE + ' - ' + " + gstrLanguage + " AS TAX_CODE_NAME ";
				}
				else
				{
					sql = @" SELECT CODE, CODE || ' - ' || " + gstrLanguage + " AS TAX_CODE_NAME ";
				}
				sql += " FROM TBLVST_TAX ";
				sql += " WHERE USED = 'U'";
				sql += " ORDER BY CODE ASC ";

				objDAL.fcnCheckConnection();
				System.Data.DataSet dsCboCreatedTax = objDAL.fcnExecQuery(sql);
				if (dsCboCreatedTax.Tables[0] == null)
				{
					return;
				}
				this.cboLTH.DataSource = dsCboCreatedTax.Tables[0];
				this.cboLTH.DataValueField = "CODE";
				this.cboLTH.DataTextField = "TAX_CODE_NAME";
				this.cboLTH.DataBind();
			}
			catch (Exception ex)
			{
				clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenTien.frmDetailApprove.SubLoadCboTax", ex.Message);
			}
		}

        /// <summary>
        /// Sets the tax-type list back to its first item, empties the fdsKBNN text fields and
        /// unbinds the fee grid; the column layout is updated again after the selection changes.
        /// </summary>
        private void ResetControlInForm()
        {
			cboLTH.SelectedIndex = 0;
			txtTNT.Text = "";
			txtDNT.Text = "";
            CBOLTH_SelectedChanged(); // Set lai column thong bao phi
			txtCQT.Text = "";
			txtTenCQT.Text = "";
            txtSD_TaxCode.Text = "";
            dgvMLNS.DataSource = null;
            dgvMLNS.DataBind();
        }

        /// <summary>
        /// Sends the shown key, its MAC, its serial number, the login id and the e-sign result and
        /// message from the hidden fields to fcnApproveINCOME. A false result, or any non-empty
        /// return text, is shown to the user. On success the record is read again, so the form
        /// shows its stored status and button state. Exceptions show MSG001.
        /// </summary>
        protected void btnApprove_Click(object sender, EventArgs e)
        {
            clsApproveTransaction objApproveTransaction = new clsApproveTransaction();
            string returnValue = "";
            try
            { 
                if (!objApproveTransaction.fcnApproveINCOME(hidMsg_Key.Value.Trim(), hidMAC.Value, this.txtSerial_No.Text, Session["gstrLoginID"].ToString(), this.hidRESULT_VALID_ESIGN.Value, out returnValue, this.hidESIGN_MESSAGE.Value) || returnValue != "")
                {
                    this.MessageBox1.Show(returnValue);
                }
                else
                {
                    subShowRecord(hidMsg_Key.Value.Trim());
                }
            }
            catch (Exception)
            {
                this.MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }

        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            try
            {
                subPrevious();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
        }

        /// <summary>
        /// Disposes the key list and then redirects to the incoming-transaction list; passing false
        /// lets the current response finish normally instead of ending it at once.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            objCITADSession.Dispose();
            Response.Redirect("frmApprove_TrxIncom.aspx", false);
        }

        /// <summary>
        /// Keeps the page index the grid asked for; no data source is bound in this handler.
        /// </summary>
        protected void dgvMLNS_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            dgvMLNS.PageIndex = e.NewPageIndex;
        }

        /// <summary>
        /// Runs before the controls load, so the session language sets both the culture and the UI
        /// culture. These decide which resource strings are used and how dates and amounts are
        /// formatted. Without a language in Session, the thread keeps its current culture.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string strSelectedLanguage = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(strSelectedLanguage);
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

        /// <summary>
        /// Works out once per session whether this user may sign, and caches the integer in
        /// Session["ESIGN_IS_APPROVE"]. Codes -1 to -5 each show their own warning. Any value other
        /// than 1 makes the approve button's client click return false, so it never posts back.
        /// </summary>
        private void fcnInitESIGN_FUNCTION_INCOME()
        {
            string strLoginID = (string)Session["gstrLoginID"];
            string strCI_ID = (string)Application["gstrCI_ID"];
            string strCI_Date = (string)Application["gstrCI_Date"];
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int returnValue = clsCommon.fcnIsApprove_ESIGN(strLoginID, strCI_ID);
                Session["ESIGN_IS_APPROVE"] = returnValue;
            }
            switch (((int)Session["ESIGN_IS_APPROVE"]))
            {
                case -1:
                    this.MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Warning);
                    break;
                case -2:
                    this.MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Warning);
                    break;
                case -3:
                    this.MessageBox1.Show("MSG277: " + clsCommon.fcnGetMessage("MSG277"), MessageBoxType.Warning);
                    break;
                case -4:
                    this.MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Warning);
                    break;
                case -5:
                    this.MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Warning);
                    break;
            }
            if (((int)Session["ESIGN_IS_APPROVE"]) != 1)
            {
                this.btnApprove.Attributes.Add("onclick", "return false");
            }
            else
            {
                // With permission 1, the page registers the key-device object script and a signing
                // function. Approve then runs fcnSign first. The function is given the client ids
                // of the four hidden fields, so the browser writes the signature data where
                // btnApprove_Click reads it.
                ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
                this.btnApprove.Attributes.Add("onclick", "return fcnSign();");
                bool isValidApprove = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 43, "PV");
                string strRegisterFunction = clsCommon.fcnRegisterFunctionSIGN_INCOME(strLoginID, strCI_ID, strCI_Date, hidUSER_CERT_APPR.ClientID, hidESIGN_CONTENT.ClientID, hidESIGN_MESSAGE.ClientID, hidRESULT_VALID_ESIGN.ClientID, isValidApprove);
                ClientScript.RegisterStartupScript(typeof(Page), "JS_function", strRegisterFunction);

            }
        }

        /// <summary>
        /// Prepares the hidden signing fields for one record. The stored signature string is split
        /// by position: characters 0–171 are the signed content, 172–185 the time, and 186–193 the
        /// certificate id. The message to sign is built from the key. A certificate that is
        /// missing, or that fails its MAC check, sets the result to "0" and returns false.
        /// Otherwise its contents go into hidUSER_CERT_APPR.
        /// </summary>
        private bool fcnINIT_VALID_ESIGN_INFO(string i_strMSG_KEY, string i_strESIGN)
        {
            //Reset các giá trị hidden
            this.hidESIGN_CONTENT.Value = "";
            this.hidESIGN_MESSAGE.Value = "";
            this.hidRESULT_VALID_ESIGN.Value = "";
            this.hidUSER_CERT_APPR.Value = "";
            string strTIME = i_strESIGN.Substring(172, 14);
            string strCERT_ID = i_strESIGN.Substring(186, 8);

            this.hidESIGN_CONTENT.Value = i_strESIGN.Substring(0, 172);
            this.hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(i_strMSG_KEY);


            TBLCERT_INFOModule objModule = new TBLCERT_INFOModule();
            TBLCERT_INFO objCERT_INFO = new TBLCERT_INFO();
            objCERT_INFO = objModule.GetById(strCERT_ID);
            if (objCERT_INFO == null)
            {
                this.hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }
            if (!clsCommon.fcnCheck_CERT_MAC(objCERT_INFO.ID))
            {
                this.hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }
            this.hidUSER_CERT_APPR.Value = objCERT_INFO.CONTENTS;


            return true;

        }
    }

}
