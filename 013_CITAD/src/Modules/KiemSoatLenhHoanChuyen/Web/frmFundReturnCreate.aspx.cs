/*
 * Shows one fund-return record at a time, joined with its original transaction, and lets the
 * operator return it, reject it, approve it with an optional electronic signature, or print it as
 * a report. The record keys browsed in this session are kept in an ArrayList in Session["arr_ID"],
 * and the hidden field hidIndex holds the current position. The previous and next buttons and the
 * string overload of prcLoadFund_Return all end in the int overload, which clears the form and
 * refills it from the database. Hidden fields written during a load, such as hidID, hidMAC and the
 * original-transaction keys, are what the later button handlers read, so the actions work on the
 * record last loaded. Reject and return re-check the stored MAC against hidMAC through
 * fcnIsAction, write the record, recompute its MAC and commit only when the audit write succeeds.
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
using System.Globalization;
using System.Threading;

using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.MaHoa;
using CITAD.Web;
using NumberToChar;
namespace CITAD.Modules.KiemSoatLenhHoanChuyen.Web
{
    public partial class frmFundReturnCreate : System.Web.UI.Page
    {
        /// <summary>
        /// Page instances are rebuilt for every request, so this is set from the USE_ESIGN
        /// environment control at the start of each Page_Load. The load and approve paths read it
        /// later in the same request.
        /// </summary>
        private bool USE_ESIGN = false;
        #region Private Voids

        /// <summary>
        /// Runs only on the first load and only when signing is on. Only an eligibility code of 1
        /// wires the sign script to the approve button. Any other value blocks the button on the
        /// client.
        /// </summary>
        private void fcnInitESIGN_FUNCTION()
        {
            string userid = (string)Session["gstrLoginID"];
            string ci_id = (string)Application["gstrCI_ID"];
            string cidate = (string)Application["gstrCI_Date"];

            int ESIGN_IS_APPROVE;
            // The code from clsCommon.fcnIsApprove_ESIGN is cached in Session, so it is computed
            // once per session. Later loads reuse the cached value even if the user's eligibility
            // changes.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                ESIGN_IS_APPROVE = clsCommon.fcnIsApprove_ESIGN(userid, ci_id);
                Session["ESIGN_IS_APPROVE"] = ESIGN_IS_APPROVE;
            }

            // Each negative code shows its own message. Any other value except 1 shows nothing
            // here but is still blocked below.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1: MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Info); break; //NSD ky so chua dang ky khuon mat
                case -2: MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Info); break; //NSD ky so chua du
                case -3: MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), MessageBoxType.Info); break; //NSD chua dang ky ky so cho ngan hang / NSD chua the ky vao chung tu cua ngan hang
                case -4: MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Info); break; //NSD chua dang ky ky so
                case -5: MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Info); break; //NSD ky so het han su dung
            }

            if ((int)Session["ESIGN_IS_APPROVE"] != 1)//Neu khong du dieu kien ki so
            {
                // "return false" in the client onclick cancels the postback, so an ineligible
                // user's click never reaches btnApprove_Click.
                btnApprove.Attributes.Add("onclick", "return false");
            }
            else//Neu du dieu kien ky so
            {
                //Tao doi tuong KI KY SO
                ClientScript.RegisterStartupScript(typeof(System.Web.UI.Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
                //Gan su kien ki cho nut DUYET
                btnApprove.Attributes.Add("onclick", "return fcnSign();");

                // The first startup script creates the client signing object, and fcnSign must run
                // on the client before the approve postback. The generated sign function gets an
                // access check for the user, function 34 and "PV". It also gets the client IDs of
                // the two hidden fields that carry the message to sign and the signed content that
                // fcnApprove reads.
                bool chkIsFunction121 = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 34, "PV");
                string JS_function = clsCommon.fcnRegisterFunctionSIGN(userid, ci_id, cidate, hidESIGN_MESSAGE.ClientID, hidESIGN_CONTENT.ClientID, chkIsFunction121);
                ClientScript.RegisterStartupScript(typeof(System.Web.UI.Page), "JS_function", JS_function);
            }

        }

        /// <summary>
        /// Finds or registers a record key in the session list, then loads it by position. Example:
        /// with keys A and B in the list, a request for B loads index 1, while a request for C
        /// appends it and loads index 2, so the counter shows "3/3". A key already in the list is
        /// not added again.
        /// </summary>
        private void prcLoadFund_Return(string strId)
        {
            long index = 0;
            // On the session's first visit the list is created holding only this key, which is
            // shown as item 0.
            if (Session["arr_ID"] == null)
            {
                ArrayList arrId = new ArrayList();
                arrId.Add(strId);
                Session["arr_ID"] = arrId;
                prcLoadFund_Return(0);
                hidIndex.Value = "0";   
                return;
            }
            ArrayList Arr_ID = new ArrayList();
            Arr_ID = (ArrayList)Session["arr_ID"];
            Boolean flag = false;
            for (int i = 0; i < Arr_ID.Count; i++)
            {

                if (Arr_ID[i].ToString() == strId)
                {
                    index = i;
                    prcLoadFund_Return(i);
                    hidIndex.Value = index.ToString();
                    flag = true;
                    return;
                }
            }
            // The loop returns on a match, so flag is always false here. This branch appends the
            // new key at the end and loads it.
            if (flag == false)
            {
                Arr_ID.Add(strId);
                Session["arr_ID"] = Arr_ID;
                prcLoadFund_Return(Arr_ID.Count - 1);
                hidIndex.Value = (Arr_ID.Count - 1).ToString();
            }
        }

        /// <summary>
        /// Clears the form and reads the fund-return row for the key at the given list position,
        /// together with its original transaction and receiving bank. It then fills the fields and
        /// hidden values and decides which action buttons are enabled. A missing or empty session
        /// list leaves the form in its reset state. Any exception, such as an index outside the
        /// list or a key with no matching row, is logged, and the form stays as far as it was
        /// filled.
        /// </summary>
        private void prcLoadFund_Return(int index)
        {
            try
            {
                // Reset runs first so that nothing from the previous record survives where this
                // one has no value. It also sets the user box back to the current login.
                prcResetValueOfControl();

                if (Session["arr_ID"] == null)
                {
                    return;
                }
                ArrayList Arr_ID = new ArrayList();
                Arr_ID = (ArrayList)Session["arr_ID"];
                if (Arr_ID.Count == 0)
                {
                    return;
                }

                string strId = Arr_ID[index].ToString();

                DataSet ds = new DataSet();
                // Because of the inner joins, a fund return whose original transaction or
                // receiving bank row is missing yields no rows. Single quotes in the key are
                // doubled before it is placed in the literal.
                string sql = @"SELECT FR.*,ORG.MSG_KEY as KHOA,ORG.OPERT2 AS OPERT2_ORG,ORG.REFERENCE as REFERENCE_ORG ,ORG.CREATE_TIME as CREATE_TIME_ORG, ORG.RELATION_NO AS RELATION_NO,CI.CI_CODE as R_CI_CODE FROM TBLFUND_RETURN FR INNER JOIN TBLTRANSACTIONMSG_ORG ORG ON FR.SERIAL_NO_ORG = ORG.SERIAL_NO and FR.TRX_TYPE_ORG = ORG.TRX_TYPE AND FR.O_CI_ID_ORG = ORG.O_CI_ID and FR.TRX_DATE_ORG = ORG.TRX_DATE INNER JOIN TBLCI_LIST CI ON FR.R_CI_ID = CI.CI_ID where FR.MSG_KEY = '" + strId.Replace("'", "''") + "' ";
                hidIndex.Value = index.ToString();
                // The position is shown one-based: index 2 in a list of 5 gives "3/5".
                lblCount.Text = (index + 1).ToString() + "/" + Arr_ID.Count.ToString();
                CITAD.Data.clsDAL dalCommon = new CITAD.Data.clsDAL();

                btnPrint.Enabled = true;
                ds = dalCommon.fcnExecQuery(sql);

                // Next is enabled only when a later item exists, and previous only when the
                // current item is not the first. Example: index 4 of a 5-item list gives next
                // disabled and previous enabled.
                if (Arr_ID.Count > index + 1)
                {
                    btnNext.Enabled = true;
                }
                else
                {
                    btnNext.Enabled = false;
                }
                if (index != 0)
                {
                    btnPrevios.Enabled = true;
                }
                else
                {
                    btnPrevios.Enabled = false;
                }

                DataRow dr = ds.Tables[0].NewRow();
                // Only the first row is used. With no rows this line throws, and the catch below
                // ends the load.
                dr = ds.Tables[0].Rows[0];

                lblCount.Text = (index + 1).ToString() + "/" + Arr_ID.Count.ToString();

                // The user box shows the originator while the record is at process 3, and the
                // approver otherwise, in each case only when that column has a value.
                if (dr["PROCESS"].ToString() == "3")
                {
                    if (dr["ORIG_ID"] != DBNull.Value)
                    {
                        txtUser_ID.Text = dr["ORIG_ID"].ToString();
                    }
                }
                else if (dr["APPR_ID"] != DBNull.Value)
                {
                    txtUser_ID.Text = dr["APPR_ID"].ToString();
                }

                TBLFUND_RETURNX returnx = new TBLFUND_RETURNX();
                TBLFUND_RETURNXModule returnxModule = new TBLFUND_RETURNXModule();
                // Looks for a reply record in TBLFUND_RETURNX keyed by this fund return's type,
                // date, serial number and sending bank. Only the first match is used.
                string strSql = "FROM TBLFUND_RETURNX WHERE  RET_TRX_TYPE='" + dr["TRX_TYPE"].ToString() + "' AND RET_TRX_DATE ='" + dr["TRX_DATE"].ToString() + "' AND RET_SERIAL_NO ='" + dr["SERIAL_NO"].ToString() + "' AND RET_O_CI_ID ='" + dr["O_CI_ID"].ToString() + "'";
                List<TBLFUND_RETURNX> lstTemp = returnxModule.GetByQueryString(strSql);
                if (lstTemp.Count > 0)
                {
                    returnx = lstTemp[0];
                    if (returnx.REJECT_REASON != string.Empty)
                    {
                        txtReject_Reason.Text = returnx.REJECT_REASON;
                    }
                    TBLSERVICE_LIST objService = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule serviceModule = new TBLSERVICE_LISTModule();
                    objService = serviceModule.GetById(returnx.TRX_TYPE);

                    // When a reply record exists, its originator (at process 3) or its approver
                    // (at process 5 or 6) replaces the user shown above.
                    if (returnx.PROCESS.ToString() == "3")
                    {
                        txtUser_ID.Text = returnx.ORIG_ID;
                    }
                    else if (returnx.PROCESS.ToString() == "5" || returnx.PROCESS.ToString() == "6")
                    {
                        txtUser_ID.Text = returnx.APPR_ID;
                    }

                    if (objService != null)
                    {
                        // The reply's service code sets the accept/reject radio buttons. LE and HE
                        // mark accept and clear and lock the reason box. LT and HT mark reject and
                        // keep the reply's reason editable. Any other code leaves both radios
                        // unchecked, as reset left them.
                        switch (objService.SERV_CODE.ToUpper())
                        {
                            case "LE":
                                rdbAccept.Checked = true;
                                rdbReject.Checked = false;
                                txtReject_Reason.Text = "";
                                txtReject_Reason.Enabled = false;
                                break;
                            case "LT":
                                rdbReject.Checked = true;
                                rdbAccept.Checked = false;
                                txtReject_Reason.Enabled = true;
                                break;
                            case "HE":
                                rdbAccept.Checked = true;
                                rdbReject.Checked = false;
                                txtReject_Reason.Text = "";
                                txtReject_Reason.Enabled = false;
                                break;
                            case "HT":
                                rdbReject.Checked = true;
                                rdbAccept.Checked = false;
                                txtReject_Reason.Enabled = true;
                                break;
                        }
                    }

                }

                TBLSERVICE_LIST objService1 = new TBLSERVICE_LIST();
                TBLSERVICE_LISTModule serviceModule1 = new TBLSERVICE_LISTModule();
                objService1 = serviceModule1.GetByUniqueField("ID", dr["TRX_TYPE_ORG"]);

                // check kiem tra ngon ngu de hien thi
                if (Session["gstrLanguage"].ToString().ToUpper() == "VI-VN")
                {
                    // The original transaction's service supplies the code and the name shown at
                    // the top. Any language other than vi-VN, compared case-insensitively, gets
                    // the en-US name.
                    lblSERV_NAME.Text = clsCommon.fcnGetServiceName(objService1.SERV_CODE, "vi-VN");
                }
                else
                {
                    lblSERV_NAME.Text = clsCommon.fcnGetServiceName(objService1.SERV_CODE, "en-US");
                }

                txtServ_Code.Text = objService1.SERV_CODE;

                TBLCI_LIST objCI = new TBLCI_LIST();
                TBLCI_LISTModule moduleCI = new TBLCI_LISTModule();

                // The sending and receiving bank codes and names come from TBLCI_LIST by numeric
                // ID. A bank that is not found leaves its two fields blank.
                objCI = moduleCI.GetById(int.Parse(dr["O_CI_ID"].ToString()));
                if (objCI != null)
                {
                    txtO_CI_CODE.Text = objCI.CI_CODE;
                    lblO_CI_Name.Text = objCI.CI_NAME;
                }

                objCI = moduleCI.GetById(int.Parse(dr["R_CI_ID"].ToString()));
                if (objCI != null)
                {
                    txtR_CI_CODE.Text = objCI.CI_CODE;
                    lblR_CI_Name.Text = objCI.CI_NAME;
                }

                string OPERT2 = "";
                OPERT2 = dr["OPERT2_ORG"].ToString();
                // Appending "" turns a null into an empty string, so this block runs only for a
                // non-empty OPERT2. The interbank section is filled only when OPERT2 has no
                // TBLOPERATION2 row. In that case OPERT2 is used as a TBLTRX_TYPE key and
                // REFERENCE_ORG is split by position.
                if (OPERT2 + "" != "")
                {
                    TBLOPERATION2 objOperation = new TBLOPERATION2Module().GetById(OPERT2.ToString());
                    if (objOperation == null)
                    {

                        string REFERENCE = dr["REFERENCE_ORG"].ToString();
                        // The first 8 characters of the reference are read as ddMMyyyy and shown
                        // as dd/MM/yyyy. The substrings below need a reference of at least 19
                        // characters, and longer for type 902.
                        string dateTrans = REFERENCE.Substring(0, 8);
                        dtpTRX_Date.Text = dateTrans.Substring(0, 2) + "/" + dateTrans.Substring(2, 2) + "/" + dateTrans.Substring(4, 4);

                        TBLTRX_TYPEModule TRX_TYPEModule = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE objTRX_TYPE = TRX_TYPEModule.GetById(OPERT2.ToString());
                        txtTrxType.Text = objTRX_TYPE.ID;
                        // This language test is case-sensitive: only the exact value "en-US" picks
                        // NAME_E, and anything else picks NAME_V.
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblTrxType.Text = objTRX_TYPE.NAME_E;
                        }
                        else
                        {
                            lblTrxType.Text = objTRX_TYPE.NAME_V;
                        }
                        // Characters 8-12 go to txtLaiSuat and 13-16 to txtKyHan, and 17-18 are
                        // the currency key. For type 902, everything from position 19 on is the
                        // TBLVALUABLE_PAPERS key.
                        txtLaiSuat.Text = REFERENCE.Substring(8, 5);
                        txtKyHan.Text = REFERENCE.Substring(13, 4);

                        TBLCURRENCYModule CurrencyModule = new TBLCURRENCYModule();
                        TBLCURRENCY objCurrency = CurrencyModule.GetById(REFERENCE.Substring(17, 2));
                        txtCurrency2.Text = objCurrency.ID;
                        lblCurrency.Text = objCurrency.CURRENCY;

                        if (objTRX_TYPE.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule ValuablePapersModule = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS objValuablePapers = ValuablePapersModule.GetById(REFERENCE.Substring(19, REFERENCE.Length - 19));
                            txtValuablePapers.Text = objValuablePapers.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblValuablePapers.Text = objValuablePapers.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = objValuablePapers.NAME_V;
                            }
                        }
                        fdsInterbankMarket.Visible = true;
                    }
                    else
                    {
                        fdsInterbankMarket.Visible = false;
                    }
                }

                // cap nhat trang thai giao dich
                txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(dr["MSG_KEY"].ToString(), "TBLFUND_RETURN");

                // These hidden values carry the loaded record's keys for the action handlers.
                // hidID receives MSG_KEY, which fcnApprove, fcnReject, fcnReturn and
                // btnPrint_Click pass to GetById. hidMAC is the MAC that fcnIsAction compares with
                // the stored one.
                hidO_INDIRECT_ORG.Value = dr["O_INDIRECT_ORG"].ToString();
                hidR_INDIRECT_ORG.Value = dr["R_INDIRECT_ORG"].ToString();
                hidO_CI_ID_ORG.Value = dr["O_CI_ID_ORG"].ToString();
                hidR_CI_ID_ORG.Value = dr["R_CI_ID_ORG"].ToString();
                hidID.Value = dr["MSG_KEY"].ToString();

                hidSD_IDENTIFY_ORG.Value = dr["SD_IDENTIFY_ORG"].ToString();
                hidRV_IDENTIFY_ORG.Value = dr["RV_IDENTIFY_ORG"].ToString();
                hidRV_CODE_ORG.Value = dr["RV_CODE_ORG"].ToString();
                hidSD_CODE_ORG.Value = dr["SD_CODE_ORG"].ToString();
                hidTAX_CODE_ORG.Value = dr["TAX_CODE_ORG"].ToString();
                hidTRX_DATE_ORG.Value = dr["TRX_DATE_ORG"].ToString();

                hidO_CI_ID.Value = dr["O_CI_ID"].ToString();
                hidR_CI_ID.Value = dr["R_CI_ID"].ToString();
                hidMAC.Value = dr["MAC"].ToString();
                hidTRX_TYPE_ORG.Value = dr["TRX_TYPE_ORG"].ToString();

                // TRX_DATE_ORG is stored as yyyyMMdd and shown as dd/MM/yyyy, so it needs at least
                // 8 characters.
                txtTrx_Date_Org_Day.Text = dr["TRX_DATE_ORG"].ToString().Substring(6, 2) + "/" + dr["TRX_DATE_ORG"].ToString().Substring(4, 2) + "/" + dr["TRX_DATE_ORG"].ToString().Substring(0, 4);
                // strConvertDateTime shows 14-character timestamps as a date and time, and
                // 8-character values as a date. Any other length shows blank.
                txtTrx_Date.Text = strConvertDateTime(dr["TRX_DATE"].ToString());

                txtRelation_No_Org.Text = dr["Relation_No"].ToString();

                if (dr["CREATE_TIME_ORG"] != DBNull.Value)
                {
                    txtTrx_Date_Org.Text = strConvertDateTime(dr["CREATE_TIME_ORG"].ToString());
                }
                txtSD_Time_Org.Text = strConvertDateTime(dr["SD_TIME_ORG"].ToString());
                txtSD_Code_Org.Text = dr["SD_CODE_ORG"].ToString();

                txtRV_Code_Org.Text = dr["RV_CODE_ORG"].ToString();

                txtSerial_No.Text = dr["SERIAL_NO"].ToString();
                txtSerial_No_Org.Text = dr["SERIAL_NO_ORG"].ToString();

                txtAmount_Org.Text = clsCommon.fcnFomatAmount(dr["AMOUNT_ORG"]);
                txtSD_Name.Text = dr["SD_NAME_ORG"].ToString();
                txtSD_ACCNT_Org.Text = dr["SD_ACCNT_ORG"].ToString();

                objCI = null;
                // The original transaction's indirect banks are shown the same way as the direct
                // ones: code in the text box, name in the label.
                objCI = moduleCI.GetById(int.Parse(dr["O_INDIRECT_ORG"].ToString()));
                txtO_InDirect_CODE_Org.Text = objCI.CI_CODE;
                lblO_Indirect_Name.Text = objCI.CI_NAME;

                txtRV_Name_Org.Text = dr["RV_NAME_ORG"].ToString();

                txtRV_ACCNT_Org.Text = dr["RV_ACCNT_ORG"].ToString();

                objCI = null;
                objCI = moduleCI.GetById(int.Parse(dr["R_INDIRECT_ORG"].ToString()));
                txtR_InDirect_CODE_Org.Text = objCI.CI_CODE.ToString();
                lblR_InDirect_NAME_Org.Text = objCI.CI_NAME;

                txtReturn_Reason.Text = dr["RETURN_REASON"].ToString();

                // Null MAC, approve-in ID and approve-in time become empty strings. These match
                // the empty approve-in values that fcnReject and fcnReturn pass when they create a
                // MAC.
                string MAC = "";
                string TRX_STATUS = dr["TRX_STATUS"].ToString();
                string PROCESS = dr["PROCESS"].ToString();
                if (dr["MAC"] != DBNull.Value)
                {
                    MAC = dr["MAC"].ToString();
                }

                string APPR_IN_ID = "";
                if (dr["APPR_IN_ID"] != DBNull.Value)
                {
                    APPR_IN_ID = dr["APPR_IN_ID"].ToString();
                }

                string APPR_IN_TIME = "";
                if (dr["APPR_IN_TIME"] != DBNull.Value)
                {
                    APPR_IN_TIME = dr["APPR_IN_TIME"].ToString();
                }

                #region ------------------Check MAC------------

                // When the MAC no longer matches the stored fields, printing is disabled and a
                // warning is shown. The action buttons stay disabled or hidden, as reset left
                // them.
                if (!clsCommon.fcnCheckMAC(dr["MSG_KEY"].ToString(), dr["TRX_STATUS"].ToString(), int.Parse(dr["PROCESS"].ToString()), MAC, APPR_IN_ID, APPR_IN_TIME))
                {
                    btnPrint.Enabled = false;
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Warning);
                }
                else if (TRX_STATUS.Substring(13, 1) != "1")//State = KSV -> khong phai giao dich CO HIEU LUC
                {

                    // Position 13 of the status must not be "1" for any button to be enabled here.
                    // At process 3 the operator may approve or return, and reject is hidden.
                    if (PROCESS == "3")
                    {
                        #region --------------Enable---------------------
                        btnApprove.Enabled = true;
                        btnReturn.Visible = true;
                        btnReturn.Enabled = true;
                        btnReject.Visible = false;
                        btnReject.Enabled = false;

                        #region ---- Kiem tra ky so ---

                        // With signing on, only an eligible user gets the content to sign placed
                        // in hidESIGN_MESSAGE. An ineligible user also has approve disabled on the
                        // server. The Session value was set by fcnInitESIGN_FUNCTION on the first
                        // load, which likewise runs only with signing on.
                        if (USE_ESIGN)
                        {
                            if (Session["ESIGN_IS_APPROVE"].ToString() == "1")
                            {
                                hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(dr["MSG_KEY"].ToString());
                            }
                            else
                            {
                                btnApprove.Enabled = false;
                            }                            
                        }

                        #endregion

                        #endregion
                    }
                    else if ((PROCESS == "5")
                        && (dr["APPR_ID"] != DBNull.Value
                            && dr["APPR_ID"].ToString() == Session["gstrLoginID"].ToString()
                            )
                        )
                    {
                        #region --------------Enable---------------------
                        // At process 5, reject is offered only to the user recorded as approver.
                        // The comparison above is case-sensitive, while fcnIsAction compares
                        // case-insensitively when the reject is submitted.
                        btnReject.Visible = true;
                        btnReject.Enabled = true;
                        btnReturn.Visible = false;
                        btnApprove.Enabled = false;
                        #endregion
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Only the exception message is logged. No message box is shown, and the form
                // keeps whatever was filled before the failure.
                clsCommon.fcnWriteLogFile("KiemSoatLenhHoanChuyen.fcnFundReturnApprove.prcLoadFund_Return", ex.Message);
            }


        }

        /// <summary>
        /// Looks up an original transaction by the relation number the user entered, on the date
        /// typed in txtTrx_Date_Org_Day or else the bank's current date, and loads the fund return
        /// created for it. Only transactions sent by this bank (O_CI_ID equal to
        /// Application["gstrCI_ID"]) are found, and only a successful response code leads to a
        /// load.
        /// </summary>
        private void prcViewTransaction(string strRelation_No)
        {
            try
            {
                prcResetValueOfControl();

                DateTime dTemp;
                // Reset clears txtRelation_No_Org but not the date box, so the typed date survives
                // for this check, and the relation number arrives as the parameter. An empty date
                // falls back to the bank date. A non-empty date must parse exactly as dd/MM/yyyy,
                // or focus returns to the box with a warning.
                if (txtTrx_Date_Org_Day.Text.Trim() != "" && !DateTime.TryParseExact(txtTrx_Date_Org_Day.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out dTemp))
                {
                    hidFocusControlName.Value = txtTrx_Date_Org_Day.ClientID;
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("VMSG20"), MessageBoxType.Warning);
                    return;
                }

                //Get TRX_DATE_ORG for search
                TBLTRANSACTIONMSG_ORG objTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
                TBLTRANSACTIONMSG_ORGModule TRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
                string TRX_DATE_ORG = string.Empty;
                // A 10-character date is split on '/' and rebuilt in reverse order: "dd/MM/yyyy"
                // gives parts dd, MM and yyyy, which are joined as "yyyyMMdd".
                if (txtTrx_Date_Org_Day.Text.Trim() != "" && txtTrx_Date_Org_Day.Text.Trim().Length == 10)
                {
                    string[] arr_Date = txtTrx_Date_Org_Day.Text.Trim().Split('/');
                    TRX_DATE_ORG = arr_Date[2] + arr_Date[1] + arr_Date[0];
                }
                else
                {
                    TRX_DATE_ORG = Application["gstrCI_Date"].ToString();
                }

                // The relation number and date pass through clsCommon.fcnFomatString before being
                // placed in the query. Only the first matching transaction is used.
                string strSql = "FROM TBLTRANSACTIONMSG_ORG where O_CI_ID ='" + Application["gstrCI_ID"].ToString() + "' AND RELATION_NO ='" + clsCommon.fcnFomatString(strRelation_No) + "' AND trx_date ='" + clsCommon.fcnFomatString(TRX_DATE_ORG) + "'";
                List<TBLTRANSACTIONMSG_ORG> lst = TRANSACTIONMSG_ORGModule.GetByQueryString(strSql);
                if (lst.Count == 0)
                {
                    txtRelation_No_Org.Text = "";
                    hidFocusControlName.Value = txtRelation_No_Org.ClientID;
                    MessageBox1.Show("Vmsg37: " + clsCommon.fcnGetMessage("Vmsg37"), MessageBoxType.Warning);
                    return;
                }
                objTRANSACTIONMSG_ORG = lst[0];


                // A load happens only when characters 1-3 of RESPONSE_CODE are "000". A null code
                // or any other value shows one of the two warnings in the else branch.
                if (objTRANSACTIONMSG_ORG.RESPONSE_CODE != null && objTRANSACTIONMSG_ORG.RESPONSE_CODE.Substring(1, 3) == "000")
                {

                    TBLFUND_RETURN objReturn = new TBLFUND_RETURN();
                    TBLFUND_RETURNModule ReturnModule = new TBLFUND_RETURNModule();
                    // The fund return is matched on all four key parts of the original
                    // transaction: type, date, serial number and sending bank.
                    strSql = "FROM TBLFUND_RETURN WHERE  TRX_TYPE_ORG = '" + objTRANSACTIONMSG_ORG.TRX_TYPE + "'  AND TRX_DATE_ORG = '" + objTRANSACTIONMSG_ORG.TRX_DATE + "' AND SERIAL_NO_ORG ='" + objTRANSACTIONMSG_ORG.SERIAL_NO + "' AND O_CI_ID_ORG ='" + objTRANSACTIONMSG_ORG.O_CI_ID + "'";
                    List<TBLFUND_RETURN> lstTemp = ReturnModule.GetByQueryString(strSql);
                    if (lstTemp.Count == 0)
                    {
                        hidFocusControlName.Value = txtRelation_No_Org.ClientID;
                        MessageBox1.Show("TRXMSG64: " + clsCommon.fcnGetMessage("Trxmsg64"), MessageBoxType.Warning);
                        return;
                    }
                    objReturn = lstTemp[0];


                    // The user's service-access string must contain the fund return's TRX_TYPE as
                    // a substring, and an empty string always fails. On failure a warning is shown
                    // and nothing is loaded, but the interbank block below still runs.
                    string serviceAccess = clsCommon.fcnGetServiceAccess(Session["gstrLoginID"].ToString());
                    if (serviceAccess == "" || serviceAccess.IndexOf(objReturn.TRX_TYPE) < 0)
                    {
                        hidFocusControlName.Value = txtRelation_No_Org.ClientID;
                        MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Warning);
                    }
                    else
                    {

                        // When no browse list exists yet, it is seeded with this record's key
                        // before the load.
                        if (Session["arr_ID"] == null)
                        {
                            ArrayList id = new ArrayList();
                            id.Add(objReturn.ID.ToString());
                            Session["arr_ID"] = id;
                        }
                        prcLoadFund_Return(objReturn.ID);
                    }



                    // Fills the interbank section again from the transaction object found here,
                    // overwriting what the load wrote from the joined row.
                    if (objTRANSACTIONMSG_ORG.OPERT2 + "" != "")
                    {

                        TBLOPERATION2 objOperation = new TBLOPERATION2Module().GetById(objTRANSACTIONMSG_ORG.OPERT2.ToString());
                        if (objOperation == null)
                        {

                            string REFERENCE = objTRANSACTIONMSG_ORG.REFERENCE;
                            string dateTrans = REFERENCE.Substring(0, 8);
                            dtpTRX_Date.Text = dateTrans.Substring(0, 2) + "/" + dateTrans.Substring(2, 2) + "/" + dateTrans.Substring(4, 4);

                            TBLTRX_TYPEModule TRX_TYPEModule = new TBLTRX_TYPEModule();
                            TBLTRX_TYPE objTRX_TYPE = TRX_TYPEModule.GetById(objTRANSACTIONMSG_ORG.OPERT2.ToString());
                            txtTrxType.Text = objTRX_TYPE.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTrxType.Text = objTRX_TYPE.NAME_E;
                            }
                            else
                            {
                                lblTrxType.Text = objTRX_TYPE.NAME_V;
                            }
                            txtLaiSuat.Text = REFERENCE.Substring(8, 5);
                            txtKyHan.Text = REFERENCE.Substring(13, 4);

                            TBLCURRENCYModule CurrencyModule = new TBLCURRENCYModule();
                            TBLCURRENCY objCurrency = CurrencyModule.GetById(REFERENCE.Substring(17, 2));
                            txtCurrency2.Text = objCurrency.ID;
                            lblCurrency.Text = objCurrency.CURRENCY;

                            if (objTRX_TYPE.ID.Equals("902"))
                            {
                                TBLVALUABLE_PAPERSModule ValuablePapersModule = new TBLVALUABLE_PAPERSModule();
                                TBLVALUABLE_PAPERS objValuablePapers = ValuablePapersModule.GetById(REFERENCE.Substring(19, REFERENCE.Length - 19));
                                txtValuablePapers.Text = objValuablePapers.ID;
                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblValuablePapers.Text = objValuablePapers.NAME_E;
                                }
                                else
                                {
                                    lblValuablePapers.Text = objValuablePapers.NAME_V;
                                }
                            }
                            fdsInterbankMarket.Visible = true;
                        }
                        else
                        {
                            fdsInterbankMarket.Visible = false;
                        }
                    }


                }
                else
                {
                    // Process 9 on the original transaction gets its own message, and any other
                    // unsuccessful state gets MORG149.
                    if (objTRANSACTIONMSG_ORG.PROCESS == 9)
                    {
                        MessageBox1.Show("Trxmsg62: " + clsCommon.fcnGetMessage("Trxmsg62"), MessageBoxType.Warning);
                    }
                    else
                    {
                        MessageBox1.Show("MORG149: " + clsCommon.fcnGetMessage("MORG149"), MessageBoxType.Warning);
                    }
                }
            }
            catch (System.Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhHoanChuyen.fcnFundReturnApprove.prcViewTransaction", ex.Message);
            }

        }

        #region Convert Datetime to dd/mm/yyyy hh:mm:ss
        /// <summary>
        /// Formats compact timestamps for display. A "yyyyMMddHHmmss" value becomes "dd/MM/yyyy
        /// HH:mm:ss" by taking characters 6-7, 4-5 and 0-3, then 8-9, 10-11 and 12-13. An
        /// 8-character "yyyyMMdd" becomes "dd/MM/yyyy". Null and every other length return an empty
        /// string.
        /// </summary>
        private string strConvertDateTime(string strDate)
        {
            if (strDate != null)
            {
                if (strDate.Length == 14)
                {

                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4) + " " + strDate.Substring(8, 2) + ":" + strDate.Substring(10, 2) + ":" + strDate.Substring(12, 2);
                }
                else if (strDate.Length == 8)
                {
                  
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);

                }
                else
                {
                    return "";
                }

            }
            else
            {
                return "";
            }

        }
        #endregion

        /// <summary>
        /// Blanks the display fields and most hidden keys and disables the action buttons, so a
        /// failed or partial load shows nothing stale. hidID, hidMAC and txtTrx_Date_Org_Day are
        /// not cleared here; the two hidden fields keep the previous record's values until a load
        /// overwrites them. The user box goes back to the logged-in user.
        /// </summary>
        private void prcResetValueOfControl()
        {
            lblCount.Text = "0";
            btnApprove.Enabled = false;
            btnPrint.Enabled = false;
            btnReject.Visible = false;
            btnReturn.Enabled = false;

            btnPrevios.Enabled = false;
            btnNext.Enabled = false;

            lblSERV_NAME.Text = "";
            txtServ_Code.Text = "";

            txtO_CI_CODE.Text = "";
            lblO_CI_Name.Text = "";

            rdbAccept.Checked = false;
            rdbReject.Checked = false;

            txtR_CI_CODE.Text = "";
            lblR_CI_Name.Text = "";

            txtTrx_Date.Text = "";

            txtRelation_No_Org.Text = "";

            txtTrx_Date_Org.Text = "";

            txtSD_Time_Org.Text = "";

            txtSerial_No.Text = "";

            txtTrx_Status.Text = "";

            dtpTRX_Date.Text = "";
            txtTrxType.Text = "";
            lblTrxType.Text = "";
            txtLaiSuat.Text = "";
            txtKyHan.Text = "";
            txtCurrency2.Text = "";
            lblCurrency.Text = "";
            txtValuablePapers.Text = "";
            lblValuablePapers.Text = "";
            fdsInterbankMarket.Visible = false;


            txtSerial_No_Org.Text = "";

            txtAmount_Org.Text = "";
            txtSD_Name.Text = "";

            txtReturn_Reason.Text = "";

            txtSD_ACCNT_Org.Text = "";

            txtO_InDirect_CODE_Org.Text = "";

            txtRV_Name_Org.Text = "";

            txtRV_ACCNT_Org.Text = "";

            txtR_InDirect_CODE_Org.Text = "";

            hidO_CI_ID.Value = "";
            hidR_CI_ID.Value = "";
            hidTRX_TYPE.Value = "";
            hidTRX_TYPE_ORG.Value = "";
            hidR_INDIRECT_ORG.Value = "";
            hidO_INDIRECT_ORG.Value = "";
            hidIndex.Value = "";
            hidO_CI_ID_ORG.Value = "";
            hidO_INDIRECT_ORG.Value = "";
            hidR_CI_ID_ORG.Value = "";
            hidRV_CODE_ORG.Value = "";
            hidRV_IDENTIFY_ORG.Value = "";
            hidSD_CODE_ORG.Value = "";
            hidSD_IDENTIFY_ORG.Value = "";
            hidTAX_CODE_ORG.Value = "";
            hidTRX_DATE_ORG.Value = "";
            hidTRX_TYPE.Value = "";
            hidTRX_TYPE_ORG.Value = "";
            txtUser_ID.Text = Session["gstrLoginID"].ToString();
            lblO_Indirect_Name.Text = "";
            lblR_InDirect_NAME_Org.Text = "";

        }

        /// <summary>
        /// Approves the loaded record through clsApproveTransaction.fcnApproveFundReturn. That call
        /// receives the record key, the MAC loaded with it, the user, the bank date and, with
        /// signing on, the signed content. On success it refreshes hidMAC and the status and
        /// switches the buttons to the reject state. A false result returns false and shows the
        /// error text only if one came back. Exceptions are logged and thrown again.
        /// </summary>
        private Boolean fcnApprove()
        {
            clsApproveTransaction approveTransaction;
            string ESIGN_CONTENT;

            try
            {
                approveTransaction = new clsApproveTransaction();

                #region Get_ESIGN_CONTENT: Noi dung can ky ban cuoi, ket qua tra ve da xu ly Ma hoa IKEY
                // strErrESN is filled through the out parameter. ESIGN_CONTENT stays null when
                // signing is off.
                string strErrESN = "";
                ESIGN_CONTENT = null;
                if(USE_ESIGN)
                {
                    string USER_CERT_ID = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString()).ID;
                    // The signed content is followed by the bank ID, the current time as HHmmss
                    // and the user's certificate ID. Example: bank "01", time 09:05:07 and
                    // certificate "C1" append "01090507C1".
                    ESIGN_CONTENT = hidESIGN_CONTENT.Value + Application["gstrCI_ID"].ToString() + DateTime.Now.ToString("HHmmss") + USER_CERT_ID;
                }
                #endregion

                #region fcnApproveFundReturn
                if (!approveTransaction.fcnApproveFundReturn(hidID.Value.Trim(), hidMAC.Value, (string)Session["gstrLoginID"],
                                                             (string)Application["gstrCI_Date"], ESIGN_CONTENT, out strErrESN))
                {
                    if (strErrESN != "")
                    {
                        MessageBox1.Show(strErrESN, MessageBoxType.Info);
                    }
                    return false;
                }
                #endregion

                TBLFUND_RETURNModule ReturnModule = new TBLFUND_RETURNModule();

                TBLFUND_RETURN objReturn = new TBLFUND_RETURN();
                // hidMAC is refreshed from the stored record after approval, so the MAC that
                // fcnIsAction compares on a later reject is the current one.
                objReturn = ReturnModule.GetById(hidID.Value.Trim());
                if (objReturn != null) hidMAC.Value = objReturn.MAC;

                txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(hidID.Value.Trim(), "TBLFUND_RETURN");
                txtUser_ID.Text = Session["gstrLoginID"].ToString();
                btnReject.Visible = true;
                btnReject.Enabled = true;
                btnApprove.Enabled = false;
                btnReturn.Visible = false;
                return true;
            }
            catch (System.Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhHoanChuyen.frmFundReturnApprove.fcnApprove", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Rejects a record at process 5, allowed only for its approver as checked by fcnIsAction
        /// with action type 1. In one transaction it sets a status flag and process 6, stores the
        /// approver, times and reason, recomputes and saves the MAC, removes any queued message and
        /// writes an audit entry. It commits only if the audit succeeds. A failed check, failed
        /// audit or exception rolls back and returns false.
        /// </summary>
        private Boolean fcnReject()
        {

            // The reason is checked before any database work, so an empty reason never opens a
            // transaction.
            if (hidMsg_Reason.Value == "")
            {
                MessageBox1.Show("VMSG22: " + clsCommon.fcnGetMessage("VMSG22"), MessageBoxType.Warning);
                return false;
            }

            TBLFUND_RETURNModule ReturnModule = new TBLFUND_RETURNModule();
            ReturnModule.BeginTransaction();

            try
            {

                TBLFUND_RETURN objReturn = new TBLFUND_RETURN();
                objReturn = ReturnModule.GetById(hidID.Value.Trim(), true);

                ArrayList o_arrErr = new ArrayList();
                // fcnIsAction fills o_arrErr with the messages to show. An empty list means the
                // check threw, and then nothing is displayed.
                bool blnIsAction = fcnIsAction(objReturn, 1, out o_arrErr);
                if (!blnIsAction)
                {
                    if (o_arrErr.Count > 0) MessageBox1.Show(o_arrErr);
                    btnReject.Enabled = false;
                    ReturnModule.Rollback();
                    return blnIsAction;
                }

                // Keeps characters 0-3, sets character 4 to "1" and keeps characters 5-14, giving
                // exactly 15 characters. Example: "ABCDEFGHIJKLMNO" becomes "ABCD1FGHIJKLMNO".
                // Anything past position 14 is dropped, and a shorter status throws, which the
                // catch rolls back.
                objReturn.TRX_STATUS = objReturn.TRX_STATUS.Substring(0, 4) + "1" + objReturn.TRX_STATUS.Substring((5), (15 - 5));
                objReturn.PROCESS = 6;
                objReturn.APPR_ID = Session["gstrLoginID"].ToString();
                // Both times are the bank business date followed by the current clock time, giving
                // a 14-character yyyyMMddHHmmss value.
                objReturn.APPR_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                objReturn.SD_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                objReturn.MSG_REASON = clsCommon.fcnFomatString(hidMsg_Reason.Value);

                // Flush writes the changed fields inside the open transaction before the hash is
                // built from the record key. The MAC is then computed from the new status and
                // process with empty approve-in values and saved with a second update.
                ReturnModule.Update(objReturn);
                ReturnModule.Flush();

                string HASH_VALUE = clsCommon.fcnMakeMessage(objReturn.ID);
                string MAC = clsCommon.fcnCreateMAC(HASH_VALUE, objReturn.TRX_STATUS, int.Parse(objReturn.PROCESS.ToString()), "", "");

                objReturn.MAC = MAC;

                ReturnModule.Update(objReturn);

                TBLMESSAGE_QUEUE msgQueue = new TBLMESSAGE_QUEUE();
                TBLMESSAGE_QUEUEModule msgModule = new TBLMESSAGE_QUEUEModule();
                // If a queued message exists for this key, it is loaded by the key plus this
                // record's TRX_TYPE and deleted within the same work.
                if (msgModule.GetByQueryString("from TBLMESSAGE_QUEUE where MSG_KEY='" + objReturn.ID + "' ").Count > 0)
                {
                    TBLMESSAGE_QUEUE.DomainObjectID key = new TBLMESSAGE_QUEUE.DomainObjectID(objReturn.ID, objReturn.TRX_TYPE);
                    msgQueue = msgModule.GetById(key);
                    msgModule.Delete(msgQueue);
                }



                // Writes audit action 7 with process 6. Only a successful audit commits, and
                // hidMAC then takes the new MAC so the page matches the stored record.
                if (clsCommon.fcnAudit(objReturn.ID, objReturn.O_CI_ID.Value, Session["gstrLoginID"].ToString(), 7, Application["gstrCI_Date"].ToString(), objReturn.TRX_STATUS, MAC, HASH_VALUE, string.Empty, "F", 6, objReturn.SERIAL_NO, objReturn.TRX_DATE, objReturn.TRX_TYPE))
                {
                    hidMAC.Value = MAC;
                    ReturnModule.Commit();
                    btnReturn.Visible = false;
                    btnReject.Enabled = false;
                    btnApprove.Enabled = false;
                }
                else
                {
                    ReturnModule.Rollback();
                    return false;
                }
                // These lines run only after a commit, because the failing-audit branch returns
                // first.
                txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(objReturn.ID, "TBLFUND_RETURN");
                txtUser_ID.Text = Session["gstrLoginID"].ToString();
                hidMsg_Reason.Value = "";
              
                return true;
            }
            catch (System.Exception ex)
            {
                ReturnModule.Rollback();
                clsCommon.fcnWriteLogFile("KiemSoatLenhHoanChuyen.fcnFundReturnApprove.fcnReject", ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Returns a record still at process 3, checked by fcnIsAction with action type 0. It
        /// follows the same steps as fcnReject: required reason, status character 4 set to "1",
        /// process 6, approver and times, then a recomputed MAC and an audit entry before commit.
        /// The differences are SaveOrUpdate instead of Update, audit action 6, no message-queue
        /// deletion and no hidMAC refresh.
        /// </summary>
        private Boolean fcnReturn()
        {
            if (hidMsg_Reason.Value == "")
            {
                MessageBox1.Show("VMSG22: " + clsCommon.fcnGetMessage("VMSG22"), MessageBoxType.Warning);
                return false;
            }

            TBLFUND_RETURNModule ReturnModule = new TBLFUND_RETURNModule();
            ReturnModule.BeginTransaction();


            try
            {

                TBLFUND_RETURN objReturn = new TBLFUND_RETURN();
                objReturn = ReturnModule.GetById(hidID.Value.Trim(), true);

                ArrayList o_arrErr = new ArrayList();
                bool blnIsAction = fcnIsAction(objReturn, 0, out o_arrErr);
                if (!blnIsAction)
                {
                    if (o_arrErr.Count > 0) MessageBox1.Show(o_arrErr);
                    btnReturn.Enabled = false;
                    ReturnModule.Rollback();
                    return blnIsAction;
                }


                objReturn.TRX_STATUS = objReturn.TRX_STATUS.Substring(0, 4) + "1" + objReturn.TRX_STATUS.Substring((5), (15 - 5));
                objReturn.PROCESS = 6;
                objReturn.APPR_ID = Session["gstrLoginID"].ToString();
                objReturn.APPR_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                objReturn.SD_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                objReturn.MSG_REASON = clsCommon.fcnFomatString(hidMsg_Reason.Value);

                ReturnModule.SaveOrUpdate(objReturn);
                ReturnModule.Flush();

                string HASH_VALUE = clsCommon.fcnMakeMessage(objReturn.ID);
                string MAC = clsCommon.fcnCreateMAC(HASH_VALUE, objReturn.TRX_STATUS, int.Parse(objReturn.PROCESS.ToString()), "", "");
                objReturn.MAC = MAC;
                ReturnModule.SaveOrUpdate(objReturn);

                // The commit depends on the audit write. A failed audit rolls back both the status
                // change and the new MAC.
                if (clsCommon.fcnAudit(objReturn.ID, objReturn.O_CI_ID.Value, Session["gstrLoginID"].ToString(), 6, Application["gstrCI_Date"].ToString(), objReturn.TRX_STATUS, MAC, HASH_VALUE, string.Empty, "F", 6, objReturn.SERIAL_NO, objReturn.TRX_DATE, objReturn.TRX_TYPE))
                {
                    ReturnModule.Commit();
                    btnReturn.Enabled = false;
                    btnReject.Visible = false;
                    btnApprove.Enabled = false;
                    
                }
                else
                {
                    ReturnModule.Rollback();
                    return false;
                }

                txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(objReturn.ID, "TBLFUND_RETURN");
                txtUser_ID.Text = Session["gstrLoginID"].ToString();
                hidMsg_Reason.Value = "";

              
                return true;

            }
            catch (System.Exception ex)
            {
                ReturnModule.Rollback();
                clsCommon.fcnWriteLogFile("KiemSoatLenhHoanChuyen.fcnFundReturnApprove.fcnReturn", ex.Message);
                return false;
            }
        }


        #endregion

        #region Event
        protected string fcnGetBaseURL()
        {
            string Uri = "http://" + Request.Url.Host;
            if (Request.Url.Port.ToString().Length > 0)
                Uri = Uri + ":" + Request.Url.Port;

            Uri = Uri + Request.ApplicationPath;
            if (Request.ApplicationPath.Length > 1)
            {
                Uri = Uri + "/";
            }
            return Uri;
        }
        /// <summary>
        /// The e-sign flag is set first on every request, because the field is not kept between
        /// requests. Everything else in the block runs only on the first GET.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;

            USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";

            if (!Page.IsPostBack)
            {
                if (USE_ESIGN)
                {
                    fcnInitESIGN_FUNCTION();
                }

                MessageBox1.OnOKScript = "onMBoxOK_Click()";
                ScriptManager1.SetFocus(txtRelation_No_Org.ClientID);
                txtUser_ID.Text = Session["gstrLoginID"].ToString();
                hidUser_ID.Value = Session["gstrLoginID"].ToString();
                hidDate.Value = Application["gstrCI_Date"].ToString();
                prcResetValueOfControl();

                // The search date box starts at the bank business date, converted from yyyyMMdd to
                // dd/MM/yyyy.
                txtTrx_Date_Org_Day.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);
                // With strId in the query string, that key is found in or appended to the browse
                // list. Without it, item 0 of an existing list is shown again, and with no list
                // the form stays blank.
                if (Request.QueryString["strId"] != null)
                {
                    string strId = Request.QueryString["strId"].Trim();
                    prcLoadFund_Return(strId);
                }
                else
                {
                    prcLoadFund_Return(0);
                }
            }
        }
        /// <summary>
        /// Sends users without menu function 34 to the start page. The access list is wrapped in
        /// commas so only whole entries match: ",134," does not contain ",34,". Any exception
        /// during the check also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            //Kiem tra quyen truy cap Function
            try
            {
                int FunctionCode = 34;
                string AccessFunction = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!AccessFunction.Contains("," + FunctionCode + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception ex)
            {
                Response.Redirect("~/Default.aspx");
            }
        }
        /// <summary>
        /// hidIndex is parsed as a short, so non-numeric text or a value outside the short range
        /// throws and redirects to warning.aspx. The load disables previous on item 0, which keeps
        /// normal clicks inside the list.
        /// </summary>
        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            try
            {
                long index = short.Parse(hidIndex.Value) - 1;
                hidIndex.Value = index.ToString();
                prcLoadFund_Return((int)index);
            }
            catch (Exception ex)
            {
                Response.Redirect("warning.aspx");
            }
        }
        /// <summary>
        /// Example: hidIndex "2" loads index 3. The load then rewrites hidIndex and the counter
        /// from that index.
        /// </summary>
        protected void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                long index = short.Parse(hidIndex.Value) + 1;
                hidIndex.Value = index.ToString();
                prcLoadFund_Return((int)index);
            }
            catch (Exception ex)
            {
                Response.Redirect("warning.aspx");
            }
        }
        /// <summary>
        /// Runs when the relation-number box changed on postback. An empty box only puts focus back
        /// on it.
        /// </summary>
        protected void txtRelation_No_Org_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (txtRelation_No_Org.Text.Trim() != "")
                {
                    string strRelation_No = txtRelation_No_Org.Text.Trim();
                    prcViewTransaction(strRelation_No);
                }
                else
                {
                    ScriptManager1.SetFocus(txtRelation_No_Org.ClientID);
                }
            }
            catch (Exception ex)
            {
                Response.Redirect("warning.aspx");
            }
        }
        /// <summary>
        /// Removing the browse list makes the next visit start a new one. Passing false to Redirect
        /// lets the response finish without aborting the thread.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            Session.Remove("arr_ID");
            Response.Redirect("frmFundReturnApprove_List.aspx", false);
        }
        /// <summary>
        /// Decides whether the record may be changed. A null record, a stored MAC that no longer
        /// matches hidMAC, or status character 13 equal to "1" each fail with a message in
        /// o_arrErr. Action type 0 then needs process 3; any other type needs process 5 with the
        /// current user as approver, compared case-insensitively. Any exception returns false with
        /// an empty list.
        /// </summary>
        private Boolean fcnIsAction(TBLFUND_RETURN obj, int intActionType, out ArrayList o_arrErr)
        {
            o_arrErr = new ArrayList();
            try
            {
                if (obj == null)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("IGB00R3"));
                    return false;
                }

                //Check valid string record
                bool blnValid = clsCommon.fcnCheckMAC(obj.ID, obj.TRX_STATUS, obj.PROCESS.Value, hidMAC.Value, obj.APPR_IN_ID, obj.APPR_IN_TIME);
                // On a MAC mismatch, the stored status and the user now holding the record are
                // shown, so the operator can see why the action was refused.
                if (blnValid == false)
                {
                    #region ---Show User Processing---
                    txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(obj.ID, "TBLFUND_RETURN");
                    if (obj.PROCESS.ToString() == "3")
                    {
                        if (obj.ORIG_ID != null)
                        {
                            txtUser_ID.Text = obj.ORIG_ID;
                        }
                    }
                    else if ((obj.PROCESS.ToString() == "5" || obj.PROCESS.ToString() == "6"))
                    {
                        if (obj.APPR_ID != null)
                        {
                            txtUser_ID.Text = obj.APPR_ID;
                        }
                    }
                    else if (obj.APPR_ID != null)
                    {
                        txtUser_ID.Text = obj.APPR_ID;
                    }
                    #endregion

                    o_arrErr.Add(clsCommon.fcnGetMessage("Trxmsg4"));
                    return false;
                }

                if (obj.TRX_STATUS.Substring(13, 1) == "1")
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Trxmsg60"));
                    return false;
                }

                //KHI CENTER ACTION CHECK PROCESS KSV VA KO PHAI TRANG THAI TU CHOI, XOA
                if (intActionType == 0)
                {
                    if (obj.PROCESS.ToString() != "3")
                    {
                        o_arrErr.Add(clsCommon.fcnGetMessage("Trxmsg55"));
                        return false;
                    }
                    return true;
                }
                else if ((obj.PROCESS.ToString() != "5" || obj.APPR_ID == null || obj.APPR_ID.ToUpper() != Session["gstrLoginID"].ToString().ToUpper()))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Trxmsg55"));
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }
        /// <summary>
        /// hidAction records which action was submitted. It is cleared only after a successful
        /// reject, so a failed one leaves "1".
        /// </summary>
        protected void btnReject_Click(object sender, EventArgs e)
        {
            hidAction.Value = "1";

            if (fcnReject())
            {
                hidAction.Value = "";
            }
        }
        /// <summary>
        /// The result is not used, because fcnApprove updates the page and shows any error itself.
        /// </summary>
        protected void btnApprove_Click(object sender, EventArgs e)
        {
            fcnApprove();
        }
        /// <summary>
        /// Follows the same pattern as reject with "0", and also disables the return button after
        /// success.
        /// </summary>
        protected void btnReturn_Click(object sender, EventArgs e)
        {

            hidAction.Value = "0";

            if (fcnReturn())
            {
                hidAction.Value = "";
                btnReturn.Enabled = false;
            }
        }
        /// <summary>
        /// Collects 58 report parameters as parallel name and value arrays, hands them to the
        /// report viewer through Session and redirects there. Indexes 0-24 are captions, 25-47
        /// values, 48-55 the request and reply section, and 56-57 form codes. Most values are taken
        /// from the fields on screen; the addresses and amount come from the stored records.
        /// </summary>
        protected void btnPrint_Click(object sender, EventArgs e)
        {

            string[] pName = new string[58];
            string[] pValue = new string[58];

            pName[0] = "prThanhToanDienTuLienNganHang";
            pName[1] = "prSoHieuGiaoDich";
            pName[2] = "prNgayLap";
            pName[3] = "prGioLap";
            pName[4] = "prNganHangGuiLenh";
            pName[5] = "prLyDo";

            pName[6] = "prCacThongTinGiaoDichGoc";
            pName[7] = "prSoHieuGiaoDich_Goc";
            pName[8] = "prNganHangGui_Goc";
            pName[9] = "prNganHangNhan_Goc";
            pName[10] = "prNguoiPhatLenh_Goc";
            pName[11] = "prNguoiPhatLenh_CMND";
            pName[12] = "prNguoiPhatLenh_TaiKhoan";
            pName[13] = "prNguoiNhanLenh_Goc";
            pName[14] = "prNguoiNhanLenh_CMND";
            pName[15] = "prNguoiNhanLenh_TaiKhoan";
            pName[16] = "prSoTienBangSo";
            pName[17] = "prSoTienBangChu";
            pName[18] = "prNgayLap_Goc";
            pName[19] = "prGioLap_Goc";
            pName[20] = "prNguoiPhatLenh_NganHang";
            pName[21] = "prNguoiNhanLenh_NganHang";
            pName[22] = "prKeToan";
            pName[23] = "prTPKeToan";
            pName[24] = "prChuTaiKhoan";

            pName[25] = "prvSoHieuGiaoDich";
            pName[26] = "prvNgayLap";
            pName[27] = "prvGioLap";
            pName[28] = "prvNganHangGuiLenh";
            pName[29] = "prvLyDo";

            pName[30] = "prvSoHieuGiaoDich_Goc";
            pName[31] = "prvNganHangGui_Goc";
            pName[32] = "prvNganHangNhan_Goc";
            pName[33] = "prvNguoiPhatLenh_Goc";
            pName[34] = "prvNguoiPhatLenh_CMND";
            pName[35] = "prvNguoiPhatLenh_TaiKhoan";
            pName[36] = "prvNguoiNhanLenh_Goc";
            pName[37] = "prvNguoiNhanLenh_CMND";
            pName[38] = "prvNguoiNhanLenh_TaiKhoan";
            pName[39] = "prvSoTienBangSo";
            pName[40] = "prvSoTienBangChu";
            pName[41] = "prvNgayLap_Goc";
            pName[42] = "prvGioLap_Goc";
            pName[43] = "prvNguoiPhatLenh_NganHang";
            pName[44] = "prvNguoiNhanLenh_NganHang";
            pName[45] = "prvKeToan";
            pName[46] = "prvTPKeToan";
            pName[47] = "prvChuTaiKhoan";

            //Phan YCHOan chuyen
            pName[48] = "prLenhYeuCauHoanChuyen";
            //Phan Tra loi
            pName[49] = "prCoTraLoi";
            pName[50] = "prTitleTraLoi";
            pName[51] = "prLyDoTuChoi";
            pName[52] = "prlblLyDoTuChoi";
            pName[53] = "prlblNoiDungYeuCau";
            pName[54] = "prNgayLapTL";
            pName[55] = "prGioLapTL";


            TBLFUND_RETURNModule objModRet = new TBLFUND_RETURNModule();
            TBLFUND_RETURN objRet = new TBLFUND_RETURN();
            // The record is read again by hidID, and its original transaction is matched on date,
            // sending bank and serial number. If either is missing, a message is shown and
            // printing stops.
            objRet = objModRet.GetById(hidID.Value.Trim());
            if (objRet == null)
            {
                MessageBox1.Show("Không tồn tại lệnh hoàn chuyển : id " + hidID.Value.Trim());
                return;
            }
            TBLTRANSACTIONMSG_ORGModule objModTran = new TBLTRANSACTIONMSG_ORGModule();
            string strSQL = "FROM TBLTRANSACTIONMSG_ORG WHERE  TRX_DATE = '" + objRet.TRX_DATE_ORG + "' AND O_CI_ID = '" + objRet.O_CI_ID_ORG + "' AND SERIAL_NO = '" + objRet.SERIAL_NO_ORG + "'";
            IList<TBLTRANSACTIONMSG_ORG> lstOrg = objModTran.GetByQueryString(strSQL);
            if (lstOrg.Count == 0)
            {
                MessageBox1.Show("Khong ton tai lenh chuyen tien goc SERIAL_NO " + objRet.SERIAL_NO_ORG);
                return;
            }
            TBLTRANSACTIONMSG_ORG objOrg = lstOrg[0];
            pValue[0] = Common.clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
            pValue[1] = Common.clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
            pValue[2] = Common.clsCommon.fcnGetMessage("rptNgayGioLap");
            pValue[3] = Common.clsCommon.fcnGetMessage("rptGioLap");
            pValue[4] = Common.clsCommon.fcnGetMessage("rptNganHangGui");

            // The caption falls back to an empty string when the message lookup returns null.
            pValue[6] = Common.clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc") != null ? Common.clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc") : "";
            pValue[7] = Common.clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
            pValue[8] = Common.clsCommon.fcnGetMessage("rptNganHangGui");
            pValue[9] = Common.clsCommon.fcnGetMessage("rptNganHangNhan");
            pValue[10] = Common.clsCommon.fcnGetMessage("rptNguoiPhatLenh");
            pValue[11] = Common.clsCommon.fcnGetMessage("rptDiaChi");
            pValue[12] = Common.clsCommon.fcnGetMessage("rptTaiKhoan");
            pValue[13] = Common.clsCommon.fcnGetMessage("rptNguoiNhanLenh");
            pValue[14] = Common.clsCommon.fcnGetMessage("rptDiaChi");
            pValue[15] = Common.clsCommon.fcnGetMessage("rptTaiKhoan");
            pValue[16] = Common.clsCommon.fcnGetMessage("rptSoTienBangSo");
            pValue[17] = Common.clsCommon.fcnGetMessage("rptSoTienBangChu");

            pValue[18] = Common.clsCommon.fcnGetMessage("rptThoiDiemTrungTamXL");
            pValue[19] = Common.clsCommon.fcnGetMessage("rptNgayGioLap");
            pValue[20] = Common.clsCommon.fcnGetMessage("rptTaiNganHang");
            pValue[21] = Common.clsCommon.fcnGetMessage("rptTaiNganHang");
            pValue[22] = Common.clsCommon.fcnGetMessage("rptKeToan").ToUpper();
            pValue[24] = Common.clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();
            pValue[5] = Common.clsCommon.fcnGetMessage("rptLyDo");
            pValue[23] = Common.clsCommon.fcnGetMessage("rptTruongPhongKeToan").ToUpper();
            pValue[48] = Common.clsCommon.fcnGetMessage("rptYeuCauHoanChuyen").ToUpper();

            if (txtSerial_No.Text.Trim() != "")
                pValue[25] = txtSerial_No.Text.Trim();

            string strTran;
            DateTime dTime = DateTime.Now;
            // txtTrx_Date must hold at least 10 characters, which a loaded record provides. The
            // time added here and in pValue[27] is the current clock time, not a stored time.
            strTran = txtTrx_Date.Text.Trim().Substring(0, 10);
            strTran = strTran + " " + dTime.ToString("HH:mm:ss");
            pValue[26] = strTran;
            pValue[27] = DateTime.Now.ToString("HH:mm:ss");
            pValue[28] = txtO_CI_CODE.Text.Trim() + " - " + lblO_CI_Name.Text;
            pValue[29] = txtReturn_Reason.Text.Trim();

            pValue[30] = txtSerial_No_Org.Text.Trim();
            pValue[31] = txtO_CI_CODE.Text.Trim() + " - " + lblO_CI_Name.Text;
            pValue[32] = txtR_CI_CODE.Text.Trim() + " - " + lblR_CI_Name.Text;
            pValue[33] = txtSD_Name.Text.Trim();
            pValue[34] = objOrg.SD_ADDR;
            pValue[35] = txtSD_ACCNT_Org.Text;
            pValue[36] = txtRV_Name_Org.Text;
            pValue[37] = objOrg.RV_ADDR;
            pValue[38] = txtRV_ACCNT_Org.Text;
            pValue[39] = clsCommon.fcnFomatAmount(objRet.AMOUNT_ORG);
            // The amount in words is Vietnamese text followed by " đồng" for vi-VN, and English
            // text followed by " VNĐ" for any other language.
            if (Session["gstrlanguage"].ToString() == "vi-VN")
            {
                pValue[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Convert.ToDecimal(objRet.AMOUNT_ORG)))
                                                          +
                                                          " đồng";
            }
            else
            {
                pValue[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Convert.ToDecimal(objRet.AMOUNT_ORG), "ENGLISH"))
                                                          +
                                                          " VNĐ";
            }

            // After a load, txtTrx_Date_Org holds "dd/MM/yyyy HH:mm:ss". Its first 10 characters
            // are the date, and the full text goes to pValue[42].
            if (txtTrx_Date_Org.Text.Trim().Length >= 10)
            {
                pValue[41] = txtTrx_Date_Org.Text.Trim().Substring(0, 10);
            
                pValue[42] = txtTrx_Date_Org.Text;
            }
            else
            {
                pValue[41] = "";
                pValue[42] = "";
            }
            pValue[43] = txtO_InDirect_CODE_Org.Text + " - " + lblO_Indirect_Name.Text;
            pValue[44] = txtR_InDirect_CODE_Org.Text + " - " + lblR_InDirect_NAME_Org.Text;
            pValue[45] = "";
            pValue[46] = "";
            pValue[47] = "";

            TBLFUND_RETURNX objReturnX = new TBLFUND_RETURNX();
            TBLFUND_RETURNXModule objModReturnX = new TBLFUND_RETURNXModule();
            string strSqlReturnX = "FROM TBLFUND_RETURNX WHERE RET_TRX_TYPE ='" + objRet.TRX_TYPE + "' AND RET_TRX_DATE = '" + objRet.TRX_DATE + "' AND RET_O_CI_ID = '" + objRet.O_CI_ID + "' AND RET_SERIAL_NO = '" + objRet.SERIAL_NO + "'";
            IList<TBLFUND_RETURNX> lstRetX = objModReturnX.GetByQueryString(strSqlReturnX);
            // Without a reply record the reply fields are blank. With one, pValue[49] is set to
            // "COTRALOI" and the reply fields are filled from it.
            if (lstRetX.Count == 0)
            {
                pValue[49] = "";
                pValue[50] = "";
                pValue[51] = "";
                pValue[54] = "";
                pValue[55] = "";
            }
            else
            {
                pValue[49] = "COTRALOI";
                objReturnX = lstRetX[0];

                TBLSERVICE_LISTModule objModService = new TBLSERVICE_LISTModule();
                TBLSERVICE_LIST objService = new TBLSERVICE_LIST();
                string strSqlService = "FROM TBLSERVICE_LIST WHERE TRX_TYPE='" + objReturnX.TRX_TYPE + "'";
                IList<TBLSERVICE_LIST> lstService = objModService.GetByQueryString(strSqlService);
                if (lstService.Count > 0)
                {
                    objService = lstService[0];
                    // The service is looked up again by ID after the query by TRX_TYPE, and the
                    // second character of its code picks the caption. "E" gives the accept caption
                    // with no reason; "T" gives the reject caption with the reply's reject reason.
                    objService =  objModService.GetByUniqueField("ID",objReturnX.TRX_TYPE);
                    switch (objService.SERV_CODE.Substring(1, 1).ToUpper())
                    {
                        case "E": pValue[50] = clsCommon.fcnGetMessage("rptChapNhan").ToUpper(); pValue[51] = ""; break;
                        case "T": pValue[50] = clsCommon.fcnGetMessage("rptTuChoi").ToUpper(); pValue[51] = objReturnX.REJECT_REASON.ToString(); break;

                    }
                }
                // A 14-character CREATE_TIME is parsed into pValue[54] as dd/MM/yyyy HH:mm:ss. In
                // that case pValue[55] is left null and becomes "" in the loop below.
                string sNgay = objReturnX.CREATE_TIME.ToString();
                if (sNgay.Length == 14)
                {
                    pValue[54] = clsCommon.fcnDateExact(sNgay).ToString("dd/MM/yyyy HH:mm:ss");
                }
                else
                {
                    pValue[54] = "";
                    pValue[55] = "";
                }
            }

            pValue[52] = Common.clsCommon.fcnGetMessage("rptLyDoTuChoi");
            pValue[53] = Common.clsCommon.fcnGetMessage("rptNoiDungYeuCau");
            // The two form codes are fixed strings passed as the last two parameters.
            pName[56] = "prMau06";
            pName[57] = "prMau07";

            pValue[56] = "TTLNH-06";
            pValue[57] = "TTLNH-07";


            for (int i = 0; i < pValue.Length; i++)
            {
                if (pValue[i] == null) pValue[i] = "";
            }
            // The viewer page takes the report file name, data, parameter names and values, and
            // this page's absolute address from these Session keys.
            Session["TenBaoCao"] = "rptHoanChuyen.rpt";
            Session["Data"] = null;
            Session["TenPara"] = pName;
            Session["GiaTriPara"] = pValue;
            Session["BACKURL"] = Request.Url.AbsoluteUri;
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");
        }

        #endregion

        #region Languague
        /// <summary>
        /// Applies the session language to the request thread before controls are built, so
        /// resources and number and date formatting follow it. With no language in the session, the
        /// defaults stay. A culture name that CultureInfo rejects throws, and the exception is
        /// rethrown.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string culture = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(culture);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }
        #endregion

    }
}
