/*
 * Lets the signed-in user create, edit, delete, browse and print fund return orders
 * (TBLFUND_RETURN) that point back to an original transfer in TBLTRANSACTIONMSG_ORG. The user
 * enters an original relation number and date; prcViewTransaction finds that original, checks that
 * it can be returned, and either loads the existing return or fills the form for a new one.
 * prcAddOrUpdateFund_Return and prcDeleteFund_Return write the return together with its MAC and
 * audit record in one transaction. All loaded return keys are kept in the session list "arr_ID",
 * and hidIndex holds the current position in it ("-1" while a new, unsaved return is on screen).
 * btnPrint_Click passes parameter names and values through the session to a shared report page.
 */
using System;
using System.Data;
using System.Threading;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Common;
using System.Collections.Generic;
using NHibernate.Criterion;
using System.Data.SqlClient;
using NHibernate;
namespace BRIVANEX.Modules.TaoLenhHoanChuyen.Web
{
    public partial class frmFundReturnCreate : System.Web.UI.Page
    {
        #region Property
        /// <summary>
        /// Fetches the session from NHibernateSessionManager.Instance on every access, so the
        /// delete path's BeginTransaction, Load and Delete all use the same session object.
        /// </summary>
        private ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }
        #endregion
        #region Methods

        /// <summary>
        /// Loads a return by its message key and keeps the session list "arr_ID" in step. If the
        /// list does not exist yet, it is created with just this key at index 0. If the key is
        /// already in the list, its existing position is reused. Otherwise the key is appended and
        /// loaded at the last index. Duplicate keys therefore never enter the list through this
        /// method.
        /// </summary>
        private void prcLoadFund_Return(string strId)
        {
            ArrayList arr = new ArrayList();
            if (Session["arr_ID"] == null)
            {
                arr = new ArrayList();
                arr.Add(strId);
                Session["arr_ID"] = arr;

                // The list was just created with a single entry, so index 0 is always the key that
                // was passed in.
                prcLoadFund_Return(0);
                hidIndex.Value = "0";

            }
            else
            {
                ArrayList arrList = new ArrayList();
                arrList = (ArrayList)Session["arr_ID"];
                bool boFind = false;
                // The comparison is an exact, case-sensitive string match against each stored
                // key's ToString().
                for (int i = 0; i < arrList.Count; i++)
                {
                    if (arrList[i].ToString() == strId)
                    {
                        prcLoadFund_Return(i);
                        hidIndex.Value = i.ToString();
                        boFind = true;
                        break;
                    }
                }
                // Example: the list is [A, B] and the key is C. C is appended, Count becomes 3,
                // and index 2 is loaded, so the page shows "3/3".
                if (!boFind)
                {
                    arrList.Add(strId);
                    Session["arr_ID"] = arrList;
                    int intIndex = arrList.Count - 1;
                    prcLoadFund_Return(intIndex);
                    hidIndex.Value = intIndex.ToString();
                }
            }
        }


        /// <summary>
        /// Decides whether the stored return may still be changed or deleted by the current user.
        /// It runs four checks in order and stops at the first one that fails, adding the matching
        /// message key to o_arrErr. The list is always created, even on success, so callers can
        /// test its Count.
        /// </summary>
        private bool fcnIsSaveAndDelete(TBLFUND_RETURN obj, out ArrayList o_arrErr)
        {
            o_arrErr = new ArrayList();
            try
            {
                // The six-argument MAC check includes the approver fields. A record whose stored
                // MAC does not match its key, status and process is refused before any other check
                // runs.
                if (!clsCommon.fcnCheckMAC(obj.ID, obj.TRX_STATUS, (int)obj.PROCESS, obj.MAC, obj.APPR_IN_ID, obj.APPR_IN_TIME))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Trxmsg4"));
                    return false;
                }
                // Looks at the status character at index 13 (the 14th character). The status
                // strings this page writes have a '0' at that position; see the padding in
                // prcAddOrUpdateFund_Return.
                if (obj.TRX_STATUS.Substring(13, 1) == "1")
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Trxmsg60"));
                    return false;
                }

                // Only the user recorded as ORIG_ID may change or delete the return. The
                // comparison ignores case because both sides are upper-cased.
                if (obj.ORIG_ID.ToString().ToUpper() != Session["gstrLoginID"].ToString().ToUpper())
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Trxmsg4"));
                    return false;
                }

                // Any PROCESS value other than 3 or 6 makes the return read-only here.
                if (obj.PROCESS != 3 && obj.PROCESS != 6)
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("Trxmsg4"));
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {

                // Any exception returns false with an empty o_arrErr. Callers then show no message
                // box but still disable Save and Delete.
                return false;
            }
        }
        /// <summary>
        /// Shows the return stored at position index of the session list "arr_ID". It clears every
        /// control first, then reads one joined row: the return itself, its original transfer and
        /// the receiving bank's CI code. From that row it fills the form, sets the navigation
        /// buttons and the counter, and sets Save and Delete by the user's rights, the MAC and the
        /// process state. Any exception is only logged, so a failed load leaves the cleared form on
        /// screen.
        /// </summary>
        private void prcLoadFund_Return(int index)
        {
            try
            {
                // The reset runs first so that no field from the previously shown return survives.
                // Fields that this method skips, such as an empty RV_CODE_ORG, stay blank.
                prcResetValueOfControl();

                // With no list, or with an empty list, the method returns after the reset. The
                // form then shows "0/0" with the buttons disabled.
                if (Session["arr_ID"] == null) return;

                ArrayList arr = new ArrayList();
                arr = (ArrayList)Session["arr_ID"];

                if (arr.Count == 0) return;

                // An index outside the list throws here. The exception goes to the catch block,
                // which logs it.
                string strId = arr[index].ToString();
                DataSet ds = new DataSet();
                // The return row is joined to its original on four columns: serial number,
                // transaction type, transaction date and sending CI ID. It is also joined to
                // TBLCI_LIST on R_CI_ID. Single quotes in the key are doubled before the key is
                // placed in the literal.
                string strSql = "SELECT "
                    + "FR.*,"
                    + "ORG.MSG_KEY as KHOA,"
                    + "ORG.OPERT2 AS OPERT2_ORG," //lay nghiep vu tai ngan hang
                    + "ORG.REFERENCE as REFERENCE_ORG " //lay cac thong tin lien quan den lenh goc
                      + ",ORG.CREATE_TIME as CREATE_TIME_ORG" //lay thoi diem tao lenh goc
                    + ", ORG.RELATION_NO AS RELATION_NO" //lay so hieu giao dich tai ngan hang pelroro danh
                    + ",CI.CI_CODE as R_CI_CODE" //ngan hang pelroro danh
                    + " FROM TBLFUND_RETURN FR"
                    + " INNER JOIN TBLTRANSACTIONMSG_ORG ORG" //lay thong tin lien quan den lenh goc
                    + " ON FR.SERIAL_NO_ORG = ORG.SERIAL_NO"
                    + " AND FR.TRX_TYPE_ORG =ORG.TRX_TYPE"
                    + " AND FR.TRX_DATE_ORG = ORG.TRX_DATE"
                    + " AND FR.O_CI_ID_ORG = ORG.O_CI_ID"
                    + " INNER JOIN TBLCI_LIST CI"
                    + " ON FR.R_CI_ID = CI.CI_ID"
                    + " where FR.MSG_KEY = '" + strId.Replace("'", "''") + "' ";

                hidIndex.Value = index.ToString();
                clsDAL dataProvider = new clsDAL();
                ds = dataProvider.fcnExecQuery(strSql);
                // Next is enabled only when at least one entry follows index. Previous is enabled
                // for any index above 0. Example: index 1 in a list of 3 enables both.
                if (arr.Count > index + 1)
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
                // The row created by NewRow is replaced straight away by the first result row. If
                // the key matches no row, Rows[0] throws and the catch logs it.
                DataRow row = ds.Tables[0].NewRow();
                row = ds.Tables[0].Rows[0];
                btnPrint.Enabled = true;
                // The counter is 1-based for display. Example: index 2 in a list of 5 shows "3/5".
                lblcount.Text = (index + 1) + "/" + arr.Count;
                string strMAC = "";
                if (row["MAC"] != DBNull.Value)
                    strMAC = row["MAC"].ToString();
                // fcnGetTRX_TYPE_Access returns a string of transaction types allowed for this
                // menu. A return whose TRX_TYPE is not found in that string by IndexOf gets Print,
                // Delete and Save disabled and an SRVACC1 error.
                string strTRX_Type = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoLenhHoanChuyen);
                if (strTRX_Type == "" || strTRX_Type.IndexOf(row["TRX_TYPE"].ToString()) < 0)
                {
                    btnPrint.Enabled = false;
                    btnDelete.Enabled = false;
                    btnSave.Enabled = false;
                    MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Error);
                }
                TBLSERVICE_LIST sericeList = new TBLSERVICE_LIST();
                TBLSERVICE_LISTModule serviceListModul = new TBLSERVICE_LISTModule();
                // The service name comes from the original's transaction type (TRX_TYPE_ORG). The
                // language chosen is vi-VN only when the session language upper-cases to "VI-VN";
                // every other value gets en-US.
                sericeList = serviceListModul.GetByUniqueField("ID", row["TRX_TYPE_ORG"]);
                if (Session["gstrLanguage"].ToString().ToUpper() == "VI-VN")
                    lblSERV_NAME.Text = clsCommon.fcnGetServiceName(sericeList.SERV_CODE, "vi-VN");
                else
                    lblSERV_NAME.Text = clsCommon.fcnGetServiceName(sericeList.SERV_CODE, "en-US");

                txtServ_Code.Text = sericeList.SERV_CODE;

                TBLCI_LIST ciList = new TBLCI_LIST();
                TBLCI_LISTModule ciListModul = new TBLCI_LISTModule();
                // A sending or receiving CI ID with no entry in the CI list leaves those code and
                // name fields blank. It does not raise an error.
                ciList = ciListModul.GetById(int.Parse(row["O_CI_ID"].ToString()));
                if (ciList != null)
                {
                    txtO_CI_CODE.Text = ciList.CI_CODE;
                    lblO_CI_Name.Text = ciList.CI_NAME;
                }

                ciList = ciListModul.GetById(int.Parse(row["R_CI_ID"].ToString()));
                if (ciList != null)
                {
                    txtR_CI_CODE.Text = ciList.CI_CODE;
                    lblR_CI_Name.Text = ciList.CI_NAME;
                }

                //set các giá trị phục vụ cho viec in biểu mẫu
                hidO_INDIRECT_ORG.Value = row["O_INDIRECT_ORG"].ToString();
                hidR_INDIRECT_ORG.Value = row["R_INDIRECT_ORG"].ToString();
                hidO_CI_ID_ORG.Value = row["O_CI_ID"].ToString();
                hidR_CI_ID_ORG.Value = row["R_CI_ID"].ToString();
                hidID.Value = row["MSG_KEY"].ToString();
                hidSD_IDENTIFY_ORG.Value = row["SD_IDENTIFY_ORG"].ToString();
                if (row["RV_IDENTIFY_ORG"] != DBNull.Value)
                    hidRV_IDENTIFY_ORG.Value = row["RV_IDENTIFY_ORG"].ToString();
                hidRV_CODE_ORG.Value = row["RV_CODE_ORG"].ToString();
                hidSD_CODE_ORG.Value = row["SD_CODE_ORG"].ToString();
                hidTAX_CODE_ORG.Value = row["TAX_CODE_ORG"].ToString();
                hidTRX_DATE_ORG.Value = row["TRX_DATE_ORG"].ToString();
                if (row["MAC"] != DBNull.Value)
                {
                    hidMAC.Value = row["MAC"].ToString();
                }
                hidTRX_TYPE_ORG.Value = row["TRX_TYPE_ORG"].ToString();
                // TRX_DATE_ORG is taken as yyyyMMdd and rearranged into dd/MM/yyyy: characters 6–7
                // for the day, 4–5 for the month and 0–3 for the year. A value shorter than 8
                // characters throws.
                txtTrx_Date_Org_Day.Text = row["TRX_DATE_ORG"].ToString().Substring(6, 2) + "/" + row["TRX_DATE_ORG"].ToString().Substring(4, 2) + "/" + row["TRX_DATE_ORG"].ToString().Substring(0, 4);
                txtTrx_Date.Text = strConvertDateTime(row["TRX_DATE"].ToString());
                txtRelation_No_Org.Text = row["Relation_No"].ToString();
                if (row["CREATE_TIME_ORG"] != DBNull.Value)
                    txtTrx_Date_Org.Text = strConvertDateTime(row["CREATE_TIME_ORG"].ToString());

                txtSD_Time_Org.Text = strConvertDateTime(row["SD_TIME_ORG"].ToString());
                txtSerial_No.Text = row["SERIAL_NO"].ToString();
                txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(row["MSG_KEY"].ToString(), "TBLFUND_RETURN");
                txtSerial_No_Org.Text = row["SERIAL_NO_ORG"].ToString();
                txtAmount_Org.Text = clsCommon.fcnFomatAmount(row["AMOUNT_ORG"]);
                txtSD_Name.Text = row["SD_NAME_ORG"].ToString();
                txtSD_Code_Org.Text = row["SD_CODE_ORG"].ToString();

                if (row["SD_TIME"] != DBNull.Value)
                {
                    hidSD_TIME_ORG.Value = row["SD_TIME"].ToString();
                }

                txtSD_ACCNT_Org.Text = row["SD_ACCNT_ORG"].ToString();
                ciList = null;
                // Unlike the earlier CI lookups, this result is used without a null check. An
                // indirect CI ID that is not in TBLCI_LIST throws into the catch block.
                ciList = ciListModul.GetById(int.Parse(row["O_INDIRECT_ORG"].ToString()));
                txtO_InDirect_CODE_Org.Text = ciList.CI_CODE;
                lblO_Indirect_Name.Text = ciList.CI_NAME;
                txtRV_Name_Org.Text = row["RV_NAME_ORG"].ToString();
                // If RV_CODE_ORG matches a CI code, both the code and the bank name are shown. If
                // it does not match, the raw code is shown with an empty name. An empty code
                // leaves both fields blank from the reset.
                if ("" + row["RV_CODE_ORG"].ToString() != "")
                {
                    TBLCI_LISTModule obj = new TBLCI_LISTModule();
                    List<TBLCI_LIST> objlist = obj.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + row["RV_CODE_ORG"].ToString() + "'");
                    if (objlist.Count > 0)
                    {
                        TBLCI_LIST model = objlist[0];
                        txtRV_Code_Org.Text = model.CI_CODE;
                        lblRV_Code_Name.Text = model.CI_NAME;
                    }
                    else
                    {
                        txtRV_Code_Org.Text = row["RV_CODE_ORG"].ToString();
                        lblRV_Code_Name.Text = "";

                    }
                }

                txtRV_ACCNT_Org.Text = row["RV_ACCNT_ORG"].ToString();

                string strTRX_TYPE_ORG = "";

                //lấy nghiệp vụ ngân hàng
                strTRX_TYPE_ORG = "";
                // OPERT2_ORG comes from the original transfer. The extra interbank block below
                // runs only when this value is non-empty.
                strTRX_TYPE_ORG = row["OPERT2_ORG"].ToString();

                if ("" + strTRX_TYPE_ORG != "")
                {
                    #region "Lấy thêm các thông tin nghịêp vụ tài ngân hàng"
                    var objOperation2Module = new TBLOPERATION2Module();
                    TBLOPERATION2 objOperation2 = objOperation2Module.GetById(strTRX_TYPE_ORG.ToString());
                    // The reference fields are decoded only when OPERT2 is not found in
                    // TBLOPERATION2. In that case the same value is looked up as a TBLTRX_TYPE ID,
                    // and the interbank fieldset is shown. When OPERT2 is found in TBLOPERATION2,
                    // the fieldset is hidden.
                    if (objOperation2 == null)
                    {

                        string strRefernce = row["REFERENCE_ORG"].ToString();
                        // REFERENCE_ORG is read by fixed positions. Characters 0–7 hold a date in
                        // day, month, four-digit year order and are shown as dd/MM/yyyy. The
                        // remaining fields follow at offsets 8, 13, 17 and 19.
                        string strDate = strRefernce.Substring(0, 8);
                        dtpTRX_Date.Text = strDate.Substring(0, 2) + "/" + strDate.Substring(2, 2) + "/" + strDate.Substring(4, 4);
                        var objTrxType = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE tblObjTrxType = objTrxType.GetById(strTRX_TYPE_ORG.ToString());
                        txtTrxType.Text = tblObjTrxType.ID;

                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblTrxType.Text = tblObjTrxType.NAME_E;
                        }
                        else
                        {
                            lblTrxType.Text = tblObjTrxType.NAME_V;
                        }
                        // Five characters starting at offset 8 go to txtLaiSuat, and four
                        // characters starting at offset 13 go to txtKyHan. A reference shorter
                        // than 19 characters throws before the currency is read.
                        txtLaiSuat.Text = strRefernce.Substring(8, 5);
                        txtKyHan.Text = strRefernce.Substring(13, 4);
                        var objCurrencyModule = new TBLCURRENCYModule();
                        // The two characters at offsets 17–18 are a TBLCURRENCY ID. The result is
                        // used without a null check.
                        TBLCURRENCY objCurrency = objCurrencyModule.GetById(strRefernce.Substring(17, 2));
                        txtCurrency2.Text = objCurrency.ID;
                        lblCurrency.Text = objCurrency.CURRENCY;

                        // Only for type "902" is the rest of the reference, from offset 19 to the
                        // end, looked up as a TBLVALUABLE_PAPERS ID.
                        if (tblObjTrxType.ID.Equals("902"))
                        {
                            var objValPaperModule = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS objValPaper = objValPaperModule.GetById(strRefernce.Substring(19, strRefernce.Length - 19));
                            txtValuablePapers.Text = objValPaper.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblValuablePapers.Text = objValPaper.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = objValPaper.NAME_V;
                            }
                        }
                        fdsInterbankMarket.Visible = true;
                    }
                    else
                    {
                        fdsInterbankMarket.Visible = false;
                    }
                    #endregion
                }

                ciList = null;
                ciList = ciListModul.GetById(int.Parse(row["R_INDIRECT_ORG"].ToString()));
                txtR_InDirect_CODE_Org.Text = ciList.CI_CODE.ToString();
                lblR_InDirect_NAME_Org.Text = ciList.CI_NAME;
                txtReturn_Reason.Text = row["RETURN_REASON"].ToString();
                // For PROCESS "3" the user box shows the originator. For every other process it
                // shows the approver, and only if one is recorded.
                if (row["PROCESS"].ToString() == "3")
                {
                    if (row["ORIG_ID"] != DBNull.Value)
                        txtUser_ID.Text = row["ORIG_ID"].ToString();

                }
                else
                {
                    if (row["APPR_ID"] != DBNull.Value)
                        txtUser_ID.Text = row["APPR_ID"].ToString();
                }
                txtReturn_Reason.ReadOnly = true;

                // The four-argument MAC check over key, status, process and stored MAC decides
                // whether this record can be edited at all. If the check fails, printing is also
                // disabled.
                if (!clsCommon.fcnCheckMAC(row["MSG_KEY"].ToString(), row["TRX_STATUS"].ToString(), int.Parse(row["PROCESS"].ToString()), strMAC))
                {
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
                    btnPrint.Enabled = false;
                }
                else
                {
                    // Editing opens only when the current user (hidUser_ID, set once on first
                    // load) created the return and PROCESS is 3 or 6. These are the same rules
                    // fcnIsSaveAndDelete enforces again on the server before a save or delete.
                    if (row["ORIG_ID"].ToString().ToUpper() == hidUser_ID.Value.ToUpper())
                    {
                        if (row["PROCESS"].ToString() == "3" || row["PROCESS"].ToString() == "6")
                        {
                            btnSave.Enabled = true;
                            btnDelete.Enabled = true;
                            ScriptManager1.SetFocus(txtReturn_Reason.ClientID);
                            txtReturn_Reason.ReadOnly = false;
                        }
                    }
                }


                TBLFUND_RETURNX objFundRetX = new TBLFUND_RETURNX();
                TBLFUND_RETURNXModule objFundretXModul = new TBLFUND_RETURNXModule();
                // Looks for a reply to this return in TBLFUND_RETURNX by the return's own type,
                // date, serial number and sending CI. Only the first match is used.
                string strsql = "FROM TBLFUND_RETURNX WHERE  RET_TRX_TYPE='" + row["TRX_TYPE"].ToString() + "'"
                    + " AND RET_TRX_DATE ='" + row["TRX_DATE"].ToString() + "'"
                    + " AND RET_SERIAL_NO ='" + row["SERIAL_NO"].ToString() + "'"
                    + " AND RET_O_CI_ID ='" + row["O_CI_ID"].ToString() + "'";
                List<TBLFUND_RETURNX> lstFundRetX = objFundretXModul.GetByQueryString(strsql);
                if (lstFundRetX.Count != 0)
                {
                    objFundRetX = lstFundRetX[0];
                    txtReject_Reason.Text = objFundRetX.REJECT_REASON;
                    // The first two characters of the reply ID set the radio buttons. LE and HE
                    // check Accept, and LT and HT check Reject. Any other prefix leaves both
                    // unchecked, as the reset left them.
                    switch (objFundRetX.ID.Substring(0, 2))
                    {
                        case "LE":
                            {
                                rdbAccept.Checked = true;
                                rdbReject.Checked = false;
                                break;
                            }
                        case "LT":
                            {
                                rdbReject.Checked = true;
                                rdbAccept.Checked = false;
                                break;
                            }
                        case "HE":
                            {
                                rdbAccept.Checked = true;
                                rdbReject.Checked = false;
                                break;
                            }
                        case "HT":
                            {
                                rdbReject.Checked = true;
                                rdbAccept.Checked = false;
                                break;
                            }
                    }
                }
            }

            catch (Exception ex)
            {
                // Every failure in the load is only logged under this method name. The user sees
                // whatever the reset and any steps completed before the failure put on the form.
                clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.prcLoadFund_Return", ex.Message);
            }
        }

        /// <summary>
        /// Returns true only when the original transfer exists for this bank, relation number and
        /// date, and no return has been created for it yet. When a return already exists, it is
        /// loaded into the form and FRMSG01 is shown, so the caller stops without creating a second
        /// one.
        /// </summary>
        private bool fcnCheckIsCreated(string strRelation_No, string strTrx_Date)
        {
            try
            {
                TBLTRANSACTIONMSG_ORGModule objTraxmsgOrg = new TBLTRANSACTIONMSG_ORGModule();

                // The original is always looked up under the bank's own CI ID from
                // Application["gstrCI_ID"]. Relation numbers of other banks are never matched.
                string strSql = "FROM TBLTRANSACTIONMSG_ORG where O_CI_ID ='" + Application["gstrCI_ID"].ToString() + "' and RELATION_NO ='" + strRelation_No.Replace("'", "''") + "' and trx_date ='" + strTrx_Date.Replace("'", "''") + "'";
                List<TBLTRANSACTIONMSG_ORG> arrltModelOrg = objTraxmsgOrg.GetByQueryString(strSql);
                if (arrltModelOrg.Count == 0)
                {
                    MessageBox1.Show("Vmsg37: " + clsCommon.fcnGetMessage("Vmsg37"), MessageBoxType.Error);
                    return false;
                }
                else
                {
                    TBLTRANSACTIONMSG_ORG objMsgOrg = arrltModelOrg[0];
                    TBLFUND_RETURNModule objReturnLNH = new TBLFUND_RETURNModule();
                    string strSqlReturn = "FROM TBLFUND_RETURN WHERE "
                        + " TRX_TYPE_ORG = '" + objMsgOrg.TRX_TYPE + "' "
                        + " AND TRX_DATE_ORG = '" + objMsgOrg.TRX_DATE + "'"
                        + " AND SERIAL_NO_ORG ='" + objMsgOrg.SERIAL_NO + "'"
                        + " AND O_CI_ID_ORG ='" + objMsgOrg.O_CI_ID + "'";
                    List<TBLFUND_RETURN> lstReturn = objReturnLNH.GetByQueryString(strSqlReturn);
                    // The four columns used to find an existing return are the same four that link
                    // TBLFUND_RETURN to the original in prcLoadFund_Return's join.
                    if (lstReturn.Count > 0)
                    {
                        prcLoadFund_Return(lstReturn[0].ID);
                        MessageBox1.Show("FRMSG01: " + clsCommon.fcnGetMessage("FRMSG01"), MessageBoxType.Error);
                        return false;
                    }
                    return true;
                }

            }
            catch (Exception ex)
            {
                // Any exception counts as "cannot create" and shows Trxmsg62. The caller never
                // goes on to insert after a failed check.
                MessageBox1.Show("TRXMSG62: " + clsCommon.fcnGetMessage("Trxmsg62"), MessageBoxType.Error);
                return false;
            }
        }
        /// <summary>
        /// Saves the return on the form. An empty hidID means a new return is inserted for the
        /// original shown. A non-empty hidID means the reason, process and status of that stored
        /// return are rewritten. Both paths recompute the MAC, write an audit record and commit
        /// inside one module transaction, and roll back with MSG001 on failure. The checks before
        /// the transaction return early with a message.
        /// </summary>
        private void prcAddOrUpdateFund_Return()
        {
            try
            {
                // An empty or whitespace-only reason stops the save before any database access.
                if (txtReturn_Reason.Text.Trim() == "")
                {
                    MessageBox1.Show("VMSG22: " + clsCommon.fcnGetMessage("Vmsg22"), MessageBoxType.Error);
                    btnDelete.Enabled = false;
                    return;

                }

                //Lenh huy chuyen
                TBLFUND_RETURN objLenhHoanChuyen = new TBLFUND_RETURN();
                TBLFUND_RETURNModule objLenhHoanChuyenModul = new TBLFUND_RETURNModule();
                string strTRX_Date_Org = "";
                strTRX_Date_Org = txtTrx_Date_Org_Day.Text.Trim();
                // The original date box must hold exactly 10 characters in dd/MM/yyyy form. It is
                // turned into yyyyMMdd by taking characters 6–9, 3–4 and 0–1.
                if (strTRX_Date_Org.Length == 10)
                {
                    strTRX_Date_Org = strTRX_Date_Org.Substring(6, 4) + strTRX_Date_Org.Substring(3, 2) + strTRX_Date_Org.Substring(0, 2);
                }
                else
                {
                    strTRX_Date_Org = "";
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("VMSG20"), MessageBoxType.Error);
                    return;
                }



                // hidID is cleared by prcResetValueOfControl and set only when a stored return is
                // loaded or saved. An empty value therefore means a new, unsaved return.
                if (hidID.Value == "")
                {

                    // Stops the insert if the original is missing or already has a return. In the
                    // second case fcnCheckIsCreated has already loaded that existing return.
                    if (!fcnCheckIsCreated(txtRelation_No_Org.Text.Trim(), strTRX_Date_Org))
                    {
                        return;
                    }

                    // The original is fetched again with the same filter as in fcnCheckIsCreated.
                    // It is needed here as an object to copy the fields from.
                    TBLTRANSACTIONMSG_ORGModule objMsgOrgModule = new TBLTRANSACTIONMSG_ORGModule();
                    string strSqlMsgOrg = "FROM TBLTRANSACTIONMSG_ORG where O_CI_ID ='" + Application["gstrCI_ID"].ToString() + "' and RELATION_NO ='" + txtRelation_No_Org.Text.Trim().Replace("'", "''") + "' and trx_date ='" + strTRX_Date_Org.Replace("'", "''") + "'";
                    List<TBLTRANSACTIONMSG_ORG> lstMsgOrg = objMsgOrgModule.GetByQueryString(strSqlMsgOrg);
                    if (lstMsgOrg.Count == 0)
                    {
                        MessageBox1.Show("Vmsg37: " + clsCommon.fcnGetMessage("Vmsg37"), MessageBoxType.Error);
                        return;
                    }
                    TBLTRANSACTIONMSG_ORG objMsgOrg = lstMsgOrg[0];

                    // These two values are replaced further down with the CI IDs taken from the
                    // original.
                    objLenhHoanChuyen.O_CI_ID_ORG = long.Parse(txtO_CI_CODE.Text);
                    objLenhHoanChuyen.R_CI_ID_ORG = long.Parse(txtR_CI_CODE.Text);
                    objLenhHoanChuyen.TRX_DATE = Application["gstrCI_Date"].ToString();
                    objLenhHoanChuyen.MSG_TYPE = "0200";

                    #region "Phân loại định danh LR hay HR và gán cho lệnh"
                    TBLSERVICE_LIST model = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule objlnh = new TBLSERVICE_LISTModule();
                    model = objlnh.GetByUniqueField("ID", objMsgOrg.TRX_TYPE);
                    // The return type follows the original's service category. CAT_ID "1" gives
                    // service code "LR" and status flag "1". Any other category gives "HR" and
                    // flag "0". TRX_TYPE is then set to the ID of the service with that code. If
                    // the original's service is not found, SERV_CODE stays empty and TRX_TYPE is
                    // not set.
                    string flag = "0";
                    string SERV_CODE = "";
                    if (model != null)
                    {
                        if (model.CAT_ID == "1")
                        {
                            SERV_CODE = "LR";
                            flag = "1";
                        }
                        else
                        {
                            SERV_CODE = "HR";
                            flag = "0";
                        }
                        model = null;
                        model = objlnh.GetByUniqueField("SERV_CODE", SERV_CODE);
                        if (model != null)
                        {
                            objLenhHoanChuyen.TRX_TYPE = model.ID;
                        }
                    }
                    #endregion

                    objLenhHoanChuyen.O_CI_ID = int.Parse(objMsgOrg.O_CI_ID.ToString());
                    objLenhHoanChuyen.R_CI_ID = int.Parse(objMsgOrg.R_CI_ID.ToString());
                    // Builds a 15-character status string. "11" is padded with '0' to 12
                    // characters, the flag is appended at index 12, and the string is padded to
                    // 15. Example: flag "1" gives "11" + ten zeros + "1" + "00".
                    objLenhHoanChuyen.TRX_STATUS = "11";
                    objLenhHoanChuyen.TRX_STATUS = objLenhHoanChuyen.TRX_STATUS.PadRight(12, "0".ToString().ToCharArray()[0]);
                    objLenhHoanChuyen.TRX_STATUS += flag;
                    objLenhHoanChuyen.TRX_STATUS = objLenhHoanChuyen.TRX_STATUS.PadRight(15, "0".ToString().ToCharArray()[0]);
                    objLenhHoanChuyen.RETURN_REASON = clsCommon.fcnFomatContent(clsCommon.fcnFomatString(txtReturn_Reason.Text.Trim()));
                    objLenhHoanChuyen.PROCESS = short.Parse("3");
                    objLenhHoanChuyen.TRX_TYPE_ORG = objMsgOrg.TRX_TYPE ?? "";
                    objLenhHoanChuyen.TRX_DATE_ORG = objMsgOrg.TRX_DATE ?? "";
                    objLenhHoanChuyen.O_CI_ID_ORG = int.Parse(objMsgOrg.O_CI_ID.ToString());
                    objLenhHoanChuyen.SERIAL_NO_ORG = objMsgOrg.SERIAL_NO.ToString();
                    objLenhHoanChuyen.R_CI_ID_ORG = int.Parse(objMsgOrg.R_CI_ID.ToString());
                    objLenhHoanChuyen.O_INDIRECT_ORG = int.Parse(objMsgOrg.O_INDIRECT_ID.ToString());
                    objLenhHoanChuyen.R_INDIRECT_ORG = int.Parse(objMsgOrg.R_INDIRECT_ID.ToString());
                    objLenhHoanChuyen.SD_ACCNT_ORG = objMsgOrg.SD_ACCNT ?? "";
                    objLenhHoanChuyen.RV_ACCNT_ORG = objMsgOrg.RV_ACCNT ?? "";
                    objLenhHoanChuyen.SD_NAME_ORG = objMsgOrg.SD_NAME ?? "";
                    objLenhHoanChuyen.RV_NAME_ORG = objMsgOrg.RV_NAME ?? "";
                    // The formatted amount has its dot and comma separators removed, so only the
                    // digits are stored in AMOUNT_ORG.
                    objLenhHoanChuyen.AMOUNT_ORG = clsCommon.fcnFomatAmount(objMsgOrg.AMOUNT).Replace(".", "").Replace(",", "").Trim();
                    objLenhHoanChuyen.SD_IDENTIFY_ORG = objMsgOrg.SD_IDENTIFY ?? "";
                    objLenhHoanChuyen.RV_IDENTIFY_ORG = objMsgOrg.RV_IDENTIFY ?? "";
                    objLenhHoanChuyen.SD_CODE_ORG = objMsgOrg.SD_CODE ?? "";
                    objLenhHoanChuyen.RV_CODE_ORG = objMsgOrg.RV_CODE ?? "";
                    objLenhHoanChuyen.TAX_CODE_ORG = objMsgOrg.TAX_CODE ?? "";
                    objLenhHoanChuyen.ORIG_ID = Session["gstrLoginID"].ToString();
                    if (!string.IsNullOrEmpty(objMsgOrg.SD_TIME))
                    {
                        objLenhHoanChuyen.SD_TIME_ORG = objMsgOrg.SD_TIME;
                    }

                    objLenhHoanChuyen.ORIG_ID = Session["gstrLoginID"].ToString();
                    // CREATE_TIME is the bank's working date from the Application plus the
                    // server's current time as HHmmss, giving a 14-character value that
                    // strConvertDateTime can show.
                    objLenhHoanChuyen.CREATE_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                    // Everything from key generation to the audit record runs inside this module
                    // transaction. Commit is reached only when every step succeeds.
                    objLenhHoanChuyenModul.BeginTransaction();
                    try
                    {
                        // The key is built from the service code and characters 2–3 of hidDate,
                        // which holds the working date in yyyyMMdd form. The serial number is
                        // built from the working date and the TAD code.
                        objLenhHoanChuyen.ID = clsCommon.fcnCreateKey(SERV_CODE, hidDate.Value.Substring(2, 2));
                        objLenhHoanChuyen.SERIAL_NO = clsCommon.fcnCreateSerialNo(Application["gstrCI_Date"].ToString(), Application["gstrTAD_Code"].ToString());

                        // The row is saved and flushed first. The MAC is then computed from the
                        // message built for the new ID and written with a second SaveOrUpdate
                        // before Commit, so the row and its MAC are committed or rolled back
                        // together.
                        objLenhHoanChuyenModul.Save(objLenhHoanChuyen);
                        objLenhHoanChuyenModul.Flush();
                        string strMessage = clsCommon.fcnMakeMessage(objLenhHoanChuyen.ID);
                        string strMAC = clsCommon.fcnCreateMAC(strMessage, objLenhHoanChuyen.TRX_STATUS, int.Parse(objLenhHoanChuyen.PROCESS.ToString()), "", "");
                        objLenhHoanChuyen.MAC = strMAC;
                        objLenhHoanChuyenModul.SaveOrUpdate(objLenhHoanChuyen);

                        // Passes 1 as the action code here; the update path passes 2 and the
                        // delete path 5. The audit record carries the same MAC and message text
                        // that were stored.
                        clsCommon.fcnAudit(objLenhHoanChuyen.ID, objLenhHoanChuyen.O_CI_ID.Value,
                hidUser_ID.Value, 1, objLenhHoanChuyen.TRX_DATE,
                objLenhHoanChuyen.TRX_STATUS, objLenhHoanChuyen.MAC, strMessage, string.Empty, "F", 3, objLenhHoanChuyen.SERIAL_NO, objLenhHoanChuyen.TRX_DATE, objLenhHoanChuyen.TRX_TYPE);

                        hidMAC.Value = strMAC;
                        objLenhHoanChuyenModul.Commit();


                        hidID.Value = objLenhHoanChuyen.ID;
                        // After a successful insert, the new key is added to the session list.
                        // When no list exists, it becomes the only entry at index 0 and the page
                        // shows "1/1".
                        if (Session["arr_ID"] == null)
                        {
                            ArrayList arrayList = new ArrayList();
                            arrayList.Add(objLenhHoanChuyen.ID);
                            Session["arr_ID"] = arrayList;
                            hidIndex.Value = "0";
                            lblcount.Text = "1/1";
                        }
                        else
                        {
                            ArrayList lstReturn = new ArrayList();
                            lstReturn = (ArrayList)Session["arr_ID"];
                            // hidIndex is set to the old Count before the append, which is the new
                            // key's index. Example: a list of 2 gives index "2" and, after the
                            // append, "3/3".
                            hidIndex.Value = lstReturn.Count.ToString();
                            lstReturn.Add(objLenhHoanChuyen.ID);
                            Session["arr_ID"] = lstReturn;
                            if (lstReturn.Count > 1)
                            {
                                btnPrevios.Enabled = true;
                                btnNext.Enabled = false;
                            }
                            lblcount.Text = lstReturn.Count.ToString() + "/" + lstReturn.Count.ToString();
                        }
                        txtSerial_No.Text = objLenhHoanChuyen.SERIAL_NO.ToString();
                        txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(objLenhHoanChuyen.ID, "TBLFUND_RETURN");
                        txtUser_ID.Text = Session["gstrLoginID"].ToString();
                        btnSave.Enabled = true;
                        btnDelete.Enabled = true;
                        btnPrint.Enabled = true;
                        btnNew.Enabled = true;
                    }
                    catch (Exception ex)
                    {
                        // Rolls back the whole insert, including the serial number and key steps,
                        // logs the error and shows MSG001. hidID stays empty, so saving again
                        // tries a fresh insert.
                        objLenhHoanChuyenModul.Rollback();
                        clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.prcAddOrUpdateFund_Return", ex.Message);
                        MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
                    }
                }
                else
                {
                    // The update path opens its transaction first, so the rights check, the
                    // rewrite, the MAC and the audit record all run inside it.
                    objLenhHoanChuyenModul.BeginTransaction();

                    try
                    {
                        objLenhHoanChuyen = new TBLFUND_RETURN();
                        objLenhHoanChuyen = objLenhHoanChuyenModul.GetById(hidID.Value, true);


                        ArrayList arrErr = new ArrayList();
                        // Checks the stored record, not the form: the MAC, the status, the owner
                        // and PROCESS 3 or 6. If any check fails, the current status is shown
                        // again and Save and Delete are disabled.
                        bool isSave = fcnIsSaveAndDelete(objLenhHoanChuyen, out arrErr);
                        if (!isSave)
                        {
                            if (arrErr.Count > 0)
                            {
                                MessageBox1.Show(arrErr);
                            }

                            txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(hidID.Value, "TBLFUND_RETURN");
                            btnSave.Enabled = false;
                            btnDelete.Enabled = false;
                            return;
                        }


                        // The record is read again by ID before it is changed. Only the reason,
                        // CREATE_TIME, PROCESS and status come from this save. Every other field
                        // keeps its stored value.
                        objLenhHoanChuyen = objLenhHoanChuyenModul.GetById(hidID.Value);

                        objLenhHoanChuyen.CREATE_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                        objLenhHoanChuyen.RETURN_REASON = clsCommon.fcnFomatContent(clsCommon.fcnFomatString(txtReturn_Reason.Text.Trim()));
                        objLenhHoanChuyen.PROCESS = 3;

                        #region "Phân loại định danh LR hay HR và gán cho lệnh"
                        // On update the flag is taken from the key's first two letters instead of
                        // the service list. Keys starting with "LR", in any case, get "1"; all
                        // others get "0". This matches the insert path, where the key is built
                        // from the same service code.
                        string flag = "0";
                        if (hidID.Value.Substring(0, 2).ToUpper() == "LR")
                        {
                            flag = "1";
                        }
                        else
                        {
                            flag = "0";
                        }
                        #endregion
                        // Uses the same 15-character layout as the insert, so an edited return
                        // goes back to the status a new return starts with. PROCESS is likewise
                        // set back to 3.
                        objLenhHoanChuyen.TRX_STATUS = "11";
                        objLenhHoanChuyen.TRX_STATUS = objLenhHoanChuyen.TRX_STATUS.PadRight(12, "0".ToString().ToCharArray()[0]);
                        objLenhHoanChuyen.TRX_STATUS = objLenhHoanChuyen.TRX_STATUS + flag;
                        objLenhHoanChuyen.TRX_STATUS = objLenhHoanChuyen.TRX_STATUS.PadRight(15, "0".ToString().ToCharArray()[0]);
                        // As in the insert, the row is flushed before the MAC is computed, and the
                        // MAC is written by a second SaveOrUpdate. Both happen before the audit
                        // call and Commit.
                        objLenhHoanChuyenModul.SaveOrUpdate(objLenhHoanChuyen);
                        objLenhHoanChuyenModul.Flush();
                        string strMessage = clsCommon.fcnMakeMessage(objLenhHoanChuyen.ID);
                        string strMAC = clsCommon.fcnCreateMAC(strMessage, objLenhHoanChuyen.TRX_STATUS, int.Parse(objLenhHoanChuyen.PROCESS.ToString()), "", "");
                        objLenhHoanChuyen.MAC = strMAC;
                        objLenhHoanChuyenModul.SaveOrUpdate(objLenhHoanChuyen);
                        clsCommon.fcnAudit(objLenhHoanChuyen.ID, objLenhHoanChuyen.O_CI_ID.Value,
                    hidUser_ID.Value, 2, objLenhHoanChuyen.TRX_DATE,
                    objLenhHoanChuyen.TRX_STATUS, objLenhHoanChuyen.MAC, strMessage, string.Empty, "F", 3, objLenhHoanChuyen.SERIAL_NO, objLenhHoanChuyen.TRX_DATE, objLenhHoanChuyen.TRX_TYPE);
                        hidMAC.Value = strMAC;
                        objLenhHoanChuyenModul.Commit();

                        btnSave.Enabled = true;
                        btnDelete.Enabled = true;
                        btnPrint.Enabled = true;
                        btnNew.Enabled = true;

                        txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(objLenhHoanChuyen.ID, "TBLFUND_RETURN");
                        txtUser_ID.Text = Session["gstrLoginID"].ToString();
                        // After an update, the return's displayed date is reset to the bank's
                        // current working date, in line with the CREATE_TIME just written.
                        txtTrx_Date.Text = fcnFormatDateToString(Application["gstrCI_Date"].ToString());
                    }
                    catch (Exception ex)
                    {
                        objLenhHoanChuyenModul.Rollback();
                        clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.prcAddOrUpdateFund_Return", ex.Message);
                        MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
                    }
                }
            }
            catch (Exception ObEx)
            {
                clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.prcAddOrUpdateFund_Return", ObEx.Message);
            }
        }

        /// <summary>
        /// Returns the Application working date (gstrCI_Date, in yyyyMMdd form) as dd/MM/yyyy. The
        /// string that is passed in is not read.
        /// </summary>
        private string fcnFormatDateToString(string strDate)
        {
            return Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);
        }

        /// <summary>
        /// Handles a relation number and original date typed by the user. It finds the bank's
        /// original transfer and decides which of three cases applies. If the original has a return
        /// already, that return is loaded. If it can be returned and has none, the form is filled
        /// for a new return. Otherwise an error message is shown and the page goes back to the
        /// "new" state with hidIndex "-1".
        /// </summary>
        private void prcViewTransaction(string strRelation_No)
        {
            try
            {
                DateTime fromDate;

                //Kiem tra kieu du lieu
                if (txtTrx_Date_Org_Day.Text.Trim() != "" && !DateTime.TryParseExact(txtTrx_Date_Org_Day.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out fromDate))
                {
                    hidFocusControlName.Value = txtTrx_Date_Org_Day.ClientID;
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                    return;
                }

                // The reset clears the relation number box as well. Every path below that needs
                // the value writes it back from the original.
                prcResetValueOfControl();
                TBLTRANSACTIONMSG_ORG lcLenhChuyenTienGoc = new TBLTRANSACTIONMSG_ORG();
                TBLTRANSACTIONMSG_ORGModule lcLenhChuyenTienGocModule = new TBLTRANSACTIONMSG_ORGModule();

                string strTRX_Date_Org = "";
                // Any non-empty date that is not 10 characters long falls back to the working
                // date. Only a 10-character value is rearranged into yyyyMMdd.
                if (txtTrx_Date_Org_Day.Text.Trim() != "")
                {
                    if (txtTrx_Date_Org_Day.Text.Trim().Length == 10)
                    {
                        string strDate = txtTrx_Date_Org_Day.Text.Trim();
                        strTRX_Date_Org = strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2);
                    }
                    else
                    {
                        strTRX_Date_Org = Application["gstrCI_Date"].ToString();

                    }
                }
                else
                {
                    strTRX_Date_Org = Application["gstrCI_Date"].ToString();
                }

                // The relation number and date are passed through clsCommon.fcnFomatString before
                // they go into the query. fcnCheckIsCreated instead doubles single quotes.
                string strSql = "FROM TBLTRANSACTIONMSG_ORG where O_CI_ID ='" + Application["gstrCI_ID"].ToString() + "' and RELATION_NO ='" + clsCommon.fcnFomatString(strRelation_No) + "' and trx_date ='" + clsCommon.fcnFomatString(strTRX_Date_Org) + "'";
                List<TBLTRANSACTIONMSG_ORG> arrltModelOrg = lcLenhChuyenTienGocModule.GetByQueryString(strSql);
                if (arrltModelOrg.Count == 0)
                {
                    txtRelation_No_Org.Text = "";
                    hidFocusControlName.Value = txtRelation_No_Org.ClientID;
                    MessageBox1.Show("Vmsg37: " + clsCommon.fcnGetMessage("Vmsg37"), MessageBoxType.Error);

                    // With no original found, hidIndex is "-1" and the counter reads "0/N". Next
                    // stays enabled when a list exists, so pressing it moves to index 0.
                    if (Session["arr_ID"] == null)
                    {
                        hidIndex.Value = "-1";
                        lblcount.Text = "0/0";

                    }
                    else
                    {
                        ArrayList arrList = new ArrayList();
                        arrList = (ArrayList)Session["arr_ID"];
                        hidIndex.Value = "-1";
                        btnNext.Enabled = true;
                        lblcount.Text = "0/" + arrList.Count.ToString();
                    }
                    return;
                }
                else
                {

                    lcLenhChuyenTienGoc = arrltModelOrg[0];

                    // The original can be returned only when RESPONSE_CODE is present, characters
                    // 1–3 are "000", and the whole code is not "2000". Example: "1000" passes;
                    // "2000" and "1001" do not. A code shorter than 4 characters throws into the
                    // catch.
                    if (lcLenhChuyenTienGoc.RESPONSE_CODE != null && lcLenhChuyenTienGoc.RESPONSE_CODE.Substring(1, 3) == "000" && lcLenhChuyenTienGoc.RESPONSE_CODE.ToString() != "2000")
                    {
                        TBLFUND_RETURNModule objLenhHoanChuyenModul = new TBLFUND_RETURNModule();
                        string strSqlReturn = "FROM TBLFUND_RETURN WHERE "
                        + " TRX_TYPE_ORG = '" + lcLenhChuyenTienGoc.TRX_TYPE + "' "
                        + " AND TRX_DATE_ORG = '" + lcLenhChuyenTienGoc.TRX_DATE + "'"
                        + " AND SERIAL_NO_ORG ='" + lcLenhChuyenTienGoc.SERIAL_NO + "'"
                        + " AND O_CI_ID_ORG ='" + lcLenhChuyenTienGoc.O_CI_ID + "'";
                        List<TBLFUND_RETURN> lstReturn = objLenhHoanChuyenModul.GetByQueryString(strSqlReturn);
                        // An existing return for this original is loaded instead of filling a new
                        // form. prcLoadFund_Return(string) adds the key to the session list if it
                        // is not there yet.
                        if (lstReturn.Count > 0)
                        {
                            #region "Neu ton tai lenh hoan chuyen"
                            TBLFUND_RETURN lcLenhHoanChuyen = new TBLFUND_RETURN();
                            lcLenhHoanChuyen = lstReturn[0];

                            // The list is created with the key already in it. The following call
                            // then finds the key at index 0 rather than appending it a second
                            // time.
                            if (Session["arr_ID"] == null)
                            {
                                ArrayList arrayList = new ArrayList();
                                arrayList.Add(lcLenhHoanChuyen.ID.ToString());
                                Session["arr_ID"] = arrayList;
                            }
                            prcLoadFund_Return(lcLenhHoanChuyen.ID);
                            #endregion
                        }
                        else
                        {
                            #region  "Ton tai lenh goc nhung khong ton tai lenh hoan chuyen"
                            TBLSERVICE_LIST objServiceList = new TBLSERVICE_LIST();
                            TBLSERVICE_LISTModule objServiceListModule = new TBLSERVICE_LISTModule();
                            // Access is checked against the return type that would be created, not
                            // the original's type. Service codes starting with "H" map to "HR",
                            // all others to "LR", and the ID of that return service must appear in
                            // the user's allowed-types string.
                            string strServlist = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoLenhHoanChuyen);
                            objServiceList = objServiceListModule.GetByUniqueField("ID", lcLenhChuyenTienGoc.TRX_TYPE);
                            if (Session["gstrLanguage"].ToString().ToUpper() == "VI-VN")
                                lblSERV_NAME.Text = clsCommon.fcnGetServiceName(objServiceList.SERV_CODE, "vi-VN");
                            else
                                lblSERV_NAME.Text = clsCommon.fcnGetServiceName(objServiceList.SERV_CODE, "en-US");

                            txtServ_Code.Text = objServiceList.SERV_CODE;


                            string strServ_Type = "";
                            // An empty SERV_CODE throws on Substring, and so does a missing
                            // service entry. The outer catch logs either one.
                            if (objServiceList.SERV_CODE.ToUpper().Trim().Substring(0, 1) == "H")
                            {
                                strServ_Type = "HR";
                            }
                            else
                            {
                                strServ_Type = "LR";
                            }

                            // Takes the first TBLSERVICE_LIST row with the chosen code. If none
                            // exists, indexing [0] throws and the outer catch logs it.
                            string strLenh = ((TBLSERVICE_LIST)objServiceListModule.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE ='" + strServ_Type + "'")[0]).ID;

                            // Without access, the original's data is not shown and Save and Print
                            // are disabled. The state handling after this block still runs.
                            if (strServlist == "" || strServlist.IndexOf(strLenh) < 0)
                            {
                                hidFocusControlName.Value = txtRelation_No_Org.ClientID;
                                MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Error);
                                btnSave.Enabled = false;
                                btnPrint.Enabled = false;
                            }
                            else
                            {
                                #region "Gan gia tri cho cac control Lenh goc."

                                btnSave.Enabled = true;
                                TBLCI_LIST ciList = new TBLCI_LIST();
                                TBLCI_LISTModule ciListModul = new TBLCI_LISTModule();
                                // Only Save is enabled for a new return; Delete stays disabled
                                // from the reset, since nothing is stored yet. The date
                                // conversions below assume yyyyMMdd and yyyyMMddHHmmss values.
                                if (lcLenhChuyenTienGoc.TRX_DATE != string.Empty)
                                {
                                    txtTrx_Date_Org_Day.Text = lcLenhChuyenTienGoc.TRX_DATE.Substring(6, 2) + "/" + lcLenhChuyenTienGoc.TRX_DATE.Substring(4, 2) + "/" + lcLenhChuyenTienGoc.TRX_DATE.Substring(0, 4);
                                }
                                ciList = ciListModul.GetById(int.Parse(lcLenhChuyenTienGoc.O_CI_ID.ToString()));
                                if (ciList != null)
                                {
                                    txtO_CI_CODE.Text = ciList.CI_CODE;
                                    lblO_CI_Name.Text = ciList.CI_NAME;
                                }

                                ciList = ciListModul.GetById(int.Parse(lcLenhChuyenTienGoc.R_CI_ID.ToString()));
                                if (ciList != null)
                                {
                                    txtR_CI_CODE.Text = ciList.CI_CODE;
                                    lblR_CI_Name.Text = ciList.CI_NAME;
                                }

                                hidO_INDIRECT_ORG.Value = lcLenhChuyenTienGoc.O_INDIRECT_ID.ToString();
                                hidR_INDIRECT_ORG.Value = lcLenhChuyenTienGoc.R_INDIRECT_ID.ToString();
                                hidO_CI_ID_ORG.Value = lcLenhChuyenTienGoc.O_CI_ID.ToString();
                                hidR_CI_ID_ORG.Value = lcLenhChuyenTienGoc.R_CI_ID.ToString();

                                hidO_INDIRECT_ORG.Value = lcLenhChuyenTienGoc.O_INDIRECT_ID.ToString();
                                hidR_INDIRECT_ORG.Value = lcLenhChuyenTienGoc.R_INDIRECT_ID.ToString();
                                hidSD_IDENTIFY_ORG.Value = lcLenhChuyenTienGoc.SD_IDENTIFY;
                                hidRV_IDENTIFY_ORG.Value = lcLenhChuyenTienGoc.RV_IDENTIFY;
                                hidRV_CODE_ORG.Value = lcLenhChuyenTienGoc.RV_CODE;
                                if (lcLenhChuyenTienGoc.SD_TIME != null)
                                {
                                    hidSD_TIME_ORG.Value = lcLenhChuyenTienGoc.SD_TIME;
                                }
                                hidSD_CODE_ORG.Value = lcLenhChuyenTienGoc.SD_CODE;
                                hidTAX_CODE_ORG.Value = lcLenhChuyenTienGoc.TAX_CODE;
                                hidTRX_DATE_ORG.Value = lcLenhChuyenTienGoc.TRX_DATE;
                                hidTRX_TYPE_ORG.Value = lcLenhChuyenTienGoc.TRX_TYPE;
                                txtTrx_Date.Text = fcnFormatDateToString(Application["gstrCI_Date"].ToString());
                                txtRelation_No_Org.Text = lcLenhChuyenTienGoc.RELATION_NO;
                                if (lcLenhChuyenTienGoc.CREATE_TIME != null)
                                {
                                    txtTrx_Date_Org.Text = strConvertDateTime(lcLenhChuyenTienGoc.CREATE_TIME);
                                }

                                if (lcLenhChuyenTienGoc.SD_TIME != null)
                                {
                                    txtSD_Time_Org.Text = strConvertDateTime(lcLenhChuyenTienGoc.SD_TIME);
                                }

                                // A new return shows the bMsg07 text as its status until it is
                                // saved. Page_Load uses the same text.
                                txtTrx_Status.Text = clsCommon.fcnGetMessage("bMsg07");
                                txtSerial_No_Org.Text = lcLenhChuyenTienGoc.SERIAL_NO.ToString();
                                txtAmount_Org.Text = clsCommon.fcnFomatAmount(lcLenhChuyenTienGoc.AMOUNT);
                                txtSD_Name.Text = lcLenhChuyenTienGoc.SD_NAME;
                                txtSD_Code_Org.Text = lcLenhChuyenTienGoc.SD_CODE;
                                txtSD_ACCNT_Org.Text = lcLenhChuyenTienGoc.SD_ACCNT;
                                ciList = null;
                                ciList = ciListModul.GetById(int.Parse(lcLenhChuyenTienGoc.O_INDIRECT_ID.ToString()));
                                txtO_InDirect_CODE_Org.Text = ciList.CI_CODE;
                                lblO_Indirect_Name.Text = ciList.CI_NAME;
                                txtRV_Name_Org.Text = lcLenhChuyenTienGoc.RV_NAME;
                                txtRV_Code_Org.Text = lcLenhChuyenTienGoc.RV_CODE;
                                txtRV_ACCNT_Org.Text = lcLenhChuyenTienGoc.RV_ACCNT;

                                ciList = null;
                                ciList = ciListModul.GetById(int.Parse(lcLenhChuyenTienGoc.R_INDIRECT_ID.ToString()));
                                txtR_InDirect_CODE_Org.Text = ciList.CI_CODE.ToString();
                                lblR_InDirect_NAME_Org.Text = ciList.CI_NAME;
                                ScriptManager1.SetFocus(txtReturn_Reason.ClientID);

                                #endregion
                            }
                            // Whether or not the user has access, hidIndex ends as "-1". A later
                            // save then appends the new key, and Next lets the user go back to the
                            // list.
                            if (Session["arr_ID"] == null)
                            {
                                hidIndex.Value = "-1";
                                lblcount.Text = "0/0";

                            }
                            else
                            {
                                ArrayList arrList = new ArrayList();
                                arrList = (ArrayList)Session["arr_ID"];
                                hidIndex.Value = "-1";
                                btnNext.Enabled = true;
                                lblcount.Text = "0/" + arrList.Count.ToString();
                            }
                            #endregion
                        }

                        //Lay nghiep vu tai ngan hang
                        if ("" + lcLenhChuyenTienGoc.OPERT2 != "")
                        {
                            #region "Lấy thêm các thông tin nghịêp vụ tài ngân hàng"
                            // This block runs after both the existing-return and the new-return
                            // branch. The reference fields are decoded only when OPERT2 is not
                            // found in TBLOPERATION2, using the same fixed offsets as
                            // prcLoadFund_Return.
                            var objOperation2Module = new TBLOPERATION2Module();
                            TBLOPERATION2 objOperation2 = objOperation2Module.GetById(lcLenhChuyenTienGoc.OPERT2.ToString());
                            if (objOperation2 == null)
                            {

                                string strRefernce = lcLenhChuyenTienGoc.REFERENCE;
                                string strDate = strRefernce.Substring(0, 8);
                                dtpTRX_Date.Text = strDate.Substring(0, 2) + "/" + strDate.Substring(2, 2) + "/" + strDate.Substring(4, 4);
                                var objTrxType = new TBLTRX_TYPEModule();
                                TBLTRX_TYPE tblObjTrxType = objTrxType.GetById(lcLenhChuyenTienGoc.OPERT2.ToString());
                                txtTrxType.Text = tblObjTrxType.ID;

                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblTrxType.Text = tblObjTrxType.NAME_E;
                                }
                                else
                                {
                                    lblTrxType.Text = tblObjTrxType.NAME_V;
                                }
                                txtLaiSuat.Text = strRefernce.Substring(8, 5);
                                txtKyHan.Text = strRefernce.Substring(13, 4);
                                var objCurrencyModule = new TBLCURRENCYModule();
                                TBLCURRENCY objCurrency = objCurrencyModule.GetById(strRefernce.Substring(17, 2));
                                txtCurrency2.Text = objCurrency.ID;
                                lblCurrency.Text = objCurrency.CURRENCY;

                                if (tblObjTrxType.ID.Equals("902"))
                                {
                                    var objValPaperModule = new TBLVALUABLE_PAPERSModule();
                                    TBLVALUABLE_PAPERS objValPaper = objValPaperModule.GetById(strRefernce.Substring(19, strRefernce.Length - 19));
                                    txtValuablePapers.Text = objValPaper.ID;
                                    if (Session["gstrLanguage"].ToString() == "en-US")
                                    {
                                        lblValuablePapers.Text = objValPaper.NAME_E;
                                    }
                                    else
                                    {
                                        lblValuablePapers.Text = objValPaper.NAME_V;
                                    }
                                }
                                fdsInterbankMarket.Visible = true;
                            }
                            else
                            {
                                fdsInterbankMarket.Visible = false;
                            }
                            #endregion
                        }
                    }
                    else
                    {

                        // An original that fails the response-code test gets Trxmsg62 if its
                        // PROCESS is 9 and MORG149 otherwise. In both cases the relation number is
                        // cleared and focus returns to it.
                        if (lcLenhChuyenTienGoc.PROCESS == 9)
                        {
                            txtRelation_No_Org.Text = "";
                            hidFocusControlName.Value = txtRelation_No_Org.ClientID;
                            MessageBox1.Show("Trxmsg62: " + clsCommon.fcnGetMessage("Trxmsg62"), MessageBoxType.Error);
                            if (Session["arr_ID"] == null)
                            {
                                hidIndex.Value = "-1";
                                lblcount.Text = "0/0";

                            }
                            else
                            {
                                ArrayList arrList = new ArrayList();
                                arrList = (ArrayList)Session["arr_ID"];
                                hidIndex.Value = "-1";
                                btnNext.Enabled = true;
                                lblcount.Text = "0/" + arrList.Count.ToString();
                            }
                            return;
                        }
                        else
                        {
                            txtRelation_No_Org.Text = "";
                            hidFocusControlName.Value = txtRelation_No_Org.ClientID;
                            MessageBox1.Show("MORG149: " + clsCommon.fcnGetMessage("MORG149"), MessageBoxType.Error);
                            if (Session["arr_ID"] == null)
                            {
                                hidIndex.Value = "-1";
                                lblcount.Text = "0/0";

                            }
                            else
                            {
                                ArrayList arrList = new ArrayList();
                                arrList = (ArrayList)Session["arr_ID"];
                                hidIndex.Value = "-1";
                                btnNext.Enabled = true;
                                lblcount.Text = "0/" + arrList.Count.ToString();
                            }
                            return;
                        }

                    }


                }
            }
            catch (Exception ObEx)
            {
                clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.prcViewTransaction", ObEx.Message);
            }

        }
        /// <summary>
        /// Turns yyyyMMddHHmmss into "dd/MM/yyyy HH:mm:ss" and yyyyMMdd into "dd/MM/yyyy". Any
        /// other length, or an empty string, gives "".
        /// </summary>
        private string strConvertDateTime(string strDate)
        {
            if (strDate != string.Empty)
            {
                // The length alone picks the format. The characters are not checked to be digits.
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

        /// <summary>
        /// Puts every field, hidden value, radio button and the interbank fieldset back to an empty
        /// "no return loaded" state, and shows the signed-in user in txtUser_ID. The load and
        /// lookup methods call it first and then fill only what applies.
        /// </summary>
        private void prcResetValueOfControl()
        {
            txtReturn_Reason.ReadOnly = false;
            txtReject_Reason.Enabled = true;
            txtReject_Reason.ReadOnly = true;

            // btnPrint is set to true here and then to false further down, so after a reset Print
            // is always disabled, as are Save, Delete, Previous and Next.
            btnPrint.Enabled = true;
            btnPrevios.Enabled = false;
            btnNext.Enabled = false;
            lblSERV_NAME.Text = "";
            txtServ_Code.Text = "";
            lblcount.Text = "0/0";

            txtO_CI_CODE.Text = "";
            lblO_CI_Name.Text = "";
            txtR_CI_CODE.Text = "";
            lblR_CI_Name.Text = "";
            txtTrx_Date.Text = "";
            txtRelation_No_Org.Text = "";
            txtTrx_Date_Org.Text = "";
            txtSD_Time_Org.Text = "";
            txtSerial_No.Text = "";
            txtTrx_Status.Text = "";
            txtSerial_No_Org.Text = "";
            txtAmount_Org.Text = "";
            txtSD_Name.Text = "";
            txtSD_Code_Org.Text = "";
            txtReturn_Reason.Text = "";
            txtSD_ACCNT_Org.Text = "";
            txtO_InDirect_CODE_Org.Text = "";
            txtRV_Name_Org.Text = "";
            txtRV_Code_Org.Text = "";
            txtRV_ACCNT_Org.Text = "";
            txtR_InDirect_CODE_Org.Text = "";

            hidID.Value = "";
            hidO_CI_ID.Value = "";
            hidR_CI_ID.Value = "";
            hidTRX_TYPE.Value = "";
            hidTRX_TYPE_ORG.Value = "";
            hidR_INDIRECT_ORG.Value = "";
            hidO_INDIRECT_ORG.Value = "";
            // Clearing hidIndex means callers that need a valid position have to set it again.
            // prcLoadFund_Return sets it to its index, and the new and lookup paths set "-1".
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
            // Throws if the session has no gstrLoginID. Because every load path calls this reset,
            // a signed-in session is effectively required.
            txtUser_ID.Text = Session["gstrLoginID"].ToString();
            lblO_Indirect_Name.Text = "";

            lblR_InDirect_NAME_Org.Text = "";

            btnDelete.Enabled = false;
            btnSave.Enabled = false;
            btnPrevios.Enabled = false;
            btnPrint.Enabled = false;

            rdbAccept.Checked = false;
            rdbReject.Checked = false;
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
            fdsInterbankMarket.Visible = false;
        } 

        /// <summary>
        /// Deletes the return with key strKey through the shared NHibernate session. It repeats the
        /// ownership, status, MAC and process checks, writes an audit record, removes the key from
        /// the session list and shows a neighbouring entry. Errors inside the transaction roll it
        /// back without a message or log entry.
        /// </summary>
        private void prcDeleteFund_Return(string strKey)
        {
            try
            {
                TBLFUND_RETURN objLenhHoanChuyen = new TBLFUND_RETURN();
               
                // The transaction is opened on the session from NHibernateSessionManager and not
                // through TBLFUND_RETURNModule, so Load, Delete and Commit all go through that
                // session.
                NHibernate.ITransaction trans = NHibernateSession.BeginTransaction();
                try
                {
                    objLenhHoanChuyen = new TBLFUND_RETURN();
                    // LockMode.UpgradeNoWait asks NHibernate for a row lock that fails at once
                    // instead of waiting when another transaction holds the row.
                    objLenhHoanChuyen = (TBLFUND_RETURN)NHibernateSession.Load(typeof(TBLFUND_RETURN), strKey, NHibernate.LockMode.UpgradeNoWait);

                    ArrayList arrErr = new ArrayList();
                    // The same rules as for a save apply. If any check fails, the delete stops
                    // with Save and Delete disabled and the status shown again.
                    bool isSave = fcnIsSaveAndDelete(objLenhHoanChuyen, out arrErr);
                    if (!isSave)
                    {
                        if (arrErr.Count > 0)
                        {
                            MessageBox1.Show(arrErr);
                        }
                        txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(hidID.Value, "TBLFUND_RETURN");
                        btnSave.Enabled = false;
                        btnDelete.Enabled = false;
                        return;
                    }
                    string strMessage = clsCommon.fcnMakeMessage(objLenhHoanChuyen.ID);
                    // Uses the three-argument fcnCreateMAC. The MAC goes only into the audit
                    // record, since the row itself is deleted.
                    string strMAC = clsCommon.fcnCreateMAC(strMessage, objLenhHoanChuyen.TRX_STATUS, int.Parse(objLenhHoanChuyen.PROCESS.ToString()));
                    objLenhHoanChuyen.MAC = strMAC;
                    // Passes action code 5, the working date, "T" and the record's own PROCESS to
                    // the audit record, unlike the "F" and fixed 3 used by the save paths.
                    NHibernateSession.Delete(objLenhHoanChuyen);
                    clsCommon.fcnAudit(objLenhHoanChuyen.ID, objLenhHoanChuyen.O_CI_ID.Value,
                       hidUser_ID.Value, long.Parse("5"), Application["gstrCI_Date"].ToString(),
                        objLenhHoanChuyen.TRX_STATUS, strMAC, strMessage, string.Empty, "T", objLenhHoanChuyen.PROCESS.Value, objLenhHoanChuyen.SERIAL_NO, objLenhHoanChuyen.TRX_DATE, objLenhHoanChuyen.TRX_TYPE);


                    // The session list is changed only after Commit succeeds, so a failed delete
                    // leaves the list as it was.
                    trans.Commit();

                    ArrayList lstReturn = new ArrayList();
                    lstReturn = (ArrayList)Session["arr_ID"];
                    // Removes the entry at hidIndex. This assumes hidIndex still points at the
                    // deleted key, which holds after a load or save has set it.
                    lstReturn.RemoveAt(int.Parse(hidIndex.Value));
                    Session["arr_ID"] = lstReturn;
                    if (lstReturn.Count == 0)
                    {
                        Session["arr_ID"] = null;
                        btnPrevios.Enabled = false;
                        hidIndex.Value = "";
                        btnNext.Enabled = false;
                        prcResetValueOfControl();
                    }
                    else
                    {
                        // After removal, the entry at the same index is shown, or the one before
                        // it when the last entry was deleted. Example: deleting index 2 from [A,
                        // B, C] leaves two entries, so index 1 (B) is loaded.
                        if (lstReturn.Count > int.Parse(hidIndex.Value))
                        {
                            prcLoadFund_Return(int.Parse(hidIndex.Value));
                        }
                        else
                        {
                            prcLoadFund_Return(int.Parse(hidIndex.Value) - 1);
                        }
                    }

                }
                catch (Exception ex)
                {
                    // The rollback undoes the delete and the audit call if they are part of the
                    // transaction. Nothing is logged or shown to the user here.
                    trans.Rollback();
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.prcDeleteFund_Return", ex.Message);
            }
        }
        #endregion
        #region Event Handlers
        /// <summary>
        /// On first load only, sets up the relation-number input filter and the message box, stores
        /// the user and working date in hidden fields, and shows either the return named in the
        /// strId query value or the first entry of the session list.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                // Postbacks skip all of this. hidUser_ID and hidDate keep the values written on
                // first load, and the save and load paths read them.
                if (!Page.IsPostBack)
                {
                    ftbRelation_no.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
                    ftbRelation_no.InvalidChars = "#";
                    MessageBox1.OnOKScript = "onMBoxOK_Click()";
                    ScriptManager1.SetFocus(txtRelation_No_Org.ClientID);
                    // Session gstrLoginID and Application gstrCI_Date must be set before this page
                    // is opened, or this step throws and the error is logged.
                    hidUser_ID.Value = Session["gstrLoginID"].ToString();
                    hidDate.Value = Application["gstrCI_Date"].ToString();
                    txtTrx_Date_Org_Day.Text = hidDate.Value.Substring(6, 2) + "/" + hidDate.Value.Substring(4, 2) + "/" + hidDate.Value.Substring(0, 4);
                    prcResetValueOfControl();
                    txtTrx_Status.Text = clsCommon.fcnGetMessage("bMsg07");

                    // A strId in the query string loads that return and adds it to the session
                    // list if missing. Without one, index 0 of an existing list is shown, or the
                    // empty form when no list exists.
                    if (Request.QueryString["strId"] != null)
                    {
                        string strId = Request.QueryString["strId"].Trim();
                        prcLoadFund_Return(strId);
                    }
                    else
                    {
                        // When no list exists, this call returns right after the reset. The bMsg07
                        // status set just above is cleared by that reset.
                        prcLoadFund_Return(0);
                    }

                }
            }
            catch (Exception ObEx)
            {
                clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.Page_Load", ObEx.Message);
            }
        }

        /// <summary>
        /// Clears the form for a new return. The session list is kept, so hidIndex "-1" with Next
        /// enabled lets the user go back to the first stored return.
        /// </summary>
        protected void btnNew_Click(object sender, EventArgs e)
        {
            try
            {
                prcResetValueOfControl();
                if (Session["arr_ID"] == null)
                {
                    // "-1" marks an unsaved return. Next adds 1 to it and lands on index 0.
                    hidIndex.Value = "-1";
                    lblcount.Text = "0/0";

                }
                else
                {
                    ArrayList arrList = new ArrayList();
                    arrList = (ArrayList)Session["arr_ID"];
                    hidIndex.Value = "-1";
                    btnNext.Enabled = true;
                    lblcount.Text = "0/" + arrList.Count.ToString();
                }
            }
            catch (Exception ObEx)
            {
                clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.btnNew_Click", ObEx.Message);
            }
        }

        /// <summary>
        /// The reason is checked against the text box's MaxLength by clsCommon.fcnCheckLength
        /// before the save. Too long a reason is cleared and nothing is saved.
        /// </summary>
        protected void btnSave_Click(object sender, EventArgs e)
        {
            // prcAddOrUpdateFund_Return rejects an empty reason in turn, so after an OVER_LEN
            // error the user must type the reason again.
            if (!clsCommon.fcnCheckLength(txtReturn_Reason.Text, txtReturn_Reason.MaxLength))
            {
                MessageBox1.Show("OVER_LEN: " + clsCommon.fcnGetMessage("OVER_LEN"), MessageBoxType.Error);
                txtReturn_Reason.Text = "";
                return;
            }
            prcAddOrUpdateFund_Return();
            ScriptManager1.SetFocus(txtRelation_No_Org.ClientID);
        }

        /// <summary>
        /// Does nothing when no stored return is loaded, for example on a new, unsaved form.
        /// </summary>
        protected void btnDelete_Click(object sender, EventArgs e)
        {
            if (hidID.Value != "")
            {
                prcDeleteFund_Return(hidID.Value);
            }
        }

        /// <summary>
        /// hidIndex is parsed as a short and decreased by one. The load method rejects an
        /// out-of-range index, and the button is disabled at index 0.
        /// </summary>
        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            int intIndex = short.Parse(hidIndex.Value) - 1;
            hidIndex.Value = intIndex.ToString();
            prcLoadFund_Return(intIndex);
        }

        /// <summary>
        /// From the "-1" new-form state this moves to index 0, which is why Next stays enabled
        /// while a list exists.
        /// </summary>
        protected void btnNext_Click(object sender, EventArgs e)
        {
            int intIndex = short.Parse(hidIndex.Value) + 1;
            hidIndex.Value = intIndex.ToString();
            prcLoadFund_Return(intIndex);
        }

        /// <summary>
        /// Dropping "arr_ID" ends browsing; the list page is opened with a fresh list. Passing
        /// false to Response.Redirect lets the current request finish without ending the thread.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            Session.Remove("arr_ID");
            Response.Redirect("frmFundReturnCreate_List.aspx", false);
        }

        /// <summary>
        /// Changing the relation number runs the original lookup. An empty value is ignored and the
        /// form stays as it is.
        /// </summary>
        protected void txtRelation_No_Org_TextChanged(object sender, EventArgs e)
        {
            if (txtRelation_No_Org.Text.Trim() != "")
            {
                string strRelation_No = txtRelation_No_Org.Text.Trim();
                prcViewTransaction(strRelation_No);
            }
        }

        /// <summary>
        /// A changed original date runs the lookup again, but only when a relation number has
        /// already been entered.
        /// </summary>
        protected void txtTrx_Date_Org_Day_TextChanged(object sender, EventArgs e)
        {
            if (txtRelation_No_Org.Text.Trim() != "")
            {
                string strRelation_No = txtRelation_No_Org.Text.Trim();
                prcViewTransaction(strRelation_No);
            }
        }

        /// <summary>
        /// Builds the report for the loaded return. It fills 58 parameter names with matching
        /// display values, taken partly from the form and partly from the stored return, its
        /// original transfer and any reply. It then hands them to XemBaoCao.aspx through the
        /// session.
        /// </summary>
        protected void btnPrint_Click(object sender, EventArgs e)
        {
            #region Khai bao tham so truyen sang bao cao
            // strPara and strHienthi are paired by index. Each display value must sit at the same
            // index as its parameter name, and both arrays must stay 58 long.
            string[] strPara = new string[58];
            string[] strHienthi = new string[58];

            strPara[0] = "prThanhToanDienTuLienNganHang";
            strPara[1] = "prSoHieuGiaoDich";
            strPara[2] = "prNgayLap";
            strPara[3] = "prGioLap";
            strPara[4] = "prNganHangGuiLenh";
            strPara[5] = "prLyDo";
            strPara[6] = "prCacThongTinGiaoDichGoc";
            strPara[7] = "prSoHieuGiaoDich_Goc";
            strPara[8] = "prNganHangGui_Goc";
            strPara[9] = "prNganHangNhan_Goc";
            strPara[10] = "prNguoiPhatLenh_Goc";
            strPara[11] = "prNguoiPhatLenh_CMND";
            strPara[12] = "prNguoiPhatLenh_TaiKhoan";
            strPara[13] = "prNguoiNhanLenh_Goc";
            strPara[14] = "prNguoiNhanLenh_CMND";
            strPara[15] = "prNguoiNhanLenh_TaiKhoan";
            strPara[16] = "prSoTienBangSo";
            strPara[17] = "prSoTienBangChu";
            strPara[18] = "prNgayLap_Goc";
            strPara[19] = "prGioLap_Goc";
            strPara[20] = "prNguoiPhatLenh_NganHang";
            strPara[21] = "prNguoiNhanLenh_NganHang";
            strPara[22] = "prKeToan";
            strPara[23] = "prTPKeToan";
            strPara[24] = "prChuTaiKhoan";

            strPara[25] = "prvSoHieuGiaoDich";
            strPara[26] = "prvNgayLap";
            strPara[27] = "prvGioLap";
            strPara[28] = "prvNganHangGuiLenh";
            strPara[29] = "prvLyDo";
            strPara[30] = "prvSoHieuGiaoDich_Goc";
            strPara[31] = "prvNganHangGui_Goc";
            strPara[32] = "prvNganHangNhan_Goc";
            strPara[33] = "prvNguoiPhatLenh_Goc";
            strPara[34] = "prvNguoiPhatLenh_CMND";
            strPara[35] = "prvNguoiPhatLenh_TaiKhoan";
            strPara[36] = "prvNguoiNhanLenh_Goc";
            strPara[37] = "prvNguoiNhanLenh_CMND";
            strPara[38] = "prvNguoiNhanLenh_TaiKhoan";
            strPara[39] = "prvSoTienBangSo";
            strPara[40] = "prvSoTienBangChu";
            strPara[41] = "prvNgayLap_Goc";
            strPara[42] = "prvGioLap_Goc";
            strPara[43] = "prvNguoiPhatLenh_NganHang";
            strPara[44] = "prvNguoiNhanLenh_NganHang";
            strPara[45] = "prvKeToan";
            strPara[46] = "prvTPKeToan";
            strPara[47] = "prvChuTaiKhoan";
            strPara[48] = "prLenhYeuCauHoanChuyen";

            strPara[49] = "prCoTraLoi";
            strPara[50] = "prTitleTraLoi";
            strPara[51] = "prLyDoTuChoi";
            strPara[52] = "prlblLyDoTuChoi";
            strPara[53] = "prlblNoiDungYeuCau";
            strPara[54] = "prNgayLapTL";
            strPara[55] = "prGioLapTL";


            TBLFUND_RETURNModule objLenhHoanChuyenModul = new TBLFUND_RETURNModule();
            TBLFUND_RETURN lcLenhHoanChuyen = new TBLFUND_RETURN();
            // The return is read again from the database by hidID. Nothing is printed if it no
            // longer exists.
            lcLenhHoanChuyen = objLenhHoanChuyenModul.GetById(hidID.Value.Trim());

            if (lcLenhHoanChuyen == null)
            {
                MessageBox1.Show("Không tồn tại lệnh hoàn chuyển : id " + hidID.Value.Trim());

                return;
            }
            TBLTRANSACTIONMSG_ORGModule lcLenchuyenTienGocModule = new TBLTRANSACTIONMSG_ORGModule();
            // The original is matched by date, sending CI and serial number, without the
            // transaction type used elsewhere.
            string strSqlMsgOrg = "FROM TBLTRANSACTIONMSG_ORG WHERE "
                + " TRX_DATE = '" + lcLenhHoanChuyen.TRX_DATE_ORG + "'"
                + " AND O_CI_ID = '" + lcLenhHoanChuyen.O_CI_ID_ORG + "'"
                + " AND SERIAL_NO = '" + lcLenhHoanChuyen.SERIAL_NO_ORG + "'";



            List<TBLTRANSACTIONMSG_ORG> lstMsgOrg = lcLenchuyenTienGocModule.GetByQueryString(strSqlMsgOrg);
            if (lstMsgOrg.Count == 0)
            {
                MessageBox1.Show("Khong ton tai lenh chuyen tien goc SERIAL_NO " + lcLenhHoanChuyen.SERIAL_NO_ORG);

                return;
            }

            TBLTRANSACTIONMSG_ORG lcLenhChuyenTienGoc = lstMsgOrg[0];

            // Entries 0–24 and 48 are localized labels from fcnGetMessage. Entries 25–47 are
            // values for the current return and its original.
            strHienthi[0] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper(); //Thanh toan dien tu lien ngan hang
            strHienthi[1] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich"); //So hieu giao dich
            strHienthi[2] = clsCommon.fcnGetMessage("rptNgayGioLap"); //Ngay lap lenh
            strHienthi[3] = clsCommon.fcnGetMessage("rptGioLap"); //Thoi diem thuc hien lenh
            strHienthi[4] = clsCommon.fcnGetMessage("rptNganHangGui"); //Ngan hang gui lenh
            // Label 6 falls back to "" when the message is missing. Any other null entries are
            // replaced by the loop before the redirect.
            if (clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc") != null)
            {
                strHienthi[6] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");//Thong tin giao dich goc
            }
            else
            {
                strHienthi[6] = "";
            }

            strHienthi[7] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich"); //So hieu giao dich goc 
            strHienthi[8] = clsCommon.fcnGetMessage("rptNganHangGui"); //Ngan hang gui lenh
            strHienthi[9] = clsCommon.fcnGetMessage("rptNganHangNhan"); //Ngan hang nhan lenh
            strHienthi[10] = clsCommon.fcnGetMessage("rptNguoiPhatLenh"); //Nguoi phat lenh
            strHienthi[11] = clsCommon.fcnGetMessage("rptDiaChi"); //Dia chi
            strHienthi[12] = clsCommon.fcnGetMessage("rptTaiKhoan"); // Tai khoan
            strHienthi[13] = clsCommon.fcnGetMessage("rptNguoiNhanLenh");// Nguoi nhan lenh
            strHienthi[14] = clsCommon.fcnGetMessage("rptDiaChi"); // Dia chi
            strHienthi[15] = clsCommon.fcnGetMessage("rptTaiKhoan"); //Tai khoan
            strHienthi[16] = clsCommon.fcnGetMessage("rptSoTienBangSo"); // So tien bang so
            strHienthi[17] = clsCommon.fcnGetMessage("rptSoTienBangChu"); // So tien bang chu
            strHienthi[18] = clsCommon.fcnGetMessage("rptThoiDiemTrungTamXL");// Thoi diem trung tam gui xu ly lenh
            strHienthi[19] = clsCommon.fcnGetMessage("rptNgayGioLap");// Ngay lap lenh
            strHienthi[20] = clsCommon.fcnGetMessage("rptTaiNganHang"); //Tai Ngan Hang
            strHienthi[21] = clsCommon.fcnGetMessage("rptTaiNganHang"); //Tai Ngan Hang
            strHienthi[22] = clsCommon.fcnGetMessage("rptKeToan").ToUpper(); // Ke toan
            strHienthi[24] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();  //Chu tai khoan
            strHienthi[5] = clsCommon.fcnGetMessage("rptLyDo"); // Ly do chuyen tien
            strHienthi[23] = clsCommon.fcnGetMessage("rptTruongPhongKeToan").ToUpper(); //Truong phong ke toan

            strHienthi[48] = clsCommon.fcnGetMessage("rptYeuCauHoanChuyen").ToUpper(); //Yeu cau hoan chuyen

            // The serial number is set only for a saved return. Otherwise entry 25 stays null and
            // becomes "" later.
            if (txtSerial_No.Text.Trim() != "")
            {

                strHienthi[25] = txtSerial_No.Text.Trim();
            }
            // txtTrx_Date must hold at least 10 characters. The report's date is these 10
            // characters plus the current server time.
            string ngay = txtTrx_Date.Text.Trim().Substring(0, 10);

            string cach = " ";
            string ngaygio = ngay + cach + DateTime.Now.ToString("HH:mm:ss");

            strHienthi[26] = ngaygio;
            strHienthi[27] = DateTime.Now.ToString("HH:mm:ss");
            strHienthi[28] = txtO_CI_CODE.Text.Trim() + " - " + lblO_CI_Name.Text;
            strHienthi[29] = txtReturn_Reason.Text.Trim();
            strHienthi[30] = txtSerial_No_Org.Text.Trim();
            strHienthi[31] = txtO_CI_CODE.Text.Trim() + " - " + lblO_CI_Name.Text;
            strHienthi[32] = txtR_CI_CODE.Text.Trim() + " - " + lblR_CI_Name.Text;
            strHienthi[33] = txtSD_Name.Text.Trim();
            strHienthi[34] = lcLenhChuyenTienGoc.SD_ADDR;
            strHienthi[35] = txtSD_ACCNT_Org.Text;
            strHienthi[36] = txtRV_Name_Org.Text;
            strHienthi[37] = lcLenhChuyenTienGoc.RV_ADDR;
            strHienthi[38] = txtRV_ACCNT_Org.Text;
            strHienthi[39] = clsCommon.fcnFomatAmount(lcLenhHoanChuyen.AMOUNT_ORG);
            // Uses the vi-VN amount words with " đồng" for a Vietnamese session. Every other
            // language uses the "ENGLISH" variant with " VNĐ". AMOUNT_ORG has to convert to a
            // decimal.
            if (Session["gstrlanguage"].ToString() == "vi-VN")
            {
                strHienthi[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Convert.ToDecimal(lcLenhHoanChuyen.AMOUNT_ORG))) + " đồng";
            }
            else
            {
                strHienthi[40] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Convert.ToDecimal(lcLenhHoanChuyen.AMOUNT_ORG), "ENGLISH")) + " VNĐ";
            }
            // The original's date goes in entry 41 and the full date and time in entry 42. A time
            // shorter than 10 characters leaves both empty.
            if (txtTrx_Date_Org.Text.Trim().Length >= 10)
            {
                strHienthi[41] = txtTrx_Date_Org.Text.Trim().Substring(0, 10);
                strHienthi[42] = txtTrx_Date_Org.Text;
            }
            else
            {
                strHienthi[41] = "";
                strHienthi[42] = "";
            }



            strHienthi[43] = txtO_InDirect_CODE_Org.Text + " - " + lblO_Indirect_Name.Text;
            strHienthi[44] = txtR_InDirect_CODE_Org.Text + " - " + lblR_InDirect_NAME_Org.Text;
            strHienthi[45] = "";
            strHienthi[46] = "";
            strHienthi[47] = "";

            TBLFUND_RETURNX objLenhTraLoiYeuCau = new TBLFUND_RETURNX();
            TBLFUND_RETURNXModule objLenhTraLoiYeuCauModul = new TBLFUND_RETURNXModule();
            // Looks for a reply to this return, matched on the same four fields as in
            // prcLoadFund_Return. With no reply, entries 49–51 and 54–55 stay empty.
            string strsql = "FROM TBLFUND_RETURNX WHERE"
                + " RET_TRX_TYPE ='" + lcLenhHoanChuyen.TRX_TYPE + "'"
                + " AND RET_TRX_DATE = '" + lcLenhHoanChuyen.TRX_DATE + "'"
                + " AND RET_O_CI_ID = '" + lcLenhHoanChuyen.O_CI_ID + "'"
                + " AND RET_SERIAL_NO = '" + lcLenhHoanChuyen.SERIAL_NO + "'";
            List<TBLFUND_RETURNX> lstLenhTraLoiYeuCau = objLenhTraLoiYeuCauModul.GetByQueryString(strsql);
            if (lstLenhTraLoiYeuCau.Count == 0)
            {
                strHienthi[49] = "";
                strHienthi[50] = "";
                strHienthi[51] = ""; //Ly do tu choi
                strHienthi[54] = "";
                strHienthi[55] = "";
            }
            else
            {
                // "COTRALOI" in entry 49 tells the report a reply exists. The reply's title and
                // reason follow in 50 and 51.
                strHienthi[49] = "COTRALOI";
                objLenhTraLoiYeuCau = lstLenhTraLoiYeuCau[0];

                // Kiem tra xem la LE hay LT
                TBLSERVICE_LISTModule objServiceLIstModule = new TBLSERVICE_LISTModule();
                TBLSERVICE_LIST objServiceList = new TBLSERVICE_LIST();
                // The first query only tests whether the reply's type appears as a TRX_TYPE in the
                // service list. The record actually used is then read by ID.
                string strLenhHC = "FROM TBLSERVICE_LIST WHERE TRX_TYPE='" + objLenhTraLoiYeuCau.TRX_TYPE + "'";
                List<TBLSERVICE_LIST> lstServiceList = objServiceLIstModule.GetByQueryString(strLenhHC);
                if (lstServiceList.Count > 0)
                {
                    objServiceList = lstServiceList[0];

                    objServiceList = objServiceLIstModule.GetByUniqueField("ID", objLenhTraLoiYeuCau.TRX_TYPE);

                    // The second character of the reply's service code selects the text. "E" shows
                    // the accept title with no reason, and "T" shows the reject title and the
                    // REJECT_REASON. Any other character leaves both empty.
                    switch (objServiceList.SERV_CODE.Substring(1, 1).ToUpper())
                    {
                        case "E":
                            {
                                strHienthi[50] = clsCommon.fcnGetMessage("rptChapNhan").ToUpper();
                                strHienthi[51] = ""; //Ly do tu choi Chap nhan
                                break;
                            }

                        case "T":
                            {
                                strHienthi[50] = clsCommon.fcnGetMessage("rptTuChoi").ToUpper(); //Tu choi
                                strHienthi[51] = objLenhTraLoiYeuCau.REJECT_REASON.ToString(); //Ly do tu choi
                                break;
                            }
                    }
                }

                // A 14-character CREATE_TIME on the reply is parsed by fcnDateExact and shown as
                // dd/MM/yyyy HH:mm:ss in entry 54. Entry 55 is not set on this path.
                string ngaygioTL = objLenhTraLoiYeuCau.CREATE_TIME.ToString();
                if (ngaygioTL.Length == 14)
                {
                    strHienthi[54] = clsCommon.fcnDateExact(ngaygioTL).ToString("dd/MM/yyyy HH:mm:ss");
                }
                else
                {
                    strHienthi[54] = "";
                    strHienthi[55] = "";
                }

            }
            strHienthi[52] = clsCommon.fcnGetMessage("rptLyDoTuChoi"); //Ly do tu choi
            strHienthi[53] = clsCommon.fcnGetMessage("rptNoiDungYeuCau"); //noi dung yeu cau




            // Entries 56 and 57 hold fixed labels and are set last, after the reply section.
            strPara[56] = "prMau06";
            strPara[57] = "prMau07";

            strHienthi[56] = "TTLNH-06";
            strHienthi[57] = "TTLNH-07";



            // Every entry still null becomes "". The report page therefore receives one string for
            // each of the 58 parameters.
            for (int i = 0; i < strHienthi.Length; i++)
            {
                if (strHienthi[i] == null)
                {
                    strHienthi[i] = "";
                }
            }
            #endregion

            // The report file name, no data set, and the parameter names and values are passed
            // through the session. BACKURL lets the report page return to this page.
            Session["TenBaoCao"] = "rptHoanChuyen.rpt";
            Session["Data"] = null;
            Session["TenPara"] = strPara;
            Session["GiaTriPara"] = strHienthi;
            Session["BACKURL"] = Request.Url.AbsoluteUri;

            // Called with the one-argument Redirect, which ends the current response.
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");
        }

        #endregion
        /// <summary>
        /// Sets the thread's culture and UI culture from the session's gstrLanguage before the page
        /// is processed, then calls the base implementation.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string cul = (string)Session["gstrLanguage"];

                    // The stored language string must be a valid culture name, for example "vi-VN"
                    // or "en-US". Any other value throws.
                    CultureInfo ci = new CultureInfo(cul);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;

                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                // Any error is thrown again as a new Exception that keeps only the message of the
                // original one.
                throw new Exception(ex.Message);
            }
        }
    }
}
