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
using CIGATEWAY;
using System.Globalization; //26072007
using System.Threading;//26072007

namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmTrxCore_View : System.Web.UI.Page
    {
        #region Function and Subroutine
		
		#region DateToString
        /// <summary>
        /// Converts a "dd/MM/yyyy" string to "yyyyMMdd", e.g. "25/12/2007" gives "20071225". The
        /// length check runs before Trim, so the fixed offsets assume the trimmed text still holds
        /// at least 10 characters.
        /// </summary>
        private string DateToString(string _InputStringDate)
        {
            if (_InputStringDate.Length == 0)
            {
                return "";
            }
            _InputStringDate = _InputStringDate.Trim();
            string _returnDate, _year, _month, _day;

            // Fixed positions: day at 0-1, month at 3-4, year at 6-9. The separator characters are
            // skipped and never checked.
            _day = _InputStringDate.Substring(0, 2);
            _month = _InputStringDate.Substring(3, 2);
            _year = _InputStringDate.Substring(6, 4);
            _returnDate = "" + _year + _month + _day;
            return _returnDate;
        }
        #endregion
		
		#region StringToDate
        /// <summary>
        /// Converts a "yyyyMMdd" string to "dd/MM/yyyy", e.g. "20071225" gives "25/12/2007". Only
        /// the first 8 characters are read, so a longer value such as SD_TIME shows just its date
        /// part.
        /// </summary>
        private string StringToDate(string _InputStringDate)
        {
            if (_InputStringDate.Length == 0)
            {
                return "";
            }
            _InputStringDate = _InputStringDate.Trim();
            string _returnDate, _year, _month, _day;

            _year = _InputStringDate.Substring(0, 4);
            _month = _InputStringDate.Substring(4, 2);
            _day = _InputStringDate.Substring(6, 2);
            _returnDate = "" + _day + "/" + _month + "/" + _year;
            return _returnDate;
        }
        #endregion
		
		#region Update UI
        /// <summary>
        /// Blanks every detail field and hides the interbank panel, so a record with empty columns
        /// never shows values left over from the previously viewed record. It must run before the
        /// new row is written into the controls.
        /// </summary>
        private void subUpdateUI()
        {
            try
            {
                #region update UI
                this.hidO_CI_ID.Value = "";
                this.txtO_CI_Code.Text = "";
                this.lblO_CI_Name.Text = "";

                this.txtTrx_Date.Text = "";
                this.txtTime.Text = "";
                this.hidR_CI_ID.Value = "";
                this.txtR_CI_Code.Text = "";
                this.lblR_CI_NAME.Text = "";

                this.txtAmount.Text = "";
                this.txtSerial_No.Text = "";
                this.txtSD_Time.Text = "";
                this.txtStatus.Text = "";

                this.txtSD_Name.Text = "";
                this.txtSD_Addr.Text = "";
                this.txtSD_Accnt.Text = "";

                this.hidO_Indirect_Id.Value = "";
                this.txtO_Indirect_Code.Text = "";
                this.lblO_Indirect_Name.Text = "";

                this.txtRV_Code.Text = "";
                this.txtRV_Name.Text = "";
                this.txtRV_Addr.Text = "";
                this.txtRV_Accnt.Text = "";

                this.hidR_Indirect_Id.Value = "";
                this.txtR_Indirect_Code.Text = "";
                this.lblR_Indirect_Name.Text = "";

                this.txtTax_Code.Text = "";
                this.txtReference.Text = "";
                this.txtContent.Text = "";

                this.txtFee_CI_Code.Text = "";
                this.lblFee_CI_Name.Text = "";

                this.txtEIS_OP1.Text = "";
                this.lblEIS_OP1Name.Text = "";
                this.txtEIS_OP2.Text = "";
                this.lblEIS_OP2Name.Text = "";
                // Hidden here and shown again at the end of subLoadOutTrx only when the reference
                // breakdown filled txtTrxType.
                this.fdsInterbankMarket.Visible = false;

                this.lblRV_Code_Name.Text = "";
                //TRA CUU THEM
                dtpTRX_Date.Text = "";
                txtTrxType.Text = "";
                lblTrxType.Text = "";
                txtLaiSuat.Text = "";
                txtKyHan.Text = "";
                txtCurrency2.Text = "";
                lblCurrency.Text = "";
                txtValuablePapers.Text = "";
                lblValuablePapers.Text = "";
                #endregion
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TheoDoiGDXuLyQuaCIGateWay.frmTrxCore_View.subUpdateUI", ex.Message);
                throw ex;
            }
        }
        #endregion
		
		#region Get Service Code
        /// <summary>
        /// Looks up the service list rows for one TRX_TYPE. Single quotes are doubled so the value
        /// stays inside the SQL string literal. Returns the first table, which may have no rows.
        /// </summary>
        private DataTable subGetTrxByTRX_TYPE(string i_strTRX_TYPE)
        {
            string _strSql = " SELECT     SERV_CODE, TRX_TYPE, NAME_E, NAME_V  "
                        + " FROM    TBLSERVICE_LIST WHERE TRX_TYPE = '" + i_strTRX_TYPE.Replace("'", "''") + "' " ;
            clsDataAccess _cls = new clsDataAccess();
            DataSet _ds = new DataSet();
            _ds = _cls.ExecuteDataSet(_strSql);
            return _ds.Tables[0];
        }
        #endregion

        #region Load Transaction Outward
        /// <summary>
        /// Shows the record at a 0-based position in the selection kept in session. arlTRX_DATE,
        /// arlRELATION_NO and arlO_CI_CODE are parallel lists: the same index in each identifies
        /// one transaction. The record count is taken from arlO_CI_CODE alone. An empty list or an
        /// index past the end leaves the page unchanged.
        /// </summary>
        private void subLoadOutTrx(int i_intIndex)
        {
            if ((Session["arlTRX_DATE"] != null) && (Session["arlRELATION_NO"] != null) && (Session["arlO_CI_CODE"] != null))
            {
                ArrayList _arlTRX_DATE = new ArrayList();
                ArrayList _arlRELATION_NO = new ArrayList();
                ArrayList _arlO_CI_CODE = new ArrayList();
                _arlTRX_DATE = (ArrayList)Session["arlTRX_DATE"];
                _arlRELATION_NO = (ArrayList)Session["arlRELATION_NO"];
                _arlO_CI_CODE = (ArrayList)Session["arlO_CI_CODE"];
                int _intNoRecord = _arlO_CI_CODE.Count;
                if (_intNoRecord == 0)
                {
                    return;
                }
                if (i_intIndex > _intNoRecord - 1)
                {
                    return;
                }
                // Only disables Previous. Re-enabling it is left to the Next handler.
                if (i_intIndex == 0)
                {
                    this.btnPrevious.Enabled = false;
                }
                subUpdateUI();
                string _TRX_DATE = _arlTRX_DATE[i_intIndex].ToString();
                string _RELATION_NO = _arlRELATION_NO[i_intIndex].ToString();
                string _O_CI_CODE = _arlO_CI_CODE[i_intIndex].ToString();
                // The key is trade date, relation number and originating bank code. subLoadTrx
                // returns null after showing its own error message, and that case is treated the
                // same as "no row".
                DataTable _tblResult = subLoadTrx(_TRX_DATE, _O_CI_CODE, _RELATION_NO);//MOD 26072007 06:00PM
                if (_tblResult == null || _tblResult.Rows.Count == 0)
                {
                    return;
                }
                DataRow rowTrx = _tblResult.Rows[0];
                TBLCI_LISTModule _moduleCICODE = new TBLCI_LISTModule();
                TBLCI_LIST _modelCICODE = new TBLCI_LIST();
                // BANK_ID from the environment control table must parse as a long, or this throws.
                // It identifies the bank running this module and decides which user id is shown.
                _modelCICODE = _moduleCICODE.GetById(long.Parse(clsCommon.fcnGetENVControl("BANK_ID").ToString()));
                if (_modelCICODE == null)
                {
                    this.txtUser_ID.Text = "";
                }
                //add 07/09/2007---start---
                if (_modelCICODE != null)
                {
                    // If this bank originated the transaction, show the originator when there is
                    // no EX_E_SIGN value, otherwise the approver.
                    if (rowTrx["O_CI_CODE"].ToString() == _modelCICODE.CI_CODE)
                    {
                        if (Convert.IsDBNull(rowTrx["EX_E_SIGN"]))
                            this.txtUser_ID.Text = rowTrx["ORIG_ID"].ToString();
                        else
                            this.txtUser_ID.Text = rowTrx["APPR_ID"].ToString();
                    }
                    // This check runs after the originator check, so when this bank is also the
                    // receiver, the approver id replaces the value set above.
                    if (rowTrx["R_CI_CODE"].ToString() == _modelCICODE.CI_CODE)
                    {
                        this.txtUser_ID.Text = rowTrx["APPR_ID"].ToString();
                    }
                }
                //---end---
                this.lblTongSo.Text = ((i_intIndex += 1)).ToString() + "/" + ((int)Session["TotalRecord"]).ToString();
                if (!Convert.IsDBNull(rowTrx["TRX_TYPE"]))
                {
                    if (subGetTrxByTRX_TYPE(rowTrx["TRX_TYPE"].ToString()).Rows.Count > 0)
                    {
                        this.txtTRX_TYPE.Text = subGetTrxByTRX_TYPE(rowTrx["TRX_TYPE"].ToString()).Rows[0]["SERV_CODE"].ToString();
                        // Only "vi-VN" and "en-US" set the name. Any other language leaves the
                        // label as it was.
                        if (Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            this.lblTrxTypeName.Text = subGetTrxByTRX_TYPE(rowTrx["TRX_TYPE"].ToString()).Rows[0]["NAME_V"].ToString();
                        }
                        else if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            this.lblTrxTypeName.Text = subGetTrxByTRX_TYPE(rowTrx["TRX_TYPE"].ToString()).Rows[0]["NAME_E"].ToString();
                        }
                    }
                    else if (subGetTrxByTRX_TYPE(rowTrx["TRX_TYPE"].ToString()).Rows.Count == 0)
                    {
                        this.txtTRX_TYPE.Text = "";
                        this.lblTrxTypeName.Text = "";
                    }
                }
                if (Convert.IsDBNull(rowTrx["TRX_TYPE"]))
                {
                    this.txtTRX_TYPE.Text = "";
                    this.lblTrxTypeName.Text = "";
                }
                this.txtRelation_No.Text = rowTrx["RELATION_NO"].ToString();
                this.txtO_CI_Code.Text = rowTrx["O_CI_CODE"].ToString();
                string _strName = "";
                string _strID = "";
                _strName = clsCommon.fcnGetCIName_ByCICode(this.txtO_CI_Code.Text.Trim());
                _strID = clsCommon.fcnGetCI_ID_ByCICode(this.txtO_CI_Code.Text.Trim()).ToString();
                this.lblO_CI_Name.Text = _strName;
                this.hidO_CI_ID.Value = _strID;
                this.txtTrx_Date.Text = StringToDate(rowTrx["TRX_DATE"].ToString());
                this.txtR_CI_Code.Text = rowTrx["R_CI_CODE"].ToString();
                _strName = "";
                _strID = "";
                _strName = clsCommon.fcnGetCIName_ByCICode(this.txtR_CI_Code.Text.Trim());
                _strID = clsCommon.fcnGetCI_ID_ByCICode(this.txtR_CI_Code.Text.Trim()).ToString();
                this.lblR_CI_NAME.Text = _strName;
                this.hidR_CI_ID.Value = _strID;
                if (Convert.IsDBNull(rowTrx["AMOUNT"]))
                {
                    this.txtAmount.Text = "0";
                }
                else
                {
                    this.txtAmount.Text = clsCommon.fcnFormatAmountGTW(rowTrx["AMOUNT"].ToString());
                }
                this.txtSerial_No.Text = rowTrx["SERIAL_NO"].ToString();
                this.txtCurrency.Text = rowTrx["CURRENCY"].ToString();
                this.txtSD_Time.Text = StringToDate(rowTrx["SD_TIME"].ToString());
                this.txtSD_Name.Text = rowTrx["SD_NAME"].ToString();
                this.txtSD_Code.Text = rowTrx["SD_CODE"].ToString();
                this.txtSD_Addr.Text = rowTrx["SD_ADDR"].ToString();
                this.txtSD_Accnt.Text = rowTrx["SD_ACCNT"].ToString();
                this.txtO_Indirect_Code.Text = rowTrx["O_INDIRECT_CODE"].ToString();
                _strName = "";
                _strID = "";
                _strName = clsCommon.fcnGetCIName_ByCICode(this.txtO_Indirect_Code.Text.Trim());
                _strID = clsCommon.fcnGetCI_ID_ByCICode(this.txtO_Indirect_Code.Text.Trim()).ToString();
                this.lblO_Indirect_Name.Text = _strName;
                this.hidO_Indirect_Id.Value = _strID;
                this.txtRV_Name.Text = rowTrx["RV_NAME"].ToString();
                // RV_CODE is looked up as a bank code. When no bank matches, the raw code is shown
                // with no name.
                if (rowTrx["RV_CODE"].ToString() != "")
                {
                    TBLCI_LISTModule _moduleCICODE1 = new TBLCI_LISTModule();
                    List<TBLCI_LIST> _listCICODE1 = _moduleCICODE1.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + rowTrx["RV_CODE"].ToString().Replace("'", "''") + "'");
                    if (_listCICODE1.Count > 0)
                    {
                        TBLCI_LIST _tblCICODE1 = _listCICODE1[0];
                        this.txtRV_Code.Text = _tblCICODE1.CI_CODE;
                        this.lblRV_Code_Name.Text = _tblCICODE1.CI_NAME;
                    }
                    else
                    {
                        this.txtRV_Code.Text = rowTrx["RV_CODE"].ToString();
                        this.lblRV_Code_Name.Text = "";
                    }
                }
                this.txtRV_Addr.Text = rowTrx["RV_ADDR"].ToString();
                this.txtRV_Accnt.Text = rowTrx["RV_ACCNT"].ToString();
                this.txtR_Indirect_Code.Text = rowTrx["R_INDIRECT_CODE"].ToString();
                _strName = "";
                _strID = "";
                _strName = clsCommon.fcnGetCIName_ByCICode(this.txtR_Indirect_Code.Text.Trim());
                _strID = clsCommon.fcnGetCI_ID_ByCICode(this.txtR_Indirect_Code.Text.Trim()).ToString();
                this.lblR_Indirect_Name.Text = _strName;
                this.hidR_Indirect_Id.Value = _strID;
                this.txtTax_Code.Text = rowTrx["TAX_CODE"].ToString();
                this.txtReference.Text = rowTrx["REFERENCE"].ToString();
                this.txtContent.Text = rowTrx["CONTENT"].ToString();
                this.txtEIS_OP1.Text = rowTrx["OPERT1"].ToString();
                this.txtEIS_OP2.Text = rowTrx["OPERT2"].ToString();

                TBLOPERATION1Module _module1 = new TBLOPERATION1Module();
                TBLOPERATION1 _model1 = new TBLOPERATION1();
                _model1 = _module1.GetById(txtEIS_OP1.Text.Trim());
                if (_model1 != null)
                {
                    if (_model1.NAME != null)
                    {
                        this.lblEIS_OP1Name.Text = _model1.NAME;
                    }
                }
                // When OPERT2 is not a known TBLOPERATION2 code, it is read as an interbank market
                // deal type, and REFERENCE is taken apart into the deal fields instead of being
                // shown as-is.
                if (rowTrx["OPERT2"].ToString() != "")
                {
                    this.txtEIS_OP2.Text = rowTrx["OPERT2"].ToString();
                    TBLOPERATION2Module _module2 = new TBLOPERATION2Module();
                    TBLOPERATION2 _model2 = new TBLOPERATION2();
                    _model2 = _module2.GetById(this.txtEIS_OP2.Text.Trim());
                    if (_model2 == null)
                    {
                        //XU LY LẤY MÃ GD VÀ THÔNG TIN Ở TRƯỜNG REFERENCE
                        this.txtReference.Text = "";
                        // REFERENCE layout used below: 0-7 trade date as ddMMyyyy, 8-12 interest
                        // rate, 13-16 term, 17-18 currency id, 19 to end the valuable paper id
                        // (used only for type "902"). Example: "25122007" + "05.50" + "0012" +
                        // currency + paper. A shorter reference makes Substring throw.
                        string strReference = rowTrx["REFERENCE"].ToString();
                        string strDate = strReference.Substring(0, 8);
                        this.dtpTRX_Date.Text = strDate.Substring(0, 2) + "/" + strDate.Substring(2, 2) + "/" + strDate.Substring(4, 4);
                        TBLTRX_TYPEModule _moduleTrxType = new TBLTRX_TYPEModule();
                        // Assumes OPERT2 exists in TBLTRX_TYPE. A null result would fail on the
                        // next line.
                        TBLTRX_TYPE _modelTrxType = _moduleTrxType.GetById(rowTrx["OPERT2"].ToString());
                        this.txtTrxType.Text = _modelTrxType.ID;
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            this.lblTrxType.Text = _modelTrxType.NAME_E;
                        }
                        else
                        {
                            this.lblTrxType.Text = _modelTrxType.NAME_V;
                        }
                        // The operation 2 name repeats the deal type name because no TBLOPERATION2
                        // row exists for it.
                        this.lblEIS_OP2Name.Text = this.lblTrxType.Text;
                        this.txtLaiSuat.Text = strReference.Substring(8, 5);
                        this.txtKyHan.Text = strReference.Substring(13, 4);
                        TBLCURRENCYModule _moduleCurrency = new TBLCURRENCYModule();
                        TBLCURRENCY _modelCurrency = _moduleCurrency.GetById(strReference.Substring(17, 2));
                        this.txtCurrency2.Text = _modelCurrency.ID;
                        this.lblCurrency.Text = _modelCurrency.CURRENCY;
                        if (_modelTrxType.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule _modulePaper = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS _modelPaper = _modulePaper.GetById(strReference.Substring(19, strReference.Length - 19));
                            this.txtValuablePapers.Text = _modelPaper.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                this.lblValuablePapers.Text = _modelPaper.NAME_E;
                            }
                            else
                            {
                                this.lblValuablePapers.Text = _modelPaper.NAME_V;
                            }
                        }
                        //END XU LY REFERENCE
                    }
                    else
                    {
                        this.lblEIS_OP2Name.Text = _model2.NAME;
                    }
                }
                this.cboFee_Flag.Items.Clear();
                // The drop-down holds just the stored fee flag, so it shows the value without
                // offering other choices.
                this.cboFee_Flag.Items.Add(new ListItem(rowTrx["FEE_FLAG"].ToString(), rowTrx["FEE_FLAG"].ToString()));
                txtFee_CI_Code.Text = rowTrx["FEE_CI_CODE"].ToString();
				
                _strName = "";
                _strID = "";
                _strName = clsCommon.fcnGetCIName_ByCICode(this.txtFee_CI_Code.Text.Trim());
                _strID = clsCommon.fcnGetCI_ID_ByCICode(this.txtFee_CI_Code.Text.Trim()).ToString();
                this.lblFee_CI_Name.Text = _strName;
                this.hidFee_CI_ID.Value = _strID;
                // Status text is the localized description of the response code. It stays blank
                // when the code is empty or unknown.
                if ((rowTrx["RESPONSE_CODE"] != null) && (rowTrx["RESPONSE_CODE"].ToString() != ""))
                    this.txtStatus.Text = fcnGetReponseDescription(rowTrx["RESPONSE_CODE"].ToString().Trim());

                // i_intIndex is 1-based here after the increment above, so equality means the last
                // record is shown.
                if (i_intIndex == (int)Session["TotalRecord"])
                {
                    this.btnNext.Enabled = false;
                }
                // The panel is visible only when the reference was broken down, which is the only
                // path that fills txtTrxType.
                if (txtTrxType.Text.Trim() + "" != "")
                {
                    this.fdsInterbankMarket.Visible = true;
                }
                else
                {
                    this.fdsInterbankMarket.Visible = false;
                }
            }
        }
        #endregion

        #region Load Out Transaction
        /// <summary>
        /// Subroutine loads transactions.
        /// Hàm áy d? id? li?u t? table TRANSACTIONMSG du?c chóp t?
        /// 3 tham s? chính là R_CI_ID, O_CI_ID, S_RELATION_NO 
        /// </summary>
        private DataTable subLoadTrx(string i_strTRX_DATE, string i_strO_CI_CODE, string i_strRELATION_NO)
        {
            clsDataAccess _cls = new clsDataAccess();
            DataSet _ds = new DataSet();
            string _strSql = "";

            DataTable _rt = new DataTable();
            _strSql = " SELECT CHECK_CODE, CREATE_FILE_RESULT_FLAG, FILE_NAME_RESULT, TRX_TYPE,  " +
                        "        ERR_STATUS, SD_TIME, RESPONSE_CODE, SERIAL_NO, O_CI_CODE, R_CI_CODE, O_INDIRECT_CODE,  " +
                        "        R_INDIRECT_CODE, FEE_CI_CODE, TRX_DATE, BALANCE_TIME, CURRENCY, AMOUNT,  " +
                        "        SD_NAME, SD_ADDR, SD_ACCNT, RV_NAME, RV_ADDR, RV_ACCNT, CONTENT, OPERT1, OPERT2, FILE_NAME,  " +
                        "        RELATION_NO, SD_IDENTIFY, RV_IDENTIFY, AUTHORIZED, FEE_FLAG, REFERENCE, TAX_CODE, " +
                        "        SD_CODE, RV_CODE, EX_E_SIGN, MSG_REASON, ORIG_ID, CONFIRM_ID, APPR_ID, CREATE_TIME,  " +
                        "        APPR_TIME  FROM TBLTRANSACTIONMSG_GTW " +
                        "  WHERE  TRX_DATE = '" + i_strTRX_DATE.Replace("'", "''") + "' " +
                        "         AND RELATION_NO = '" + i_strRELATION_NO.Replace("'", "''") + "'" +
                        "         AND O_CI_CODE = '" + i_strO_CI_CODE.Replace("'", "''") + "'";
            try
            {
                _ds = _cls.ExecuteDataSet(_strSql);
            }
            catch (Exception ex)
            {
                MessageBox1.Show("MORG153: " + clsCommon.fcnGetMessage("MORG153"),
                                            MessageBoxType.Warning);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmTrxCore_View.subLoadTrx", ex.Message);
                return null;

            }
            _rt = _ds.Tables[0];
            return _rt;
        }
        #endregion
		
        #region Culture in session
        /// <summary>
        /// Xac pelroro ngon ngu va pelroro dang theo session
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] == null)
                {
                    Session["gstrLanguage"] = "vi-VN";
                }
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (String)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(selectedLanguage);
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

        #endregion

        #region Event
		
		#region GetReponseDescription
        /// <summary>
        /// Returns the response code description in the session language. The result is empty for
        /// an unknown code or for a language other than "vi-VN" or "en-US".
        /// </summary>
        public string fcnGetReponseDescription(string sCode)
        {
            string strReturn = "";
            string strSql = " SELECT RESPONSE_CODE, DESCRIPTION_E, DESCRIPTION_V, RESEND, AUTO_IQ  "
                        + " FROM TBLLISTRESPONSECODE WHERE RESPONSE_CODE='" + sCode.Replace("'", "''") + "'";
            DataSet ds = new DataSet();
            clsDataAccess cls = new clsDataAccess();
            ds = cls.ExecuteDataSet(strSql);
            if (ds.Tables[0].Rows.Count > 0)
            {
                if ((Session["gstrLanguage"].ToString() == "vi-VN") && (ds.Tables[0].Rows[0]["DESCRIPTION_V"] != null))
                {
                    strReturn = ds.Tables[0].Rows[0]["DESCRIPTION_V"].ToString();
                } if ((Session["gstrLanguage"].ToString() == "en-US") && (ds.Tables[0].Rows[0]["DESCRIPTION_E"] != null))
                {
                    strReturn = ds.Tables[0].Rows[0]["DESCRIPTION_E"].ToString();
                }
            }
            return strReturn;
        }
        #endregion
		
        #region Previous Button List View
        /// <summary>
        /// Previous and Next keep the current 0-based position in Session["IndexRecord"]. It is
        /// saved only after the record has been loaded.
        /// </summary>
        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            // Moving back always leaves a next record, so Next is re-enabled before the bounds
            // check.
            this.btnNext.Enabled = true;//Set thető Next
            int _intIndex = 0;
            //Ki?m cách có v? trí dang duy?t
            if (Session["IndexRecord"] != null)
            {
                _intIndex = (int)Session["IndexRecord"];
            }
            //Không th? Move n?u hi?n t?i dang ? dou danh sách
            if (_intIndex == 0)
            {
                return;
            }
            //S?a _intIndex don v?
            _intIndex -= 1;
            subLoadOutTrx(_intIndex);
            Session["IndexRecord"] = _intIndex;//Luu l?i v? trí IndexRecord(v? trí dang duy?t)
        }
        #endregion
		
        #region Next Button List View
        protected void btnNext_Click(object sender, EventArgs e)
        {
            // Moving forward always leaves a previous record, so Previous is re-enabled first.
            this.btnPrevious.Enabled = true;
            int _intIndex = 0;
            int _intNoRecord = 0;
            //Ki?m cách có v? trí dang duy?t
            if (Session["IndexRecord"] != null)
            {
                _intIndex = (int)Session["IndexRecord"];
            }
            if (Session["TotalRecord"] != null)
            {
                _intNoRecord = (int)Session["TotalRecord"];
            }
            //Không th? Move n?u hi?n t?i dang ?
            if (_intIndex == _intNoRecord - 1)
            {
                return;
            }
            //S?c _intIndex don v?
            _intIndex += 1;
            subLoadOutTrx(_intIndex);
            Session["IndexRecord"] = _intIndex;//Luu l?i v? trí IndexRecord(v? trí dang duy?t)
        }
        #endregion
		
        #region Event ALL
        /// <summary>
        /// On the first request, the total and the starting position are taken from the selection
        /// stored in session by the calling page. Postbacks keep those values and rely on the view
        /// state of the controls.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                this.fdsInterbankMarket.Visible = false;
                if (Session["arlO_CI_CODE"] != null)
                {
                    // TotalRecord must match the length of the parallel lists, because it is used
                    // both for the "n/total" label and for disabling Next.
                    Session["TotalRecord"] = ((ArrayList)Session["arlO_CI_CODE"]).Count;
                    Session["IndexRecord"] = 0;//Gán v? trí dang duy?t l?n d?u
                    subLoadOutTrx(0);
                    this.btnPrevious.Enabled = false;
                }
            }
           
        }
        #endregion
		
        #region Event Close
        /// <summary>
        /// The export page sets isExportGTW, so Close returns to the page that opened this view.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            if (Session["isExportGTW"] != null)
            {
                // Passing false lets the request finish normally instead of ending it with a
                // ThreadAbortException.
                Response.Redirect("frmExport.aspx", false);
            }
            else
            {
                Response.Redirect("frmCIGateWayProc.aspx", false);
            }
        }
        #endregion
		
        #endregion
    }
}
