/*
 * Serves a web form that creates account balance query records (balance, credit and debit sums,
 * WAIT_ sums, overdraft amount) for the application's current business date, pages through that
 * day's records and deletes the user's own pending ones. A create saves the record, puts a message
 * for it on the message queue and writes an audit row, then commits. The ordered list of record
 * keys is held by m_objCITADSession, a fresh object built on every request in Page_Load. The
 * current key travels across postbacks in hidMsg_Key for navigation and in txtMsg_Key for deletes.
 * Each handler binds a record with subBindindForm and then sets the buttons from its list
 * position, its owner and its PROCESS value.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using CITAD.MaHoa;
using CITAD.Controls;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;

namespace CITAD.Modules.VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi.Web
{
    public class frmINQ_Balance : System.Web.UI.Page
    {
        /// <summary>
        /// The record most recently created or bound in this request. The Next, Previous and create
        /// handlers read its PROCESS to set the Delete button. It is a page field, so it starts
        /// empty on every postback.
        /// </summary>
        private TBLINQ_BALANCE v_tblINQ_BALANCE;
        /// <summary>
        /// Data access module for the inquiry table, shared by the query, the create transaction
        /// and navigation lookups; the delete handlers use their own module instances.
        /// </summary>
        TBLINQ_BALANCEModule v_mdlINQ_BALANCE = new TBLINQ_BALANCEModule();
        /// <summary>
        /// Ordered list of record keys the user can step through. A key's index is the position
        /// that drives Next, Previous and the "n/total" label, and both delete handlers refuse keys
        /// not in this list.
        /// </summary>
        CITADSession m_objCITADSession;
        string strTrxType = "";

        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Label lblO_CI_ID;
        protected System.Web.UI.WebControls.TextBox txtCI_CODE;
        protected System.Web.UI.WebControls.Label lblCI_Name;
        protected System.Web.UI.WebControls.Label lblSerial_No;
        protected System.Web.UI.WebControls.TextBox txtSerial_No;
        protected System.Web.UI.WebControls.Label lblTrx_Date;
        protected System.Web.UI.WebControls.TextBox txtTrx_Date;
        protected System.Web.UI.WebControls.Label lblUser_ID;
        protected System.Web.UI.WebControls.TextBox txtUser_ID;
        protected System.Web.UI.WebControls.Label lblTrx_StatusName;
        protected System.Web.UI.WebControls.TextBox txtTrx_StatusName;
        protected System.Web.UI.WebControls.Label lblBalance_AMT;
        protected System.Web.UI.WebControls.TextBox txtBalance_AMT;
        protected System.Web.UI.WebControls.Label lblCR_SUM;
        protected System.Web.UI.WebControls.TextBox txtCR_SUM;
        protected System.Web.UI.WebControls.Label lblDR_SUM;
        protected System.Web.UI.WebControls.TextBox txtDR_SUM;
        protected System.Web.UI.WebControls.Label lblWAIT_CR_SUM;
        protected System.Web.UI.WebControls.TextBox txtWAIT_CR_SUM;
        protected System.Web.UI.WebControls.Label lblWAIT_DR_SUM;
        protected System.Web.UI.WebControls.TextBox txtWAIT_DR_SUM;
        protected System.Web.UI.WebControls.Label lblOverDraf_AMT;
        protected System.Web.UI.WebControls.TextBox txtOverDraf_AMT;
        /// <summary>
        /// Holds the key of the bound record, written by subBindindForm; both delete handlers take
        /// the key to delete from here.
        /// </summary>
        protected System.Web.UI.WebControls.TextBox txtMsg_Key;
        protected System.Web.UI.WebControls.TextBox txtO_CI_ID;
        protected System.Web.UI.WebControls.Button btnTrxINQ;
        protected System.Web.UI.WebControls.Button btnDelete;
        protected System.Web.UI.WebControls.Button btnPrevious;
        protected System.Web.UI.WebControls.Button btnNext;
        protected System.Web.UI.WebControls.Button btnQuery;
        protected System.Web.UI.WebControls.Button btnClose;
        protected System.Web.UI.WebControls.Label lblShow;
        protected System.Web.UI.WebControls.Label lblTotal;
        /// <summary>
        /// Holds the current key for navigation. Next and Previous find their neighbour from this
        /// value, so every path that binds a record also updates it.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidMsg_Key;
        protected System.Web.UI.WebControls.HiddenField hidConfirmDelete;
        protected System.Web.UI.WebControls.Panel Panel2;
        protected System.Web.UI.WebControls.Label lblConfirmDelete;
        protected System.Web.UI.WebControls.Button btnOKDelete;
        protected System.Web.UI.WebControls.Button btnCancelDelete;
        protected AjaxControlToolkit.ModalPopupExtender ModalPopupExtenderConfirm;
        protected CITAD.Controls.MessageBox MessageBox1;

        #region "User define functions"
        /// <summary>
        /// Sets Next, Previous and Create for a zero-based list position, then writes the position
        /// label. Delete is only ever switched off here, when the shown record's user differs from
        /// the login; switching it on is left to subBindindForm and the handlers. With an empty
        /// list nothing changes.
        /// </summary>
        private void subSetButton(int i_intPos)
        {
            try
            {
                string strLoginID = Session["gstrLoginID"].ToString();
                if (m_objCITADSession.Count > 0)
                {
                    Int32 iTotalRecord = m_objCITADSession.Count;
                    if (i_intPos == 0)
                    {
                        if (iTotalRecord == 0)
                        {
                            btnTrxINQ.Enabled = true; btnDelete.Enabled = false;
                            btnNext.Enabled = false;
                            btnPrevious.Enabled = false;
                        }
                        // Position 0 with one record is both first and last, so both arrows stay
                        // off; with two or more records only Next is on.
                        if (iTotalRecord == 1)
                        {
                            btnTrxINQ.Enabled = true;
                            if (txtUser_ID.Text != strLoginID)
                            {
                                btnDelete.Enabled = false;
                            }
                            btnNext.Enabled = false;
                            btnPrevious.Enabled = false;
                        }
                        else
                        {
                            btnTrxINQ.Enabled = true;
                            if (txtUser_ID.Text != strLoginID)
                            {
                                btnDelete.Enabled = false;
                            }
                            btnNext.Enabled = true;
                            btnPrevious.Enabled = false;
                        }
                    }
                    else if (i_intPos == iTotalRecord - 1)
                    {
                        btnTrxINQ.Enabled = true;
                        if (txtUser_ID.Text != strLoginID)
                        {
                            btnDelete.Enabled = false;
                        }
                        btnNext.Enabled = false;
                        btnPrevious.Enabled = true;
                    }
                    else if (i_intPos != 0 & i_intPos != iTotalRecord - 1)
                    {
                        btnTrxINQ.Enabled = true;
                        if (txtUser_ID.Text != strLoginID)
                        {
                            btnDelete.Enabled = false;
                        }
                        btnNext.Enabled = true;
                        btnPrevious.Enabled = true;
                    }
                    // The label is one-based, so position 1 of 3 shows "2/3".
                    subShowTotal(i_intPos + 1, m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Writes current/total into lblTotal; the delete handlers pass the count twice, giving
        /// e.g. "4/4".
        /// </summary>
        private void subShowTotal(int i_intCurrent, int i_intTotal)
        {
            lblTotal.Text = i_intCurrent.ToString() + "/" + i_intTotal.ToString();
        }

        /// <summary>
        /// Blanks the displayed fields and the name label; the WAIT_ sums, the key box and the
        /// position label keep their values.
        /// </summary>
        private void subClearForm()
        {
            txtCI_CODE.Text = ""; txtSerial_No.Text = ""; txtTrx_Date.Text = "";
            txtUser_ID.Text = ""; txtTrx_StatusName.Text = "";
            txtBalance_AMT.Text = "";
            txtCR_SUM.Text = ""; txtDR_SUM.Text = "";
            txtOverDraf_AMT.Text = "";
            lblCI_Name.Text = "";
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted HQL string literal, e.g.
        /// a'b becomes a''b. Null is returned as is, and string concatenation then adds nothing for
        /// it.
        /// </summary>
        private string fcnEscapeQuote(string i_strValue)
        {
            if (i_strValue == null)
            {
                return i_strValue;
            }
            return i_strValue.Replace("'", "''");
        }

        /// <summary>
        /// Returns the CI_CODE of the first list row whose CI_ID matches, or an empty string when
        /// no row matches.
        /// </summary>
        private string fcnGetCI_Code_ByCI_ID(string sCI_ID)
        {
            string strCI_Code = "";
            TBLCI_LISTModule v_mdlCI_List = new TBLCI_LISTModule();
            IList<TBLCI_LIST> v_TBLCI_LIST = v_mdlCI_List.GetByQueryString("FROM TBLCI_LIST WHERE CI_ID ='" + fcnEscapeQuote(sCI_ID) + "'");
            if (v_TBLCI_LIST.Count > 0)
            {
                strCI_Code = v_TBLCI_LIST[0].CI_CODE.ToString();
            }
            return strCI_Code;
        }

        /// <summary>
        /// Copies one record into the form and sets Delete from its state. CREATE_TIME must hold at
        /// least 14 characters laid out as yyyyMMddHHmmss and is shown as dd/MM/yyyy HH:mm:ss; a
        /// shorter value makes Substring throw.
        /// </summary>
        private void subBindindForm(TBLINQ_BALANCE i_tblINQ_BALANCE)
        {
            txtO_CI_ID.Text = Convert.ToString(i_tblINQ_BALANCE.O_CI_ID);
            txtCI_CODE.Text = fcnGetCI_Code_ByCI_ID(txtO_CI_ID.Text);
            lblCI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(txtO_CI_ID.Text);
            txtSerial_No.Text = i_tblINQ_BALANCE.SERIAL_NO;
            // Characters 6-7 give the day, 4-5 the month and 0-3 the year; the next line takes
            // 8-9, 10-11 and 12-13 as hours, minutes and seconds.
            string strTrxDate = i_tblINQ_BALANCE.CREATE_TIME.Substring(6, 2) + "/" + i_tblINQ_BALANCE.CREATE_TIME.Substring(4, 2) + "/" + i_tblINQ_BALANCE.CREATE_TIME.Substring(0, 4);
            string strTime = i_tblINQ_BALANCE.CREATE_TIME.Substring(8, 2) + ":" + i_tblINQ_BALANCE.CREATE_TIME.Substring(10, 2) + ":" + i_tblINQ_BALANCE.CREATE_TIME.Substring(12, 2);
            txtTrx_Date.Text = strTrxDate + " " + strTime;
            txtUser_ID.Text = i_tblINQ_BALANCE.USER_ID;
            txtTrx_StatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_S_Trx(i_tblINQ_BALANCE.ID, "TBLINQ_BALANCE");

            // Each amount is shown blank when null or empty and otherwise passed through
            // fcnFomatAmount; the same rule repeats for every amount field below.
            if (i_tblINQ_BALANCE.BALANCE_AMT == null || i_tblINQ_BALANCE.BALANCE_AMT.ToString() == "")
            {
                txtBalance_AMT.Text = "";
            }
            else
            {
                txtBalance_AMT.Text = CITAD.Common.clsCommon.fcnFomatAmount(i_tblINQ_BALANCE.BALANCE_AMT);
            }
            if (i_tblINQ_BALANCE.CR_SUM == null || i_tblINQ_BALANCE.CR_SUM.ToString() == "")
            {
                txtCR_SUM.Text = "";
            }
            else
            {
                txtCR_SUM.Text = CITAD.Common.clsCommon.fcnFomatAmount(i_tblINQ_BALANCE.CR_SUM);
            }
            if (i_tblINQ_BALANCE.DR_SUM == null || i_tblINQ_BALANCE.DR_SUM.ToString() == "")
            {
                txtDR_SUM.Text = "";
            }
            else
            {
                txtDR_SUM.Text = CITAD.Common.clsCommon.fcnFomatAmount(i_tblINQ_BALANCE.DR_SUM);
            }
            if (i_tblINQ_BALANCE.OVERDRAF_AMT == null || i_tblINQ_BALANCE.OVERDRAF_AMT.ToString() == "")
            {
                txtOverDraf_AMT.Text = "";
            }
            else
            {
                txtOverDraf_AMT.Text = CITAD.Common.clsCommon.fcnFomatAmount(i_tblINQ_BALANCE.OVERDRAF_AMT);
            }

            // PROCESS 9 always locks Delete. Otherwise Delete is switched on only for the record's
            // own user; for anyone else it keeps its earlier state, which Page_Load set to off.
            Int64 intState = Convert.ToInt64(i_tblINQ_BALANCE.PROCESS);
            if (intState == 9)
            {
                btnDelete.Enabled = false;
            }
            else
            {
                if (Session["gstrLoginID"].ToString() == i_tblINQ_BALANCE.USER_ID)
                {
                    btnDelete.Enabled = true;
                }
            }
            txtMsg_Key.Text = i_tblINQ_BALANCE.ID;
            // strTrxType is a page field and is not kept across postbacks.
            strTrxType = i_tblINQ_BALANCE.TRX_TYPE;
            if (i_tblINQ_BALANCE.WAIT_CR_SUM == null || i_tblINQ_BALANCE.WAIT_CR_SUM.ToString() == "")
            {
                txtWAIT_CR_SUM.Text = "";
            }
            else
            {
                txtWAIT_CR_SUM.Text = CITAD.Common.clsCommon.fcnFomatAmount(i_tblINQ_BALANCE.WAIT_CR_SUM);
            }
            if (i_tblINQ_BALANCE.WAIT_DR_SUM == null || i_tblINQ_BALANCE.WAIT_DR_SUM.ToString() == "")
            {
                txtWAIT_DR_SUM.Text = "";
            }
            else
            {
                txtWAIT_DR_SUM.Text = CITAD.Common.clsCommon.fcnFomatAmount(i_tblINQ_BALANCE.WAIT_DR_SUM);
            }
        }

        /// <summary>
        /// Returns the ID of the first service row whose SERV_CODE matches, or an empty string when
        /// none does. The value becomes TRX_TYPE of new records and, with the key, identifies their
        /// queue entry. The local strTrxType hides the page field of the same name.
        /// </summary>
        private string fcnGetTRX_TYPE_FROM_TBLSERVICE_LIST(string strSERV_CODE)
        {
            string strTrxType = "";
            try
            {
                TBLSERVICE_LISTModule v_mdlSERVICE_LIST = new TBLSERVICE_LISTModule();
                IList<TBLSERVICE_LIST> v_tblSERVICE_LIST = v_mdlSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE = '" + fcnEscapeQuote(strSERV_CODE) + "'");
                if (v_tblSERVICE_LIST.Count > 0)
                {
                    strTrxType = v_tblSERVICE_LIST[0].ID;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return strTrxType;
        }

        /// <summary>
        /// Replaces the key list with every record whose TRX_DATE equals the application date,
        /// newest CREATE_TIME first, and binds the first one at position 0. With no rows it clears
        /// the form and shows the IGB00R3 message.
        /// </summary>
        private void subQuery()
        {
            try
            {
                // Clearing first means a re-query drops keys added earlier in the list, such as
                // those appended by creates.
                m_objCITADSession.Clear();
                string strQuery = "FROM TBLINQ_BALANCE WHERE TRX_DATE='" + fcnEscapeQuote(Application["gstrCI_Date"].ToString()) +
                                  "' ORDER BY CREATE_TIME DESC";
                IList<TBLINQ_BALANCE> v_tblINQ_BALANCE_List = v_mdlINQ_BALANCE.GetByQueryString(strQuery);
                if (v_tblINQ_BALANCE_List.Count > 0)
                {
                    for (int i = 0; i < v_tblINQ_BALANCE_List.Count; i++)
                    {
                        // Keys are added in query order, so index 0 is the newest record.
                        m_objCITADSession.Add(v_tblINQ_BALANCE_List[i].ID.ToString());
                    }
                }
                if (m_objCITADSession.Count > 0)
                {
                    string strMsgKey = m_objCITADSession.Item(0);
                    v_tblINQ_BALANCE = v_mdlINQ_BALANCE.GetById(strMsgKey);
                    subBindindForm(v_tblINQ_BALANCE);
                    hidMsg_Key.Value = strMsgKey;
                    subSetButton(0);
                }
                else
                {
                    subClearForm();
                    MessageBox1.Show("IGB00R3: " + CITAD.Common.clsCommon.fcnGetMessage("IGB00R3"), CITAD.Common.MessageBoxType.Info);
                }

            }
            catch (Exception ex)
            {

            }
        }

        /// <summary>
        /// Creates one record, its queue message and its audit row inside one transaction, then
        /// appends the new key to the end of the list. The caller detects success only by the list
        /// having grown by one.
        /// </summary>
        private void subCreateINQ_Balance()
        {
            v_mdlINQ_BALANCE.BeginTransaction();
            try
            {
                DateTime tranSfer;
                string strDatePath = Application["gstrCI_Date"].ToString();
                System.Globalization.DateTimeFormatInfo dtinfo = new System.Globalization.DateTimeFormatInfo();
                // The timestamp joins the application date with the server's current time of day;
                // ParseExact needs gstrCI_Date to be exactly eight digits in yyyyMMdd form,
                // otherwise a FormatException goes to the catch.
                tranSfer = System.DateTime.ParseExact(strDatePath + System.DateTime.Now.ToString("HHmmss"), "yyyyMMddHHmmss", dtinfo);

                // The key is built from the prefix and characters 2-3 of the four-digit year of
                // that timestamp, i.e. its last two digits.
                string strMsg_Key = CITAD.Common.clsCommon.fcnCreateKey("BI", tranSfer.Year.ToString().Substring(2, 2));
                v_tblINQ_BALANCE = new TBLINQ_BALANCE(strMsg_Key);
                v_tblINQ_BALANCE.MSG_TYPE = "0200";
                v_tblINQ_BALANCE.TRX_TYPE = fcnGetTRX_TYPE_FROM_TBLSERVICE_LIST("BI");
                v_tblINQ_BALANCE.ERR_STATUS = "";
                // SD_TIME and CREATE_TIME read the clock again, so their seconds can differ from
                // those used for tranSfer.
                v_tblINQ_BALANCE.SD_TIME = tranSfer.ToString("yyyyMMdd") + System.DateTime.Now.ToString("HHmmss");
                v_tblINQ_BALANCE.O_CI_ID = Convert.ToInt64(Application["gstrCI_ID"]);
                v_tblINQ_BALANCE.RESPONSE_CODE = "";
                string strTADCode = Application["gstrTAD_Code"].ToString();
                v_tblINQ_BALANCE.SERIAL_NO = CITAD.Common.clsCommon.fcnCreateSerialNo(Application["gstrCI_Date"].ToString(), strTADCode);
                v_tblINQ_BALANCE.TRX_DATE = tranSfer.ToString("yyyyMMdd");
                v_tblINQ_BALANCE.CREATE_TIME = tranSfer.ToString("yyyyMMdd") + System.DateTime.Now.ToString("HHmmss");
                v_tblINQ_BALANCE.USER_ID = Session["gstrLoginID"].ToString();
                v_tblINQ_BALANCE.TRX_STATUS = "110100000000000";
                v_tblINQ_BALANCE.BALANCE_AMT = "";
                v_tblINQ_BALANCE.OVERDRAF_AMT = "";
                v_tblINQ_BALANCE.DR_SUM = "";
                v_tblINQ_BALANCE.CR_SUM = "";
                v_tblINQ_BALANCE.WAIT_DR_SUM = "";
                v_tblINQ_BALANCE.WAIT_CR_SUM = "";
                // New records start with PROCESS 5, the only state the delete handlers accept. The
                // amount fields stay empty and are shown blank by subBindindForm.
                v_tblINQ_BALANCE.PROCESS = 5;

                //---save
                v_mdlINQ_BALANCE.Save(v_tblINQ_BALANCE);

                // Flush sends the pending insert to the database inside the open transaction
                // before the message is built from the record's ID.
                v_mdlINQ_BALANCE.Flush();
                string strMsg = clsCommon.fcnMakeMessage(v_tblINQ_BALANCE.ID);
                string strSending_Time = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                // The queue entry is identified by the record ID and TRX_TYPE; the delete handlers
                // rebuild this pair to remove it.
                clsCommon.fcnPutMessageToQueue("TBLINQ_BALANCE", v_tblINQ_BALANCE.ID, strMsg, strSending_Time);

                string strAudit_Key = v_tblINQ_BALANCE.ID;
                string strReceiving_Date = Application["gstrCI_Date"].ToString();
                string strUserID = Session["gstrLoginID"].ToString();
                string strDesMessageText = "";
                // The creation audit passes 9 as the fourth argument, where the delete audits pass
                // 5.
                clsCommon.fcnAudit(strAudit_Key, v_tblINQ_BALANCE.O_CI_ID.Value, strUserID, 9,
                           strReceiving_Date, v_tblINQ_BALANCE.TRX_STATUS, strDesMessageText, "", "F", "", 5,
                           v_tblINQ_BALANCE.SERIAL_NO, v_tblINQ_BALANCE.TRX_DATE, v_tblINQ_BALANCE.TRX_TYPE);

                v_mdlINQ_BALANCE.Commit();
                // Appended only after Commit succeeds, so a failure leaves the list unchanged.
                m_objCITADSession.Add(strMsg_Key);
            }
            catch (Exception ex)
            {
                // Failures are rolled back, logged and reported; no key is appended, so the caller
                // stops.
                v_mdlINQ_BALANCE.Rollback();
                clsCommon.fcnWriteLogFile("VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi.frmINQ_Balance.subCreateINQ_Balance", ex.Message);
                MessageBox1.Show("MSG001: " + CITAD.Common.clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Warning);
            }
        }

        /// <summary>
        /// Builds the message for v_tblINQ_BALANCE and puts it on the queue under the inquiry table
        /// name, the same steps subCreateINQ_Balance performs inline; the field must already be
        /// set.
        /// </summary>
        private void subCreateMsg_Queue()
        {
            try
            {
                string strMsg = clsCommon.fcnMakeMessage(v_tblINQ_BALANCE.ID);
                string strSending_Time = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                CITAD.Common.clsCommon.fcnPutMessageToQueue("TBLINQ_BALANCE", v_tblINQ_BALANCE.ID, strMsg, strSending_Time);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Writes the creation audit row for v_tblINQ_BALANCE with the same arguments
        /// subCreateINQ_Balance uses inline.
        /// </summary>
        private void subCreateTransMsg_Audit()
        {
            try
            {
                string strMsg_Key = v_tblINQ_BALANCE.ID;
                string strReceiving_Date = Application["gstrCI_Date"].ToString();
                string strUserID = Session["gstrLoginID"].ToString();
                string strDesMessageText = "";
                clsCommon.fcnAudit(strMsg_Key, v_tblINQ_BALANCE.O_CI_ID.Value, strUserID, 9,
                           strReceiving_Date, v_tblINQ_BALANCE.TRX_STATUS, strDesMessageText, "", "F", "", 5,
                           v_tblINQ_BALANCE.SERIAL_NO, v_tblINQ_BALANCE.TRX_DATE, v_tblINQ_BALANCE.TRX_TYPE);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Loads the record by key and writes a delete audit row for it, with 5 as the fourth
        /// argument. Any exception is rethrown as a plain Exception carrying only the message.
        /// </summary>
        private void subCreateTransMsg_Audit_ForDelete(string v_strMsg_Key)
        {
            try
            {
                TBLINQ_BALANCE tblINQ_BALANCE = new TBLINQ_BALANCE();
                tblINQ_BALANCE = v_mdlINQ_BALANCE.GetById(v_strMsg_Key);

                string strReceiving_Date = Application["gstrCI_Date"].ToString();
                string strUserID = Session["gstrLoginID"].ToString();
                string strDesMessageText = "";
                clsCommon.fcnAudit(v_strMsg_Key, tblINQ_BALANCE.O_CI_ID.Value, strUserID, 5,
                           strReceiving_Date, tblINQ_BALANCE.TRX_STATUS, strDesMessageText, "", "F", "", 5,
                           tblINQ_BALANCE.SERIAL_NO, tblINQ_BALANCE.TRX_DATE, tblINQ_BALANCE.TRX_TYPE);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Deletes the record through the shared module, then moves to a neighbour: the previous
        /// key when the deleted one was last in the list, otherwise the next. For keys A, B, C,
        /// deleting C binds B and deleting A binds B. It neither commits nor touches the queue.
        /// </summary>
        private void subDel_INQ_Balance(string v_strMsgKey)
        {
            try
            {
                TBLINQ_BALANCE tblINQ_BALANCE = v_mdlINQ_BALANCE.GetById(v_strMsgKey);
                v_mdlINQ_BALANCE.Delete(tblINQ_BALANCE);
                string strMsg_Key_Next = "";
                if (m_objCITADSession.IndexOf(v_strMsgKey) == m_objCITADSession.Count - 1)
                {
                    strMsg_Key_Next = m_objCITADSession.PreviousItem(v_strMsgKey);
                }
                else
                {
                    strMsg_Key_Next = m_objCITADSession.NextItem(v_strMsgKey);
                }
                // The neighbour is chosen before Remove, since both lookups start from the deleted
                // key's place in the list.
                m_objCITADSession.Remove(v_strMsgKey);
                // With nothing left the form is cleared and IGB00R3 is shown.
                if (m_objCITADSession.Count > 0)
                {
                    if (m_objCITADSession.Contains(strMsg_Key_Next))
                    {
                        v_tblINQ_BALANCE = v_mdlINQ_BALANCE.GetById(strMsg_Key_Next);
                        subBindindForm(v_tblINQ_BALANCE);

                        hidMsg_Key.Value = strMsg_Key_Next;

                        int i_intPos = m_objCITADSession.IndexOf(strMsg_Key_Next);
                        subSetButton(i_intPos);
                    }
                }
                else
                {
                    subClearForm();
                    MessageBox1.Show("IGB00R3: " + CITAD.Common.clsCommon.fcnGetMessage("IGB00R3"), CITAD.Common.MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

        }

        /// <summary>
        /// Loads the queue entry by message key and transaction type and deletes it; the same pair
        /// identifies the entry when a record is created.
        /// </summary>
        private void subDel_Message_Queue(string v_strMsgKey, string v_strTrxType)
        {
            try
            {
                TBLMESSAGE_QUEUE v_tblMESSAGE_QUEUE = new TBLMESSAGE_QUEUE();
                TBLMESSAGE_QUEUEModule v_mdlMSG = new TBLMESSAGE_QUEUEModule();
                TBLMESSAGE_QUEUE.DomainObjectID id = new TBLMESSAGE_QUEUE.DomainObjectID(v_strMsgKey, v_strTrxType);
                v_tblMESSAGE_QUEUE = v_mdlMSG.GetById(id);
                v_mdlMSG.Delete(v_tblMESSAGE_QUEUE);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Moves to the key after the one in hidMsg_Key, binds that record and updates the key
        /// holders, buttons and label. Does nothing when the list is empty.
        /// </summary>
        private void subNextClick()
        {
            try
            {
                string strMsgKey = hidMsg_Key.Value.ToString();
                if (m_objCITADSession.Count > 0)
                {
                    string strMsgKey_Next = m_objCITADSession.NextItem(strMsgKey);
                    v_tblINQ_BALANCE = v_mdlINQ_BALANCE.GetById(strMsgKey_Next);
                    subBindindForm(v_tblINQ_BALANCE);

                    hidMsg_Key.Value = strMsgKey_Next;

                    int i_intPos = m_objCITADSession.IndexOf(strMsgKey_Next);
                    subSetButton(i_intPos);
                    subShowTotal(i_intPos + 1, m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Mirror of subNextClick, moving to the key before the current one.
        /// </summary>
        private void subPreviousClick()
        {
            try
            {
                string strMsgKey = hidMsg_Key.Value.ToString();
                if (m_objCITADSession.Count > 0)
                {
                    string strMsgKey_Previous = m_objCITADSession.PreviousItem(strMsgKey);
                    v_tblINQ_BALANCE = v_mdlINQ_BALANCE.GetById(strMsgKey_Previous); ;
                    subBindindForm(v_tblINQ_BALANCE);

                    hidMsg_Key.Value = strMsgKey_Previous;

                    int i_intPos = m_objCITADSession.IndexOf(strMsgKey_Previous);
                    subSetButton(i_intPos);
                    subShowTotal(i_intPos + 1, m_objCITADSession.Count);
                }

            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region "System functions"
        /// <summary>
        /// Runs on every request before any click handler, so the key list object is rebuilt and
        /// all buttons return to these defaults; each handler must switch on what it needs. The
        /// label reads "0/0" until a handler writes it.
        /// </summary>
        protected void Page_Load(object sender, System.EventArgs e)
        {
            m_objCITADSession = new CITADSession("VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi");
            btnTrxINQ.Enabled = true; btnDelete.Enabled = false;
            btnNext.Enabled = false;
            btnPrevious.Enabled = false;
            lblTotal.Text = "0/0";

            MessageBox1.ScriptManager1 = ScriptManager1;

            if (!this.Page.IsPostBack)
            {
                // The browser confirm text is attached only on the first load; a WebControl keeps
                // its Attributes in view state, so the text stays on later postbacks.
                btnDelete.Attributes.Add("onclick", "javascript:return confirm('" + clsCommon.fcnGetMessage("MSRPC1") + "');");
            }
        }

        /// <summary>
        /// Creates a record and shows it as the last list entry. The new record has PROCESS 5 and
        /// the login as USER_ID, so Delete ends up enabled.
        /// </summary>
        protected void btnTrxINQ_Click(object sender, System.EventArgs e)
        {
            int intCount = m_objCITADSession.Count;
            subCreateINQ_Balance();
            // An unchanged count means the create failed and has already shown its error.
            if (m_objCITADSession.Count == intCount) return;
            // A second Commit runs after subCreateINQ_Balance has already committed.
            v_mdlINQ_BALANCE.Commit();
            // subCreateINQ_Balance appended the new key last.
            string strMsgKey = m_objCITADSession.Item(m_objCITADSession.Count - 1);
            TBLINQ_BALANCE tblINQ_BALANCE = v_mdlINQ_BALANCE.GetById(strMsgKey);

            subBindindForm(tblINQ_BALANCE);
            hidMsg_Key.Value = strMsgKey;
            // New keys go to the end while subQuery puts the newest first, so a created record
            // sits last until the next query.
            subSetButton(m_objCITADSession.Count - 1);

            // v_tblINQ_BALANCE here is the object built in subCreateINQ_Balance, not the copy
            // reloaded and bound above.
            Int64 intState = Convert.ToInt64(v_tblINQ_BALANCE.PROCESS);
            string strLoginID = Session["gstrLoginID"].ToString();

            if (intState == 9)
            {
                btnDelete.Enabled = false;
            }
            else if (txtUser_ID.Text != strLoginID)
            {
                btnDelete.Enabled = false;
            }
            else
            {
                btnDelete.Enabled = true;
            }
        }

        /// <summary>
        /// Deletes the shown record, its queue entry and a delete audit row, then binds a
        /// neighbour. The key comes from txtMsg_Key, and the delete goes ahead only if the record
        /// exists, belongs to the login, is in the key list and has PROCESS 5; each refusal rolls
        /// back and returns.
        /// </summary>
        protected void btnDelete_Click(object sender, System.EventArgs e)
        {
            // The label is set to count/count first; binding a neighbour later overwrites it.
            subShowTotal(m_objCITADSession.Count, m_objCITADSession.Count);
            TBLINQ_BALANCEModule v_mdl = new TBLINQ_BALANCEModule();
            TBLMESSAGE_QUEUEModule v_mdlMSG = new TBLMESSAGE_QUEUEModule();
            v_mdl.BeginTransaction();
            try
            {
                string strMsgKey = txtMsg_Key.Text;
                TBLINQ_BALANCE tblINQ_BALANCE = new TBLINQ_BALANCE();
                tblINQ_BALANCE = v_mdl.GetById(strMsgKey);
                if (tblINQ_BALANCE == null)
                {
                    MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                    v_mdl.Rollback();
                    return;
                }
                // TRXMSG4 is shown both for a missing record and for one the user may not delete.
                if (tblINQ_BALANCE.USER_ID != Session["gstrLoginID"].ToString() || !m_objCITADSession.Contains(strMsgKey))
                {
                    MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                    v_mdl.Rollback();
                    return;
                }
                // PROCESS 9 gets its own message, and the status box is refreshed with the
                // record's current status.
                if (tblINQ_BALANCE.PROCESS == 9)
                {
                    MessageBox1.Show("TRXMSG74: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg74"), CITAD.Common.MessageBoxType.Warning);
                    v_mdl.Rollback();
                    txtTrx_StatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_S_Trx(tblINQ_BALANCE.ID, "TBLINQ_BALANCE");
                    return;
                }

                if (tblINQ_BALANCE.PROCESS != 5)
                {
                    MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                    v_mdl.Rollback();
                    txtTrx_StatusName.Text = CITAD.Common.clsCommon.fcnGetStatus_S_Trx(tblINQ_BALANCE.ID, "TBLINQ_BALANCE");
                    return;
                }
                //create audit
                string strReceiving_Date = Application["gstrCI_Date"].ToString();
                string strUserID = Session["gstrLoginID"].ToString();
                string strDesMessageText = "";
                // The delete audit passes 5 as the fourth argument, where the creation audit
                // passes 9.
                clsCommon.fcnAudit(strMsgKey, tblINQ_BALANCE.O_CI_ID.Value, strUserID, 5,
                           strReceiving_Date, tblINQ_BALANCE.TRX_STATUS, strDesMessageText, "", "F", "", 5,
                           tblINQ_BALANCE.SERIAL_NO, tblINQ_BALANCE.TRX_DATE, tblINQ_BALANCE.TRX_TYPE);

                //delete message queue
                TBLMESSAGE_QUEUE v_tblMESSAGE_QUEUE = new TBLMESSAGE_QUEUE();
                // The queue entry is keyed by the message key plus TRX_TYPE.
                TBLMESSAGE_QUEUE.DomainObjectID id = new TBLMESSAGE_QUEUE.DomainObjectID(strMsgKey, tblINQ_BALANCE.TRX_TYPE);
                v_tblMESSAGE_QUEUE = v_mdlMSG.GetById(id);
                v_mdlMSG.Delete(v_tblMESSAGE_QUEUE);

                //deleted record
                TBLINQ_BALANCE tblActive = v_mdl.GetById(strMsgKey);
                v_mdl.Delete(tblActive);
                v_mdl.Commit();

                string strMsgKey_Next = "";
                // Same neighbour rule as subDel_INQ_Balance: previous key if the deleted one was
                // last, otherwise the next.
                if (m_objCITADSession.IndexOf(strMsgKey) == m_objCITADSession.Count - 1)
                {
                    strMsgKey_Next = m_objCITADSession.PreviousItem(strMsgKey);
                }
                else
                {
                    strMsgKey_Next = m_objCITADSession.NextItem(strMsgKey);
                }
                m_objCITADSession.Remove(strMsgKey);

                if (m_objCITADSession.Count > 0)
                {
                    if (m_objCITADSession.Contains(strMsgKey_Next))
                    {
                        tblINQ_BALANCE = v_mdl.GetById(strMsgKey_Next);
                        subBindindForm(tblINQ_BALANCE);
                        hidMsg_Key.Value = strMsgKey_Next;
                        int intPos = m_objCITADSession.IndexOf(strMsgKey_Next);
                        subSetButton(intPos);
                    }
                }
                else
                {
                    subClearForm();
                    MessageBox1.Show("IGB00R3: " + CITAD.Common.clsCommon.fcnGetMessage("IGB00R3"), CITAD.Common.MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                // Any failure rolls back the transaction and shows MSG001.
                v_mdl.Rollback();
                MessageBox1.Show("MSG001: " + CITAD.Common.clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Warning);
            }
        }

        /// <summary>
        /// Steps back one record, then sets Delete: off for PROCESS 9 or another user's record, on
        /// otherwise. This overrides what subSetButton and subBindindForm left.
        /// </summary>
        protected void btnPrevious_Click(object sender, System.EventArgs e)
        {
            subPreviousClick();
            Int64 intState = Convert.ToInt64(v_tblINQ_BALANCE.PROCESS);
            string strLoginID = Session["gstrLoginID"].ToString();
            if (intState == 9)
            {
                btnDelete.Enabled = false;
            }
            else if (txtUser_ID.Text != strLoginID)
            {
                btnDelete.Enabled = false;
            }
            else
            {
                btnDelete.Enabled = true;
            }
        }

        /// <summary>
        /// Same as btnPrevious_Click in the forward direction.
        /// </summary>
        protected void btnNext_Click(object sender, System.EventArgs e)
        {
            subNextClick();
            Int64 intState = Convert.ToInt64(v_tblINQ_BALANCE.PROCESS);

            string strLoginID = Session["gstrLoginID"].ToString();
            if (intState == 9)
            {
                btnDelete.Enabled = false;
            }
            else if (txtUser_ID.Text != strLoginID)
            {
                btnDelete.Enabled = false;
            }
            else
            {
                btnDelete.Enabled = true;
            }
        }

        /// <summary>
        /// Reloads the key list for the application date and shows the newest record.
        /// </summary>
        protected void btnQuery_Click(object sender, System.EventArgs e)
        {
            subQuery();
        }

        protected void btnClose_Click(object sender, System.EventArgs e)
        {
            Response.Redirect("~/Default.aspx");
        }

        /// <summary>
        /// Confirmation path for delete: the same steps as btnDelete_Click, but every failed check
        /// returns silently, errors roll back without a message, and the audit call passes "" and
        /// "T" where btnDelete_Click passes "F" and "". Emptying the list clears the form without a
        /// message.
        /// </summary>
        protected void btnOKDelete_Click(object sender, EventArgs e)
        {
            TBLINQ_BALANCEModule v_mdl = new TBLINQ_BALANCEModule();
            TBLMESSAGE_QUEUEModule v_mdlMSG = new TBLMESSAGE_QUEUEModule();
            v_mdl.BeginTransaction();
            try
            {
                string strMsgKey = txtMsg_Key.Text;

                TBLINQ_BALANCE tblINQ_BALANCE = new TBLINQ_BALANCE();
                tblINQ_BALANCE = v_mdl.GetById(strMsgKey);
                // The || short-circuits, so a null record never reaches the PROCESS or USER_ID
                // reads.
                if (tblINQ_BALANCE == null || tblINQ_BALANCE.PROCESS != 5
                    || tblINQ_BALANCE.USER_ID != Session["gstrLoginID"].ToString()
                    || !m_objCITADSession.Contains(strMsgKey))
                {
                    v_mdl.Rollback();
                    return;
                }

                //create audit
                string strReceiving_Date = Application["gstrCI_Date"].ToString();
                string strUserID = Session["gstrLoginID"].ToString();
                string strDesMessageText = "";
                clsCommon.fcnAudit(strMsgKey, tblINQ_BALANCE.O_CI_ID.Value, strUserID, long.Parse("5"),
                           strReceiving_Date, tblINQ_BALANCE.TRX_STATUS, strDesMessageText, "", "", "T", 5,
                           tblINQ_BALANCE.SERIAL_NO, tblINQ_BALANCE.TRX_DATE, tblINQ_BALANCE.TRX_TYPE);

                //delete message queue
                TBLMESSAGE_QUEUE v_tblMESSAGE_QUEUE = new TBLMESSAGE_QUEUE();
                TBLMESSAGE_QUEUE.DomainObjectID id = new TBLMESSAGE_QUEUE.DomainObjectID(strMsgKey, tblINQ_BALANCE.TRX_TYPE);
                v_tblMESSAGE_QUEUE = v_mdlMSG.GetById(id);
                v_mdlMSG.Delete(v_tblMESSAGE_QUEUE);
                //deleted record
                TBLINQ_BALANCE tblActive = v_mdl.GetById(strMsgKey);
                v_mdl.Delete(tblActive);
                v_mdl.Commit();

                string strMsgKey_Next = "";
                if (m_objCITADSession.IndexOf(strMsgKey) == m_objCITADSession.Count - 1)
                {
                    strMsgKey_Next = m_objCITADSession.PreviousItem(strMsgKey);
                }
                else
                {
                    strMsgKey_Next = m_objCITADSession.NextItem(strMsgKey);
                }
                m_objCITADSession.Remove(strMsgKey);

                if (m_objCITADSession.Count > 0)
                {
                    if (m_objCITADSession.Contains(strMsgKey_Next))
                    {
                        tblINQ_BALANCE = v_mdl.GetById(strMsgKey_Next);
                        subBindindForm(tblINQ_BALANCE);
                        hidMsg_Key.Value = strMsgKey_Next;
                        int intPos = m_objCITADSession.IndexOf(strMsgKey_Next);
                        subSetButton(intPos);
                    }
                }
                else
                {
                    subClearForm();
                }

            }
            catch (Exception ex)
            {
                v_mdl.Rollback();
            }
        }

        protected void btnCancelDelete_Click(object sender, EventArgs e)
        {
            // Since Page_Load reset the buttons and the label on this postback, these two are the
            // only states set afterwards.
            btnDelete.Enabled = true;
            subShowTotal(m_objCITADSession.Count, m_objCITADSession.Count);
        }
        #endregion

        /// <summary>
        /// Runs before Page_Load. When the session holds a language name, it sets both the
        /// formatting and UI cultures of the request thread to it; an unknown name throws, and the
        /// exception is rethrown with its message only.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(selectedLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }

                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
