/*
 * Runs a web page that creates, lists, steps through and deletes overall-limit inquiry records
 * dated on the application's CI date. An Inquiry click inserts a TBLINQ_OVERALL_LIMIT row inside a
 * transaction, queues a message for it, writes an audit entry and adds its key to a CITADSession
 * key list. Query rebuilds that list from the database, newest first. Every display goes through
 * subBindingForm, which fills the boxes and txtMsg_Key, and then subSetButton, which uses the
 * bound user ID and the list position to enable buttons. Deleting removes the queue row and the
 * record, unless PROCESS is 9, drops the key from the list and binds a neighbouring key.
 * Page_PreLoad redirects users without menu access, and Page_Load rebuilds the key list object and
 * resets the buttons on every request before any click handler runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Common;

namespace CITAD.Modules.VanTinHanMucTongThe.Web
{
    public partial class frmINQ_Overall_Limit : System.Web.UI.Page
    {
        /// <summary>
        /// Single data module shared by every method of this page instance.
        /// subCreateINQ_Overall_Limit opens, commits and rolls back its transaction, and the read,
        /// delete and query helpers all go through it.
        /// </summary>
        private TBLINQ_OVERALL_LIMITModule v_mdlINQ_OVERALL_LIMIT = new TBLINQ_OVERALL_LIMITModule(); 
        /// <summary>
        /// Record currently shown or just created. The navigation, query and delete paths overwrite
        /// it, and subCreateMsg_Queue and subCreateTransMsg_Audit read its fields, so it must be
        /// set before either of them is called.
        /// </summary>
        private TBLINQ_OVERALL_LIMIT v_tblINQ_OVERALL_LIMIT;
        /// <summary>
        /// Ordered list of message keys the user can step through. Page_Load creates it under the
        /// name VanTinHanMucTongThe, and its index order drives Previous/Next and the position
        /// label.
        /// </summary>
        CITADSession m_objCITADSession;
        /// <summary>
        /// TRX_TYPE of the record last bound by subBindingForm during this request. Page_Load does
        /// not set it, so btnOKDelete_Click gets an empty string unless a binding happened earlier
        /// in the same request.
        /// </summary>
        string strTrxType = "";       

        #region Thiết lập ngôn ngữ sự kiện InitializeCulture
        /// <summary>
        /// Thiết lập ngôn ngữ sự kiện InitializeCulture
        /// </summary>
        protected override void InitializeCulture()
        {
            // Falls back to en-US when the session holds no language.
            string strCulture = "en-US";
            if ((string)Session["gstrLanguage"] != null)
            {
                strCulture = (string)Session["gstrLanguage"];
            }
            // en-US is applied through the page's Culture and UICulture properties. Any other name
            // becomes a CultureInfo set on the current thread, and an unknown culture name makes
            // that constructor throw.
            if (strCulture == "en-US")
            {
                Culture = strCulture;
                UICulture = strCulture;
            }
            else
            {
                System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(strCulture);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }
            base.InitializeCulture();
        }
        #endregion

        #region fcnGetCI_Code_ByCI_ID
        /// <summary>
        /// fcnGetCI_Code_ByCI_ID : Hàm lấy mã ngân hàng theo ID ngân hàng
        /// </summary>
        /// <param>
        /// PARAMETERS :  sCI_ID       : ID ngân hàng;
        /// </param>
        private string fcnGetCI_Code_ByCI_ID(string sCI_ID)
        {
            try
            {
                // Returns the CI_CODE of the first TBLCI_LIST row whose CI_ID matches, or an empty
                // string when no row matches.
                string strCI_Code = "";

                TBLCI_LISTModule v_mdlTBLCI_LIST = new TBLCI_LISTModule();
                IList<TBLCI_LIST> l_tblCI_LIST = new List<TBLCI_LIST>();
                // The ID is quoted in the query text, so it is compared as a string. If several
                // rows match, only the first is used.
                l_tblCI_LIST = v_mdlTBLCI_LIST.GetByQueryString("FROM TBLCI_LIST WHERE CI_ID ='" + sCI_ID + "'");
                if (l_tblCI_LIST.Count > 0)
                {
                    strCI_Code = l_tblCI_LIST[0].CI_CODE.ToString();
                }

                return strCI_Code;
            }
            catch (Exception)
            {
                throw;
            }
        }
        #endregion

        #region subBindingForm
        /// <summary>
        /// subBindingForm : Gán giá trị của đối tượng TBLINQ_OVERALL_LIMIT vào trên Form
        /// </summary>
        /// <param>
        /// i_tblINQ_OVERALL_LIMIT : Đối tượng TBLINQ_OVERALL_LIMIT cần gán giá trị lên Form;
        /// </param>
        private void subBindingForm(TBLINQ_OVERALL_LIMIT i_tblINQ_OVERALL_LIMIT)
        {
            // The bank code is looked up from the numeric O_CI_ID, and the displayed name is then
            // looked up from that code, so the name depends on the code lookup.
            txtCi_CODE.Text = fcnGetCI_Code_ByCI_ID(Convert.ToString(i_tblINQ_OVERALL_LIMIT.O_CI_ID));
            lblCI_Name.Text = clsCommon.fcnGetCIName_ByCICode(txtCi_CODE.Text);
            txtSerialNo.Text = i_tblINQ_OVERALL_LIMIT.SERIAL_NO;
            // CREATE_TIME is read as yyyyMMddHHmmss. Characters 0-3 are the year, 4-5 the month,
            // 6-7 the day, 8-9 the hour, 10-11 the minute and 12-13 the second, shown as
            // dd/MM/yyyy HH:mm:ss. A value shorter than 14 characters makes Substring throw.
            string v_strTrx_Date = i_tblINQ_OVERALL_LIMIT.CREATE_TIME.Substring(6, 2) + "/" +
                                                  i_tblINQ_OVERALL_LIMIT.CREATE_TIME.Substring(4, 2) + "/" + i_tblINQ_OVERALL_LIMIT.CREATE_TIME.Substring(0, 4);
            string v_strTrx_Time = i_tblINQ_OVERALL_LIMIT.CREATE_TIME.Substring(8, 2) + ":" + i_tblINQ_OVERALL_LIMIT.CREATE_TIME.Substring(10, 2) +
                                   ":" + i_tblINQ_OVERALL_LIMIT.CREATE_TIME.Substring(12, 2);
            txtTrx_Date.Text = v_strTrx_Date + " " + v_strTrx_Time;
            txtUserID.Text = i_tblINQ_OVERALL_LIMIT.USER_ID;
            // Status text comes from the shared helper, keyed by record ID and table name, not
            // from TRX_STATUS directly.
            txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(i_tblINQ_OVERALL_LIMIT.ID,"TBLINQ_OVERALL_LIMIT");
            // A null or empty limit shows a blank box instead of being formatted.
            // subCreateINQ_Overall_Limit saves both limits empty, so new rows first appear with
            // blank limits.
            if (i_tblINQ_OVERALL_LIMIT.OVERALL_LIMIT == null || i_tblINQ_OVERALL_LIMIT.OVERALL_LIMIT.ToString() == "")
            {
                txtOverall_Limit.Text = "";
            }
            else
            {
                txtOverall_Limit.Text = clsCommon.fcnFomatAmount(i_tblINQ_OVERALL_LIMIT.OVERALL_LIMIT);
            }
            if (i_tblINQ_OVERALL_LIMIT.CURRENT_LIMIT == null || i_tblINQ_OVERALL_LIMIT.CURRENT_LIMIT.ToString() == "")
            {
                txtCurrent_Limit.Text = "";
            }
            else
            {
                txtCurrent_Limit.Text = clsCommon.fcnFomatAmount(i_tblINQ_OVERALL_LIMIT.CURRENT_LIMIT);
            }
            // txtMsg_Key carries the shown record's ID, which both delete handlers read as the key
            // to remove. strTrxType keeps TRX_TYPE for the queue deletion in btnOKDelete_Click.
            txtMsg_Key.Text = i_tblINQ_OVERALL_LIMIT.ID;
            strTrxType = i_tblINQ_OVERALL_LIMIT.TRX_TYPE;
        }
        #endregion

        #region subClearForm
        /// <summary>
        /// subClearForm : Xóa trắng Form - Clear text lên Form
        /// </summary>
        private void subClearForm()
        {
            // txtMsg_Key and hidMsg_Key are not cleared here, so they keep the last key after the
            // form is emptied.
            txtCi_CODE.Text = "";
            txtSerialNo.Text = "";
            txtTrx_Date.Text = "";
            txtUserID.Text = "";
            txtStatus.Text = "";
            txtOverall_Limit.Text = "";
            txtCurrent_Limit.Text = "";
            lblCI_Name.Text = "";
        }
        #endregion

        #region subShowMessage
        /// <summary>
        /// subShowMessage : Hiển thị message lên form
        /// </summary>
        private void subShowMessage(string strMessage)
        {
            // Puts the text in the popup label and opens ModalPopupExtender1 so the text appears
            // as a modal dialog.
            lblMessage.Text = strMessage;
            ModalPopupExtender1.Show();
        }
        #endregion

        #region subCreateINQ_Overall_Limit
        /// <summary>
        /// fcnGetTRX_TYPE : Lấy loại giao dịch theo mã dịch vụ
        /// </summary>
        private string fcnGetTRX_TYPE(string strSERV_CODE)
        {
            try
            {
                string strTRX_TYPE = "";
                TBLSERVICE_LISTModule v_mdlSERVICE_LIST = new TBLSERVICE_LISTModule();
                IList<TBLSERVICE_LIST> l_tblSERVICE_LIST = new List<TBLSERVICE_LIST>();
                // Returns the ID of the first TBLSERVICE_LIST row whose SERV_CODE matches, or an
                // empty string if none does. That ID is what the page stores as TRX_TYPE.
                l_tblSERVICE_LIST = v_mdlSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE = '" + strSERV_CODE + "'");
                if (l_tblSERVICE_LIST.Count > 0)
                {
                    strTRX_TYPE = l_tblSERVICE_LIST[0].ID;
                }
                return strTRX_TYPE;
            }
            catch (Exception ex)
            {
                // The failure is rethrown as a plain Exception carrying only the original message,
                // so callers lose the original type and stack trace. The helpers below follow the
                // same pattern.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// subCreateINQ_Overall_Limit : Tạo một transaction vấn tin hạn mức tổng thể vào bảng TBLINQ_OVERALL_LIMIT
        /// </summary>
        private void subCreateINQ_Overall_Limit()
        {
            // One transaction covers the insert, the queued message and the audit entry, so a
            // failure in any of them rolls back the new row.
            v_mdlINQ_OVERALL_LIMIT.BeginTransaction();
            try
            {

                //Tiến hành lưu 1 transaction mới
                DateTime v_strCI_DATE_TIME = System.DateTime.ParseExact(Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss"), "yyyyMMddHHmmss", new System.Globalization.DateTimeFormatInfo());

                // The CI date/time joins the application's CI date to the server's current HHmmss
                // and parses it as yyyyMMddHHmmss. gstrCI_Date must therefore be exactly eight
                // digits, or ParseExact throws and the insert rolls back. The key is built from
                // prefix OI and the last two digits of a four-digit year.
                string v_strMsg_Key = clsCommon.fcnCreateKey("OI", v_strCI_DATE_TIME.Year.ToString().Substring(2, 2));


                // The generated key becomes the record's ID, which then serves as the message key
                // for the queue, the audit entry and the navigation list.
                v_tblINQ_OVERALL_LIMIT = new TBLINQ_OVERALL_LIMIT(v_strMsg_Key);

                v_tblINQ_OVERALL_LIMIT.MSG_TYPE = "0200";
                // TRX_TYPE comes from the service entry with code OI and is stored as an empty
                // string if no such entry exists.
                v_tblINQ_OVERALL_LIMIT.TRX_TYPE = fcnGetTRX_TYPE("OI");

                v_tblINQ_OVERALL_LIMIT.ERR_STATUS = "";
                // SD_TIME, TRX_DATE and CREATE_TIME use the CI date, not the server date, so the
                // row falls under the date subQuery filters on. Each DateTime.Now call reads the
                // clock separately.
                v_tblINQ_OVERALL_LIMIT.SD_TIME = v_strCI_DATE_TIME.ToString("yyyyMMdd") + System.DateTime.Now.ToString("HHmmss");
                v_tblINQ_OVERALL_LIMIT.O_CI_ID = Convert.ToInt64(Application["gstrCI_ID"].ToString());
                v_tblINQ_OVERALL_LIMIT.RESPONSE_CODE = "";
                string gstrTAD_Code = Application["gstrTAD_Code"].ToString();
                v_tblINQ_OVERALL_LIMIT.SERIAL_NO = clsCommon.fcnCreateSerialNo(Application["gstrCI_Date"].ToString(), gstrTAD_Code);
                v_tblINQ_OVERALL_LIMIT.TRX_DATE = v_strCI_DATE_TIME.ToString("yyyyMMdd");
                v_tblINQ_OVERALL_LIMIT.CREATE_TIME = v_strCI_DATE_TIME.ToString("yyyyMMdd") + System.DateTime.Now.ToString("HHmmss");
                v_tblINQ_OVERALL_LIMIT.USER_ID = Session["gstrLoginID"].ToString();
                // Status and process start as fixed values. The page blocks Delete only for
                // PROCESS 9, so the creator can delete a new row with PROCESS 5.
                v_tblINQ_OVERALL_LIMIT.TRX_STATUS = "110100000000000";
                v_tblINQ_OVERALL_LIMIT.PROCESS = 5;
                v_tblINQ_OVERALL_LIMIT.OVERALL_LIMIT = "";
                v_tblINQ_OVERALL_LIMIT.CURRENT_LIMIT = "";



                // Flush sends the pending insert to the database inside the open transaction,
                // before the message and queue helpers, which receive only the new ID.
                v_mdlINQ_OVERALL_LIMIT.Save(v_tblINQ_OVERALL_LIMIT);
                v_mdlINQ_OVERALL_LIMIT.Flush();

                //Tiến hành lưu 1 message mới;
                string v_strCI_DATE_TIME_MSG = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                // The message is built from the saved ID and queued under table name
                // TBLINQ_OVERALL_LIMIT, stamped with the CI date plus the current time.
                string v_strMessage = clsCommon.fcnMakeMessage(v_tblINQ_OVERALL_LIMIT.ID);
                clsCommon.fcnPutMessageToQueue("TBLINQ_OVERALL_LIMIT", v_tblINQ_OVERALL_LIMIT.ID, v_strMessage, v_strCI_DATE_TIME_MSG);


                string v_strMsgKey = v_tblINQ_OVERALL_LIMIT.ID;
                string v_strTrxDate = Application["gstrCI_Date"].ToString();
                string v_strUserID = Session["gstrLoginID"].ToString();
                string v_strTrx_Content = "";
                // Audit entry for the creation, with 9 as the fourth argument and 5 as the process
                // value. btnDelete_Click later removes the queue row keyed by this ID and
                // TRX_TYPE.
                clsCommon.fcnAudit(v_strMsgKey, (long)v_tblINQ_OVERALL_LIMIT.O_CI_ID, v_strUserID, (long)9, v_strTrxDate,
                   v_tblINQ_OVERALL_LIMIT.TRX_STATUS, v_strTrx_Content, "", "F", "",
                   5, v_tblINQ_OVERALL_LIMIT.SERIAL_NO, v_tblINQ_OVERALL_LIMIT.TRX_DATE, v_tblINQ_OVERALL_LIMIT.TRX_TYPE);

                // The commit comes before the key is added to the navigation list, so a
                // rolled-back insert never reaches the list.
                v_mdlINQ_OVERALL_LIMIT.Commit();

                //Tiến hành lưu message key vào session
                m_objCITADSession.Add(v_strMsg_Key);

            }
            catch (Exception)
            {
                // Rolls back, then rethrows the original exception. btnInquiry_Click catches it,
                // logs it and shows MSG001.
                v_mdlINQ_OVERALL_LIMIT.Rollback();
                throw;
            }
        }
        #endregion

        #region subCreateMsg_Queue
        /// <summary>
        /// subCreateMsg_Queue : Insert 1 message vào trong hàng message_queue
        /// </summary>
        private void subCreateMsg_Queue()
        {
            try
            {                
                // Builds and queues a message for the record in v_tblINQ_OVERALL_LIMIT, the same
                // two calls subCreateINQ_Overall_Limit makes inside its transaction. No
                // transaction is opened here.
                string v_strCI_DATE_TIME_MSG = Application["gstrCI_Date"].ToString() + System.DateTime.Now.ToString("HHmmss");
                string v_strMessage = clsCommon.fcnMakeMessage(v_tblINQ_OVERALL_LIMIT.ID);
                clsCommon.fcnPutMessageToQueue("TBLINQ_OVERALL_LIMIT", v_tblINQ_OVERALL_LIMIT.ID, v_strMessage, v_strCI_DATE_TIME_MSG);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region subCreateTransMsg_Audit
        /// <summary>
        /// subCreateTransMsg_Audit : Lưu transaction audit của một transaction
        /// </summary>
        private void subCreateTransMsg_Audit()
        {

            try
            {
                // Writes an audit entry for v_tblINQ_OVERALL_LIMIT with the same arguments
                // subCreateINQ_Overall_Limit passes at creation.
                string v_strMsgKey = v_tblINQ_OVERALL_LIMIT.ID;
                string v_strTrxDate = Application["gstrCI_Date"].ToString();
                string v_strUserID = Session["gstrLoginID"].ToString();
                string v_strTrx_Content = "";
                clsCommon.fcnAudit(v_strMsgKey, (long)v_tblINQ_OVERALL_LIMIT.O_CI_ID, v_strUserID, (long)9, v_strTrxDate,
                   v_tblINQ_OVERALL_LIMIT.TRX_STATUS, v_strTrx_Content, "", "F", "",
                   5, v_tblINQ_OVERALL_LIMIT.SERIAL_NO, v_tblINQ_OVERALL_LIMIT.TRX_DATE, v_tblINQ_OVERALL_LIMIT.TRX_TYPE);

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region subCreateTransMsg_Audit_ForDelete
        /// <summary>
        /// subCreateTransMsg_Audit_ForDelete : Lưu transaction audit cho thao tác delete của một transaction
        /// </summary>
        private void subCreateTransMsg_Audit_ForDelete(string v_strMsg_Key)
        {

            try
            {
                // This local record shadows the field, so auditing a delete leaves the bound
                // v_tblINQ_OVERALL_LIMIT unchanged. The lookup replaces the new object at once.
                TBLINQ_OVERALL_LIMIT v_tblINQ_OVERALL_LIMIT = new TBLINQ_OVERALL_LIMIT();
                v_tblINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(v_strMsg_Key);

                string v_strTrxDate = Application["gstrCI_Date"].ToString();
                string v_strUserID = Session["gstrLoginID"].ToString();
                string v_strTrx_Content = "";
                // Same audit call shape as at creation, but with 5 as the fourth argument. It is
                // written before the queue row and the record are removed.
                clsCommon.fcnAudit(v_strMsg_Key, (long)v_tblINQ_OVERALL_LIMIT.O_CI_ID, v_strUserID, (long)5, v_strTrxDate,
                   v_tblINQ_OVERALL_LIMIT.TRX_STATUS, v_strTrx_Content, "", "F", "",
                   5, v_tblINQ_OVERALL_LIMIT.SERIAL_NO, v_tblINQ_OVERALL_LIMIT.TRX_DATE, v_tblINQ_OVERALL_LIMIT.TRX_TYPE);

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region subDeleteINQ_Overall_Limit
        /// <summary>
        /// subDeleteINQ_Overall_Limit : Hàm thực hiện xóa một transaction đã nhập vào
        /// </summary>
        /// <param>
        /// PARAMETERS : v_strMsgKey : Khóa chính của bản ghi
        /// </param>
        private void subDeleteINQ_Overall_Limit(string v_strMsgKey)
        {
            try
            {
                // Loads and deletes the record through the shared module without opening a
                // transaction here.
                TBLINQ_OVERALL_LIMIT l_tblINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(v_strMsgKey);
                v_mdlINQ_OVERALL_LIMIT.Delete(l_tblINQ_OVERALL_LIMIT);

                //Tiến hành xóa session
                string strMsg_Key_Del = "";
                // The key to show next is chosen before the current key is removed: the previous
                // key if the deleted key is last, otherwise the next one. With keys A, B, C,
                // deleting C shows B at index 1, and deleting A shows B at index 0.
                if (m_objCITADSession.IndexOf(v_strMsgKey) == m_objCITADSession.Count - 1)
                {
                    strMsg_Key_Del = m_objCITADSession.PreviousItem(v_strMsgKey);
                }
                else
                {
                    strMsg_Key_Del = m_objCITADSession.NextItem(v_strMsgKey);
                }

                m_objCITADSession.Remove(v_strMsgKey);
                // With keys left, the neighbour is bound and the buttons are recomputed from its
                // new index. The Contains check skips binding when the chosen neighbour is not in
                // the list.
                if (m_objCITADSession.Count > 0)
                {
                    //Cập nhật hiển thị mã KH sau khi xóa
                    if (m_objCITADSession.Contains(strMsg_Key_Del))
                    {
                        v_tblINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(strMsg_Key_Del);
                        subBindingForm(v_tblINQ_OVERALL_LIMIT);
                        hidMsg_Key.Value = strMsg_Key_Del;
                        int intPos = m_objCITADSession.IndexOf(strMsg_Key_Del);
                        subSetButton(intPos);

                        // Delete stays off for a record with PROCESS 9, overriding what
                        // subSetButton decided from the user ID.
                        if (v_tblINQ_OVERALL_LIMIT.PROCESS == 9)
                        {
                            btnDelete.Enabled = false;
                        }
                    }
                }
                else
                {
                    // When no keys remain, the form is cleared and IGB00R3 is shown.
                    subClearForm();
                    MessageBox1.Show("IGB00R3: " + clsCommon.fcnGetMessage("IGB00R3"), CITAD.Common.MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region subDel_Message_Queue
        /// <summary>
        /// subDel_Message_Queue : Xóa bản tin trong bảng TBLMESSAGE_QUEUE
        /// </summary>
        /// <param>
        /// PARAMETERS : v_strMsgKey : Khóa chính của bản ghi
        /// </param>
        private void subDel_Message_Queue(string v_strMsgKey, string v_strTrxType)
        {

            try
            {

                TBLMESSAGE_QUEUE l_tblMSG_QUEUE = new TBLMESSAGE_QUEUE();
                TBLMESSAGE_QUEUEModule l_mdlMSG_QUEUE = new TBLMESSAGE_QUEUEModule();
                // The queue row has a composite key of message key and transaction type, so both
                // must equal the values used when the message was queued.
                TBLMESSAGE_QUEUE.DomainObjectID v_objMSG_QUEUE = new TBLMESSAGE_QUEUE.DomainObjectID(v_strMsgKey, v_strTrxType);
                l_tblMSG_QUEUE = l_mdlMSG_QUEUE.GetById(v_objMSG_QUEUE);
                l_mdlMSG_QUEUE.Delete(l_tblMSG_QUEUE);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region subSetButton
        /// <summary>
        /// subSetButton : Hàm thực hiện set button hiển thị cho từng trường hợp
        /// </summary>
        /// <param>
        /// PARAMETERS : i_intPos : Chỉ số vị trí mã trong session
        /// </param>
        private void subSetButton(int i_intPos)
        {
            try
            {
                // Delete is enabled only when the bound user ID equals the logged-in user, so this
                // must run after subBindingForm has filled txtUserID.
                string v_strLoginID = Session["gstrLoginID"].ToString();
                if (txtUserID.Text != v_strLoginID)
                {
                    btnDelete.Enabled = false;
                }
                else
                {
                    btnDelete.Enabled = true;
                }
                // Navigation follows the position. At index 0, one key disables both arrows and
                // more keys enable Next only. The last index enables Previous only, and a middle
                // index enables both; position 2 of 5 keys enables both. With no keys, the buttons
                // keep Page_Load's state.
                if (m_objCITADSession.Count > 0)
                {
                    int v_intNetSessionCount = m_objCITADSession.Count;
                    if (i_intPos == 0)
                    {
                        if (v_intNetSessionCount == 0)
                        {
                            btnInquiry.Enabled = true;
                            btnDelete.Enabled = false;
                            btnNext.Enabled = false;
                            btnPrevious.Enabled = false;
                        }
                        if (v_intNetSessionCount == 1)
                        {
                            btnInquiry.Enabled = true;

                            if (txtUserID.Text != v_strLoginID)
                            {
                                btnDelete.Enabled = false;
                            }
                            else
                            {
                                btnDelete.Enabled = true;
                            }

                            btnNext.Enabled = false;
                            btnPrevious.Enabled = false;
                        }
                        else
                        {
                            btnInquiry.Enabled = true;
                            if (txtUserID.Text != v_strLoginID)
                            {
                                btnDelete.Enabled = false;
                            }
                            else
                            {
                                btnDelete.Enabled = true;
                            }

                            btnNext.Enabled = true;
                            btnPrevious.Enabled = false;
                        }
                    }
                    else if (i_intPos == v_intNetSessionCount - 1)
                    {
                        btnInquiry.Enabled = true;
                        if (txtUserID.Text != v_strLoginID)
                        {
                            btnDelete.Enabled = false;
                        }
                        else
                        {
                            btnDelete.Enabled = true;
                        }

                        btnNext.Enabled = false;
                        btnPrevious.Enabled = true;
                    }
                    else
                    {
                        btnInquiry.Enabled = true;
                        if (txtUserID.Text != v_strLoginID)
                        {
                            btnDelete.Enabled = false;
                        }
                        else
                        {
                            btnDelete.Enabled = true;
                        }

                        btnNext.Enabled = true;
                        btnPrevious.Enabled = true;
                    }
                    // The label is one-based: index 0 of 4 keys shows 1/4.
                    subShowTotal(i_intPos + 1, m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region subShowTotal
        /// <summary>
        /// subShowTotal : Hàm thực hiện hiển thị tổng số bản ghi tìm thấy
        /// </summary>
        /// <param>
        /// PARAMETERS : i_intCurrent : Vị trí hiện hành
        ///                     i_intTotal : Tổng số bản ghi
        /// </param>
        private void subShowTotal(int i_intCurrent, int i_intTotal)
        {
            // Writes current/total, so 2 and 7 give 2/7.
            lblTotal.Text = i_intCurrent.ToString() + "/" + i_intTotal.ToString();
        }
        #endregion

        #region subQuery
        /// <summary>
        /// subQuery : Thực hiện truy vấn dữ liệu theo ngày người dùng nhận được
        /// </summary>
        private void subQuery()
        {
            try
            {
                // The key list is rebuilt from scratch, so keys added by earlier Inquiry clicks
                // are replaced by the rows the database holds for the CI date.
                m_objCITADSession.Clear();
                // Only rows whose TRX_DATE equals the CI date are loaded, ordered by CREATE_TIME
                // descending. They are added to the key list in that order, and position 0 is
                // bound first.
                string v_strQuery = "FROM TBLINQ_OVERALL_LIMIT WHERE TRX_DATE='" + Application["gstrCI_Date"].ToString() + "' ORDER BY CREATE_TIME DESC";
                IList<TBLINQ_OVERALL_LIMIT> l_tblINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetByQueryString(v_strQuery);
                if (l_tblINQ_OVERALL_LIMIT.Count > 0)
                {
                    for (int i = 0; i < l_tblINQ_OVERALL_LIMIT.Count; i++)
                        m_objCITADSession.Add(l_tblINQ_OVERALL_LIMIT[i].ID.ToString());
                }

                if (m_objCITADSession.Count > 0)
                {
                    string v_strMsg_Key = m_objCITADSession.Item(0);
                    v_tblINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(v_strMsg_Key);
                    subBindingForm(v_tblINQ_OVERALL_LIMIT);
                    hidMsg_Key.Value = v_strMsg_Key;
                    subSetButton(0);

                    //Kiểm tra điều kiện để thực hiện xóa
                    if (v_tblINQ_OVERALL_LIMIT.PROCESS == 9)
                    {
                        btnDelete.Enabled = false;
                    }
                    else
                    {
                        if ((string)Session["gstrLoginID"] == v_tblINQ_OVERALL_LIMIT.USER_ID)
                        {
                            btnDelete.Enabled = true;
                        }
                    }
                }
                else
                {
                    subClearForm();
                    MessageBox1.Show("IGB00R3: " + clsCommon.fcnGetMessage("IGB00R3"), CITAD.Common.MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region subNextClick
        /// <summary>
        /// subNextClick : Thực hiện hiển thị nội dung bản ghi tiếp theo
        /// </summary>
        private void subNextClick()
        {
            try
            {
                // The current key comes from hidMsg_Key, whose value survives the postback, while
                // the key list object is recreated on each request.
                string v_strMsg_Key = hidMsg_Key.Value.ToString();
                if (m_objCITADSession.Count > 0)
                {
                    // NextItem is given the current key. The result is bound and stored back in
                    // hidMsg_Key, and its index sets the buttons and the n/total label.
                    string strMsg_Key = m_objCITADSession.NextItem(v_strMsg_Key);
                    v_tblINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(strMsg_Key);
                    subBindingForm(v_tblINQ_OVERALL_LIMIT);
                    hidMsg_Key.Value = strMsg_Key;
                    int intPos = m_objCITADSession.IndexOf(strMsg_Key);
                    subSetButton(intPos);
                    subShowTotal(intPos + 1, m_objCITADSession.Count);

                    //Kiểm tra điều kiện để thực hiện xóa
                    if (v_tblINQ_OVERALL_LIMIT.PROCESS == 9)
                    {
                        btnDelete.Enabled = false;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region subPreviousClick
        /// <summary>
        /// subPreviousClick : Thực hiện hiển thị nội dung bản ghi trước đó
        /// </summary>
        private void subPreviousClick()
        {
            try
            {
                string v_strMsg_Key = hidMsg_Key.Value.ToString();

                if (m_objCITADSession.Count > 0)
                {
                    // Works like subNextClick but moves with PreviousItem.
                    string strMsg_Key = m_objCITADSession.PreviousItem(v_strMsg_Key);
                    v_tblINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(strMsg_Key);
                    subBindingForm(v_tblINQ_OVERALL_LIMIT);
                    hidMsg_Key.Value = strMsg_Key;
                    int intPos = m_objCITADSession.IndexOf(strMsg_Key);
                    subSetButton(intPos);
                    subShowTotal(intPos + 1, m_objCITADSession.Count);

                    //Kiểm tra điều kiện để thực hiện xóa
                    if (v_tblINQ_OVERALL_LIMIT.PROCESS == 9)
                    {
                        btnDelete.Enabled = false;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region Page_PreLoad
        /// <summary>
        /// Page_PreLoad : Thực hiện kiểm tra quyền với chức năng đang sử dụng
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                // The user's menu IDs are wrapped in commas so the search matches whole entries
                // only. For list 3,12 the text ,3,12, contains ,12, but not ,2,.
                int v_intMenuId = (int)CitadMenuID.VanTinHanMucTongThe;
                string strMenulist = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strMenulist.Contains("," + v_intMenuId + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any failure during the access check also sends the user to Default.aspx instead
                // of showing the page.
                Response.Redirect("~/Default.aspx");
            }
        }
        #endregion

        #region Page_Load
        /// <summary>
        /// Page_Load : Sự kiện load trang
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Runs before the click handlers on every request, so each handler starts with a
                // new key list object, only Inquiry enabled and a 0/0 label. The handlers then
                // enable the rest.
                m_objCITADSession = new CITADSession("VanTinHanMucTongThe");
                btnInquiry.Enabled = true;
                btnDelete.Enabled = false;
                btnNext.Enabled = false;
                btnPrevious.Enabled = false;
                lblTotal.Text = "0/0";

                if (!this.Page.IsPostBack)
                {
                    // The browser confirmation text MSRPC1 is attached only on first load. Control
                    // attributes are kept in view state across postbacks.
                    btnDelete.Attributes.Add("onclick", "javascript:return confirm('" + clsCommon.fcnGetMessage("MSRPC1") + "');");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region btnInquiry_Click
        /// <summary>
        /// btnInquiry_Click : Sự kiện button Inquiry
        /// </summary>
        protected void btnInquiry_Click(object sender, EventArgs e)
        {
            try
            {
                //Tiến hành lưu 1 transaction mới
                subCreateINQ_Overall_Limit();

                // Binds the key at index Count - 1 of the list after creation and sets the buttons
                // for that position.
                string v_strMsg_Key_Next = m_objCITADSession.Item(m_objCITADSession.Count - 1);
                TBLINQ_OVERALL_LIMIT l_TBLINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(v_strMsg_Key_Next);
                subBindingForm(l_TBLINQ_OVERALL_LIMIT);
                hidMsg_Key.Value = v_strMsg_Key_Next;
                subSetButton(m_objCITADSession.Count - 1);
            }
            catch (Exception ex)
            {
                // Failures from creation or binding go to the log file under this method's name
                // and reach the user only as MSG001.
                clsCommon.fcnWriteLogFile("VanTinHanMucTongThe.frmINQ_Overall_Limit.btnInquiry_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Info);
            }
        }
        #endregion

        #region btnDelete_Click
        /// <summary>
        /// btnDelete_Click : Sự kiện button Delete
        /// </summary>
        protected void btnDelete_Click(object sender, EventArgs e)
        {
            try
            {
                // The key comes from txtMsg_Key, filled by the last subBindingForm. The
                // transaction is opened on the message queue module and committed once both
                // deletes succeed.
                string strMsg_key = txtMsg_Key.Text;
                TBLMESSAGE_QUEUEModule l_TBLMESSAGE_QUEUEModule = new TBLMESSAGE_QUEUEModule();
                l_TBLMESSAGE_QUEUEModule.BeginTransaction();
                try
                {
                    //Ghi thêm một transformation mới vào trong bảng audit
                    //Lấy giá trị transaction phục vụ cho việc ghi audit
                    TBLINQ_OVERALL_LIMIT l_TBLINQ_OVERALL_LIMIT = new TBLINQ_OVERALL_LIMIT();
                    l_TBLINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(strMsg_key);

                    //1. Bắt đầu ghi audit
                    string v_strTrxDate = Application["gstrCI_Date"].ToString();
                    string v_strUserID = Session["gstrLoginID"].ToString();
                    string v_strTrx_Content = "";

                    string v_strMsgKey = strMsg_key;
                    // The delete audit precedes the PROCESS check and passes the record's own
                    // PROCESS value.
                    clsCommon.fcnAudit(v_strMsgKey, (long)l_TBLINQ_OVERALL_LIMIT.O_CI_ID, v_strUserID, long.Parse("5"), v_strTrxDate,
                       l_TBLINQ_OVERALL_LIMIT.TRX_STATUS, v_strTrx_Content, "", "", "F",
                       (long)l_TBLINQ_OVERALL_LIMIT.PROCESS, l_TBLINQ_OVERALL_LIMIT.SERIAL_NO, l_TBLINQ_OVERALL_LIMIT.TRX_DATE, l_TBLINQ_OVERALL_LIMIT.TRX_TYPE);


                    //Kiểm tra điều kiện nếu bản tin chưa bị xử lý thì cho xóa (++ trường hợp đã lỗi Msg_Out)
                    if (l_TBLINQ_OVERALL_LIMIT.PROCESS == 9)//neu da dua thong diep vao timer thi hien bao xa thong diep da xu ly
                    {
                        // A record with PROCESS 9 is not deleted. TRXMSG74 is shown, the status
                        // box is refreshed from the stored record, and the handler returns.
                        MessageBox1.Show("TRXMSG74: " + clsCommon.fcnGetMessage("Trxmsg74"), CITAD.Common.MessageBoxType.Info);
                        v_mdlINQ_OVERALL_LIMIT.Rollback();
                        txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(l_TBLINQ_OVERALL_LIMIT.ID,"TBLINQ_OVERALL_LIMIT");
                        return;
                    }
                    //2. Thực hiện xóa bảng TBLMESSAGE_QUEUE
                    TBLMESSAGE_QUEUE l_tblMSG_QUEUE = new TBLMESSAGE_QUEUE();
                    // Deletes the queue row keyed by message key and the record's TRX_TYPE, then
                    // reloads and deletes the record itself before committing.
                    TBLMESSAGE_QUEUE.DomainObjectID v_objMSG_QUEUE = new TBLMESSAGE_QUEUE.DomainObjectID(strMsg_key, l_TBLINQ_OVERALL_LIMIT.TRX_TYPE);
                    l_tblMSG_QUEUE = l_TBLMESSAGE_QUEUEModule.GetById(v_objMSG_QUEUE);
                    l_TBLMESSAGE_QUEUEModule.Delete(l_tblMSG_QUEUE);

                    //3. Thực hiện xóa vào bảng TBLINQ_OVERALL_LIMIT
                    l_TBLINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(strMsg_key);
                    v_mdlINQ_OVERALL_LIMIT.Delete(l_TBLINQ_OVERALL_LIMIT);
                    l_TBLMESSAGE_QUEUEModule.Commit();


                    //Tiến hành xóa session
                    string strMsg_Key_Del = "";
                    // Same neighbour choice as subDeleteINQ_Overall_Limit: the previous key when
                    // the deleted key was last, otherwise the next one.
                    if (m_objCITADSession.IndexOf(strMsg_key) == m_objCITADSession.Count - 1)
                    {
                        //nếu vị trí message key trong sesson = số phần tử của session - 1
                        strMsg_Key_Del = m_objCITADSession.PreviousItem(strMsg_key);
                    }
                    else
                    {
                        strMsg_Key_Del = m_objCITADSession.NextItem(strMsg_key);
                    }

                    m_objCITADSession.Remove(strMsg_key);

                    if (m_objCITADSession.Count > 0)
                    {
                        // The neighbour is bound and buttons are recomputed, then PROCESS 9
                        // overrides Delete as elsewhere.
                        if (m_objCITADSession.Contains(strMsg_Key_Del))
                        {
                            //Cập nhật hiển thị mã KH sau khi xóa
                            v_tblINQ_OVERALL_LIMIT = v_mdlINQ_OVERALL_LIMIT.GetById(strMsg_Key_Del);
                            subBindingForm(v_tblINQ_OVERALL_LIMIT);
                            hidMsg_Key.Value = strMsg_Key_Del;
                            int intPos = m_objCITADSession.IndexOf(strMsg_Key_Del);
                            subSetButton(intPos);
                            if (v_tblINQ_OVERALL_LIMIT.PROCESS == 9)
                            {
                                btnDelete.Enabled = false;
                            }
                        }
                    }
                    else
                    {
                        subClearForm();
                        MessageBox1.Show("IGB00R3: " + clsCommon.fcnGetMessage("IGB00R3"), CITAD.Common.MessageBoxType.Info);
                    }
                }
                catch (Exception )
                {
                    // Any failure in the audit, lookups or deletes rolls back the queue module's
                    // transaction and shows MSG001.
                    l_TBLMESSAGE_QUEUEModule.Rollback();
                    MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Info);
                }
            }
            catch (Exception)
            {

            }
        }
        #endregion

        #region btnPrevious_Click
        /// <summary>
        /// btnPrevious_Click : Sự kiện button Previous
        /// </summary>
        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            // Exceptions from subPreviousClick are not caught in this handler.
            subPreviousClick();
        }
        #endregion

        #region btnNext_Click
        /// <summary>
        /// btnNext_Click : Sự kiện button Next
        /// </summary>
        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNextClick();
        }
        #endregion

        #region btnQuery_Click
        /// <summary>
        /// btnQuery_Click : Sự kiện button Query
        /// </summary>
        protected void btnQuery_Click(object sender, EventArgs e)
        {
            // Reloads the key list for the CI date and shows the newest record.
            subQuery();
        }
        #endregion

        #region cmdClose_Click
        /// <summary>
        /// cmdClose_Click : Sự kiện button Close
        /// </summary>
        protected void cmdClose_Click(object sender, EventArgs e)
        {
            Response.Redirect("~/Default.aspx");
        }
        #endregion

        #region btnOKDelete_Click
        /// <summary>
        /// btnOKDelete_Click : Sự kiện button btnOK
        /// </summary>
        protected void btnOKDelete_Click(object sender, EventArgs e)
        {
            try
            {
                // Runs the audit, queue deletion and record deletion in that order, with no
                // transaction. An exception stops the remaining steps and is caught here without a
                // message.
                subCreateTransMsg_Audit_ForDelete(txtMsg_Key.Text);
                subDel_Message_Queue(txtMsg_Key.Text, strTrxType);
                subDeleteINQ_Overall_Limit(txtMsg_Key.Text);
            }
            catch (Exception )
            {

            }
        }
        #endregion

        #region btnCancelDelete_Click
        /// <summary>
        /// btnCancelDelete_Click : Sự kiện button btnCancel
        /// </summary>
        protected void btnCancelDelete_Click(object sender, EventArgs e)
        {
            // Cancelling re-enables Delete and sets the label to count/count, so four keys show
            // 4/4.
            btnDelete.Enabled = true;
            subShowTotal(m_objCITADSession.Count, m_objCITADSession.Count);
        }
        #endregion
    }
}
