/*
 * Lets a user reply to an incoming letter (TBLLETTER_MSG) by creating or editing its linked reply
 * row (TBLLETTER_MSGX). On the first GET, subFormLoad reads an ordered list of message keys from a
 * CITADSession and shows the first one. Next and Previous then step through that list, using
 * hidMsg_Key as the current position. subObjectToForm loads the letter and any linked reply,
 * checks their MACs, fills the controls (including interbank-market details parsed from the
 * original transaction) and decides whether replying and printing are allowed. subSaveData
 * validates the text, then updates the existing reply or creates a new one in a single
 * transaction: it flushes, recomputes the MACs, writes an audit record and commits. subPrint puts
 * report parameters in Session and redirects to the report viewer.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Web;


namespace CITAD.Modules.TaoTraLoiTraSoatDen.Web
{
    public partial class TaoLenhTraLoiTraSoatDen : System.Web.UI.Page
    {
        /// <summary>
        /// Data modules for the incoming letters and their replies. The reply module's
        /// BeginTransaction, Flush, Commit and Rollback frame the writes in subSaveData, including
        /// the save of the original letter through m_mdl_LM.
        /// </summary>
        private TBLLETTER_MSGModule m_mdl_LM = new TBLLETTER_MSGModule();
        private TBLLETTER_MSGXModule m_mdl_LMX = new TBLLETTER_MSGXModule();
        private clsDAL m_objDAL = new clsDAL();
        /// <summary>
        /// Rebuilt by subFormLoad on every request, because page fields do not outlive a request.
        /// It holds the ordered message keys that the first display and the Next/Previous buttons
        /// walk through.
        /// </summary>
        private CITADSession m_objCITADSession; // Khai báo biến phiên làm việc
        private NHibernate.ITransaction stran;
        /// <summary>
        /// Asks the shared NHibernateSessionManager singleton for the current session on every
        /// access instead of caching it.
        /// </summary>
        private NHibernate.ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }  

        /// <summary>
        /// Form Load
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Page_Load(object sender, EventArgs e)
        {
            // Runs on every request, postbacks included. This way the message box is wired and the
            // session list is rebuilt before any button handler reads them, since ASP.NET raises
            // click events after Page_Load.
            MessageBox1.ScriptManager1 = ScriptManager1;
            subFormLoad();
            txtLetter_ContentX.Focus(); 
        }
        
        /// <summary>
        /// Next and Previous both rely on hidMsg_Key holding the key shown in the last render.
        /// </summary>
        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPrevious();
        }
        
        /// <summary>
        /// Saves the typed reply; subSaveData chooses between creating a reply and updating the
        /// existing one.
        /// </summary>
        protected void btnReply_Click(object sender, EventArgs e)
        {
            subSaveData();
        }       

        protected void btnPrint_Click(object sender, EventArgs e)
        {
            subPrint();
        }

        protected void btnDanhSach_Click(object sender, EventArgs e)
        {
            Response.Redirect("~/Modules/TaoTraLoiTraSoatDen/DanhSachLenhTraSoatDen.aspx");
        }
        
        /// <summary>
        /// Applies Session["gstrLanguage"], e.g. "en-US", to both the formatting and UI culture of
        /// the request thread before base.InitializeCulture. This is why ToShortDateString and
        /// resources on this page follow the user's language. With no value stored, the server
        /// default stays.
        /// </summary>
        protected override void InitializeCulture()
        {
            if (Session["gstrLanguage"] != null)
            {
                string strLanguage = (string)Session["gstrLanguage"];
                System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(strLanguage);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }
            base.InitializeCulture();
        }

        /// <summary>
        /// Clear tất cả những thông tin liên ngân hàng
        /// </summary>
        private void subClearLNH()
        {
            // Blanks the whole interbank-market block. subObjectToForm calls it before refilling,
            // so values from the previously shown message do not linger.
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

        /// <summary>
        /// Show current record position / total
        /// </summary>
        private void subShowTotal(int i_intCurrent)
        {
            // Shows a 1-based position against the size of the session list, e.g. position 2 with
            // five keys gives "2/5".
            lblTotalRecord.Text = i_intCurrent.ToString () + "/" + m_objCITADSession.Count.ToString ();
        }

        /// <summary>
        /// Form load
        /// </summary>
        private void  subFormLoad()
        {
            // Tạo phiên làm việc
            m_objCITADSession = new CITADSession("TAO_LENH_TRA_LOI_TRA_SOAT_DEN");

            // Controls keep their values through view state on postback, so the first record,
            // read-only state and navigation buttons are set up only on the initial GET. With an
            // empty session list the form stays blank and hidMsg_Key empty.
            if (!this.Page.IsPostBack)
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                subSetReadOnly(true);

                // Nếu Session đã tồn tại
                if (m_objCITADSession.Count > 0)
                {
                    string strMsgKey = m_objCITADSession.Item(0); // Lấy khóa đầu tiên trong Session
                    subObjectToForm(strMsgKey); // Hiển thị thông tin

                    // Nếu số lượng bản ghi > 1, cho phép di chuyển
                    if (m_objCITADSession.Count > 1)
                    {
                        // With a single key there is nothing to move to, so both navigation
                        // buttons stay disabled. subNext and subPrevious reapply the same rule on
                        // each click.
                        btnNext.Enabled = true;
                        btnPrevious.Enabled = true;
                    }
                    else
                    {
                        btnNext.Enabled = false;
                        btnPrevious.Enabled = false;
                    }

                    // Set Focus
                    ScriptManager1.SetFocus(txtLetter_ContentX.ClientID);
                }

            }
         
        }

       

        /// <summary>
        /// Button reply click
        /// Kiểm tra thông điệp gốc đã được sửa/ hủy hay chưa 
        /// trong tttt LMX ko thay đổi tttt 
        /// thêm n thông tin để xác nhận CONTENT 
        /// </summary>
        private void  subSaveData()
        {
            // The outer try only logs failures from the checks before the transaction starts. The
            // inner try also rolls the transaction back. Neither shows the user a message.
            try
            {
                // Whitespace-only text counts as empty. The trimmed text is then held to the 210
                // limit of fcnCheckLength.
                if(txtLetter_ContentX.Text.Trim().Length ==0)
                {
                    MessageBox1.Show("MORG164: " + clsCommon.fcnGetMessage("MORG164"), MessageBoxType.Warning);
                    ScriptManager1.SetFocus(txtLetter_ContentX);
                    return;
                }

                if (!clsCommon.fcnCheckLength(txtLetter_ContentX.Text.Trim(), 210))
                {
                    MessageBox1.Show("LMMSG08: " + clsCommon.fcnGetMessage("LMMSG08"), MessageBoxType.Warning);
                    ScriptManager1.SetFocus(txtLetter_ContentX);
                    return;
                }

                 try
                 {
                     //E2LOAN - 09/03/2015 - Update lại message theo biễu mẫu E2LOAN
                     m_mdl_LMX.BeginTransaction();
                     //Get lỏi tra lời người phản hồi
                     string key_reply = hidMsg_Key.Value;
                     // key_reply is whatever subObjectToForm last rendered, so the save always
                     // targets the letter on screen.
                     TBLLETTER_MSG objLetter = new TBLLETTER_MSG();
                     objLetter = m_mdl_LM.GetById(key_reply, true);

                     // PROCESS 11 on the original blocks any reply: the button is disabled and the
                     // form is reloaded to show the stored state.
                     if (objLetter.PROCESS == 11)
                     {
                         btnReply.Enabled = false;
                         MessageBox1.Show("TRXMSG55: " + clsCommon.fcnGetMessage("Trxmsg55"), MessageBoxType.Warning);
                         //Load lại thông tin lỗi tra lời
                         subObjectToForm(key_reply); return;
                     }
                    
                    //Lấy những lỗi hủy tương ứng
                    string strSQL = " FROM TBLLETTER_MSGX WHERE LET_SERIAL_NO ='" + fcnEscape(objLetter.SERIAL_NO) + "' AND LET_O_CI_ID = '" + objLetter.O_CI_ID + "'"
                            + " AND LET_TRX_DATE = '" + fcnEscape(objLetter.TRX_DATE) + "' AND LET_TRX_TYPE = '" + fcnEscape(objLetter.TRX_TYPE) + "' ";
                    // Reply rows are linked to the original through the four LET_ fields. A
                    // non-empty result takes the update path using only the first row. An empty
                    // result creates a new reply.
                    List<TBLLETTER_MSGX> listMsg = m_mdl_LMX.GetByQueryString(strSQL);

                     if (listMsg.Count > 0)
                     {
                         // Nếu thông điệp không ở trạng thái có thể sửa
                         if (!clsCommon.fcnIsEdit(1, objLetter.TRX_STATUS))
                         {
                             // When fcnIsEdit reports the original's status as not editable, only
                             // the user who created the existing reply may go on. Anyone else gets
                             // a disabled button and no message.
                             if (listMsg[0].ORIG_ID != Session["gstrLoginID"].ToString() )
                             {
                                 btnReply.Enabled = false;
                                 return;
                             }
                         }

                         // A '1' at index 3 of the reply's TRX_STATUS stops any further change
                         // here. The form is reloaded and the button disabled instead of saving.
                         TBLLETTER_MSGX objLetterX = listMsg[0];
                        // Update phản hồi
                        if (objLetterX.TRX_STATUS.Substring(3, 1) == "1")
                         {
                             subObjectToForm(key_reply);
                             btnReply.Enabled = false;
                             return;
                         }

                         // Only the reply's creator (ORIG_ID) may change its content; other users
                         // get LMMSG06.
                         if (objLetterX.ORIG_ID != Session["gstrLoginID"].ToString())
                         {
                             MessageBox1.Show("LMMSG06: " + clsCommon.fcnGetMessage("LMMSG06"), MessageBoxType.Warning);
                             return;
                         }
                        TBLLETTER_MSGX objLetterTemp = new TBLLETTER_MSGX();
                        // The reply is reloaded by ID and its MAC verified before anything is
                        // written. ID, status and process come from the reloaded row, while MAC
                        // and approval fields come from the query result. A mismatch shows TRXMSG4
                        // and rolls back.
                        objLetterTemp = m_mdl_LMX.GetById(objLetterX.ID, true);
                         if (!CITAD.Common.clsCommon.fcnCheckMAC(objLetterTemp.ID, objLetterTemp.TRX_STATUS, (int)objLetterTemp.PROCESS, objLetterX.MAC, objLetterX.APPR_IN_ID, objLetterX.APPR_IN_TIME))
                         {
                             btnReply.Enabled = false;
                             MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                             m_mdl_LMX.Rollback();
                             return;
                         }
                        // Update lại nội dung thông điệp lỗi hủy trả lời
                         if (clsCommon.fcnCheckLength(txtLetter_ContentX.Text, 210))
                           {
                             // Single quotes are doubled before fcnFomatContent, so the stored
                             // content holds '' wherever the user typed '.
                             objLetterX.LETTER_CONTENT = clsCommon.fcnFomatContent(txtLetter_ContentX.Text.Replace("'", "''"));
                           }
                           else
                           {
                               MessageBox1.Show("LMMSG08: " + clsCommon.fcnGetMessage("LMMSG08"), MessageBoxType.Warning);
                               return;
                           }


                         //E2LOAN - 09/03/2015 - Update lại tình trạng xử lý thông điệp
                         objLetterX.RCI_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                         // Both the update and create paths leave the reply at PROCESS 3.
                         objLetterX.PROCESS = 3;

                         //E2LOAN - 09/03/2015 - Update lại trạng thái xử lý thông điệp
                         string strTrxStatus = "110000000000";

                         // The status is twelve fixed characters, then a service flag at index 12,
                         // then "00", fifteen in all. A reply whose ID prefix fcnIsHighService
                         // accepts gets "110000000000000"; any other gets "110000000000100".
                         if (clsCommon.fcnIsHighService(objLetterX.ID.Substring(0, 2)))
                         {
                             strTrxStatus = strTrxStatus + "0" ;
                         }
                         else
                         {
                             strTrxStatus = strTrxStatus + "1" ;
                         }

                         strTrxStatus = strTrxStatus  + "00";
                         objLetterX.TRX_STATUS = strTrxStatus;

                         // The saving user becomes both creator and approver (APPR_IN_ID) of the
                         // reply.
                         objLetterX.ORIG_ID = Session["gstrLoginID"].ToString(); 
                                  
                         // Thống nhất cho khách hàng tạo bằng ngày liên ngân hàng
                         objLetterX.CREATE_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                         // The timestamp is the interbank business date from
                         // Application["gstrCI_Date"] followed by the server clock as HHmmss. With
                         // an eight-character date that gives the 14-character form
                         // subFormatDateTime expects. RCI_TIME is copied so both match, replacing
                         // the value set earlier.
                         objLetterX.RCI_TIME = objLetterX.CREATE_TIME;

                         //Set thông tin Approved
                         objLetterX.APPR_IN_ID = Session["gstrLoginID"].ToString();
                         objLetterX.APPR_IN_TIME  = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                         // Flushed before the checksum is built. fcnMakeMessage receives only the
                         // ID, so the new values must already be stored for the MAC text to
                         // include them. The MAC then needs a second SaveOrUpdate.
                         m_mdl_LMX.SaveOrUpdate(objLetterX);
                         m_mdl_LMX.Flush();

                         //Update checksum - thêm hiệu lực thông điệp vào checksum
                         string strNew_MsgBLOB = clsCommon.fcnMakeMessage(objLetterX.ID);
                         // The MAC covers the message text plus the status, process and approval
                         // fields just set. Changing any of them later without recomputing makes
                         // the check in subObjectToForm fail with TRXMSG4.
                         string strChecksum = clsCommon.fcnCreateMAC(strNew_MsgBLOB, objLetterX.TRX_STATUS, (int)objLetterX.PROCESS, objLetterX.APPR_IN_ID, objLetterX.APPR_IN_TIME);
                         objLetterX.MAC = strChecksum;
                         m_mdl_LMX.SaveOrUpdate(objLetterX);

                         // Lưu Audittrail
                         clsCommon.fcnAudit(objLetterX.ID, (long)objLetterX.O_CI_ID, Session["gstrLoginID"].ToString(), 2, Application["gstrCI_Date"].ToString(),
                             objLetterX.TRX_STATUS, objLetterX.MAC, strNew_MsgBLOB, objLetterX.MSG_REASON, "F", 3 , objLetterX.SERIAL_NO, objLetterX.TRX_DATE, objLetterX.TRX_TYPE);

                         // The commit comes after the audit call, so an exception from fcnAudit
                         // also rolls back the reply through the inner catch. The update path
                         // audits with action code 2, the create path with 1.
                         m_mdl_LMX.Commit();

                         // After the commit the controls are refreshed in place from the saved row
                         // rather than by a reload. Reply becomes disabled and printing enabled.
                         hidMsg_Key.Value = key_reply;

                         // Set RCI time
                         txtRCI_Time.Text = subFormatDateTime(objLetterX.CREATE_TIME);

                         // Set Status
                         txtTrxStatusName.Text = clsCommon.fcnGetStatus_S_Trx(objLetterX.ID, "TBLLETTER_MSGX");

                         btnReply.Enabled = false;
                         btnPrint.Enabled = true;

                         // Set ID
                         txtO_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetterX.O_CI_ID.ToString());
                         lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetterX.O_CI_ID.ToString());

                         txtR_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetterX.R_CI_ID.ToString());
                         lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetterX.R_CI_ID.ToString());
                     }
                     else
                     {
                         //Reply message
                         string strReply = "";
                         // Same 210-character check and quote doubling as the update path.
                         if (clsCommon.fcnCheckLength(txtLetter_ContentX.Text, 210))
                         {
                             strReply = clsCommon.fcnFomatContent(txtLetter_ContentX.Text.Replace("'", "''"));
                         }
                         else
                         {
                             MessageBox1.Show("LMMSG08: " + clsCommon.fcnGetMessage("LMMSG08"), MessageBoxType.Warning);
                             return;
                         }
                         string strServType = "";

                         // The radio choice gives the service type of a new reply: "HS" for rdbHV,
                         // "LS" otherwise. It feeds the key generator, the TRX_TYPE lookup and the
                         // status flag. The key also takes the last two digits of the current
                         // year.
                         if (rdbHV.Checked == true)
                             strServType = "HS"; // High value
                         else
                             strServType = "LS"; // Low value

                         // Generate Lappid
                         string strLappid = clsCommon.fcnCreateKey_Letter(strServType, DateTime.Now.Year.ToString().Substring(2, 2));

                         //E2LOAN - 09/03/2015 - Khi tạo mới thông điệp phải có thời gian tạo và RCI_TIME
                         TBLLETTER_MSGX objLetterX = new TBLLETTER_MSGX(strLappid);
                         // TRX_TYPE is the ID of the first TBLSERVICE_LIST row whose SERV_CODE
                         // equals the service type. If none matches, TRX_TYPE keeps whatever the
                         // new object started with.
                         TBLSERVICE_LISTModule objSl = new TBLSERVICE_LISTModule();
                         List<TBLSERVICE_LIST> lstSl = objSl.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE = '" + strServType + "'");
                         if (lstSl.Count > 0)
                         {
                             objLetterX.TRX_TYPE = lstSl[0].ID;
                         }

                         // Serial number and TRX_DATE both come from the interbank business date,
                         // not the calendar date.
                         objLetterX.SERIAL_NO = clsCommon.fcnCreateSerialNo_Letter(Application["gstrCI_Date"].ToString(), Application["gstrTAD_Code"].ToString());
                         objLetterX.TRX_DATE = Application["gstrCI_Date"].ToString();

                         //E2LOAN - 09/03/2015 - Update trạng thái thông điệp theo ngày thiết kế E2LOAN
                         string strTrxStatus = "110000000000";

                         // Same fifteen-character status as the update path, but here the flag
                         // comes from the chosen service type instead of the ID prefix.
                         if (clsCommon.fcnIsHighService(strServType))
                         {
                             strTrxStatus = strTrxStatus + "0";
                         }
                         else
                         {
                             strTrxStatus = strTrxStatus + "1";
                         }

                         strTrxStatus = strTrxStatus + "00";
                         objLetterX.TRX_STATUS = strTrxStatus;


                         objLetterX.PROCESS = 3; //E2LOAN - 09/03/2015 - Update phần trạng thái thông điệp theo ngày thiết kế E2LOAN

                         objLetterX.LETTER_CONTENT = strReply;
                         // MAC starts empty; it is filled in after the row has been saved and
                         // flushed.
                         objLetterX.MAC = "";
                         objLetterX.MSG_TYPE = "0200";
                         objLetterX.ORIG_ID = Session["gstrLoginID"].ToString();
                         // Copying the original's identifying fields into the LET_ fields is what
                         // lets the reply lookups in subObjectToForm and subSaveData find this row
                         // later.
                         objLetterX.LET_O_CI_ID = objLetter.O_CI_ID;
                         objLetterX.LET_SERIAL_NO = objLetter.SERIAL_NO;
                         objLetterX.LET_TRX_DATE = objLetter.TRX_DATE;
                         objLetterX.LET_TRX_TYPE = objLetter.TRX_TYPE;
                         // Thống nhất cho khách hàng tạo bằng ngày liên ngân hàng
                         objLetterX.CREATE_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                         objLetterX.RCI_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                        // Sender and receiver swap: the reply goes from the original's receiving
                        // bank back to its sender.
                        objLetterX.O_CI_ID = objLetter.R_CI_ID;
                        objLetterX.R_CI_ID = objLetter.O_CI_ID;
                        objLetterX.APPR_IN_ID = Session["gstrLoginID"].ToString();
                        objLetterX.APPR_IN_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                         // Save returns the stored object, which replaces the local reference
                         // before the MAC is set on it.
                         objLetterX = m_mdl_LMX.Save(objLetterX);

                         //E2LOAN - 09/03/2015 - Update trạng thái thông điệp gốc thành 'Tra lời UNVR'
                         objLetter.PROCESS = 10;

                         // The original is marked PROCESS 10 in the same transaction, saved
                         // through m_mdl_LM and flushed with the reply.
                         objLetter = m_mdl_LM.SaveOrUpdate(objLetter);
                         m_mdl_LMX.Flush();

                         // Update checksum

                         string strNew_MsgBLOB0 = clsCommon.fcnMakeMessage(strLappid);

                         objLetterX.MAC = clsCommon.fcnCreateMAC(strNew_MsgBLOB0, objLetterX.TRX_STATUS, (int)objLetterX.PROCESS, objLetterX.APPR_IN_ID, objLetterX.APPR_IN_TIME);
                         // The original's MAC must also be recomputed because PROCESS, which the
                         // MAC covers, just changed to 10. Without this, the original would fail
                         // fcnCheckMAC on its next display.
                         objLetter.MAC = CITAD.Common.clsCommon.fcnCreateMAC(CITAD.Common.clsCommon.fcnMakeMessage(objLetter.ID), objLetter.TRX_STATUS, (int)objLetter.PROCESS, objLetter.APPR_IN_ID, objLetter.APPR_IN_TIME);
                         m_mdl_LM.SaveOrUpdate(objLetter);
                         m_mdl_LMX.SaveOrUpdate(objLetterX);

                         // Lưu Audittrail
                         clsCommon.fcnAudit(objLetterX.ID, (long)objLetterX.O_CI_ID, Session["gstrLoginID"].ToString(), 1, Application["gstrCI_Date"].ToString(),
                             objLetterX.TRX_STATUS, objLetterX.MAC, strNew_MsgBLOB0, objLetterX.MSG_REASON, "F", 3, objLetterX.SERIAL_NO, objLetterX.TRX_DATE, objLetterX.TRX_TYPE);

                         m_mdl_LMX.Commit();

                         hidMsg_Key.Value = key_reply;

                         // Set RCI time
                         txtRCI_Time.Text = subFormatDateTime(objLetterX.CREATE_TIME);

                         // Set Status
                         txtTrxStatusName.Text = clsCommon.fcnGetStatus_S_Trx(objLetterX.ID, "TBLLETTER_MSGX");

                         btnReply.Enabled = false;
                         btnPrint.Enabled = true;

                         // Set ID
                         txtO_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetterX.O_CI_ID.ToString());
                         lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetterX.O_CI_ID.ToString());
                         txtR_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetterX.R_CI_ID.ToString());
                         lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetterX.R_CI_ID.ToString());
                     }

                 }
                 catch (Exception exp)
                 {
                     // Logs and rolls back; the user sees no message and the controls keep their
                     // current state.
                     clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.subRepply Exception 1", exp.Message);
                     m_mdl_LMX.Rollback();

                 }
            }
            catch (Exception exp)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.subRepply Exception ", exp.Message);
            }
        }

        /// <summary>
        /// Format date with time
        /// </summary>
        /// <param name="strDate">datetime string</param>
        /// <returns></returns>
        private string  subFormatDateTime(string strDate)
        {
            // Expects digits in yyyyMMddHHmmss or yyyyMMdd order. Fourteen characters give
            // "dd/MM/yyyy HH:mm:ss", eight give "dd/MM/yyyy", and null or any other length gives
            // "". The characters themselves are not checked.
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

        /// <summary>
        /// Escape giá trị chuỗi trong câu truy vấn
        /// </summary>
        /// <param name="i_strValue"></param>
        /// <returns></returns>
        private string fcnEscape(string i_strValue)
        {
            // Concatenating with "" turns null into an empty string before quotes are doubled,
            // e.g. ab'c becomes ab''c.
            return (i_strValue + "").Replace("'", "''");
        }
        
        /// <summary>
        /// Gán giá trị Object lên Form
        /// </summary>
        /// <param name="i_strMsg_Key">Khóa của thông điệp cần hiển thị</param>
        private void subObjectToForm(string i_strMsg_Key)
        {
            try
            {
                // Reply starts disabled; only the reply-owner case and the no-reply PROCESS 7 case
                // below turn it back on.
                btnReply.Enabled = false;

                string strSQLQuery = "FROM TBLLETTER_MSG WHERE MSG_KEY ='" + fcnEscape(i_strMsg_Key) + "'";
                List<TBLLETTER_MSG> listMsg = m_mdl_LM.GetByQueryString(strSQLQuery);

                // With no letter for the key, only hidMsg_Key and the counter change. The controls
                // keep the previous message's values.
                if (listMsg.Count > 0)
                {
                    TBLLETTER_MSG objLetter = listMsg[0];

                    if (objLetter.PROCESS == 11 )
                    {
                        btnReply.Enabled = false;
                    }

                    btnPrint.Enabled = false ;

                    string strSQL = "FROM TBLLETTER_MSGX WHERE LET_SERIAL_NO ='" + fcnEscape(objLetter.SERIAL_NO) + "' AND LET_O_CI_ID = '" + objLetter.O_CI_ID + "'"
                        + " AND LET_TRX_DATE = '" + fcnEscape(objLetter.TRX_DATE) + "' AND LET_TRX_TYPE = '" + fcnEscape(objLetter.TRX_TYPE) + "' ";

                    List<TBLLETTER_MSGX> listMsg1 = m_mdl_LMX.GetByQueryString(strSQL);
                    if (listMsg1.Count > 0)
                    {
                        btnReply.Enabled = false ;
                        btnPrint.Enabled = true;
                        // A bad MAC on the original shows TRXMSG4 and locks the form with printing
                        // off, but the reply row is still checked and displayed.
                        if (!fcnCheckMAC(objLetter))
                        {
                            subSetReadOnly(true);
                            btnPrint.Enabled = false;
                        }
                        TBLLETTER_MSGX objLetterX = listMsg1[0];
                        objLetterX = listMsg1[0];
                        if (!CITAD.Common.clsCommon.fcnCheckMAC(objLetterX.ID, objLetterX.TRX_STATUS, (int)objLetterX.PROCESS, objLetterX.MAC, objLetterX.APPR_IN_ID, objLetterX.APPR_IN_TIME))
                        {
                            subSetReadOnly(true);
                            btnReply.Enabled = false;
                            btnPrint.Enabled = false;
                            MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                        }
                        else
                        {
                            // The reply is editable only when its MAC is valid, it is at PROCESS 6
                            // and the current user created it.
                            if (objLetterX.PROCESS.ToString() == "6" && objLetterX.ORIG_ID == Session["gstrLoginID"].ToString())
                            {
                                btnReply.Enabled = true;
                                txtLetter_ContentX.Enabled = true;
                                txtLetter_ContentX.ReadOnly = false;
                            }
                        }
                        //E2LOAN - 09/03/2015 - Bỏ set lại ngày tạo ở form tạo thông điệp phản hồi 
                        txtO_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetterX.O_CI_ID.ToString());
                        lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetterX.O_CI_ID.ToString());

                        txtR_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetterX.R_CI_ID.ToString());
                        lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetterX.R_CI_ID.ToString());
                        txtTrxDate.Text = clsCommon.fcnShortDateExact(objLetterX.TRX_DATE).ToShortDateString();
                        txtSerial_No.Text = objLetter.SERIAL_NO;
                        txtUser_ID.Text = objLetterX.ORIG_ID;
                        //Get Creat time from TBLLETTER_MSGX
                        txtRCI_Time.Text = subFormatDateTime(objLetterX.CREATE_TIME);

                        // When an approver is recorded, it replaces the creator in the user field.
                        if (objLetterX.APPR_ID != null)
                        {
                            txtUser_ID.Text = objLetterX.APPR_ID;
                        }

                        if (objLetter.SD_TIME != null && objLetter.SD_TIME.Length > 0)
                            txtSD_Time.Text = clsCommon.fcnDateExact(objLetter.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");

                        txtTrxStatusName.Text = clsCommon.fcnGetStatus_S_Trx(objLetterX.ID, "TBLLETTER_MSGX");

                        if (objLetter.TRX_DATE_ORG != null && objLetter.TRX_DATE_ORG.Length > 0)
                            txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(objLetter.TRX_DATE_ORG).ToString("dd/MM/yyyy"); ;
                        txtSerial_No_Org.Text = objLetter.SERIAL_NO_ORG;
                        // The radio buttons mirror the reply's ID prefix as judged by
                        // fcnIsHighService.
                        bool blDirect = clsCommon.fcnIsHighService(objLetterX.ID.Substring(0, 2));
                        if (blDirect)
                        {
                            rdbHV.Checked = true;
                            rdbLV.Checked = false;
                        }
                        else
                        {
                            rdbHV.Checked = false;
                            rdbLV.Checked = true;
                        }
                        txtO_Indirect_ID_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetter.O_INDIRECT_ORG.ToString());
                        lblO_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetter.O_INDIRECT_ORG.ToString());
                        txtR_Indirect_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetter.R_INDIRECT_ORG.ToString());
                        lblR_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetter.R_INDIRECT_ORG.ToString());

                        //Content
                        txtLetter_Content.Text = objLetter.LETTER_CONTENT;

                        // A 14-character RCI_TIME overrides the creation time shown above.
                        if (objLetterX.RCI_TIME != null && objLetterX.RCI_TIME.Trim().Length == 14)
                        {
                            txtRCI_Time.Text = clsCommon.fcnDateExact(objLetterX.RCI_TIME).ToString("dd/MM/yyyy HH:mm:ss");
                        }

                        txtLetter_ContentX.Text = objLetterX.LETTER_CONTENT;
                        // hidMAC holds the original letter's MAC in both branches, never the
                        // reply's.
                        hidMAC.Value = objLetter.MAC;
                                                
                    }
                    else
                    {
                        //Chỗ này kiểm soát KH không được sửa. EMS-56722
                        string strTrxStatus = objLetter.TRX_STATUS;
                        string strProcess = objLetter.PROCESS.ToString();
                        // With no reply yet, replying and printing are allowed only when the
                        // original's TRX_STATUS has '1' at index 5 and PROCESS is 7, e.g.
                        // "000001..." with process 7. Otherwise the reply fields are locked.
                        if (strTrxStatus.Substring(5, 1) == "1" && strProcess == "7")
                        {
                            btnPrint.Enabled = true;
                            btnReply.Enabled = true;
                            txtRCI_Time.ReadOnly = false;
                            txtLetter_ContentX.ReadOnly = false;
                        }
                        else
                        {
                            btnPrint.Enabled = false;
                            btnReply.Enabled = false;
                            txtRCI_Time.ReadOnly = true;
                            txtLetter_ContentX.ReadOnly = true;
                        }

                        txtO_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetter.O_CI_ID.ToString());
                        lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetter.O_CI_ID.ToString());

                        txtR_CI_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetter.R_CI_ID.ToString());
                        lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetter.R_CI_ID.ToString());
                        if (objLetter.TRX_DATE != null && objLetter.TRX_DATE.Length > 0)
                            txtTrxDate.Text = clsCommon.fcnShortDateExact(objLetter.TRX_DATE).ToString("dd/MM/yyyy");
                        txtSerial_No.Text = objLetter.SERIAL_NO;
                        // The user field shows the current login, since any reply would be created
                        // by that user.
                        txtUser_ID.Text = Session["gstrLoginID"].ToString();
                        if (objLetter.SD_TIME != null && objLetter.SD_TIME.Length > 0)
                            txtSD_Time.Text = clsCommon.fcnDateExact(objLetter.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");

                        // The status name is read from TBLLETTER_MSG here, but from TBLLETTER_MSGX
                        // in the branch with a reply.
                        txtTrxStatusName.Text = clsCommon.fcnGetStatus_S_Trx(objLetter.ID, "TBLLETTER_MSG");

                        if (objLetter.TRX_DATE_ORG != null && objLetter.TRX_DATE_ORG.Length > 0)
                            txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(objLetter.TRX_DATE_ORG).ToString("dd/MM/yyyy"); ;
                        txtSerial_No_Org.Text = objLetter.SERIAL_NO_ORG;
                        bool blDirect = clsCommon.fcnIsHighService(objLetter.ID.Substring(0, 2));
                        if (blDirect)
                        {
                            rdbHV.Checked = true;
                            rdbLV.Checked = false;
                        }
                        else
                        {
                            rdbHV.Checked = false;
                            rdbLV.Checked = true;
                        }
                        txtO_Indirect_ID_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetter.O_INDIRECT_ORG.ToString());
                        lblO_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetter.O_INDIRECT_ORG.ToString());
                        txtR_Indirect_Code.Text = clsCommon.fcnGetCICode_ByCI_ID(objLetter.R_INDIRECT_ORG.ToString());
                        lblR_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(objLetter.R_INDIRECT_ORG.ToString());


                        //Content
                        txtLetter_Content.Text = objLetter.LETTER_CONTENT;
                        txtLetter_ContentX.Text = "";
                        hidMAC.Value = objLetter.MAC;

                    }

                    # region Set interbank infor
                    // The original transaction is found through the letter's *_ORG fields. When
                    // none is found or OPERT2 is empty, the interbank block keeps its previous
                    // visibility and contents.
                    string strQueryM = "FROM TBLTRANSACTIONMSG_ORG WHERE SERIAL_NO = '" + fcnEscape(objLetter.SERIAL_NO_ORG)
                        + "' AND O_CI_ID = '" + objLetter.O_CI_ID_ORG
                        + "' AND TRX_DATE = '" + fcnEscape(objLetter.TRX_DATE_ORG)
                        + "' AND TRX_TYPE = '" + fcnEscape(objLetter.TRX_TYPE_ORG) + "' ";

                    List<TBLTRANSACTIONMSG_ORG> listMsg2 = new TBLTRANSACTIONMSG_ORGModule().GetByQueryString(strQueryM);
                    if (listMsg2.Count > 0)
                    {
                        TBLTRANSACTIONMSG_ORG objMsg = listMsg2[0];
                        //Query Interbank market xem có phải là giao dịch TI và TO hay ko?
                        if (objMsg.OPERT2 + "" != "")
                        {
                            subClearLNH();

                            // When OPERT2 has no TBLOPERATION2 row, the message is treated as an
                            // interbank-market transaction and its REFERENCE is parsed. Otherwise
                            // the block is hidden.
                            TBLOPERATION2 objOperation2 = new TBLOPERATION2Module().GetById(objMsg.OPERT2.ToString());

                            //Nếu là giao dịch TI hoặc TO
                            if (objOperation2 == null)
                            {

                                // REFERENCE is read by position: 0-7 date as ddMMyyyy, 8-12 rate,
                                // 13-16 term, 17-18 currency ID, and from 19 on the valuable-paper
                                // ID, used only for type "902". A shorter reference makes
                                // Substring throw. The outer catch then logs it and skips updating
                                // hidMsg_Key and the counter.
                                string strReference = objMsg.REFERENCE;
                                //Trx_Date
                                string strTemp = strReference.Substring(0, 8);
                                dtpTRX_Date.Text = strTemp.Substring(0, 2) + "/" + strTemp.Substring(2, 2) + "/" + strTemp.Substring(4, 4);
                                TBLTRX_TYPEModule mdlTrxType = new TBLTRX_TYPEModule();
                                TBLTRX_TYPE objTrxType = mdlTrxType.GetById(objMsg.OPERT2.ToString());
                                txtTrxType.Text = objTrxType.ID;
                                // NAME_E is used when the language is "en-US", NAME_V for any
                                // other value.
                                if (Session["gstrLanguage"].ToString() == "en-US")
                                    lblTrxType.Text = objTrxType.NAME_E;
                                else
                                    lblTrxType.Text = objTrxType.NAME_V;
                                //Lãi suất
                                txtLaiSuat.Text = strReference.Substring(8, 5);
                                //kỳ hạn
                                txtKyHan.Text = strReference.Substring(13, 4);
                                TBLCURRENCYModule mdlCy = new TBLCURRENCYModule();
                                TBLCURRENCY objCurrency = mdlCy.GetById(strReference.Substring(17, 2));
                                txtCurrency2.Text = objCurrency.ID;
                                lblCurrency.Text = objCurrency.CURRENCY;
                                //Check xem có phải giấy tờ có giá chưa?
                                if (objTrxType.ID.Equals("902"))
                                {
                                    TBLVALUABLE_PAPERSModule mdlValuablePapers = new TBLVALUABLE_PAPERSModule();
                                    TBLVALUABLE_PAPERS objValuablePapers = mdlValuablePapers.GetById(strReference.Substring(19, strReference.Length - 19));
                                    txtValuablePapers.Text = objValuablePapers.ID;
                                    if (Session["gstrLanguage"].ToString() == "en-US")
                                        lblValuablePapers.Text = objValuablePapers.NAME_E;
                                    else
                                        lblValuablePapers.Text = objValuablePapers.NAME_V;
                                }
                                fdsInterbankMarket.Visible = true;
                            }
                            else
                            {
                                fdsInterbankMarket.Visible = false;
                            }
                        }
                    }
                    #endregion Set interbank infor


                }
                // Runs even when the letter was not found, so navigation continues from the
                // requested key.
                hidMsg_Key.Value = i_strMsg_Key;
                // IndexOf is zero-based; adding one gives the 1-based position shown by
                // subShowTotal.
                int intCost = m_objCITADSession.IndexOf(i_strMsg_Key) + 1;
                subShowTotal(intCost);
            }
            catch (Exception exp)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.subObjectToForm", exp.Message);
            }
        }
        
        /// <summary>
        /// check mac lỗi tra lời
        /// </summary>
        /// <param name="i_objLetterMsg"></param>
        /// <returns></returns>
        private bool fcnCheckMAC(TBLLETTER_MSG i_objLetterMsg)
        {
            // Shows TRXMSG4 when the check fails but leaves locking the form to the caller.
            bool blCheckMAC = CITAD.Common.clsCommon.fcnCheckMAC(i_objLetterMsg.ID, i_objLetterMsg.TRX_STATUS, (int)i_objLetterMsg.PROCESS, i_objLetterMsg.MAC, i_objLetterMsg.APPR_IN_ID, i_objLetterMsg.APPR_IN_TIME);

            if (!blCheckMAC)
            {
                MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
            }
            return blCheckMAC;
        }


        /// <summary>
        /// Hỗ trợ di chuyển lùi lại trước
        /// </summary>
        private void subPrevious()
        {
            try
            {
                //Chỉ 1 mình thì ẩn nút di chuyển
                if (m_objCITADSession.Count <= 1)
                {
                    btnNext.Enabled = false;
                    btnPrevious.Enabled = false;
                }
                else
                {
                    btnNext.Enabled = true;
                    btnPrevious.Enabled = true;
                }
                // PreviousItem receives the current key. An empty result, or an empty hidMsg_Key,
                // leaves the form unchanged.
                if (hidMsg_Key.Value != "")
                {
                    //Di chuyển trước
                    string strMsgKey = m_objCITADSession.PreviousItem(hidMsg_Key.Value);
                    if (strMsgKey.Length > 0)
                    {
                        subObjectToForm(strMsgKey);
                    }
                }
            }
            catch (Exception exp)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.Previous", exp.Message);
                // Logs, then rethrows with the same message, so the error reaches the page instead
                // of being swallowed.
                throw new Exception(exp.Message);
            }
        }


        /// <summary>
        /// Hỗ trợ di chuyển sang sau
        /// </summary>
        private void  subNext()
        {
            try
            {
                //Chỉ 1 mình thì ẩn nút di chuyển
                if (m_objCITADSession.Count <= 1)
                {
                    btnNext.Enabled = false;
                    btnPrevious.Enabled = false;
                }
                else
                {
                    btnNext.Enabled = true;
                    btnPrevious.Enabled = true;
                }
                if (hidMsg_Key.Value != "")
                {
                    //Di chuyển sau
                    string strMsgKey = m_objCITADSession.NextItem(hidMsg_Key.Value);
                    if (strMsgKey.Length > 0)
                    {
                        subObjectToForm(strMsgKey);
                    }
                }
            }
            catch (Exception exp)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.Next", exp.Message);
                // Same log-and-rethrow handling as subPrevious.
                throw new Exception(exp.Message);
            }
        }
        
        /// <summary>
        /// Hàm setReadOnly;
        /// </summary>
        private void subSetReadOnly(bool i_blIsReadOnly)
        {
            // Toggles every data field at once, including the reply box that subObjectToForm may
            // reopen afterwards.
            txtO_CI_Code.ReadOnly = i_blIsReadOnly;
            txtR_CI_Code.ReadOnly = i_blIsReadOnly;
            txtSD_Time.ReadOnly = i_blIsReadOnly;
            txtSerial_No.ReadOnly = i_blIsReadOnly;
            txtUser_ID.ReadOnly = i_blIsReadOnly;
            txtTrxDate.ReadOnly = i_blIsReadOnly;
            txtTrxStatusName.ReadOnly = i_blIsReadOnly;
            txtTrx_Date_Org.ReadOnly = i_blIsReadOnly;
            txtSerial_No_Org.ReadOnly = i_blIsReadOnly;
            txtO_Indirect_ID_Code.ReadOnly = i_blIsReadOnly;
            txtR_Indirect_Code.ReadOnly = i_blIsReadOnly;
            txtLetter_Content.ReadOnly = i_blIsReadOnly;
            txtRCI_Time.ReadOnly = i_blIsReadOnly;
            txtLetter_ContentX.ReadOnly = i_blIsReadOnly;
            dtpTRX_Date.ReadOnly = i_blIsReadOnly;
            txtTrxType.ReadOnly = i_blIsReadOnly;
            txtLaiSuat.ReadOnly = i_blIsReadOnly;
            txtKyHan.ReadOnly = i_blIsReadOnly;
            txtCurrency2.ReadOnly = i_blIsReadOnly;
            txtValuablePapers.ReadOnly = i_blIsReadOnly;
        }

        /// <summary>
        /// print
        /// </summary>
        private void subPrint()
        {
            try
            {
                CitadPrint objPrint = new CitadPrint();
                // Prints the letter whose key is in hidMsg_Key, i.e. the one currently displayed.
                objPrint.PrintLETTER_MSG(hidMsg_Key.Value);

                if (objPrint.Success == false)
                {
                    MessageBox1.Show(objPrint.Error);
                    return;
                }
                // Lưu các giá trị vào biến Session mà trang Form lay du lieu can
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Session.Add("TenPara", objPrint.Param);
                Session.Add("GiaTriPara", objPrint.ParamValue);
                Session.Add("TenBaoCao", objPrint.ReportName);
                // Chuyển đến trang báo cáo
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception exp)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraSoat.Print", exp.Message);
                // Rethrows after logging, so the error still reaches the page.
                throw exp;
            }
        }

    }
}
