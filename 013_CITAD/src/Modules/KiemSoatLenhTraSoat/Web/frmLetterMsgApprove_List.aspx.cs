/*
 * Lists outgoing letter messages (TBLLETTER_MSG rows), each joined to its original transaction,
 * for the current institution. The list can be filtered by status, relation-number prefix,
 * receiving-bank code prefix, date and key prefix, and the user can open selected rows or approve
 * them in bulk. Page_PreLoad checks menu access and Page_Load reads the e-signature switch; the
 * first request sets default filters and loads the status list and grid. Later postbacks come
 * through the menu, paging and sorting handlers, and each of them rebuilds the grid through
 * subGetTrxList. Selected keys go to the detail page through a CITADSession store, and bulk
 * approval passes each checked row's key, MAC and signed content to clsApproveTransaction.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using System.Threading;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data.OleDb;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Web;
using CITAD.Modules.TaoLenhTraSoat;

namespace CITAD.Modules.KiemSoatLenhTraSoat.Web
{
    /// <summary>
    /// Page code-behind whose protected fields are the controls declared in the page markup;
    /// private fields are rebuilt on every request, so anything that must survive a postback is
    /// kept in ViewState, Session or the CITADSession store.
    /// </summary>
    public class frmLetterMsgApprove_List : System.Web.UI.Page
    {
        /// <summary>
        /// Positions of the approve and detail items in Menu1.Items; subGetTrxList and the e-sign
        /// methods enable, disable or redirect those items by these indexes.
        /// </summary>
        const int MENUITEM_APPROVE = 1;
        const int MENUITEM_DETAIL = 2;
        //ESIGN
        const int COL_ESIGN_MESSAGE = 9;
        const int COL_ESIGN_CONTENT = 10;       

        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Menu Menu1;
        protected System.Web.UI.WebControls.Label lblSerialNo;
        protected System.Web.UI.WebControls.TextBox txtSerialNo;
        protected System.Web.UI.WebControls.Label lblReceiveBank;
        protected System.Web.UI.WebControls.TextBox txtBankB;
        protected System.Web.UI.WebControls.Label lblTrxStatus;
        protected System.Web.UI.WebControls.DropDownList cboTrxStatus;
        protected System.Web.UI.WebControls.Label lblTrxType;
        protected System.Web.UI.WebControls.RadioButton rdbLV;
        protected System.Web.UI.WebControls.RadioButton rdbHV;
        protected System.Web.UI.WebControls.RadioButton rdbAll;
        protected System.Web.UI.WebControls.CheckBox chkTRX_Date;
        protected System.Web.UI.WebControls.TextBox dtpTRX_Date;
        protected System.Web.UI.WebControls.ImageButton imgCalendar;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender5;
        protected AjaxControlToolkit.MaskedEditValidator MaskedEditValidator5;
        protected System.Web.UI.WebControls.Label lblTongSo;
        protected System.Web.UI.WebControls.Label lblCount;
        protected System.Web.UI.WebControls.GridView grvTrxList;
        protected CITAD.Controls.MessageBox MessageBox1;

        /// <summary>
        /// Set on every Page_Load from the environment control "USE_ESIGN" being "1"; read by
        /// subGetTrxList and subApprove to decide whether signing data is prepared and whether a
        /// certificate ID is added.
        /// </summary>
        private bool USE_ESIGN;
        
        /// <summary>
        /// Cell indexes used in grvTrxList_RowDataBound, numbered in order from 0: SO_THU_TU = 1,
        /// LOAI_DICH_VU = 4, COL_DEBIT_CREDIT = 5, SO_TIEN = 6, TINH_TRANG = 7. The row number is
        /// written to Cells[1] directly, which is the same position as SO_THU_TU.
        /// </summary>
        private enum eColGridLM : int 
        {
            CHON = 0
            , SO_THU_TU
            , SO_BUT_TOAN
            , SO_DIEN_TRA_SOAT
            , LOAI_DICH_VU
            , COL_DEBIT_CREDIT
            , SO_TIEN
            , TINH_TRANG
            , NGAN_HANG_NHAN
        }
        /// <summary>
        /// Loads single letter messages by key for row binding, e-sign preparation and auditing.
        /// </summary>
        private TBLLETTER_MSGModule m_mdlTBLLETTER_MSG = new TBLLETTER_MSGModule();
        private TBLTRANSACTIONMSG_ORGModule mdlTransactionMsgOrg= new TBLTRANSACTIONMSG_ORGModule();
        private CITADSession m_objCITADSession;
        private NHibernate.ITransaction stran;

        /// <summary>
        /// Session use NHibernate
        /// </summary>
        private NHibernate.ISession NHibernateSession
        {
            // Each access asks the session manager singleton for its session; nothing is cached in
            // this page.
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }

        /// <summary>
        /// Relative URL used by grvTrxList_SelectedIndexChanged; subOpen redirects with an
        /// application-rooted path instead.
        /// </summary>
        private string _strDetailForm = "frmLetterMsgApprove.aspx";
        /// <summary>
        /// Keeps the date box in step with the checkbox. When checked, the box is reset to the
        /// institution's working date from Application["gstrCI_Date"] in the dd/MM/yyyy form that
        /// subGetTrxList parses. When unchecked, the text is cleared, so subGetTrxList adds no date
        /// condition.
        /// </summary>
        private void fcnSetCheckBoxTRX_Date()
        {
            if (this.chkTRX_Date.Checked)
            {
                this.dtpTRX_Date.Enabled = true;
                this.CalendarExtender1.Enabled = true;
                this.MaskedEditExtender5.Enabled = true;
                this.dtpTRX_Date.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                this.dtpTRX_Date.Focus();
            }
            else
            {
                this.dtpTRX_Date.Text = "";
                this.dtpTRX_Date.Enabled = false;
                this.CalendarExtender1.Enabled = false;
                this.MaskedEditExtender5.Enabled = false;
            }
        }
        /// <summary>
        /// Returns true only when there is no TBLTRX_LOCK row for the key, the stored MAC verifies
        /// against key, status and process, and the status is approvable. All three checks run even
        /// after one has failed. If PROCESS has no value, reading .Value throws
        /// InvalidOperationException.
        /// </summary>
        private bool fcnCheckApprove(TBLLETTER_MSG i_objLetterMsg)
        {
            
            bool blnResult = true;
            string msgKey = i_objLetterMsg.ID;
            TBLTRX_LOCKModule mdlTBLTRX_LOCK = new TBLTRX_LOCKModule();
            // Any lock row with this key makes the message unapprovable, however many rows there
            // are.
            IList drLock = mdlTBLTRX_LOCK.GetByQueryString("FROM TBLTRX_LOCK WHERE MSG_KEY = '" + msgKey + "'");
            if (drLock.Count > 0)
            {
                blnResult = false;
            }

            // Check Valid MAC
            bool blnValid = clsCommon.fcnCheckMAC(msgKey, i_objLetterMsg.TRX_STATUS, (int)i_objLetterMsg.PROCESS.Value, i_objLetterMsg.MAC);
            if (!blnValid)
            {
                blnResult = false;
            }
            bool blnApproval = clsCommon.fcnIsApproval(i_objLetterMsg.TRX_STATUS);
            if (!blnApproval)
            {
                blnResult = false;
            }
            return blnResult;
        }
        /// <summary>
        /// Maps the status dropdown value to a WHERE fragment that subGetTrxList joins with " AND
        /// ". STMSG15, and any value not listed, yields an empty string, so no status condition is
        /// added.
        /// </summary>
        private string fcnGetTRX_STATUS(string i_strMsg)
        {
            string result = "";
            switch (i_strMsg)
            {
                case "STMSG15":
                    break;
                case "STMSG2":
                    result = " TBLLETTER_MSG.PROCESS = 3";
                    break;
                case "STMSG4":
                   result = " TBLLETTER_MSG.PROCESS = 5";
                    break;
                case "STMSG5":
                    result = " TBLLETTER_MSG.PROCESS = 6";
                    break;
                case "STMSG7":
                    result = " TBLLETTER_MSG.PROCESS = 9";
                    break;
                case "STMSG8":
                   // Unlike the other entries, this one filters on the response code ending in 000
                   // rather than on PROCESS.
                   result = " TBLLETTER_MSG.RESPONSE_CODE LIKE '%000'";
                    break;

            }
            return result;
        }
        /// <summary>
        /// Binds the status dropdown from a fixed list of key and localized text. With no explicit
        /// selection the first item, STMSG2, is selected, so the first load filters on PROCESS = 3,
        /// which is the only status under which subGetTrxList can enable the approve item.
        /// </summary>
        private void subLoadCboTrx_Status()
        {
            try
            {
                //Fill Tình trạng
                ArrayList arrAccount = new ArrayList();
                arrAccount.Add(new cboTrangThai("STMSG2", clsCommon.fcnGetMessage("STMSG2")));
                arrAccount.Add(new cboTrangThai("STMSG4", clsCommon.fcnGetMessage("STMSG4")));
                arrAccount.Add(new cboTrangThai("STMSG5", clsCommon.fcnGetMessage("STMSG5")));
                arrAccount.Add(new cboTrangThai("STMSG7", clsCommon.fcnGetMessage("STMSG7")));
                arrAccount.Add(new cboTrangThai("STMSG8", clsCommon.fcnGetMessage("STMSG8")));
                arrAccount.Add(new cboTrangThai("STMSG15", clsCommon.fcnGetMessage("STMSG15")));
                cboTrxStatus.DataSource = arrAccount;
                cboTrxStatus.DataTextField = "strMsgContent";
                cboTrxStatus.DataValueField = "strMsgID";
                cboTrxStatus.DataBind();
            }
            catch (Exception ex)
            {
                // The error is logged and then thrown again to the caller, Page_Load, which does
                // not catch it.
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove_List.subLoadCboTrx_Status", ex.Message);
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Builds the filtered SQL, runs it, binds the grid at the given page and enables the menu
        /// items according to the result. Any exception is only logged, so the grid, count and menu
        /// keep whatever state they had before.
        /// </summary>
        private void subGetTrxList(int intPageIndex)
        {
            try
            {
                DateTime dteCheckDate;
                // Non-empty text must match exactly two-digit day, two-digit month and four-digit
                // year; a mismatch shows VMSG20 and returns before any query, while empty text
                // passes.
                if (dtpTRX_Date.Text.Trim() != "" && !DateTime.TryParseExact(dtpTRX_Date.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out dteCheckDate))
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), CITAD.Common.MessageBoxType.Warning);
                    return;
                }
                string strO_CI_ID;
                string strTRX_STATUS;
                string strSerial_No;
                string strQueryString;
                string strCNQueryString;
                string strBNQueryString;
                string strDateQueryString;
                string strTRX_STATUS_TYPE_QueryString;
                string strMSG_KEY_QueryString;
                strO_CI_ID = Application["gstrCI_ID"].ToString();
                // SelectedItem is the dropdown's chosen entry; its value is one of the STMSG keys
                // bound in subLoadCboTrx_Status.
                strTRX_STATUS = cboTrxStatus.SelectedItem.Value;
                strSerial_No = txtSerialNo.Text.Trim();
                // Joins each letter to its original transaction on type, date, sending institution
                // and serial number, and to TBLCI_LIST for the receiving bank code. The aliases
                // ID, MAC, TRANS_MSG_KEY and AMOUNT are read back by name in row binding and in
                // the menu handlers.
                strQueryString = "SELECT TBLTRANSACTIONMSG_ORG.MSG_KEY AS TRANS_MSG_KEY,TBLLETTER_MSG.MSG_KEY AS ID, TBLLETTER_MSG.MAC MAC, TBLTRANSACTIONMSG_ORG.RELATION_NO AS RELATION_NO, TBLLETTER_MSG.SERIAL_NO AS SERIAL_NO,";
                strQueryString += " TBLTRANSACTIONMSG_ORG.AMOUNT AS AMOUNT, TBLLETTER_MSG.TRX_STATUS AS TRX_STATUS, TBLCI_LIST.CI_CODE AS CI_CODE";
                strQueryString += " FROM TBLLETTER_MSG INNER JOIN";
                strQueryString += " TBLTRANSACTIONMSG_ORG ON TBLLETTER_MSG.TRX_TYPE_ORG = TBLTRANSACTIONMSG_ORG.TRX_TYPE AND";
                strQueryString += " TBLLETTER_MSG.TRX_DATE_ORG = TBLTRANSACTIONMSG_ORG.TRX_DATE AND";
                strQueryString += " TBLLETTER_MSG.O_CI_ID_ORG = TBLTRANSACTIONMSG_ORG.O_CI_ID AND";
                strQueryString += " TBLLETTER_MSG.SERIAL_NO_ORG = TBLTRANSACTIONMSG_ORG.SERIAL_NO INNER JOIN";
                strQueryString += " TBLCI_LIST ON TBLLETTER_MSG.R_CI_ID = TBLCI_LIST.CI_ID";

                strTRX_STATUS_TYPE_QueryString = "";
                strCNQueryString = "";
                strBNQueryString = "";
                strDateQueryString = "";
                strMSG_KEY_QueryString = "";

                if (fcnGetTRX_STATUS(strTRX_STATUS).ToString().Length > 0)
                {
                    strTRX_STATUS_TYPE_QueryString = fcnGetTRX_STATUS(strTRX_STATUS).ToString();
                }

                if (strSerial_No.Length > 0)
                {
                    // Prefix match on the original transaction's relation number; single quotes
                    // are doubled for the SQL literal, so input AB'C becomes 'AB''C%'.
                    strCNQueryString = " TBLTRANSACTIONMSG_ORG.RELATION_NO LIKE '" + strSerial_No.Replace("'", "''") + "%'";
                }

                if (txtBankB.Text.Trim().Length > 0)
                {
                    string strReceiveCI_Code;
                    strReceiveCI_Code = txtBankB.Text.Trim();
                    if (strReceiveCI_Code.Length > 0)
                    {
                        // Matches the letter's receiving institution against every institution
                        // whose code starts with the typed text.
                        strBNQueryString = " TBLLETTER_MSG.R_CI_ID IN (SELECT CI_ID FROM TBLCI_LIST WHERE CI_CODE LIKE '" + strReceiveCI_Code.Replace("'", "''") + "%')";
                    }
                }
                if (chkTRX_Date.Checked == true && dtpTRX_Date.Text.Trim().Length > 0)
                {
                    string strTrxDate;
                    // Reorders dd/MM/yyyy into yyyyMMdd by slicing: characters 6–9 give the year,
                    // 3–4 the month and 0–1 the day. The earlier exact parse guarantees ten
                    // characters. LIKE with a trailing % also matches stored values that start
                    // with this date and continue further.
                    strTrxDate = dtpTRX_Date.Text.Substring(6, 4) + dtpTRX_Date.Text.Substring(3, 2) + dtpTRX_Date.Text.Substring(0, 2);
                    strDateQueryString = " TBLLETTER_MSG.TRX_DATE LIKE '" + strTrxDate + "%'";
                }
                //ESIGN
                if (rdbHV.Checked == true)
                {
                    // The radio buttons are tested in turn, so the last checked one decides;
                    // rdbAll clears the key condition.
                    strMSG_KEY_QueryString = " TBLLETTER_MSG.MSG_KEY LIKE 'HM%'";
                }
                if (rdbLV.Checked == true)
                {
                    strMSG_KEY_QueryString = " TBLLETTER_MSG.MSG_KEY LIKE 'LM%'";
                }
                if (rdbAll.Checked == true)
                {
                    strMSG_KEY_QueryString = "";
                }
                fcnGetTrx_TypeIsAccess();
                string strQueryStringPortType ="";                
                // This WHERE clause must come first, because every later condition is appended
                // with " AND ". It limits results to the transaction types the login may use under
                // this menu.
                strQueryStringPortType = " WHERE TBLLETTER_MSG.TRX_TYPE IN (" + clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.KiemSoatLenhTraSoat) + ")";                
                strQueryString += strQueryStringPortType;

                if (strTRX_STATUS_TYPE_QueryString.Length > 0)
                {
                    strQueryString = strQueryString + " AND " + strTRX_STATUS_TYPE_QueryString;
                }
                if (strCNQueryString.Length > 0)
                {
                    strQueryString = strQueryString + " AND " + strCNQueryString;
                }
                if (strBNQueryString.Length > 0)
                {
                    strQueryString = strQueryString + " AND " + strBNQueryString;
                }
                if (strDateQueryString.Length > 0)
                {
                    strQueryString = strQueryString + " AND " + strDateQueryString;
                }
                //ESIGN - LM
                if (strMSG_KEY_QueryString.Length > 0)
                {
                    strQueryString = strQueryString + " AND " + strMSG_KEY_QueryString;
                }
                // Always restricts results to messages sent by this institution; the ID from
                // Application is appended without quotes.
                strQueryString = strQueryString + " AND TBLLETTER_MSG.O_CI_ID =" + strO_CI_ID;
                clsDAL objDAL = new clsDAL();
                // Reads the sort column and direction that grvTrxList_Sorting stored in ViewState;
                // an empty string leaves the database's own order.
                string strSort = CitadSortGrid.OrderString(objDAL.DataBaseType, ViewState);
                if (strSort != "")
                {
                    //strSort format: [columnname] ASC
                    strQueryString = strQueryString + " ORDER BY " + strSort;
                }
                DataSet objDataSet;
                objDataSet = objDAL.fcnExecQuery(strQueryString);
                grvTrxList.DataSource = objDataSet.Tables[0];
                // The page index is set before DataBind so that binding renders the requested
                // page; RowDataBound runs during this call.
                grvTrxList.PageIndex = intPageIndex;
                grvTrxList.DataBind();
                //20080416 - disable approve multi - 5
                bool approvMulti=false;
                // The approve item is enabled only when rows exist, the status filter is STMSG2
                // and the environment control APPROVE_MULTI_TRX is "1".
                if(clsCommon.fcnGetENVControl("APPROVE_MULTI_TRX")=="1")
                {
                    approvMulti=true;
                } 
                if (objDataSet.Tables[0].Rows.Count > 0)
                {
                    if (strTRX_STATUS == "STMSG2"
                        && approvMulti != false)
                    {
                        this.Menu1.Items[MENUITEM_APPROVE].Enabled = true;
                        
                        //ESIGN
                        if (USE_ESIGN)
                            fcnInitESIGN_MESSAGE();
                    }
                    else
                        this.Menu1.Items[MENUITEM_APPROVE].Enabled = false;

                    this.Menu1.Items[MENUITEM_DETAIL].Enabled = true;
                }
                else
                {
                    this.Menu1.Items[MENUITEM_DETAIL].Enabled = false;
                    this.Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                }
                //for count number of record
                this.lblCount.Text = objDataSet.Tables[0].Rows.Count.ToString();
                this.ScriptManager1.SetFocus(txtSerialNo);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove_List.subGetTrxList", ex.Message);
            }
        }
        /// <summary>
        /// Converts the login's accessible transaction types into service IDs. It reads the
        /// matching services, takes the upper-cased first letter of each SERV_CODE plus "M" as a
        /// distinct quoted list, loads the services with those codes and returns their IDs quoted
        /// and comma-separated. For example, codes ab, Ac and xy give 'AM','XM'. Any empty stage
        /// returns "''".
        /// </summary>
        private string fcnGetTrx_TypeIsAccess()
        {
            string bg = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.KiemSoatLenhTraSoat);
            if ((bg != null) && (bg != ""))
            {
                TBLSERVICE_LISTModule mdlTrx_Type = new TBLSERVICE_LISTModule();
                IList listTrxType_bg = mdlTrx_Type.GetByQueryString("FROM TBLSERVICE_LIST WHERE TRX_TYPE IN (" + bg + ")");

                string msg = "";
                foreach (TBLSERVICE_LIST obj_TBLSERVICE_LIST in listTrxType_bg)
                {
                    if (msg == "")
                    {
                        msg = "'" + obj_TBLSERVICE_LIST.SERV_CODE.Substring(0, 1).ToUpper() + "M'";
                    }
                    else
                    {
                        string abc = "'" + obj_TBLSERVICE_LIST.SERV_CODE.Substring(0, 1).ToUpper() + "M'";
                        // De-duplicates by searching the list built so far for the quoted token,
                        // so a letter already present is not added twice.
                        if (msg.IndexOf(abc) < 0)
                        {
                            msg = msg + "," + "'" + obj_TBLSERVICE_LIST.SERV_CODE.Substring(0, 1).ToUpper() + "M'";
                        }
                    }

                }



                if (msg == "")
                {
                    return "''";
                }

                listTrxType_bg = mdlTrx_Type.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE IN(" + msg + ")");

                string strConvert =  "";
                foreach (TBLSERVICE_LIST obj_TBLSERVICE_LIST in listTrxType_bg)
                {
                    // Each ID is prefixed with a comma, and the leading one is removed by
                    // Substring(1) on return.
                    strConvert = strConvert + ",'" + obj_TBLSERVICE_LIST.ID + "'";
                }

                if (strConvert != "")
                {
                    return strConvert.Substring(1);
                }

                return "''";

            }
            return "''";
        }
        /// <summary>
        /// Replaces the contents of the shared session store with the key of every checked row. It
        /// warns with MORG114 when none is checked; otherwise it redirects to the detail page with
        /// endResponse false, so the current request finishes normally.
        /// </summary>
        private void subOpen()
        {
            m_objCITADSession.Clear();
            int intCount = 0;
            string strData;
            foreach (GridViewRow objItem in grvTrxList.Rows)
            {
                // Each row template must contain an HTML input checkbox named chkOne; the cast
                // fails on a row without it.
                if (((HtmlInputCheckBox)(objItem.FindControl("chkOne"))).Checked == true)
                {
                    intCount = intCount + 1;
                    strData = grvTrxList.DataKeys[objItem.RowIndex]["ID"].ToString();
                    m_objCITADSession.Add(strData);
                }
            }
            if (intCount == 0)
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), CITAD.Common.MessageBoxType.Warning);
                return;
            }
            Response.Redirect("~/Modules/KiemSoatLenhTraSoat/frmLetterMsgApprove.aspx", false);

        }
        /// <summary>
        /// An exception is logged and adds Trxmsg4 to the error list; items processed before it
        /// keep their result.
        /// </summary>
        private void subApprove(ArrayList arrMsgKey, ArrayList arrOldMac, ArrayList arrESIGN, out ArrayList listRelation_No)
        {
            listRelation_No = new ArrayList();
            try
            {
                // The three lists are read by the same index, so they must have equal length and
                // matching order, as Menu1_MenuItemClick builds them. Each failed key adds its
                // message to listRelation_No.
                string strESIGN_APP_ID = "";
                // The signer ID comes from the login's certificate record and is appended to every
                // signature string; when e-sign is off it stays empty.
                if (USE_ESIGN)
                    strESIGN_APP_ID = ((TBLCERT_INFO)clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(),Application["gstrCI_ID"].ToString())).ID;

                clsApproveTransaction objApproveTrans = new clsApproveTransaction();
                string strMessage = "";
                for (int i = 0; i < arrMsgKey.Count; i++)
                {
                    string strESIGN = arrESIGN[i].ToString();
                    // Signature string = the row's hidden content + the CI date + the current time
                    // as HHmmss + the certificate ID.
                    strESIGN = strESIGN + Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss")+ strESIGN_APP_ID;
                    //ESIGN
                    if (!objApproveTrans.fcnApproveLetterMsg(arrMsgKey[i].ToString(), arrOldMac[i].ToString(), (string)Session["gstrLoginID"], (string)Application["gstrCI_Date"], strESIGN, out strMessage))
                    {
                        listRelation_No.Add(strMessage);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove_List.subApprove", ex.Message);
                listRelation_No.Add(clsCommon.fcnGetMessage("Trxmsg4"));
            }
        }
        /// <summary>
        /// Counts the checked rows and shows the MORG114 warning when there are none; it changes no
        /// data.
        /// </summary>
        private void subApprove()
        {
            try
            {
                int intCount = 0;
                foreach (GridViewRow objItem in grvTrxList.Rows)
                {
                    if (((HtmlInputCheckBox)(objItem.FindControl("chkOne"))).Checked == true)
                    {
                        intCount = intCount + 1;
                    }
                }
                if (intCount == 0)
                {
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);
                    return;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove_List.subApprove", ex.Message);
            }
        }
        /// <summary>
        /// Writes an audit record from the message's current stored state with the supplied text;
        /// errors are logged and then thrown again.
        /// </summary>
        private void subSaveTransactionMsg_Audit(string i_strMsg_Key, string i_strMessage)
        {
            try
            {
                TBLLETTER_MSG objLetterMsg = m_mdlTBLLETTER_MSG.GetById(i_strMsg_Key);
                string trxDate = Application["gstrCI_Date"].ToString();
                clsCommon.fcnAudit(i_strMsg_Key, objLetterMsg.O_CI_ID.Value, Session["gstrLoginID"].ToString(), 4, trxDate, objLetterMsg.TRX_STATUS, objLetterMsg.MAC, i_strMessage, objLetterMsg.MSG_REASON, "F", 3, objLetterMsg.SERIAL_NO, objLetterMsg.TRX_DATE, objLetterMsg.TRX_TYPE);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove_List.subSaveTransactionMsg_Audit", ex.Message);
                throw;
            }
        }
        protected void Page_Load(object sender, EventArgs e)
        {
            //ESIGN
            USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";

            // The store that subOpen and row selection fill before redirecting.
            m_objCITADSession = new CITADSession("KiemSoatLenhTraSoat");
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (!this.Page.IsPostBack)
            {
                //ESIGN
                if (USE_ESIGN)
                    fcnInitESIGN_FUNCTION();

                //Set Grid-Size
                string strGirdsize = clsCommon.fcnGetENVControl("GRID_SIZE");
                // An empty GRID_SIZE gives 10 rows per page; a non-numeric value makes int.Parse
                // throw.
                if (strGirdsize == "")
                {
                    grvTrxList.PageSize = 10;
                }
                else
                {
                    grvTrxList.PageSize = int.Parse(strGirdsize);
                }
                this.rdbHV.Checked = false;
                this.rdbLV.Checked = false;
                this.rdbAll.Checked = true;
                // The date filter starts on, with the working date filled in, so the first list
                // covers only that date.
                this.chkTRX_Date.Checked = true;
                this.dtpTRX_Date.Enabled = true;
                this.dtpTRX_Date.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                subLoadCboTrx_Status();
                subGetTrxList(0);
                txtSerialNo.Focus();
            }
        }
        /// <summary>
        /// Sends users without access to menu 36 back to the default page. The access list is
        /// wrapped in commas so that only whole entries match: "136,2" becomes ",136,2,", which
        /// does not contain ",36,". Any exception, such as a missing session login, also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                int menuID = 36;
                string strPermitedMenu = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strPermitedMenu.Contains("," + menuID + ","))
                    Response.Redirect("~/Default.aspx");
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }
        }
        protected void chkTRX_Date_CheckedChanged(object sender, EventArgs e)
        {
            fcnSetCheckBoxTRX_Date();
        }
        /// <summary>
        /// Requeries at the new page; the sort stored in ViewState still applies.
        /// </summary>
        protected void grvTrxList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            subGetTrxList(e.NewPageIndex);
        }
        /// <summary>
        /// Fills the computed cells of each data row. Every row also costs two lookups by key, one
        /// for the status text and one to load the message for fcnCheckApprove.
        /// </summary>
        protected void grvTrxList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // RowIndex counts within the current page, so numbering restarts at 1 on every
                    // page.
                    int AA = e.Row.RowIndex + 1;
                    e.Row.Cells[1].Text = AA.ToString();
                    // The first two characters of the key decide, through fcnIsHighService, which
                    // category label (2 or 1) is shown.
                    string cSPWF = DataBinder.Eval(e.Row.DataItem, "ID").ToString().Substring(0, 2);
                    if (clsCommon.fcnIsHighService(cSPWF))
                    {
                        e.Row.Cells[(int)eColGridLM.LOAI_DICH_VU].Text = clsCommon.fcnGetCATEGORISE(2);
                    }
                    else
                    {
                        e.Row.Cells[(int)eColGridLM.LOAI_DICH_VU].Text = clsCommon.fcnGetCATEGORISE(1);
                    }
                    //--First 2 char = HP or PA or PN: Call fcnGetMessage('Trxmsg56')
                    //--Otherwise: Call fcnGetMessage('Trxmsg57')  
                    string sOrgRelCd = DataBinder.Eval(e.Row.DataItem, "TRANS_MSG_KEY").ToString().Substring(0, 2);
                    e.Row.Cells[(int)eColGridLM.COL_DEBIT_CREDIT].Text = clsCommon.fcnGetMessage("PA,HP,PN".Contains(sOrgRelCd) ? "Trxmsg56" : "Trxmsg57");

                    e.Row.Cells[(int)eColGridLM.SO_TIEN].Text = clsCommon.fcnFomatAmount(DataBinder.Eval(e.Row.DataItem, "AMOUNT"));
                    string strStatus = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLLETTER_MSG");
                    e.Row.Cells[(int)eColGridLM.TINH_TRANG].Text = strStatus;
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                    //add attribute to grid
                    e.Row.Attributes.Add("ID", DataBinder.Eval(e.Row.DataItem, "ID").ToString());

                    // A row that fails fcnCheckApprove gets an empty hidden sign field.
                    // fcnInitESIGN_MESSAGE fills only rows that pass, so a blank field marks a row
                    // that cannot be signed. The template must contain hidESIGN_MESSAGE or the
                    // lookup returns null.
                    TBLLETTER_MSG objLetterMsg = m_mdlTBLLETTER_MSG.GetById(DataBinder.Eval(e.Row.DataItem, "ID").ToString());
                    if (!this.fcnCheckApprove(objLetterMsg))
                    {
                        ((HiddenField)e.Row.FindControl("hidESIGN_MESSAGE")).Value = "";
                    }

                }
            }
            catch (Exception ex)
            {
                // Only the message is carried on, and the exception propagates out of DataBind to
                // subGetTrxList, which logs it.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Stores only the selected row's key and redirects to the page-relative detail form; an
        /// error is logged and shows MSG001.
        /// </summary>
        protected void grvTrxList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                m_objCITADSession.Clear();
                m_objCITADSession.Add(grvTrxList.SelectedDataKey["ID"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhTraSoat.frmLetterMsgApprove_List.aspx.grvListTrx_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }
        }
        /// <summary>
        /// Dispatches on the menu item value. An item given a NavigateUrl renders as a link and
        /// does not post back here.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "mnuClose":
                    Response.Redirect("~/Default.aspx", false);
                    break;
                case "mnuOpen":
                    subOpen();
                    break;
                case "mnuApprove":
                     // The three lists are filled in row order from the same checked rows, keeping
                     // the index pairing subApprove relies on.
                     ArrayList arrMsgKey = new ArrayList();
                     ArrayList arrOldMAC = new ArrayList();
                     ArrayList arrESIGN = new ArrayList();
                     foreach (GridViewRow objItem in grvTrxList.Rows)
                      {
                          if (((HtmlInputCheckBox)(objItem.FindControl("chkOne"))).Checked == true)
                          {
                              arrMsgKey.Add(grvTrxList.DataKeys[objItem.RowIndex]["ID"].ToString());
                              arrOldMAC.Add(grvTrxList.DataKeys[objItem.RowIndex]["MAC"].ToString());
                              // The hidden field holds whatever value was posted back for that
                              // row.
                              arrESIGN.Add( ((HiddenField)objItem.FindControl("hidESIGN_CONTENT")).Value);
                          }
                      }
                      if (arrMsgKey.Count > 0)
                      {
                          ArrayList lstError;
                          subApprove(arrMsgKey, arrOldMAC,arrESIGN, out lstError);
                          // Any failure shows MORG40 with the list of messages; otherwise MORG41
                          // confirms success.
                          if (lstError.Count > 0)
                              MessageBox1.Show("MORG40: " + clsCommon.fcnGetMessage("MORG40"), lstError);
                          else                              
                              MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), MessageBoxType.Info);
                      }
                      else                      
                          MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);
                  

                    // The grid is reloaded from the first page whatever the outcome.
                    subGetTrxList(0);
                    break;
                case "mnuQuery":
                    subGetTrxList(0);
                    break;
            }
        }
        /// <summary>
        /// Applies the session language to the thread's culture before controls load, which affects
        /// formatting and parsing on this request. An unknown culture name throws, and the
        /// exception is thrown again with its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string culture = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(culture);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        //ESIGN
        private void fcnInitESIGN_MESSAGE()
        {
            // Compares as text, so the int 1 stored by fcnInitESIGN_FUNCTION on the first load
            // matches "1". Any other value disables the approve item and leaves the hidden fields
            // untouched.
            if (Session["ESIGN_IS_APPROVE"].ToString() != "1")
            {
                Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                return;
            }
            // Each approvable data row receives the content to be signed, built from its key.
            foreach (GridViewRow gvr in grvTrxList.Rows)
            {
                if (gvr.RowType == DataControlRowType.DataRow
                    && fcnCheckApprove(m_mdlTBLLETTER_MSG.GetById(grvTrxList.DataKeys[gvr.RowIndex]["ID"].ToString())))
                {
                    ((HiddenField)gvr.FindControl("hidESIGN_MESSAGE")).Value =
                        clsCommon.fcnMakeESIGN_CONTENT(grvTrxList.DataKeys[gvr.RowIndex]["ID"].ToString());
                }
            }
        }
        /// <summary>
        /// Works out once per session whether the login may approve with e-signature and caches the
        /// integer result in Session. Codes −1 to −5 each show their own error. Only 1 goes on to
        /// register the signing scripts; other values stop silently.
        /// </summary>
        private void fcnInitESIGN_FUNCTION()
        {
            string strLOGIN_ID = (string)Session["gstrLoginID"];
            string strCI_ID = (string)Application["gstrCI_ID"];
            string strCI_DATE = (string)Application["gstrCI_Date"];
            int res;
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                res = clsCommon.fcnIsApprove_ESIGN(strLOGIN_ID, strCI_ID);
                Session["ESIGN_IS_APPROVE"] = res;
            }
            // The cast expects the boxed int stored above; a value of another type would throw
            // InvalidCastException.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1: MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Error); break;
                case -2: MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Error); break;
                case -3: MessageBox1.Show("MSG271: " + clsCommon.fcnGetMessage("MSG271"), MessageBoxType.Error); break;
                case -4: MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Error); break;
                case -5: MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Error); break;
            }

            if (Session["ESIGN_IS_APPROVE"].ToString() != "1")
                return;
            // Registers the startup script returned by fcnGetIKEY_OBJECT for this request.
            ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));

            // Clicking approve now runs the client function fcnSign instead of posting back
            // through Menu1_MenuItemClick.
            Menu1.Items[MENUITEM_APPROVE].NavigateUrl = "javascript:fcnSign()";
            // Tells the script generator whether the login has service code PV under menu 36.
            bool blnIsGEN_E_MORG = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 36, "PV");

            // The column constants tell the generated script which grid columns hold the message
            // and the signed content.
            string strJAVASCRIPT = clsCommon.fcnRegisterFunctionSIGN_LIST(strLOGIN_ID, strCI_ID, strCI_DATE, COL_ESIGN_MESSAGE, COL_ESIGN_CONTENT, blnIsGEN_E_MORG);
            
            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", strJAVASCRIPT);
        }

        //20081107-Bo sung transaction
        public bool fcnApproveLetterMsg(string strKEY, string strOldMac, string strApp_ID, string strCI_Date, string strESIGN, out string strMessage)
        {
            // Approves one letter inside a transaction. It checks that the message exists
            // (Trxmsg100 if not), that its MAC still equals the one shown, that the MAC verifies
            // with the approval fields, and that the status is approvable. It then updates the
            // status, process, approver, time and signature, and recomputes and stores the MAC.
            // Finally it signs, queues and audits the message and commits. Every failure rolls
            // back and returns false with a message.
            strMessage = "";
            TBLLETTER_MSGModule mdlLetterMsg = new TBLLETTER_MSGModule();
            try
            {
                mdlLetterMsg.BeginTransaction();
                TBLLETTER_MSG objLetterMsg = new TBLLETTER_MSG();
                objLetterMsg = mdlLetterMsg.GetById(strKEY, true);

                if (objLetterMsg == null)
                {
                    strMessage = clsCommon.fcnGetMessage("Trxmsg100");
                    if (mdlLetterMsg.HaveTransaction())
                    {
                        mdlLetterMsg.Rollback();
                    }
                    return false;
                }

                // A differing MAC means the row changed after the list was shown, so approval
                // stops.
                if (objLetterMsg.MAC != strOldMac)
                {
                    strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                    if (mdlLetterMsg.HaveTransaction())
                    {
                        mdlLetterMsg.Rollback();
                    }
                    return false;
                }

                if (clsCommon.fcnCheckMAC(objLetterMsg.ID, objLetterMsg.TRX_STATUS, (int)objLetterMsg.PROCESS.Value, objLetterMsg.MAC, objLetterMsg.APPR_IN_ID, objLetterMsg.APPR_IN_TIME))
                {
                    if (!clsCommon.fcnIsApproval(objLetterMsg.TRX_STATUS))
                    {
                        strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                        if (mdlLetterMsg.HaveTransaction())
                        {
                            mdlLetterMsg.Rollback();
                        }
                        return false;
                    }
                }
                else
                {
                    strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                    if (mdlLetterMsg.HaveTransaction())
                    {
                        mdlLetterMsg.Rollback();
                    }
                    return false;
                }

                string tempStatus = objLetterMsg.TRX_STATUS;
                // Keeps characters 0–2 and 4–14 and sets the fourth to "1". For example,
                // "ABCDEFGHIJKLMNOP" becomes "ABC1EFGHIJKLMNO", dropping anything past 15
                // characters. A status shorter than 15 characters throws and is rolled back by the
                // catch.
                tempStatus = tempStatus.Substring(0, 3) + "1" + tempStatus.Substring(4, 11);
                objLetterMsg.TRX_STATUS = tempStatus;
                objLetterMsg.PROCESS = 5;
                objLetterMsg.APPR_ID = strApp_ID;
                // Approval time is the CI date followed by the current clock time as HHmmss.
                objLetterMsg.APPR_TIME = strCI_Date + DateTime.Now.ToString("HHmmss");                
                if (strESIGN != null)
                    objLetterMsg.E_SIGN = strESIGN;
                // The new fields are flushed before the message text is built from the key. The
                // MAC is then computed over that text with the new status and process and saved in
                // a second update.
                mdlLetterMsg.Update(objLetterMsg);
                mdlLetterMsg.Flush();
                string strMessTemp = clsCommon.fcnMakeMessage(objLetterMsg.ID);
                string strMac = clsCommon.fcnCreateMAC(strMessTemp, objLetterMsg.TRX_STATUS, (int)objLetterMsg.PROCESS.Value, "", "");
                objLetterMsg.MAC = strMac;
                objLetterMsg = mdlLetterMsg.Update(objLetterMsg);
                mdlLetterMsg.Flush();
                // The message is rebuilt after the new MAC is stored; this text is signed, queued
                // for the receiving institution R_CI_ID and written to the audit.
                string strMessage2 = clsCommon.fcnMakeMessage(objLetterMsg.ID);

                clsCommon.CreateE_Sign(strMessage2);

                string receivingtime = strCI_Date + DateTime.Now.ToString("HHmmss");
                clsCommon.fcnPutMessageToQueue("TBLLETTER_MSG", objLetterMsg.ID, strMessage2, receivingtime, objLetterMsg.R_CI_ID.Value);

                clsCommon.fcnAudit(objLetterMsg.ID, objLetterMsg.O_CI_ID.Value, strApp_ID, long.Parse("4"), strCI_Date, objLetterMsg.TRX_STATUS, objLetterMsg.MAC, strMessage2, "", "F", (long)objLetterMsg.PROCESS.Value, objLetterMsg.SERIAL_NO, objLetterMsg.TRX_DATE, objLetterMsg.TRX_TYPE);
                // Commit comes last, so an exception in signing, queuing or auditing reaches the
                // catch and rolls the transaction back.
                mdlLetterMsg.Commit();
                return true;
            }
            catch (Exception)
            {
                strMessage = clsCommon.fcnGetMessage("Trxmsg4");

                if (mdlLetterMsg.HaveTransaction())
                {
                    mdlLetterMsg.Rollback();
                }
                return false;
            }
        }

        /// <summary>
        /// Clicking the column already sorted ascending switches it to descending; otherwise the
        /// grid's own direction is kept. AMOUNT sets _ConvertToNumber so that
        /// CitadSortGrid.OrderString can sort it as a number. The grid is then requeried on the
        /// current page.
        /// </summary>
        protected void grvTrxList_Sorting(object sender, GridViewSortEventArgs e)
        {
            if (e.SortExpression == (string)this.ViewState["_SortExpression"]
                && (SortDirection)this.ViewState["_SortDirection"] == SortDirection.Ascending)
                e.SortDirection = SortDirection.Descending;
            if (e.SortExpression == "AMOUNT")
                this.ViewState["_ConvertToNumber"] = true;
            else
                this.ViewState["_ConvertToNumber"] = false;
            this.ViewState["_SortDirection"] = e.SortDirection;
            this.ViewState["_SortExpression"] = e.SortExpression;
            subGetTrxList(grvTrxList.PageIndex);
        }
    }
}
