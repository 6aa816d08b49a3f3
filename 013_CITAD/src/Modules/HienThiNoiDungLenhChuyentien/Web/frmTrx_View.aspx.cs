/*
 * Shows one transfer message at a time, chosen from a list of keys held in a CITADSession named
 * "pstrTrxList", with Previous and Next stepping through that list. On the first request it fills
 * the tax-type drop-down and then loads the first key. subLoadTrx has two paths. A key containing
 * "/" is split into origin CI id, serial number, date and table name, and the row is read with SQL
 * built by fcnCreateSQL and run through clsDAL. Any other key is looked up as MSG_KEY in
 * TBLTRANSACTIONMSG_ORG through the module. Both paths clear the form, fill the fields, resolve CI
 * ids to code and name, decode the reference for some operation codes, and store the shown key in
 * hidMsg_Key, which subPrevious and subNext use as the current position.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data;
using System.Threading;
using CITAD.Core.Domain;
using CITAD.Data;
using System.Globalization;
using CITAD.Common;
using System.Data.Odbc;

namespace CITAD.Modules.HienThiNoiDungLenhChuyentien.Web
{
    public partial class frmTrx_View : System.Web.UI.Page
    {
        #region Define property
        /// <summary>
        /// Module instances live for one page object. Inside the RV_CODE branches of subLoadTrx a
        /// local variable with the same name as mdlCI_LIST hides this field for the rest of that
        /// block.
        /// </summary>
        private TBLTRANSACTIONMSG_ORGModule mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
        private TBLCI_LISTModule mdlCI_LIST = new TBLCI_LISTModule();
        private TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
        #endregion

        /// <summary>
        /// Rebuilt on every request in Page_Load, including postbacks. Page_Load runs before button
        /// click events, so the navigation handlers and subUpdateUI always get an instance.
        /// </summary>
        CITADSession objCITADSession;
        /// <summary>
        /// Compared against the selected cboLTH value to switch the grid layout. The same text also
        /// acts as the second code when reading the MDT and KLN values of the deserialised content.
        /// </summary>
        private const string PHI_LEPHI_BO_NGANH = "02";
        #region Webform Event Handlers
        /// <summary>
        /// On the first request it fills the combo and shows the first key. On later requests it
        /// only reconnects to the session list, because the controls keep their values through view
        /// state.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Must run before the IsPostBack check, because the button handlers that fire
                // later in the same request depend on this field.
                objCITADSession = new CITADSession("pstrTrxList");

                if (!Page.IsPostBack)
                {
                    // Runs before subLoadTrx so that the LTH code assigned to cboLTH.SelectedValue
                    // inside subLoadTrx can find a matching item in the list.
                    SubLoadCboTax();
                    // With an empty key list nothing is loaded and the form keeps its markup
                    // defaults.
                    if (objCITADSession.Count > 0)
                    {
                        subLoadTrx(objCITADSession.Item(0));
                    }
                    // The return page is handed over once. It is copied into a hidden field so it
                    // survives postbacks, then removed from Session so a later opening of this
                    // page does not inherit it. btnClose_Click redirects to it.
                    if (Session["gstrMasterForm"] != null)
                    {
                        hidMasterForm.Value = (string)Session["gstrMasterForm"];
                        Session.Remove("gstrMasterForm");
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyentien.frmTrx_View.Page_Load", ex.Message);
                // The error is logged under this method's name and then rethrown to the page.
                throw ex;
            }
        }

        #endregion

        #region Event
        /// <summary>
        /// Changes the MLNS grid layout to match the selected tax type. When the value equals "02",
        /// columns 3 and 4 are hidden and the first three headers get texts from local resources.
        /// Otherwise only the columns are shown again. Header text is read from HeaderRow, which
        /// exists only after binding, so subLoadTrx and the paging handler call this after
        /// DataBind.
        /// </summary>
        private void CBOLTH_SelectedChanged()
        {
            if (string.Compare(cboLTH.SelectedValue, PHI_LEPHI_BO_NGANH) == 0)
            {
                dgvMLNS.Columns[3].Visible = false;
                dgvMLNS.Columns[4].Visible = false;
                dgvMLNS.HeaderRow.Cells[0].Text = (string)GetLocalResourceObject("lblTitleSoHoSoResource1.Text");
                dgvMLNS.HeaderRow.Cells[1].Text = (string)GetLocalResourceObject("lblTitleNgayHoSoResource1.Text");
                dgvMLNS.HeaderRow.Cells[2].Text = (string)GetLocalResourceObject("lblTitlePhiResource1.Text");
            }
            else
            {
                // The header overrides are not undone here. The next DataBind rebuilds the header
                // row from the column definitions.
                dgvMLNS.Columns[3].Visible = true;
                dgvMLNS.Columns[4].Visible = true;
            }
        }


        #endregion

        #region Procedures
        #region subClearForm
        /// <summary>
        /// Empties the display fields before each load. Several fields are written only when the
        /// source value is present, such as RV_CODE, OPERT1, OPERT2 and FEE_CI_ID. Without this
        /// step the value from the previously shown message would stay visible.
        /// </summary>
        private void subClearForm()
        {
            try
            {
                // hidMsg_Key is also blanked, so a key that turns out to be missing leaves no
                // current position behind.
                hidMsg_Key.Value = "";
                txtServ_code.Text = "";
                lblTrxTypeName.Text = "";

                txtO_CI_Code.Text = "";
                lblO_CI_Name.Text = "";

                txtR_CI_Code.Text = "";
                lblReceivingBank.Text = "";
                txtAmount.Text = "";
                txtCurrency.Text = "";

                txtRelation_No.Text = "";
                txtTrx_Date.Text = "";
                txtUser_ID.Text = "";
                txtSerial_No.Text = "";
                txtSD_Name.Text = "";
                txtSD_Code.Text = "";
                txtSD_Addr.Text = "";
                txtSD_Accnt.Text = "";
                txtSD_Identify.Text = "";
                txtO_Indirect_Code.Text = "";
                lblO_Indirect_Name.Text = "";

                txtRV_Name.Text = "";
                txtRV_Code.Text = "";
                txtRV_Addr.Text = "";
                txtRV_Accnt.Text = "";
                txtRV_Identify.Text = "";
                txtTax_Code.Text = "";
                txtR_Indirect_Code.Text = "";
                lblR_Indirect_Name.Text = "";
                txtReference.Text = "";
                txtContent.Text = "";


                txtEIS_OP1.Text = "";
                lblEIS_OP1Name.Text = "";
                txtEIS_OP2.Text = "";
                lblEIS_OP2Name.Text = "";
                txtFee_Flag.Text = "";
                txtFee_CI_Code.Text = "";
                lblFee_CI_Name.Text = "";
                lblTotal.Text = "";

                // The panel is hidden here and shown again at the end of subLoadTrx only when the
                // reference decoding filled txtTrxType.
                fdsInterbankMarket.Visible = false;

                lblRV_Code_Name.Text = "";

                dtpTRX_Date.Text = "";
                txtTrxType.Text = "";
                lblTrxType.Text = "";
                txtLaiSuat.Text = "";
                txtKyHan.Text = "";
                txtCurrency2.Text = "";
                lblCurrency.Text = "";
                txtValuablePapers.Text = "";
                lblValuablePapers.Text = "";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyentien.frmTrx_View.subClearForm", ex.Message);
                throw ex;
            }

        }
        #endregion
        #region fcnCreateSQL
        /// <summary>
        /// Builds the SELECT text for one message. A name shorter than 20 characters must pass
        /// fcnIsTableName and is queried directly. A longer name produces SQL only when it equals
        /// one of two fixed "A+B" pairs, and then it becomes a UNION ALL of the same query over
        /// both tables. For example, "TBLHV_COMPARE+TBLLV_COMPARE" has 27 characters and takes the
        /// pair branch. Any other name of 20 or more characters returns an empty string.
        /// </summary>
        private string fcnCreateSQL(string vO_CI_ID, string v_SerialNo, string v_Trx_Date, string v_TableName)
        {
            try
            {
                #region validate input

                string strSQL = "";
                // Single quotes are doubled so each value stays inside its quoted literal. For
                // example, O'X becomes O''X.
                vO_CI_ID = fcnEscapeSql(vO_CI_ID);
                v_SerialNo = fcnEscapeSql(v_SerialNo);
                v_Trx_Date = fcnEscapeSql(v_Trx_Date);
                // Both accepted pair names are at least 27 characters long, so the 20-character
                // threshold sends them to the pair branch. Single names have to fit under it.
                if (v_TableName.Length < 20)
                {
                    // The table name cannot be quoted as a value, so it is restricted to a plain
                    // identifier shape instead. Anything else raises ArgumentException, which the
                    // catch below logs and rewraps.
                    if (!fcnIsTableName(v_TableName))
                    {
                        throw new ArgumentException("Invalid table name", "v_TableName");
                    }
                    #region search in 1 table
                    strSQL = "SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, ";
                    strSQL += " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + v_TableName;
                    strSQL += " WHERE O_CI_ID='" + vO_CI_ID + "' AND SERIAL_NO='" + v_SerialNo + "' AND TRX_DATE= '" + v_Trx_Date + "'";
                    #endregion
                }
                else
                {
                    #region search in many tabels (COMPARE)
                    // Only an exact, case-sensitive match selects the pair. Any other long name
                    // leaves strSQL empty.
                    if (v_TableName == "TBLHHV_COMPARE+TBLHLV_COMPARE")
                    {
                        string v_TableName1 = "TBLHHV_COMPARE";
                        string v_TableName2 = "TBLHLV_COMPARE";

                        strSQL = "(SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, ";
                        strSQL += " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + v_TableName1;
                        // Both halves use the same three filters. UNION ALL keeps duplicates, so a
                        // message present in both tables yields two rows, and subLoadTrx reads
                        // only the first.
                        strSQL += " WHERE O_CI_ID='" + vO_CI_ID + "' AND SERIAL_NO='" + v_SerialNo + "' AND TRX_DATE= '" + v_Trx_Date + "') UNION ALL ";

                        strSQL += "(SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, ";
                        strSQL += " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + v_TableName2;
                        strSQL += " WHERE O_CI_ID='" + vO_CI_ID + "' AND SERIAL_NO='" + v_SerialNo + "' AND TRX_DATE= '" + v_Trx_Date + "')";
                    }

                    if (v_TableName == "TBLHV_COMPARE+TBLLV_COMPARE")
                    {
                        string v_TableName1 = "TBLHV_COMPARE";
                        string v_TableName2 = "TBLLV_COMPARE";

                        strSQL = "(SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, ";
                        strSQL += " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + v_TableName1;
                        strSQL += " WHERE O_CI_ID='" + vO_CI_ID + "' AND SERIAL_NO='" + v_SerialNo + "' AND TRX_DATE= '" + v_Trx_Date + "') UNION ALL ";

                        strSQL += "(SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, ";
                        strSQL += " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + v_TableName2;
                        strSQL += " WHERE O_CI_ID='" + vO_CI_ID + "' AND SERIAL_NO='" + v_SerialNo + "' AND TRX_DATE= '" + v_Trx_Date + "')";
                    }
                    #endregion
                }
                return strSQL;
                #endregion
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyentien.frmTrx_View.fcnCreateSQL", ex.Message);
                // The rethrown exception carries only the message text of the original error.
                throw new Exception(ex.Message);
            }

        }
        #endregion
        #region fcnEscapeSql
        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal. For example,
        /// "a'b" becomes "a''b". Null is returned unchanged.
        /// </summary>
        private string fcnEscapeSql(string vValue)
        {
            return vValue == null ? vValue : vValue.Replace("'", "''");
        }

        /// <summary>
        /// Returns false for null or empty input. Otherwise it returns true only when every
        /// character is a letter, a digit, '_' or '.'. char.IsLetterOrDigit also accepts non-Latin
        /// Unicode letters and digits.
        /// </summary>
        private bool fcnIsTableName(string vValue)
        {
            if (string.IsNullOrEmpty(vValue))
            {
                return false;
            }
            foreach (char c in vValue)
            {
                if (!(char.IsLetterOrDigit(c) || c == '_' || c == '.'))
                {
                    return false;
                }
            }
            return true;
        }
        #endregion
        #region subLoadTrx
        /// <summary>
        /// Loads one key onto the form. A key with "/" uses the raw SQL path and a key without it
        /// uses the MSG_KEY lookup. If no row is found, the key is removed from the session list
        /// and the form stays cleared. Otherwise all fields are filled, the position counter is
        /// updated and the navigation buttons are refreshed.
        /// </summary>
        private void subLoadTrx(string strMsgKey)
        {
            try
            {

                // Clearing comes first so a missing message leaves a blank form rather than the
                // previous one.
                subClearForm();
                if (strMsgKey.Contains("/"))
                {
                    #region strMsgKey = O_CI_ID/SERIAL_NO/TRX_DATE/TABLENAME

                    #region store input value
                    // The key is split on '/', and at least four parts are required. For example,
                    // "12/77/D/TBLX" gives origin "12", serial "77", date "D" and table "TBLX". A
                    // key with fewer parts makes abc[3] throw IndexOutOfRangeException, which is
                    // logged and rethrown.
                    string[] abc = strMsgKey.Split(@"/".ToCharArray()[0]);
                    #endregion

                    #region query to get message
                    string strSQL = fcnCreateSQL(abc[0], abc[1], abc[2], abc[3]);
                    clsDAL objdal = new clsDAL();
                    DataSet dstData = objdal.fcnExecQuery(strSQL);



                    #endregion

                    #region if message is not available in database then delete information from session and discontinue
                    // The key is dropped from the session list so the counter and navigation no
                    // longer include it. hidMsg_Key stays blank because subClearForm emptied it.
                    if (dstData.Tables[0].Rows.Count == 0)
                    {
                        objCITADSession.Remove(strMsgKey);
                        return;
                    }
                    #endregion

                    // hidMsg_Key is the current position that subPrevious and subNext pass to the
                    // session list.
                    hidMsg_Key.Value = strMsgKey;

                    #region doing something to display on form
                    #region loai giao dich
                    // TRX_TYPE is used twice: the service list gives SERV_CODE, and clsCommon
                    // gives the display name.
                    TBLSERVICE_LIST objTBLSERVICE_LIST = mdlTBLSERVICE_LIST.GetById(dstData.Tables[0].Rows[0]["TRX_TYPE"].ToString());
                    txtServ_code.Text = objTBLSERVICE_LIST.SERV_CODE;
                    lblTrxTypeName.Text = clsCommon.fcnGetServiceNameByID(dstData.Tables[0].Rows[0]["TRX_TYPE"].ToString());
                    #endregion

                    #region noi dung lenh
                    // Each CI id column is read as text and parsed with long.Parse. A DBNull value
                    // turns into an empty string, which makes long.Parse throw FormatException.
                    TBLCI_LIST objTBLCI_LIST = mdlCI_LIST.GetById(long.Parse(dstData.Tables[0].Rows[0]["O_CI_ID"].ToString()));
                    txtO_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblO_CI_Name.Text = objTBLCI_LIST.CI_NAME;

                    objTBLCI_LIST = mdlCI_LIST.GetById(long.Parse(dstData.Tables[0].Rows[0]["R_CI_ID"].ToString()));
                    txtR_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblReceivingBank.Text = objTBLCI_LIST.CI_NAME;

                    // In this path the amount is shown as the raw column text. The MSG_KEY path
                    // formats it with fcnFomatAmount.
                    txtAmount.Text = dstData.Tables[0].Rows[0]["AMOUNT"].ToString();
                    txtCurrency.Text = dstData.Tables[0].Rows[0]["CURRENCY"].ToString();

                    txtRelation_No.Text = dstData.Tables[0].Rows[0]["RELATION_NO"].ToString();
                    // The stored date text is parsed by fcnShortDateExact and shown as dd/MM/yyyy.
                    txtTrx_Date.Text = clsCommon.fcnShortDateExact(dstData.Tables[0].Rows[0]["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
                    txtUser_ID.Text = dstData.Tables[0].Rows[0]["APPR_ID"].ToString();
                    txtSerial_No.Text = dstData.Tables[0].Rows[0]["SERIAL_NO"].ToString();
                    // The composite query selects no send-time column, so this field is left
                    // blank.
                    txtSD_Time.Text = "";
                    txtStatus.Text = clsCommon.fcnGetReponseDescription(dstData.Tables[0].Rows[0]["RESPONSE_CODE"].ToString());
                    txtSD_Name.Text = dstData.Tables[0].Rows[0]["SD_NAME"].ToString();
                    txtSD_Code.Text = dstData.Tables[0].Rows[0]["SD_CODE"].ToString();
                    txtSD_Addr.Text = dstData.Tables[0].Rows[0]["SD_ADDR"].ToString();
                    txtSD_Accnt.Text = dstData.Tables[0].Rows[0]["SD_ACCNT"].ToString();
                    txtSD_Identify.Text = dstData.Tables[0].Rows[0]["SD_IDENTIFY"].ToString();

                    objTBLCI_LIST = mdlCI_LIST.GetById(long.Parse(dstData.Tables[0].Rows[0]["O_INDIRECT_ID"].ToString()));
                    txtO_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblO_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;

                    txtRV_Name.Text = dstData.Tables[0].Rows[0]["RV_NAME"].ToString();
                    // RV_CODE is matched against TBLCI_LIST.CI_CODE. The first match supplies the
                    // code and name. With no match, the raw code is shown with an empty name. An
                    // empty RV_CODE skips the lookup, so both stay cleared.
                    if (dstData.Tables[0].Rows[0]["RV_CODE"].ToString() != "")
                    {

                        TBLCI_LISTModule mdlCI_LIST = new TBLCI_LISTModule();
                        IList<TBLCI_LIST> lstTBLCI_LIST = mdlCI_LIST.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + fcnEscapeSql(dstData.Tables[0].Rows[0]["RV_CODE"].ToString()) + "'");
                        if (lstTBLCI_LIST.Count > 0)
                        {
                            TBLCI_LIST objRV_CI = lstTBLCI_LIST[0];
                            txtRV_Code.Text = objRV_CI.CI_CODE;
                            lblRV_Code_Name.Text = objRV_CI.CI_NAME;
                        }
                        else
                        {
                            txtRV_Code.Text = dstData.Tables[0].Rows[0]["RV_CODE"].ToString();
                            lblRV_Code_Name.Text = "";
                        }


                    }


                    txtRV_Addr.Text = dstData.Tables[0].Rows[0]["RV_ADDR"].ToString();
                    txtRV_Accnt.Text = dstData.Tables[0].Rows[0]["RV_ACCNT"].ToString();
                    txtRV_Identify.Text = dstData.Tables[0].Rows[0]["RV_IDENTIFY"].ToString();
                    txtTax_Code.Text = dstData.Tables[0].Rows[0]["TAX_CODE"].ToString();

                    objTBLCI_LIST = mdlCI_LIST.GetById(long.Parse(dstData.Tables[0].Rows[0]["R_INDIRECT_ID"].ToString()));
                    txtR_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblR_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;

                    txtReference.Text = dstData.Tables[0].Rows[0]["REFERENCE"].ToString();
                    txtContent.Text = dstData.Tables[0].Rows[0]["CONTENT"].ToString();


                    // OPERT1 is shown only when it is non-empty, with its name taken from
                    // fcnGetOperationName at level 1.
                    if (dstData.Tables[0].Rows[0]["OPERT1"].ToString() != "")
                    {
                        txtEIS_OP1.Text = dstData.Tables[0].Rows[0]["OPERT1"].ToString();
                        lblEIS_OP1Name.Text = clsCommon.fcnGetOperationName(dstData.Tables[0].Rows[0]["OPERT1"].ToString(), 1);
                    }

                    if (dstData.Tables[0].Rows[0]["OPERT2"].ToString() != "")
                    {
                        txtEIS_OP2.Text = dstData.Tables[0].Rows[0]["OPERT2"].ToString();

                        // If OPERT2 is not a TBLOPERATION2 id, the reference is treated as a
                        // fixed-layout code and the reference box is blanked. After an optional
                        // 25-character block starting with "VSDGOVBOND" is dropped, a code such as
                        // "ddMMyyyyRRRRRTTTTCCPPP" is split as follows: date "dd/MM/yyyy",
                        // txtLaiSuat "RRRRR", txtKyHan "TTTT", currency id "CC" and, for type 902
                        // only, papers id "PPP". OPERT2 is also used as the TBLTRX_TYPE id.
                        TBLOPERATION2 operation = new TBLOPERATION2Module().GetById(txtEIS_OP2.Text);
                        if (operation == null)
                        {
                            string strExplainCode = txtReference.Text;
                            txtReference.Text = "";
                            // The prefix test reads 10 characters, so a reference shorter than
                            // that throws ArgumentOutOfRangeException.
                            if (strExplainCode.Substring(0, 10) == "VSDGOVBOND")
                            {
                                strExplainCode = strExplainCode.Substring(25);
                            }
                            string strDate = strExplainCode.Substring(0, 8);
                            // Characters 0-1, 2-3 and 4-7 are joined with '/'. The string on the
                            // left makes each char operand concatenate as text.
                            dtpTRX_Date.Text = strDate.Substring(0, 2) + '/' + strDate.Substring(2, 2) + '/' + strDate.Substring(4, 4);

                            TBLTRX_TYPEModule objTBLTRX_TYPEModule = new TBLTRX_TYPEModule();
                            TBLTRX_TYPE objTBLTRX_TYPE = objTBLTRX_TYPEModule.GetById(txtEIS_OP2.Text);
                            txtTrxType.Text = objTBLTRX_TYPE.ID;

                            // Only exactly "en-US" selects NAME_E. Every other language value,
                            // including null-free values such as "vi-VN", selects NAME_V.
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTrxType.Text = objTBLTRX_TYPE.NAME_E;
                            }
                            else
                            {
                                lblTrxType.Text = objTBLTRX_TYPE.NAME_V;
                            }
                            lblEIS_OP2Name.Text = lblTrxType.Text;

                            txtLaiSuat.Text = strExplainCode.Substring(8, 5);
                            txtKyHan.Text = strExplainCode.Substring(13, 4);

                            TBLCURRENCYModule objTBLCURRENCYModule = new TBLCURRENCYModule();
                            TBLCURRENCY objTBLCURRENCY = objTBLCURRENCYModule.GetById(strExplainCode.Substring(17, 2));
                            txtCurrency2.Text = objTBLCURRENCY.ID;
                            lblCurrency.Text = objTBLCURRENCY.CURRENCY;

                            if (objTBLTRX_TYPE.ID.Equals("902"))
                            {
                                TBLVALUABLE_PAPERSModule objTBLVALUABLE_PAPERSModule = new TBLVALUABLE_PAPERSModule();
                                // The length argument Length - 19 takes everything from character
                                // 19 to the end of the code.
                                TBLVALUABLE_PAPERS objTBLVALUABLE_PAPERS = objTBLVALUABLE_PAPERSModule.GetById(strExplainCode.Substring(19, strExplainCode.Length - 19));
                                txtValuablePapers.Text = objTBLVALUABLE_PAPERS.ID;

                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_E;
                                }
                                else
                                {
                                    lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_V;
                                }
                            }
                        }
                        else
                        {
                            lblEIS_OP2Name.Text = operation.NAME;
                        }
                    }

                    txtFee_Flag.Text = dstData.Tables[0].Rows[0]["FEE_FLAG"].ToString();
                    // The fee bank is resolved only when FEE_CI_ID has text, so a row without a
                    // fee bank leaves both fee fields cleared.
                    if (dstData.Tables[0].Rows[0]["FEE_CI_ID"].ToString() != "")
                    {
                        objTBLCI_LIST = mdlCI_LIST.GetById(long.Parse(dstData.Tables[0].Rows[0]["FEE_CI_ID"].ToString()));
                        txtFee_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                        lblFee_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                    }
                    // Shows the one-based position in the session list. For example, index 2 in a
                    // list of 5 gives "3/5".
                    lblTotal.Text = (objCITADSession.IndexOf(strMsgKey) + 1) + "/" + objCITADSession.Count;
                    #endregion

                    subUpdateUI();
                    #endregion
                    #endregion
                }
                else
                {
                    #region strMsgKey= ID

                    #region query to get message
                    // The MSG_KEY value is quote-doubled and embedded in the module's query
                    // string. Only the first returned row is used.
                    IList<TBLTRANSACTIONMSG_ORG> lstTBLTRANSACTIONMSG_ORG = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + fcnEscapeSql(strMsgKey) + "' ");
                    if (lstTBLTRANSACTIONMSG_ORG.Count == 0)
                    {
                        objCITADSession.Remove(strMsgKey);
                        return;
                    }
                    TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = lstTBLTRANSACTIONMSG_ORG[0];
                    #endregion

                    // The stored position here is the entity ID, whereas the composite path stores
                    // the whole key string.
                    hidMsg_Key.Value = objTBLTRANSACTIONMSG_ORG.ID;

                    #region doing something to display on form
                    #region loai giao dich
                    TBLSERVICE_LIST objTBLSERVICE_LIST = mdlTBLSERVICE_LIST.GetById(objTBLTRANSACTIONMSG_ORG.TRX_TYPE);
                    txtServ_code.Text = objTBLSERVICE_LIST.SERV_CODE;
                    lblTrxTypeName.Text = clsCommon.fcnGetServiceNameByID(objTBLTRANSACTIONMSG_ORG.TRX_TYPE);
                    #endregion

                    #region noi dung lenh
                    // .Value on these nullable ids throws InvalidOperationException when the
                    // column is null.
                    TBLCI_LIST objTBLCI_LIST = mdlCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.O_CI_ID.Value);
                    txtO_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblO_CI_Name.Text = objTBLCI_LIST.CI_NAME;

                    objTBLCI_LIST = mdlCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.R_CI_ID.Value);
                    txtR_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblReceivingBank.Text = objTBLCI_LIST.CI_NAME;

                    txtAmount.Text = clsCommon.fcnFomatAmount(objTBLTRANSACTIONMSG_ORG.AMOUNT);
                    txtCurrency.Text = objTBLTRANSACTIONMSG_ORG.CURRENCY;

                    txtRelation_No.Text = objTBLTRANSACTIONMSG_ORG.RELATION_NO;
                    txtTrx_Date.Text = clsCommon.fcnShortDateExact(objTBLTRANSACTIONMSG_ORG.TRX_DATE).ToString("dd/MM/yyyy");
                    // The status source depends on direction. When the application-wide gstrCI_ID
                    // equals the sender id (compared as text), the send status is shown. Otherwise
                    // the receive status is shown with the response description in parentheses.
                    if (Application["gstrCI_ID"].ToString() == objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString())
                    {
                        txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(objTBLTRANSACTIONMSG_ORG.ID, "TBLTRANSACTIONMSG_ORG");
                    }
                    else
                    {
                        txtStatus.Text = clsCommon.fcnGetStatus_R_Trx(objTBLTRANSACTIONMSG_ORG.ID, "TBLTRANSACTIONMSG_ORG") + " (" + clsCommon.fcnGetReponseDescription(objTBLTRANSACTIONMSG_ORG.RESPONSE_CODE) + ")";
                    }


                    // PROCESS selects which user id is displayed: 1 or 2 shows ORIG_ID, 3 or 4
                    // shows CONFIRM_ID, and any other value, including 0, shows APPR_ID.
                    switch (objTBLTRANSACTIONMSG_ORG.PROCESS)
                    {
                        case 1:
                        case 2: txtUser_ID.Text = objTBLTRANSACTIONMSG_ORG.ORIG_ID; break;
                        case 3: case 4: txtUser_ID.Text = objTBLTRANSACTIONMSG_ORG.CONFIRM_ID; break;
                        default: txtUser_ID.Text = objTBLTRANSACTIONMSG_ORG.APPR_ID; break;
                    }
                    txtSerial_No.Text = objTBLTRANSACTIONMSG_ORG.SERIAL_NO;
                    // Appending "" turns null into "", so both null and empty send times skip
                    // parsing. A present value is parsed by fcnDateExact and shown with seconds.
                    if (objTBLTRANSACTIONMSG_ORG.SD_TIME + "" != "")
                    {
                        DateTime dtSD_Time = clsCommon.fcnDateExact(objTBLTRANSACTIONMSG_ORG.SD_TIME);
                        txtSD_Time.Text = dtSD_Time.ToString("dd/MM/yyyy HH:mm:ss");
                    }

                    txtSD_Name.Text = objTBLTRANSACTIONMSG_ORG.SD_NAME;
                    txtSD_Code.Text = objTBLTRANSACTIONMSG_ORG.SD_CODE;
                    txtSD_Addr.Text = objTBLTRANSACTIONMSG_ORG.SD_ADDR;
                    txtSD_Accnt.Text = objTBLTRANSACTIONMSG_ORG.SD_ACCNT;
                    txtSD_Identify.Text = objTBLTRANSACTIONMSG_ORG.SD_IDENTIFY;

                    objTBLCI_LIST = mdlCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.O_INDIRECT_ID.Value);
                    txtO_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblO_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;

                    txtRV_Name.Text = objTBLTRANSACTIONMSG_ORG.RV_NAME;
                    // Only null skips the lookup here. An empty string still runs the query and,
                    // finding no row, shows an empty code.
                    if (objTBLTRANSACTIONMSG_ORG.RV_CODE != null)
                    {
                        TBLCI_LISTModule mdlCI_LIST = new TBLCI_LISTModule();
                        IList<TBLCI_LIST> lstTBLCI_LIST = mdlCI_LIST.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + fcnEscapeSql(objTBLTRANSACTIONMSG_ORG.RV_CODE) + "'");
                        if (lstTBLCI_LIST.Count > 0)
                        {
                            TBLCI_LIST objRV_CI = lstTBLCI_LIST[0];
                            txtRV_Code.Text = objRV_CI.CI_CODE;
                            lblRV_Code_Name.Text = objRV_CI.CI_NAME;
                        }
                        else
                        {
                            txtRV_Code.Text = objTBLTRANSACTIONMSG_ORG.RV_CODE;
                            lblRV_Code_Name.Text = "";
                        }

                    }
                    txtRV_Addr.Text = objTBLTRANSACTIONMSG_ORG.RV_ADDR;
                    txtRV_Accnt.Text = objTBLTRANSACTIONMSG_ORG.RV_ACCNT;
                    txtRV_Identify.Text = objTBLTRANSACTIONMSG_ORG.RV_IDENTIFY;
                    txtTax_Code.Text = objTBLTRANSACTIONMSG_ORG.TAX_CODE;

                    objTBLCI_LIST = mdlCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID.Value);
                    txtR_Indirect_Code.Text = objTBLCI_LIST.CI_CODE;
                    lblR_Indirect_Name.Text = objTBLCI_LIST.CI_NAME;
                    // REFERENCE is normalised to "" because the Compare, Length and Substring
                    // calls below read it directly.
                    if (String.IsNullOrEmpty(objTBLTRANSACTIONMSG_ORG.REFERENCE))
                    {
                        objTBLTRANSACTIONMSG_ORG.REFERENCE = "";
                    }
                    txtReference.Text = objTBLTRANSACTIONMSG_ORG.REFERENCE;
                    txtContent.Text = objTBLTRANSACTIONMSG_ORG.CONTENT;

                    // An exact "IBPSVST000" switches to the fdsKBNN panel. It hides the reference
                    // and the plain tax code, and shows the sender tax code field instead.
                    if (string.Compare(objTBLTRANSACTIONMSG_ORG.REFERENCE, "IBPSVST000") == 0)
                    {
                        //Nop thue, Hai quan, Phi, le phi, BHXH
                        fdsKBNN.Visible = true;
                        lblReference.Visible = false;
                        txtReference.Visible = false;
                        txtSD_TaxCode.Visible = true;
                        lblSD_TaxCode.Visible= true;
                        txtTax_Code.Visible = false;
                        lblTax_Code.Visible = false;
                        fdsTPCP.Visible = false;

                        // CONTENT_EX holds XML for the panel. When it is empty, the panel is shown
                        // but these controls keep whatever values they already had.
                        if (!String.IsNullOrEmpty(objTBLTRANSACTIONMSG_ORG.CONTENT_EX))
                        {
                            var consInf = clsCommon.DeserializeXMLToObject(objTBLTRANSACTIONMSG_ORG.CONTENT_EX);

                            txtNNT.Text = clsCommon.subStringToDate(consInf.NNT);
                            // The value must match an item loaded by SubLoadCboTax on the first
                            // request and kept in view state. It also decides the grid layout
                            // applied by CBOLTH_SelectedChanged.
                            cboLTH.SelectedValue = consInf.LTH;
                            txtSoThamCHieu.Text = consInf.STC;
                            txtSoCT.Text = consInf.SCT;
                            txtKyHieuCT.Text = consInf.KCT;
                            txtTNT.Text = consInf.TNT;
                            txtDNT.Text = consInf.DNT;
                            txtCQT.Text = consInf.CQT;
                            txtTenCQT.Text = consInf.TCQ;
                            txtSD_TaxCode.Text = consInf.MST; 
                            txtMaDBHC.Text = consInf.MDB;

                            // Codes "01", "02" and "03" each check one radio button. Any other
                            // value checks none, and radios already checked are not cleared here.
                            if (consInf.MDT != null && consInf.MDT != "")
                            {
                                if (consInf.MDT == "01")
                                {
                                    rboNopNSNN.Checked = true;
                                }
                                if (consInf.MDT == PHI_LEPHI_BO_NGANH)
                                {
                                    rboTKTamThu.Checked = true;

                                }
                                if (consInf.MDT == "03")
                                {
                                    rboTKThuHoi.Checked = true;
                                }
                            }

                            // All four boxes are unchecked first, then at most one is checked for
                            // codes "01" to "04". An unknown code leaves all four unchecked.
                            if(!String.IsNullOrEmpty(consInf.KLN))
                            {
                                chkKiemToanNN.Checked = false;
                                chkThanhTraTC.Checked = false;
                                chkThanhTraCP.Checked = false;
                                chkCQKhac.Checked = false;
                                if (consInf.KLN == "01")
                                {
                                    chkKiemToanNN.Checked = true;
                                }
                                if (consInf.KLN == PHI_LEPHI_BO_NGANH)
                                {
                                    chkThanhTraTC.Checked = true;

                                }
                                if (consInf.KLN == "03")
                                {
                                    chkThanhTraCP.Checked = true;
                                }
                                if (consInf.KLN == "04")
                                {
                                    chkCQKhac.Checked = true;
                                }
                            }

                            // Builds one grid row per VSTD item, with the amount column formatted
                            // by fcnFomatAmount. If the list is null or empty, the grid is not
                            // rebound.
                            if (consInf.VSTDs != null && consInf.VSTDs.Count > 0)
                            {
                                //Thong tin danh cho Le Phi, Phi
                                DataTable dtbl = new DataTable();
                                dtbl.Columns.Add(new DataColumn("txtSoThongBao", typeof(String)));
                                dtbl.Columns.Add(new DataColumn("txtNgayThongBao", typeof(String)));
                                dtbl.Columns.Add(new DataColumn("txtNoiDungVST", typeof(String)));
                                dtbl.Columns.Add(new DataColumn("txtSTN", typeof(String)));
                                dtbl.Columns.Add(new DataColumn("txtNDKCode", typeof(String)));
                                dtbl.Columns.Add(new DataColumn("txtMCHCode", typeof(String)));
                                foreach (var vstd in consInf.VSTDs)
                                {
                                    DataRow dr = dtbl.NewRow();
                                    dr["txtSoThongBao"] = vstd.STK;
                                    dr["txtNgayThongBao"] = vstd.NTK;
                                    dr["txtNoiDungVST"] = vstd.NDN;
                                    dr["txtNDKCode"] = vstd.MND;
                                    dr["txtMCHCode"] = vstd.MCH;
                                    var amount = clsCommon.fcnFomatAmount(vstd.STN);
                                    dr["txtSTN"] = amount;
                                    dtbl.Rows.Add(dr);
                                }
                                // The table is kept in ViewState so dgvMLNS_PageIndexChanging can
                                // rebind on a postback without reloading the message.
                                this.ViewState["CurrentTable"] = dtbl;
                                dgvMLNS.PageIndex = consInf.VSTDs.Count;
                                dgvMLNS.DataSource = dtbl;
                                dgvMLNS.DataBind();
                                // Runs after DataBind because it edits HeaderRow, which binding
                                // creates.
                                CBOLTH_SelectedChanged();
                            }
                        }
                    }
                    else if (objTBLTRANSACTIONMSG_ORG.REFERENCE.Length > 10)
                    {
                        if (objTBLTRANSACTIONMSG_ORG.REFERENCE.ToString().StartsWith("VSDGOVBOND"))
                        {

                            lblReference.Visible = false;
                            txtReference.Visible = false;
                            fdsKBNN.Visible = false;
                            fdsTPCP.Visible = true;
                            txtGovBonds_Code.Text = objTBLTRANSACTIONMSG_ORG.REFERENCE.Substring(10, 10);
                        }
                        else
                        {

                            fdsKBNN.Visible = false;
                            fdsTPCP.Visible = false;
                            lblReference.Visible = true;
                            txtReference.Visible = true;
                            txtSD_TaxCode.Visible = false;
                            lblSD_TaxCode.Visible = false;
                            txtTax_Code.Visible = true;
                            lblTax_Code.Visible = true;
                        }
                    }
                    else
                    {
                        fdsKBNN.Visible = false;
                        fdsTPCP.Visible = false;
                        lblReference.Visible = true;
                        txtReference.Visible = true;
                        txtSD_TaxCode.Visible = false;
                        lblSD_TaxCode.Visible = false;
                        txtTax_Code.Visible = true;
                        lblTax_Code.Visible = true;
                    }

                    // The operation handling below matches the composite path, with the same
                    // layout rules for the decoded reference.
                    if (objTBLTRANSACTIONMSG_ORG.OPERT1 + "" != "")
                    {
                        txtEIS_OP1.Text = objTBLTRANSACTIONMSG_ORG.OPERT1;
                        lblEIS_OP1Name.Text = clsCommon.fcnGetOperationName(objTBLTRANSACTIONMSG_ORG.OPERT1, 1);
                    }

                    if (objTBLTRANSACTIONMSG_ORG.OPERT2 + "" != "")
                    {
                        txtEIS_OP2.Text = objTBLTRANSACTIONMSG_ORG.OPERT2;

                        TBLOPERATION2 operation = new TBLOPERATION2Module().GetById(txtEIS_OP2.Text);
                        if (operation == null)
                        {
                            // At this point txtReference still holds REFERENCE as set above. It is
                            // read and then blanked before decoding.
                            string strExplainCode = txtReference.Text;
                            txtReference.Text = "";
                            if (strExplainCode.Substring(0, 10) == "VSDGOVBOND")
                            {
                                strExplainCode = strExplainCode.Substring(25);
                            }
                            string strDate = strExplainCode.Substring(0, 8);
                            dtpTRX_Date.Text = strDate.Substring(0, 2) + '/' + strDate.Substring(2, 2) + '/' + strDate.Substring(4, 4);

                            TBLTRX_TYPEModule objTBLTRX_TYPEModule = new TBLTRX_TYPEModule();
                            TBLTRX_TYPE objTBLTRX_TYPE = objTBLTRX_TYPEModule.GetById(txtEIS_OP2.Text);
                            txtTrxType.Text = objTBLTRX_TYPE.ID;

                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTrxType.Text = objTBLTRX_TYPE.NAME_E;
                            }
                            else
                            {
                                lblTrxType.Text = objTBLTRX_TYPE.NAME_V;
                            }
                            lblEIS_OP2Name.Text = lblTrxType.Text;

                            txtLaiSuat.Text = strExplainCode.Substring(8, 5);
                            txtKyHan.Text = strExplainCode.Substring(13, 4);

                            TBLCURRENCYModule objTBLCURRENCYModule = new TBLCURRENCYModule();
                            TBLCURRENCY objTBLCURRENCY = objTBLCURRENCYModule.GetById(strExplainCode.Substring(17, 2));
                            txtCurrency2.Text = objTBLCURRENCY.ID;
                            lblCurrency.Text = objTBLCURRENCY.CURRENCY;

                            if (objTBLTRX_TYPE.ID.Equals("902"))
                            {
                                TBLVALUABLE_PAPERSModule objTBLVALUABLE_PAPERSModule = new TBLVALUABLE_PAPERSModule();
                                TBLVALUABLE_PAPERS objTBLVALUABLE_PAPERS = objTBLVALUABLE_PAPERSModule.GetById(strExplainCode.Substring(19, strExplainCode.Length - 19));
                                txtValuablePapers.Text = objTBLVALUABLE_PAPERS.ID;

                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_E;
                                }
                                else
                                {
                                    lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_V;
                                }
                            }
                        }
                        else
                        {
                            lblEIS_OP2Name.Text = operation.NAME;
                        }
                    }

                    txtFee_Flag.Text = objTBLTRANSACTIONMSG_ORG.FEE_FLAG;
                    // A null FEE_CI_ID prints as "" through Nullable ToString, so the lookup and
                    // .Value are skipped.
                    if (objTBLTRANSACTIONMSG_ORG.FEE_CI_ID.ToString() != "")
                    {
                        objTBLCI_LIST = mdlCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.FEE_CI_ID.Value);
                        txtFee_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                        lblFee_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                    }
                    lblTotal.Text = (objCITADSession.IndexOf(strMsgKey) + 1) + "/" + objCITADSession.Count;
                    #endregion

                    subUpdateUI();
                    #endregion
                    #endregion
                }

                // Trim never returns null, so only a non-blank txtTrxType shows the panel. That
                // happens only after the reference was decoded into a trade type.
                if (txtTrxType.Text.Trim() + "" != "")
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
                clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyentien.frmTrx_View.subLoadTrx", ex.Message);
                throw ex;
            }
        }
        #endregion
        #region subPrevious
        /// <summary>
        /// Asks the session list for the key before the current one. An empty result with a
        /// non-empty list falls back to the first item, not the last. If the list is empty, nothing
        /// is loaded.
        /// </summary>
        private void subPrevious()
        {
            try
            {
                string strNextMsg_Key = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim());
                if (strNextMsg_Key.Length == 0 && objCITADSession.Count > 0)
                {
                    strNextMsg_Key = objCITADSession.Item(0);
                }

                if (strNextMsg_Key.Length > 0)
                {
                    subLoadTrx(strNextMsg_Key);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyentien.frmTrx_View.subPrevious", ex.Message);
                throw ex;
            }
        }
        #endregion
        #region subNext
        /// <summary>
        /// Asks for the key after the current one. When none is returned, for example after the
        /// last key or when hidMsg_Key is blank, it falls back to the first item.
        /// </summary>
        private void subNext()
        {
            try
            {

                string strNextMsg_Key = objCITADSession.NextItem(hidMsg_Key.Value.Trim());
                if (strNextMsg_Key.Length == 0 && objCITADSession.Count > 0)
                {
                    strNextMsg_Key = objCITADSession.Item(0);
                }

                if (strNextMsg_Key.Length > 0)
                {
                    subLoadTrx(strNextMsg_Key);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyentien.frmTrx_View.subNext", ex.Message);
                throw ex;
            }
        }
        #endregion
        #region subUpdateUI
        /// <summary>
        /// Both buttons are enabled only when the list holds more than one key. With one or zero
        /// keys, navigation would only reload the same message.
        /// </summary>
        private void subUpdateUI()
        {
            try
            {
                btnNext.Enabled = btnPrevious.Enabled = objCITADSession.Count > 1;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyentien.frmTrx_View.subUpdateUI", ex.Message);
                throw ex;
            }
        }
        #endregion
        #region SubLoadCboTax
        /// <summary>
        /// Fills cboLTH with rows of TBLVST_TAX where USED is 'U', ordered by CODE, showing "CODE -
        /// name". The concatenation operator follows the database type: + for MSSQL and || for
        /// others. Errors are logged and not rethrown, so the page still loads with an empty combo.
        /// </summary>
        private void SubLoadCboTax()
        {
            try
            {
                cboLTH.Items.Clear();
                clsDAL objdal = new clsDAL();
                // Only exactly "vi-VN" picks NAME_V here, while subLoadTrx picks NAME_E only for
                // exactly "en-US". A value such as "fr-FR" therefore gives NAME_E in the combo and
                // NAME_V elsewhere. A missing session value throws, and the catch below logs it.
                string columnName = Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
                string strSQLSelect = "";
                //Check database type
                if (objdal.DataBaseType == eDataBaseType.MSSQL)
                {
                    strSQLSelect = " SELECT CODE, CODE + ' - ' + " + columnName + " AS TAX_CODE_NAME ";
                }
                else
                {
                    strSQLSelect = " SELECT CODE, CODE || ' - ' || " + columnName + " AS TAX_CODE_NAME ";
                }
                       
                strSQLSelect += " FROM TBLVST_TAX ";
                strSQLSelect += " WHERE USED = 'U'";
                strSQLSelect += " ORDER BY CODE ASC ";

                objdal.fcnCheckConnection();
                DataSet dsData = objdal.fcnExecQuery(strSQLSelect);
                if (dsData.Tables[0] == null)
                {
                    return;
                }
                // CODE becomes the item value matched by the LTH assignment in subLoadTrx, and
                // TAX_CODE_NAME is the visible text.
                cboLTH.DataSource = dsData.Tables[0];
                cboLTH.DataValueField = "CODE";
                cboLTH.DataTextField = "TAX_CODE_NAME";
                cboLTH.DataBind();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyenTien.frmTrx_View.SubLoadCboTax", ex.Message);
            }
        }
        #endregion
        /// <summary>
        /// Resets the tax panel: selects the first combo item, reapplies the matching grid layout,
        /// blanks the text fields and unbinds the grid. SelectedIndex = 0 needs at least one item
        /// in cboLTH.
        /// </summary>
        private void ResetControlInForm()
        {
            cboLTH.SelectedIndex = 0;
            txtTNT.Text = "";
            txtDNT.Text = "";
            CBOLTH_SelectedChanged();
            txtCQT.Text = "";
            txtTenCQT.Text = "";
            txtSD_TaxCode.Text = "";
            dgvMLNS.DataSource = null;
            dgvMLNS.DataBind();
        }
        #endregion

        #region Button Event Handlers
        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPrevious();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {

            subNext();
        }

        /// <summary>
        /// Disposes the session key list before leaving. The redirect target is the stored return
        /// page under ../../Modules/ or, when none was passed, the site root. Passing false lets
        /// the request finish normally instead of ending the response at once.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            objCITADSession.Dispose();

            if (hidMasterForm.Value.Trim().Length > 0)
            {
                Response.Redirect("../../Modules/" + hidMasterForm.Value.Trim(), false);
            }
            else
            {
                Response.Redirect("../../", false);
            }
        }
        #endregion
        /// <summary>
        /// Rebinds the grid from the table stored in ViewState at the new page index. It then
        /// reapplies the column and header changes, because DataBind rebuilt the header row.
        /// </summary>
        protected void dgvMLNS_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            dgvMLNS.PageIndex = e.NewPageIndex;
            dgvMLNS.DataSource = this.ViewState["CurrentTable"];
            dgvMLNS.DataBind();
            CBOLTH_SelectedChanged();
        }
        
        /// <summary>
        /// InitializeCulture runs before Page_Load. Setting both cultures from gstrLanguage makes
        /// GetLocalResourceObject and formatting follow the user's language. Without a session
        /// value, the default culture is kept. An unknown culture name throws
        /// CultureNotFoundException, which is rethrown.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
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
    }

}
