/*
 * Shows one fund return request at a time, picked from a list of message keys held in a
 * CITADSession built from "pstrTrxList". On first load the page copies the login ID and the system
 * date into hidden fields and loads the first key. Previous and Next move a zero-based index, kept
 * in hidIndex, through that list and wrap around at either end. Each move calls
 * prcLoadFund_Return(int), which clears every control and refills it from a joined SQL row and
 * from lookups in the CI, service, operation, transaction type and currency tables. A linked
 * TBLFUND_RETURNX row, when found, then sets the accept/reject choice and the user shown. Close
 * disposes the key list and redirects to the saved master form or to the site root.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Core.Domain;
using NHibernate;
using CITAD.Data;
using CITAD.Common;
using System.Security.Cryptography;
using CITAD.MaHoa;
namespace CITAD.Web.Modules.HienThiNoiDungYeuCauHoanChuyen
{
	public partial class frmFundReturn_View : System.Web.UI.Page
	{
	    #region Session
        /// <summary>
        /// The keys being browsed. It is rebuilt in Page_Load on every request, postbacks included,
        /// so the button handlers rely on Page_Load having run first, which ASP.NET does before
        /// postback events.
        /// </summary>
        private CITADSession objCITADSession;
	    #endregion
		
		#region Private members
        private global::CITAD.Data.TBLFUND_RETURNModule m_mdlTBLFUND_RETURN = new global::CITAD.Data.TBLFUND_RETURNModule();
        private TBLFUND_RETURN m_objTBLFUND_RETURN;
        /// <summary>
        /// Used by prcLoadFund_Return to fetch the TBLFUND_RETURNX row that answers the displayed
        /// return.
        /// </summary>
        private global::CITAD.Data.TBLFUND_RETURNXModule m_mdlTBLFUND_RETURNX = new global::CITAD.Data.TBLFUND_RETURNXModule();
        private global::CITAD.Data.TBLTRANSACTIONMSG_ORGModule m_mdlTBLTRANSACTIONMSG_ORG = new global::CITAD.Data.TBLTRANSACTIONMSG_ORGModule();
        private global::CITAD.Data.TBLSERVICE_LISTModule m_mdlTBLSERVICE_LIST = new global::CITAD.Data.TBLSERVICE_LISTModule();
        private enum eFormStatus { Insert, Update, Delete };
        private ITransaction stran;
		#endregion

        #region Property
        /// <summary>
        /// Asks the session manager singleton for the current NHibernate session each time it is
        /// read; nothing is cached in the page.
        /// </summary>
        ISession NHibernateSession { get { return global::CITAD.Data.NHibernateSessionManager.Instance.GetSession(); } }
        #endregion

        #region Events
        #region Page
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Assigned before any step that can fail, so the MessageBox1.Show call in the
                // catch block runs with the ScriptManager already set.
                MessageBox1.ScriptManager1 = ScriptManager1;
                // Recreated on postbacks too, so btnPrevios, btnNext and btnClose all see the same
                // key list through this field.
                objCITADSession = new global::CITAD.Common.CITADSession("pstrTrxList");
                if (this.Page.IsPostBack == false)
                {
                    // If the session holds no login ID, ToString throws and the catch block logs
                    // the error and shows MSG001. The value is later compared with ORIG_ID,
                    // ignoring case.
                    hidUser_ID.Value = Session["gstrLoginID"].ToString();
                    hidDate.Value = Application["gstrCI_Date"].ToString();
                    // Reads hidDate as yyyyMMdd and reorders it to dd/MM/yyyy by position. For
                    // example, "12345678" becomes "78/56/1234". A value shorter than 8 characters
                    // throws.
                    txtTrx_Date_Org_Day.Text = hidDate.Value.Substring(6, 2) + "/" + hidDate.Value.Substring(4, 2) + "/" + hidDate.Value.Substring(0, 4);
                    txtTrx_Status.Text = global::CITAD.Common.clsCommon.fcnGetMessage("bMsg07");
                    // With an empty key list nothing is loaded, so the fields keep their markup
                    // defaults plus the two values set above.
                    if (objCITADSession.Count > 0)
                    {
                        // Loads the first key. The loader itself writes "0" into hidIndex.
                        prcLoadFund_Return(0);
                    }
                    if (Session["gstrMasterForm"] != null)
                    {
                        // Moved out of session into a hidden field, so it survives later postbacks
                        // of this page only through the page itself. btnClose reads it.
                        hidMasterForm.Value = (string)Session["gstrMasterForm"];
                        Session.Remove("gstrMasterForm");
                    }
                }

            }
            catch (Exception Err)
            {
                global::CITAD.Common.clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.Page_Load", Err.Message);
                this.MessageBox1.Show("MSG001: " + global::CITAD.Common.clsCommon.fcnGetMessage("MSG001"), global::CITAD.Common.MessageBoxType.Error);
            }
        }       
        #endregion

        #region Button
        #region Event btnClose_Click
        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            try
            {
                // An empty hidIndex makes Int16.Parse throw, and the catch shows MSG001. Stepping
                // back from the first entry wraps to the last: with Count 4, index 0 becomes -1
                // and then 3.
                int i = Int16.Parse(hidIndex.Value) - 1;
                if (i < 0)
                {
                    i = objCITADSession.Count - 1;
                }
                hidIndex.Value = i.ToString();
                prcLoadFund_Return(i);
            }
            catch (Exception Err)
            {
                global::CITAD.Common.clsCommon.fcnWriteLogFile("HienThiNoiDungYeuCauHoanChuyen.Previos", Err.Message);
                this.MessageBox1.Show("MSG001: " + global::CITAD.Common.clsCommon.fcnGetMessage("MSG001"), global::CITAD.Common.MessageBoxType.Error);
            }
            
        }
        protected void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                // Stepping past the last entry wraps to the first: with Count 4, index 3 becomes
                // 4, which is greater than 3, so it becomes 0.
                int i = Int16.Parse(hidIndex.Value) + 1;
                if (i > objCITADSession.Count - 1)
                {
                    i = 0;
                }
                hidIndex.Value = i.ToString();
                prcLoadFund_Return(i);
            }
            catch (Exception Err)
            {
                global::CITAD.Common.clsCommon.fcnWriteLogFile("HienThiNoiDungYeuCauHoanChuyen.Next", Err.Message);
                this.MessageBox1.Show("MSG001: " + global::CITAD.Common.clsCommon.fcnGetMessage("MSG001"), global::CITAD.Common.MessageBoxType.Error);
            }
        }
        #endregion Button

        #region Event btnClose_Click
        protected void btnClose_Click(object sender, EventArgs e)
        {
            // The key list is released before leaving. Redirecting with endResponse false returns
            // without calling Response.End, so the request is not aborted mid-handler.
            objCITADSession.Dispose();
            if (hidMasterForm.Value.Trim().Length > 0)
            {
                // hidMasterForm holds a path relative to the Modules folder, copied from
                // Session["gstrMasterForm"] on first load.
                Response.Redirect("../../Modules/" + hidMasterForm.Value.Trim(), false);
            }
            else
            {
                Response.Redirect("../../", false); 
            }            
        }
        #endregion
        #endregion Button
        #endregion

        #region Nonevent Function
        #region prcLoadFund_Return
        /// <summary>
        /// Keeps an ArrayList of ids in Session["arr_ID"] and turns strId into a position. That
        /// position is then passed as the index for objCITADSession, and hidIndex is set to match
        /// it.
        /// </summary>
        private void prcLoadFund_Return(string strId)
        {
            // On first use the list is created with strId as its only entry, and position 0 is
            // loaded.
            if (Session["arr_ID"] == null)
            {
                ArrayList arr_ID = new ArrayList();
                arr_ID.Add(strId);
                Session["arr_ID"] = arr_ID;
                prcLoadFund_Return(0);
                hidIndex.Value = "0";
                return;
            }

            ArrayList arl = new ArrayList();
            arl = (ArrayList)Session["arr_ID"];
            Boolean flag = false;
            // Linear search comparing each entry by its ToString value. On a match it loads that
            // position and returns immediately.
            for (int i = 0; i < arl.Count; i++)
            {
                if (arl[i].ToString() == strId)
                {
                    prcLoadFund_Return(i);
                    hidIndex.Value = i.ToString();
                    flag = true;
                    return;
                }

            }
            if (flag == false)
            {
                // No match, so the id is appended and its position is Count-1. For example, a list
                // of 2 grows to 3 and index 2 is loaded.
                arl.Add(strId);
                Session["arr_ID"] = arl;
                int iCount = arl.Count - 1;
                prcLoadFund_Return(iCount);
                hidIndex.Value = iCount.ToString();
            }
        }
        /// <summary>
        /// Main loader for the index-th key of objCITADSession. Any exception, such as no matching
        /// row, a null lookup or a malformed field, is logged and shown as MSG001, and the controls
        /// are left as far as they were filled.
        /// </summary>
        private void prcLoadFund_Return(int index)
        {

            try
            {
                // Clears everything first so no value from the previously shown record survives.
                // It also blanks hidIndex, which is written back a few lines below.
                this.prcResetValueOfControl();
                string strTRX_KEY = objCITADSession.Item(index);
                DataSet dstTransaction = new DataSet();
                // Joins the fund return with its original transaction on four columns (serial
                // number, type, date and sending CI), and with the CI list for the receiving CI.
                // Original-side columns are aliased with the _ORG suffix. Concatenating "" turns a
                // null key into an empty string, and doubling single quotes keeps the key inside
                // one SQL string literal.
                string strQuery =
                    "SELECT FR.*,ORG.MSG_KEY as KHOA, ORG.OPERT2 AS OPERT2_ORG,ORG.REFERENCE as REFERENCE_ORG, ORG.CREATE_TIME as CREATE_TIME_ORG, ORG.RELATION_NO AS RELATION_NO,CI.CI_CODE as R_CI_CODE " +
                    "FROM TBLFUND_RETURN FR " +
                    "INNER JOIN TBLTRANSACTIONMSG_ORG ORG ON FR.SERIAL_NO_ORG = ORG.SERIAL_NO AND FR.TRX_TYPE_ORG =ORG.TRX_TYPE AND FR.TRX_DATE_ORG = ORG.TRX_DATE AND FR.O_CI_ID_ORG = ORG.O_CI_ID " +
                     "INNER JOIN TBLCI_LIST CI ON FR.R_CI_ID = CI.CI_ID " +                    
			         "where FR.MSG_KEY = '" + (strTRX_KEY + "").Replace("'", "''") + "' ";
                hidIndex.Value = index.ToString();
                global::CITAD.Data.clsDAL clsDal = new global::CITAD.Data.clsDAL();
                dstTransaction = clsDal.fcnExecQuery(strQuery);
                // The navigation buttons are usable only when there is more than one key to move
                // between.
                if (objCITADSession.Count > 1)
                {
                    btnNext.Enabled = true;
                    btnPrevios.Enabled = true;
                }
                else
                {
                    btnNext.Enabled = false;
                    btnPrevios.Enabled = false;
                }
                DataRow dtbrow = dstTransaction.Tables[0].NewRow();
                // Only the first row is used. An empty result throws here and ends in the catch
                // block with the controls still cleared.
                dtbrow = dstTransaction.Tables[0].Rows[0];
                string strMAC = "";
                // A null MAC is passed to the check as an empty string.
                if (dtbrow["MAC"] != DBNull.Value)
                {
                    strMAC = dtbrow["MAC"].ToString();
                }
                
                // Focus moves to the return reason only if all three hold: the MAC check passes,
                // the record's ORIG_ID equals the current user ignoring case, and PROCESS is 3 or
                // 6. Otherwise nothing else changes.
                if (global::CITAD.Common.clsCommon.fcnCheckMAC(dtbrow["MSG_KEY"].ToString(), dtbrow["TRX_STATUS"].ToString(), int.Parse(dtbrow["PROCESS"].ToString()), strMAC) && dtbrow["ORIG_ID"].ToString().ToUpper() == hidUser_ID.Value.ToUpper())
                {               
                    if (dtbrow["PROCESS"].ToString() == "3" || dtbrow["PROCESS"].ToString() == "6")
                    {
                        ScriptManager1.SetFocus(txtReturn_Reason.ClientID);
                    }
                    
                }

                string strPerTrx = global::CITAD.Common.clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoLenhHoanChuyen);
                TBLSERVICE_LIST objSV_LIST = new TBLSERVICE_LIST();
                TBLSERVICE_LISTModule m_mdlSV_LIST = new TBLSERVICE_LISTModule();

                // The service is found by matching ID against the original transaction type. If no
                // row is found, reading SERV_CODE throws and loading stops in the catch block.
                objSV_LIST = m_mdlSV_LIST.GetByUniqueField("ID", dtbrow["TRX_TYPE_ORG"]);
                // Any language other than vi-VN, in any letter case, gets the en-US service name.
                // A missing session value also gets en-US, because Convert.ToString(null) returns
                // an empty string.
                if (Convert.ToString(Session["gstrLanguage"]).ToUpper() == "VI-VN")
                {
                    lblSERV_NAME.Text = clsCommon.fcnGetServiceName(objSV_LIST.SERV_CODE, "vi-VN");
                }
                else
                {
                    lblSERV_NAME.Text = clsCommon.fcnGetServiceName(objSV_LIST.SERV_CODE, "en-US");
                }
                txtServ_Code.Text = objSV_LIST.SERV_CODE;

                TBLCI_LIST objCI_LIST = new TBLCI_LIST();
                TBLCI_LISTModule m_mdlCI_LIST = new TBLCI_LISTModule();
                // The ID column is parsed as int and then widened to long for GetById. A missing
                // CI leaves the code and name blank.
                objCI_LIST = m_mdlCI_LIST.GetById((long)int.Parse(dtbrow["O_CI_ID"].ToString()));
                if (objCI_LIST != null)
                {
                    txtO_CI_CODE.Text = objCI_LIST.CI_CODE;
                    lblO_CI_Name.Text = objCI_LIST.CI_NAME;
                }

                objCI_LIST = m_mdlCI_LIST.GetById((long)int.Parse(dtbrow["R_CI_ID"].ToString()));
                if (objCI_LIST != null)
                {
                    txtR_CI_CODE.Text = objCI_LIST.CI_CODE;
                    lblR_CI_Name.Text = objCI_LIST.CI_NAME;
                }

                hidO_INDIRECT_ORG.Value = dtbrow["O_INDIRECT_ORG"].ToString();
                hidR_INDIRECT_ORG.Value = dtbrow["R_INDIRECT_ORG"].ToString();
                hidO_CI_ID_ORG.Value = dtbrow["O_CI_ID"].ToString();
                hidR_CI_ID_ORG.Value = dtbrow["R_CI_ID"].ToString();
                hidID.Value = dtbrow["MSG_KEY"].ToString();
                hidSD_IDENTIFY_ORG.Value = dtbrow["SD_IDENTIFY_ORG"].ToString();
                // RV_IDENTIFY_ORG is copied only when not null; otherwise the field keeps the
                // empty value set by the reset.
                if (dtbrow["RV_IDENTIFY_ORG"] != DBNull.Value)
                {
                    hidRV_IDENTIFY_ORG.Value = dtbrow["RV_IDENTIFY_ORG"].ToString();
                }
                hidRV_CODE_ORG.Value = dtbrow["RV_CODE_ORG"].ToString();
                hidSD_CODE_ORG.Value = dtbrow["SD_CODE_ORG"].ToString();
                hidTAX_CODE_ORG.Value = dtbrow["TAX_CODE_ORG"].ToString();
                hidTRX_DATE_ORG.Value = dtbrow["TRX_DATE_ORG"].ToString();
                if (dtbrow["MAC"] != DBNull.Value)
                {
                    hidMAC.Value = dtbrow["MAC"].ToString();
                }
                hidTRX_TYPE_ORG.Value = dtbrow["TRX_TYPE_ORG"].ToString();
                // TRX_DATE_ORG is stored as yyyyMMdd and shown as dd/MM/yyyy, using the same
                // positional reordering as in Page_Load.
                txtTrx_Date_Org_Day.Text = dtbrow["TRX_DATE_ORG"].ToString().Substring(6, 2) + "/" + dtbrow["TRX_DATE_ORG"].ToString().Substring(4, 2) + "/" + dtbrow["TRX_DATE_ORG"].ToString().Substring(0, 4);
                // Accepts 14-character date-times or 8-character dates; any other length shows as
                // empty. See strConvertDateTime.
                txtTrx_Date.Text = strConvertDateTime(dtbrow["TRX_DATE"].ToString());
                txtRelation_No_Org.Text = dtbrow["Relation_No"].ToString();
                if (dtbrow["CREATE_TIME_ORG"] != DBNull.Value)
                {
                    txtTrx_Date_Org.Text = strConvertDateTime(dtbrow["CREATE_TIME_ORG"].ToString());
                }

                txtSD_Time_Org.Text = strConvertDateTime(dtbrow["SD_TIME_ORG"].ToString());
                txtSerial_No.Text = dtbrow["SERIAL_NO"].ToString();
                txtTrx_Status.Text = global::CITAD.Common.clsCommon.fcnGetStatus_S_Trx(dtbrow["MSG_KEY"].ToString(), "TBLFUND_RETURN");
                txtSerial_No_Org.Text = dtbrow["SERIAL_NO_ORG"].ToString();
                txtAmount_Org.Text = global::CITAD.Common.clsCommon.fcnFomatAmount(dtbrow["AMOUNT_ORG"]);
                txtSD_Name.Text = dtbrow["SD_NAME_ORG"].ToString();
                txtSD_Code_Org.Text = dtbrow["SD_CODE_ORG"].ToString();
                if (dtbrow["SD_TIME"] != DBNull.Value)
                {
                    hidSD_TIME_ORG.Value = dtbrow["SD_TIME"].ToString();
                }
                txtSD_ACCNT_Org.Text = dtbrow["SD_ACCNT_ORG"].ToString();

                objCI_LIST = m_mdlCI_LIST.GetById((long)int.Parse(dtbrow["O_INDIRECT_ORG"].ToString()));
                // The indirect sending CI is used without a null check, so if no CI row exists for
                // it, loading ends in the catch block and every field after this one stays blank.
                txtO_InDirect_CODE_Org.Text = objCI_LIST.CI_CODE;
                lblO_Indirect_Name.Text = objCI_LIST.CI_NAME;
                txtRV_Name_Org.Text = dtbrow["RV_NAME_ORG"].ToString();
                // The receiver code is looked up by CI_CODE. If found, its code and name are
                // shown; if not, the raw code is shown with a blank name. An empty code leaves
                // both blank.
                if (dtbrow["RV_CODE_ORG"].ToString() != "")
                {
                    TBLCI_LISTModule mdlCI_List = new global::CITAD.Data.TBLCI_LISTModule();
                    List<TBLCI_LIST> lstCI_List = mdlCI_List.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + dtbrow["RV_CODE_ORG"].ToString().Replace("'", "''") + "'");
                    if (lstCI_List.Count > 0)
                    {
                        TBLCI_LIST objCI_List = lstCI_List[0];
                        txtRV_Code_Org.Text = objCI_List.CI_CODE;
                        lblRV_Code_Name.Text = objCI_List.CI_NAME;
                    }
                    else
                    { 
                        txtRV_Code_Org.Text = dtbrow["RV_CODE_ORG"].ToString();
                        lblRV_Code_Name.Text = "";
                    }
                }

                #region

                string strOperation2 = "";
                strOperation2 = dtbrow["OPERT2_ORG"].ToString();
                // When OPERT2_ORG is set but has no TBLOPERATION2 row, the value is used as a
                // TBLTRX_TYPE id, REFERENCE_ORG is parsed into the fieldset fields, and the
                // fieldset is shown. When the operation row exists, the fieldset is hidden.
                if (strOperation2 + "" != "")
                {
                    TBLOPERATION2 objOper2 = new TBLOPERATION2Module().GetById(strOperation2.ToString());
                    if (objOper2 == null)
                    {
                        string strReference = dtbrow["REFERENCE_ORG"].ToString();
                        // REFERENCE_ORG is read as fixed-width fields: characters 0-7 are a date
                        // in ddMMyyyy, 8-12 go to txtLaiSuat, 13-16 to txtKyHan, 17-18 are a
                        // currency ID, and 19 onward a valuable-paper ID. For example, "AABBCCCC"
                        // is shown as "AA/BB/CCCC". A reference shorter than a field's end throws.
                        string strTRX_Date = strReference.Substring(0, 8);
                        dtpTRX_Date.Text = strTRX_Date.Substring(0, 2) + "/" + strTRX_Date.Substring(2, 2) + "/" + strTRX_Date.Substring(4, 4);
                        TBLTRX_TYPEModule m_mdlTRX_TYPE = new TBLTRX_TYPEModule();
                        TBLTRX_TYPE objTRX_TYPE = m_mdlTRX_TYPE.GetById(strOperation2.ToString());
                        txtTrxType.Text = objTRX_TYPE.ID;
                        // Exact comparison: only "en-US" shows the English name, and every other
                        // value shows NAME_V. A missing session value throws here.
                        if (Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblTrxTypeName.Text = objTRX_TYPE.NAME_E;
                        }
                        else
                        {
                            lblTrxTypeName.Text = objTRX_TYPE.NAME_V;
                        }
                        txtLaiSuat.Text = strReference.Substring(8, 5);
                        txtKyHan.Text = strReference.Substring(13, 4);
                        TBLCURRENCYModule m_mdlTRX_Currency = new TBLCURRENCYModule();
                        TBLCURRENCY objTRX_Currency = m_mdlTRX_Currency.GetById(strReference.Substring(17, 2));
                        txtCurrency2.Text = objTRX_Currency.ID;
                        lblCurrency.Text = objTRX_Currency.CURRENCY;
                        // The valuable-paper lookup happens only for transaction type ID "902",
                        // and it takes the remainder of the reference after character 19.
                        if (objTRX_TYPE.ID.Equals("902"))
                        {
                            TBLVALUABLE_PAPERSModule m_mdlTRX_VALUABLE_PAPERS = new TBLVALUABLE_PAPERSModule();
                            TBLVALUABLE_PAPERS objTRX_VALUABLE_PAPERS = m_mdlTRX_VALUABLE_PAPERS.GetById(strReference.Substring(19, strReference.Length - 19));
                            txtValuablePapers.Text = objTRX_VALUABLE_PAPERS.ID;
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblValuablePapers.Text = objTRX_VALUABLE_PAPERS.NAME_E;
                            }
                            else
                            {
                                lblValuablePapers.Text = objTRX_VALUABLE_PAPERS.NAME_V;
                            }
                        }
                        fdsInterbankMarket.Visible = true;
                    }
                    else
                    {
                        fdsInterbankMarket.Visible = false;
                    }
                }

                #endregion

                txtRV_ACCNT_Org.Text = dtbrow["RV_ACCNT_ORG"].ToString();
                objCI_LIST = null;
                objCI_LIST = m_mdlCI_LIST.GetById((long)int.Parse(dtbrow["R_INDIRECT_ORG"].ToString()));
                txtR_InDirect_CODE_Org.Text = objCI_LIST.CI_CODE.ToString();
                lblR_InDirect_NAME_Org.Text = objCI_LIST.CI_NAME;
                txtReturn_Reason.Text = dtbrow["RETURN_REASON"].ToString();
                // PROCESS "3" shows ORIG_ID and any other value shows APPR_ID. A null column keeps
                // the login ID placed there by the reset.
                if (dtbrow["PROCESS"].ToString() == "3")
                {
                    if (dtbrow["ORIG_ID"] != DBNull.Value) { txtUser_ID.Text = dtbrow["ORIG_ID"].ToString(); }
                }
                else
                {
                    if (dtbrow["APPR_ID"] != DBNull.Value) { txtUser_ID.Text = dtbrow["APPR_ID"].ToString(); }
                }
               
                // Shows a 1-based position. For example, a key at index 2 of 5 shows "3/5".
                int intIndex = objCITADSession.IndexOf(dtbrow["MSG_KEY"].ToString());
                this.lblcount.Text = (intIndex + 1) + "/" + objCITADSession.Count;

                TBLFUND_RETURNX objTBLFUND_RETURNX = new TBLFUND_RETURNX();
                // HQL that finds the row whose RET_ columns match this return's own type, date,
                // serial number and sending CI. Each value is quote-doubled before concatenation.
                string strSQL = "FROM TBLFUND_RETURNX WHERE " +
                                        " RET_TRX_TYPE='" + dtbrow["TRX_TYPE"].ToString().Replace("'", "''") + "'" +
                                        " AND RET_TRX_DATE ='" + dtbrow["TRX_DATE"].ToString().Replace("'", "''") + "'" +
                                        " AND RET_SERIAL_NO ='" + dtbrow["SERIAL_NO"].ToString().Replace("'", "''") + "'" +
                                        " AND RET_O_CI_ID ='" + dtbrow["O_CI_ID"].ToString().Replace("'", "''") + "'";

                List<TBLFUND_RETURNX> m_mdlFUND_RETURNX = m_mdlTBLFUND_RETURNX.GetByQueryString(strSQL);

                // With no linked row, both radio buttons stay unchecked and the reject reason
                // stays enabled, as the reset left them.
                if (m_mdlFUND_RETURNX.Count == 0)
                {
                    return;
                }
                else
                {
                    // Only the first match is used when several rows qualify.
                    objTBLFUND_RETURNX = m_mdlFUND_RETURNX[0];
                    if (objTBLFUND_RETURNX.REJECT_REASON != String.Empty)
                    {
                        txtReject_Reason.Text = objTBLFUND_RETURNX.REJECT_REASON;
                    }
                    TBLSERVICE_LIST objSV_LIST_returnX = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule m_mdlSV_LIST_returnx = new TBLSERVICE_LISTModule();

                    // Overrides the user chosen above. PROCESS "3" shows ORIG_ID, "5" or "6" shows
                    // APPR_ID, and any other value keeps the earlier choice.
                    if (objTBLFUND_RETURNX.PROCESS.ToString() == "3")
                    {
                        txtUser_ID.Text = objTBLFUND_RETURNX.ORIG_ID;
                    }
                    else if (objTBLFUND_RETURNX.PROCESS.ToString() == "5" || objTBLFUND_RETURNX.PROCESS.ToString() == "6")
                    {
                        txtUser_ID.Text = objTBLFUND_RETURNX.APPR_ID;
                    }

                    // The service is looked up by the linked row's TRX_TYPE. If none is found, the
                    // method returns with the radio buttons unchecked.
                    objSV_LIST_returnX = m_mdlSV_LIST_returnx.GetById(objTBLFUND_RETURNX.TRX_TYPE);
                    if (objSV_LIST_returnX == null)
                    {
                        return;
                    }
                    // Compared after ToUpper, so letter case does not matter. LE and HE select
                    // accept and clear and disable the reason. LT and HT select reject and enable
                    // the reason, keeping its text. Any other code leaves both radio buttons
                    // unchecked.
                    switch (objSV_LIST_returnX.SERV_CODE.ToUpper())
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
                        default:
                            break;
                    }
                    
                }
            }
            catch (Exception Err)
            {
                global::CITAD.Common.clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate.prcLoadFund_Return", Err.Message);
                this.MessageBox1.Show("MSG001: " + global::CITAD.Common.clsCommon.fcnGetMessage("MSG001"), global::CITAD.Common.MessageBoxType.Error);
            }
        }
        #endregion


        #region prcResetValueOfControl
        /// <summary>
        /// Returns every displayed control to empty, hides the interbank fieldset, and disables
        /// navigation until the loader decides again. The user field is reset to the login ID, and
        /// the accept/reject pair is unchecked with the reason box enabled.
        /// </summary>
        private void prcResetValueOfControl()
        {
            btnPrevios.Enabled = false;
            btnNext.Enabled = false;
            lblSERV_NAME.Text = "";
            txtServ_Code.Text = "";
            lblcount.Text = "0";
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
            lblRV_Code_Name.Text = "";
            fdsInterbankMarket.Visible = false;
            dtpTRX_Date.Text = "";
            txtTrxType.Text = "";
            lblTrxTypeName.Text = "";
            txtLaiSuat.Text = "";
            txtKyHan.Text = "";
            txtCurrency2.Text = "";
            lblCurrency.Text = "";
            txtValuablePapers.Text = "";
            lblValuablePapers.Text = "";
            txtRV_ACCNT_Org.Text = "";
            txtR_InDirect_CODE_Org.Text = "";
            hidID.Value = "";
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
            // Default user shown when the loaded record supplies no ORIG_ID or APPR_ID. It throws
            // if the session holds no login ID.
            txtUser_ID.Text = Session["gstrLoginID"].ToString();
            lblO_Indirect_Name.Text = "";
            lblR_InDirect_NAME_Org.Text = "";

            rdbAccept.Checked = false;
            rdbReject.Checked = false;
            txtReject_Reason.Text = "";
            txtReject_Reason.Enabled = true;

        }
        #endregion prcResetValueOfControl

        #region fcnConvertDateTime
        /// <summary>
        /// Reorders yyyyMMddHHmmss into dd/MM/yyyy HH:mm:ss and yyyyMMdd into dd/MM/yyyy by
        /// position. For example, "12345678901234" becomes "78/56/1234 90:12:34". An empty string
        /// or any other length gives "".
        /// </summary>
        private string strConvertDateTime(string strDate)
        {

            if (strDate != String.Empty)
            {
                if (strDate.Length == 14)
                {
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4) + " " + strDate.Substring(8, 2) + ":" + strDate.Substring(10, 2) + ":" + strDate.Substring(12, 2);
                }
                else if(strDate.Length == 8)
                {
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4); 
                }
                else
                {
                    return ""; 
                }
            }
            return "";
        }

        #endregion
        #region Culture
        /// <summary>
        /// Picks the culture before controls are built: the session language, or en-US when none is
        /// set. en-US goes through the page's Culture properties, while other names become a
        /// CultureInfo on the current thread. A name .NET does not recognise makes the CultureInfo
        /// constructor throw.
        /// </summary>
        protected override void InitializeCulture()
        {
            string strCulture = "en-US";
            if (Session["gstrLanguage"] != null)
            {
                strCulture = (string)Session["gstrLanguage"];
            }
            if (strCulture == "en-US")
            {
                this.Culture = strCulture;
                this.UICulture = strCulture;
            }
            else
            {
                System.Globalization.CultureInfo objCulture = new System.Globalization.CultureInfo(strCulture);
                System.Threading.Thread.CurrentThread.CurrentCulture = objCulture;
                System.Threading.Thread.CurrentThread.CurrentUICulture = objCulture;
            }
            // The base implementation is called last, after the culture has been chosen.
            base.InitializeCulture();
        }
        #endregion
        #endregion Nonevent Function	
    }
}
