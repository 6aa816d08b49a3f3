/*
 * Shows incoming pre-authorized debit records from TBLPRE_AUTH_DEBITX one at a time so a
 * controller can review and approve them. Page_Load reads the list of message keys that
 * CITADSession keeps under "pstrTrxList" and shows the first one. Previous and Next move through
 * that list, and each move calls subObjectToForm, which loads the record, its original transfer
 * message and the names of the credit institutions into read-only controls. The current key and
 * the record's MAC stay in hidden fields between postbacks. When the e-sign environment switch is
 * on, approval also depends on a per-session permission flag and on client-side signing script
 * registered on first load. The approval itself is handed to clsApproveTransaction, and the form
 * is reloaded afterwards.
 */
namespace CITAD.Modules.KiemSoatLenhChuyenDen.Web
{
    using System;
    using System.Web.UI;
    using System.Web.UI.WebControls;
    using CITAD.Data;
    using CITAD.Core.Domain;
    using System.Globalization;
    using System.Threading;

    using CITAD.Common;
    using CITAD.Web;
    using NHibernate;

    public partial class frmAppIncom_PAD : System.Web.UI.Page
    {
        #region "Khai báo biến Form"

        /// <summary>
        /// Page controls are grouped by area: header fields, sender group (GroupBox1), receiver
        /// group (GroupBox2), then body details, the accept/reject choice and the navigation
        /// buttons. subObjectToForm fills them and SetReadOnlyUI locks them.
        /// </summary>
        protected ScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel5;

        protected System.Web.UI.WebControls.Label lblRelation_No;
        protected System.Web.UI.WebControls.TextBox txtRelation_No;
        protected System.Web.UI.WebControls.Label lblServ_Code;
        protected System.Web.UI.WebControls.TextBox txtServ_Code;
        protected System.Web.UI.WebControls.Label lblO_CI_ID;
        protected System.Web.UI.WebControls.TextBox txtOCI_Code;
        protected System.Web.UI.WebControls.Label lblOCI_Name;
        protected System.Web.UI.WebControls.Label lblDate;
        protected System.Web.UI.WebControls.TextBox txtDate;
        protected System.Web.UI.WebControls.TextBox txtTime;
        protected System.Web.UI.WebControls.Label lblRCI_ID;
        protected System.Web.UI.WebControls.TextBox txtRCI_Code;
        protected System.Web.UI.WebControls.Label lblRCI_Name;
        protected System.Web.UI.WebControls.Label lblUser_ID;
        protected System.Web.UI.WebControls.TextBox txtUser_ID;
        protected System.Web.UI.WebControls.Label lblAmount;
        protected System.Web.UI.WebControls.TextBox txtAmount;
        protected System.Web.UI.WebControls.TextBox txtCurrency;
        protected System.Web.UI.WebControls.Label lblSerial_No;
        protected System.Web.UI.WebControls.TextBox txtSerial_No;
        protected System.Web.UI.WebControls.Label lblSD_Time;
        protected System.Web.UI.WebControls.TextBox txtDisplaySDTime;
        protected System.Web.UI.WebControls.Label lblTrx_Status;
        protected System.Web.UI.WebControls.TextBox txtStatus;

        protected System.Web.UI.WebControls.Label GroupBox1;
        protected System.Web.UI.WebControls.Label lblSD_Name;
        protected System.Web.UI.WebControls.TextBox txtSD_Name;
        protected System.Web.UI.WebControls.Label lblSD_ADDR;
        protected System.Web.UI.WebControls.TextBox txtSD_ADDR;
        protected System.Web.UI.WebControls.Label lblSD_ACCNT;
        protected System.Web.UI.WebControls.TextBox txtSD_ACCNT;
        protected System.Web.UI.WebControls.Label lblSD_Code;
        protected System.Web.UI.WebControls.TextBox txtSD_Code;
        protected System.Web.UI.WebControls.Label lblO_Indirect;
        protected System.Web.UI.WebControls.TextBox txtO_Indirect_Code;
        protected System.Web.UI.WebControls.Label lblO_Indirect_Name;

        protected System.Web.UI.WebControls.Label GroupBox2;
        protected System.Web.UI.WebControls.Label lblRV_Name;
        protected System.Web.UI.WebControls.TextBox txtRV_Name;
        protected System.Web.UI.WebControls.Label lblRV_ADDR;
        protected System.Web.UI.WebControls.TextBox txtRV_ADDR;
        protected System.Web.UI.WebControls.Label lblRV_ACCNT;
        protected System.Web.UI.WebControls.TextBox txtRV_ACCNT;
        protected System.Web.UI.WebControls.Label lblRV_Code;
        protected System.Web.UI.WebControls.TextBox txtRV_Code;
        protected System.Web.UI.WebControls.Label lblR_Indirect_ID;
        protected System.Web.UI.WebControls.TextBox txtR_Indirect_Code;
        protected System.Web.UI.WebControls.Label lblR_Indirect_Name;

        protected System.Web.UI.WebControls.Label lblReference;
        protected System.Web.UI.WebControls.TextBox txtReference;
        protected System.Web.UI.WebControls.Label lblContent;
        protected System.Web.UI.WebControls.TextBox txtContent;
        protected System.Web.UI.WebControls.Label lblOPRT1;
        protected System.Web.UI.WebControls.TextBox txtOPRT1;
        protected System.Web.UI.WebControls.Label lblDisplay_OP1;
        protected System.Web.UI.WebControls.Label lblOPRT2;
        protected System.Web.UI.WebControls.TextBox txtOPRT2;
        protected System.Web.UI.WebControls.Label lblDisplay_OP2;
        protected System.Web.UI.WebControls.Label lblFee_Flag;
        protected System.Web.UI.WebControls.TextBox txtFeeFlag;
        protected System.Web.UI.WebControls.Label lblFeeCI;
        protected System.Web.UI.WebControls.TextBox txtFeeCICode;
        protected System.Web.UI.WebControls.Label lblFeeCIName;
        protected System.Web.UI.HtmlControls.HtmlGenericControl fdsDebit;
        protected System.Web.UI.WebControls.Label lblDebit;

        protected System.Web.UI.WebControls.RadioButton rdbAccept;
        protected System.Web.UI.WebControls.RadioButton rdbReject;
        protected System.Web.UI.WebControls.TextBox txtReject_Reason;

        protected System.Web.UI.WebControls.Button btnApprove;
        protected System.Web.UI.WebControls.Button btnPrevious;
        protected System.Web.UI.WebControls.Button btnNext;
        protected System.Web.UI.WebControls.Button btnClose;
        protected Label lblCount;
        protected Label lblTotal;
        protected Label lblSD_Indentify;
        protected TextBox txtSD_Indentify;
        protected Label lblRV_Indentify;
        protected TextBox txtRV_Indentify;
        protected TextBox txtTax_Code;

        protected Label lblTax_Code;

        #endregion

        #region "Khai bao bien hidden"
        /// <summary>
        /// Hidden fields carry values across postbacks. hidMsg_Key is the key of the record on
        /// screen, and navigation and approval read it. The ID fields keep the database IDs behind
        /// the code text boxes.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidO_CI_ID;
        protected System.Web.UI.WebControls.HiddenField hidMsg_Key;
        protected System.Web.UI.WebControls.HiddenField hidR_CI_ID;
        protected System.Web.UI.WebControls.HiddenField hidO_Indirect_ID;
        protected System.Web.UI.WebControls.HiddenField hidR_Indirect_ID;
        protected System.Web.UI.WebControls.HiddenField hidFeeCI_ID;
        protected System.Web.UI.WebControls.HiddenField hidlblO_Indirect_Name;
        protected System.Web.UI.WebControls.HiddenField hidlblR_Indirect_Name;
        protected System.Web.UI.WebControls.HiddenField hidlblFeeCIName;

        
        /// <summary>
        /// Holds the MAC the record had when it was displayed. subApprove compares it with the
        /// stored MAC to detect a change made since then, and btnApprove_Click passes it on to the
        /// approval call.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidMAC;
        protected global::CITAD.Controls.MessageBox MessageBox1;

        /// <summary>
        /// Filled by fcnINIT_VALID_ESIGN_INFO and read or written by the signing script. Their
        /// values are posted back to fcnApproveINCOME.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidUSER_CERT_APPR;
        protected System.Web.UI.WebControls.HiddenField hidESIGN_CONTENT;
        protected System.Web.UI.WebControls.HiddenField hidESIGN_MESSAGE;
        protected System.Web.UI.WebControls.HiddenField hidRESULT_VALID_ESIGN;
        /// <summary>
        /// Set on every request in Page_Load from the "ESGNCHK" environment control. It is true
        /// only when that control equals "1".
        /// </summary>
        bool USE_ESIGN;
        #endregion


        #region "Khai báo Session"

        /// <summary>
        /// Recreated on each Page_Load over the "pstrTrxList" key list. It supplies the count, the
        /// index and the previous/next keys used for navigation and for the "n/total" label.
        /// </summary>
        private CITADSession m_objCITADSession;
        #endregion

        #region "Hàm chuyển giá trị Transaction Object sang Form"

        /// <summary>
        /// Used by subObjectToForm for the query by MSG_KEY. The other methods create their own
        /// module instances.
        /// </summary>
        private TBLPRE_AUTH_DEBITXModule m_mdlPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
        #endregion

        #region "Properties"
        /// <summary>
        /// Returns the session held by the NHibernateSessionManager singleton, fetched again on
        /// each access.
        /// </summary>
        private ISession NHibernateSession
        {
            get
            {
                return global::CITAD.Data.NHibernateSessionManager.Instance.GetSession();
            }
        }
        #endregion

        #region "Các hàm Fill dữ liệu vào Control"
        /// <summary>
        /// Loads one record by message key and fills every control. It updates the position label,
        /// finds the original transfer message, runs the MAC and status checks that decide whether
        /// Approve is enabled, and finally makes the fields read-only.
        /// </summary>
        private void subObjectToForm(string i_strMsgKey)
        {
            // An empty key returns before anything changes, so the record shown earlier stays on
            // screen.
            if (i_strMsgKey == "")
            {
                return;
            }

            
            
            // The key is stored first, so Next, Previous and Approve use it even if the lookup
            // below finds nothing.
            hidMsg_Key.Value = i_strMsgKey; // Luu tru tri
            int iIndex = m_objCITADSession.IndexOf(i_strMsgKey);
            // The list index is zero-based, so it is shifted for display. For example, index 2 in
            // a list of 5 shows "3/5".
            subShowTotal(iIndex + 1);
            // Lay data tu form
            string strCondition = "";
            // Single quotes in the key are doubled before the key is placed inside the quoted
            // literal of this query.
            strCondition = " FROM TBLPRE_AUTH_DEBITX WHERE MSG_KEY = '" + i_strMsgKey.Replace("'", "''") + "'";
            System.Collections.Generic.List<TBLPRE_AUTH_DEBITX> temp = m_mdlPRE_AUTH_DEBITXModule.GetByQueryString(strCondition);
            // When no row matches, the method returns after updating the key and the counter. The
            // other controls keep the values of the earlier record.
            if (temp.Count < 1)
            {
                return;
            }
            TBLPRE_AUTH_DEBITX objPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITX();
            // The first row of the result is used. The empty object created on the line above is
            // replaced at once.
            objPRE_AUTH_DEBITX = temp[0];


            TBLPRE_AUTH_DEBITXModule objPRE_AUTH_DEBITXModule=new TBLPRE_AUTH_DEBITXModule();
            // The same record is loaded a second time by ID, and the MAC and status checks at the
            // end of the method use this copy.
            TBLPRE_AUTH_DEBITX obj_thisTrx = objPRE_AUTH_DEBITXModule.GetById(i_strMsgKey);
            
            // Starts as an empty instance. When no original message is found, the body section
            // below is filled from its unset properties.
            TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();
            // Tim den thong diep goc
            TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
            // The original message is looked up only when all three reference columns (originating
            // CI, date and serial number) are present.
            if (objPRE_AUTH_DEBITX.O_CI_ID_ORG != null &&
                objPRE_AUTH_DEBITX.TRX_DATE_ORG != null &&
                objPRE_AUTH_DEBITX.SERIAL_NO_ORG != null  )
            {
                // Builds an HQL condition on originating CI, transaction date and serial number.
                // The first match, if there is one, replaces the empty instance.
                string strSql = " FROM TBLTRANSACTIONMSG_ORG WHERE O_CI_ID= " + objPRE_AUTH_DEBITX.O_CI_ID_ORG + " ";
                strSql = strSql + " AND TRX_DATE = " + objPRE_AUTH_DEBITX.TRX_DATE_ORG + " ";
                strSql = strSql + " AND SERIAL_NO = " + objPRE_AUTH_DEBITX.SERIAL_NO_ORG + " ";
                System.Collections.Generic.List<TBLTRANSACTIONMSG_ORG> temp_org= objTBLTRANSACTIONMSG_ORGModule.GetByQueryString(strSql);
                if (temp_org.Count > 0)
                {
                    objTBLTRANSACTIONMSG_ORG = temp_org[0];
                }
             }
    
             // Display data 
            //Fill tab Header
            TBLSERVICE_LISTModule objTBLSERVICE_LISTModule = new TBLSERVICE_LISTModule();
            // The service is looked up by TRX_TYPE. The code is followed by a space so the name
            // can be appended after it.
            TBLSERVICE_LIST objTBLSERVICE_LIST = objTBLSERVICE_LISTModule.GetById(objPRE_AUTH_DEBITX.TRX_TYPE);
            txtServ_Code.Text = objTBLSERVICE_LIST.SERV_CODE + " "; // Ma dich vu theo sai sung
            // The name is appended only for "vi-VN" or "en-US". Any other language leaves the code
            // and the trailing space. A missing session language throws on ToString.
            if (Session["gstrLanguage"].ToString() == "vi-VN")
            {
                txtServ_Code.Text += objTBLSERVICE_LIST.NAME_V;
            }
            else if (Session["gstrLanguage"].ToString() == "en-US")
            {
                txtServ_Code.Text += objTBLSERVICE_LIST.NAME_E;
            }

            if (!Convert.IsDBNull(objPRE_AUTH_DEBITX.SERIAL_NO))
            {
                txtSerial_No.Text = objPRE_AUTH_DEBITX.SERIAL_NO;
            }

            TBLCI_LISTModule objCI_LISTModule = new TBLCI_LISTModule();
            TBLCI_LIST objCI_LIST = new TBLCI_LIST();
            if (!Convert.IsDBNull(objPRE_AUTH_DEBITX.O_CI_ID))
            {
                objCI_LIST = objCI_LISTModule.GetById(objPRE_AUTH_DEBITX.O_CI_ID.Value);
                // The numeric CI ID goes to the hidden field, while the text box shows the code
                // and the label shows the name.
                hidO_CI_ID.Value = objPRE_AUTH_DEBITX.O_CI_ID.ToString();
                txtOCI_Code.Text = objCI_LIST.CI_CODE;
                lblOCI_Name.Text = objCI_LIST.CI_NAME;
            }

            if (!Convert.IsDBNull(objPRE_AUTH_DEBITX.TRX_DATE))
            {
                // Converts the stored yyyyMMdd text to dd/MM/yyyy for display.
                txtDate.Text = StringToDate(objPRE_AUTH_DEBITX.TRX_DATE);
            }

            if (!Convert.IsDBNull(objPRE_AUTH_DEBITX.R_CI_ID))
            {
                objCI_LIST = objCI_LISTModule.GetById(objPRE_AUTH_DEBITX.R_CI_ID.Value);
                hidR_CI_ID.Value = objPRE_AUTH_DEBITX.R_CI_ID.ToString();
                txtRCI_Code.Text = objCI_LIST.CI_CODE;
                lblRCI_Name.Text = objCI_LIST.CI_NAME;
            }

            // Appending "" turns null into "", so one comparison skips both a null and an empty
            // send time.
            if (objPRE_AUTH_DEBITX.SD_TIME + "" != "")
            {
                // Parses the raw send time with fcnDateExact and shows it as day/month/year with
                // 24-hour time.
                txtDisplaySDTime.Text = global::CITAD.Common.clsCommon.fcnDateExact(objPRE_AUTH_DEBITX.SD_TIME + "").ToString("dd/MM/yyyy HH:mm:ss");
            }

            // Get STATUS
            txtStatus.Text = global::CITAD.Common.clsCommon.fcnGetStatus_R_Trx(i_strMsgKey, "TBLPRE_AUTH_DEBITX");

            // When PROCESS is 8 the box shows APPR_ID, otherwise APPR_IN_ID. A null PROCESS fails
            // the equality test and takes the else branch.
            if (objPRE_AUTH_DEBITX.PROCESS == 8 && objPRE_AUTH_DEBITX.PROCESS != null)
            {
                txtUser_ID.Text = objPRE_AUTH_DEBITX.APPR_ID;
            }
            else
            {
                txtUser_ID.Text = objPRE_AUTH_DEBITX.APPR_IN_ID;
            }

            // Accept Reject
            string sMSG_Type = i_strMsgKey.Substring(1, 1);
            // The second character of the key picks the radio button. "U" shows Reject together
            // with the stored reason, "A" shows Accept and clears the reason, and any other
            // character leaves both buttons as they were. A key shorter than two characters
            // throws.
            if (sMSG_Type == "U")
            {
                rdbReject.Checked = true;
                rdbAccept.Checked = false;
                txtReject_Reason.Text = objPRE_AUTH_DEBITX.REJECT_REASON;

            }
            else if (sMSG_Type == "A")
            {
                rdbAccept.Checked = true;
                rdbReject.Checked = false;
                txtReject_Reason.Text = "";
            }

            // Update Tab Body
            if (objTBLTRANSACTIONMSG_ORG != null)
            {
                if (objTBLTRANSACTIONMSG_ORG.AMOUNT != null)
                {
                    // The amount is formatted by fcnFomatAmount only when it is set. Otherwise the
                    // box keeps its previous text.
                    txtAmount.Text = global::CITAD.Common.clsCommon.fcnFomatAmount(objTBLTRANSACTIONMSG_ORG.AMOUNT);
                }

                txtRelation_No.Text = objTBLTRANSACTIONMSG_ORG.RELATION_NO;
                txtCurrency.Text = objTBLTRANSACTIONMSG_ORG.CURRENCY;
                txtSD_Name.Text = objTBLTRANSACTIONMSG_ORG.SD_NAME;
                txtSD_Code.Text = objTBLTRANSACTIONMSG_ORG.SD_CODE;
                txtSD_ADDR.Text = objTBLTRANSACTIONMSG_ORG.SD_ADDR;
                txtSD_ACCNT.Text = objTBLTRANSACTIONMSG_ORG.SD_ACCNT;
                // Each optional CI reference (originating indirect, receiving indirect, fee CI) is
                // resolved through the CI list only when it has a value. Otherwise the related
                // controls keep their earlier contents.
                if (objTBLTRANSACTIONMSG_ORG.O_INDIRECT_ID.HasValue)
                {
                    objCI_LIST = objCI_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.O_INDIRECT_ID.Value);
                    hidO_Indirect_ID.Value = objTBLTRANSACTIONMSG_ORG.O_INDIRECT_ID.ToString();
                    txtO_Indirect_Code.Text = objCI_LIST.CI_CODE;
                    lblO_Indirect_Name.Text = objCI_LIST.CI_NAME;
                }
                txtSD_Indentify.Text = objTBLTRANSACTIONMSG_ORG.SD_IDENTIFY;
                txtRV_Name.Text = objTBLTRANSACTIONMSG_ORG.RV_NAME;
                txtRV_Code.Text = objTBLTRANSACTIONMSG_ORG.RV_CODE;
                txtRV_ADDR.Text = objTBLTRANSACTIONMSG_ORG.RV_ADDR;
                txtRV_ACCNT.Text = objTBLTRANSACTIONMSG_ORG.RV_ACCNT;
                if (objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID.HasValue)
                {
                    objCI_LIST = objCI_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID.Value);
                    hidR_Indirect_ID.Value = objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID.ToString();
                    txtR_Indirect_Code.Text = objCI_LIST.CI_CODE;
                    lblR_Indirect_Name.Text = objCI_LIST.CI_NAME;
                }
                txtRV_Indentify.Text = objTBLTRANSACTIONMSG_ORG.RV_IDENTIFY;
                txtTax_Code.Text = objTBLTRANSACTIONMSG_ORG.TAX_CODE;
                txtReference.Text = objTBLTRANSACTIONMSG_ORG.REFERENCE;
                txtContent.Text = objTBLTRANSACTIONMSG_ORG.CONTENT;
                // The operation code is shown with a name from fcnGetOperationName. The second
                // argument, 1 or 2, tells the two operation slots apart.
                if (objTBLTRANSACTIONMSG_ORG.OPERT1 + "" != "")
                {
                    txtOPRT1.Text = objTBLTRANSACTIONMSG_ORG.OPERT1;
                    lblDisplay_OP1.Text = global::CITAD.Common.clsCommon.fcnGetOperationName(objTBLTRANSACTIONMSG_ORG.OPERT1,1);
                }
                if (objTBLTRANSACTIONMSG_ORG.OPERT2 + "" != "")
                {
                    txtOPRT2.Text = objTBLTRANSACTIONMSG_ORG.OPERT2;
                    lblDisplay_OP2.Text = global::CITAD.Common.clsCommon.fcnGetOperationName(objTBLTRANSACTIONMSG_ORG.OPERT2, 2);
                }
                txtFeeFlag.Text = objTBLTRANSACTIONMSG_ORG.FEE_FLAG;
                if (objTBLTRANSACTIONMSG_ORG.FEE_CI_ID.HasValue)
                {
                    objCI_LIST = objCI_LISTModule.GetById(objTBLTRANSACTIONMSG_ORG.FEE_CI_ID.Value);
                    hidFeeCI_ID.Value = objTBLTRANSACTIONMSG_ORG.FEE_CI_ID.ToString();
                    txtFeeCICode.Text = objCI_LIST.CI_CODE;
                    lblFeeCIName.Text = objCI_LIST.CI_NAME;
                }
            }
            // The MAC is stored in the hidden field before the check, so a later approval compares
            // against exactly this value.
            hidMAC.Value = objPRE_AUTH_DEBITX.MAC;
            // Check MAC
            if (!global::CITAD.Common.clsCommon.fcnCheckMAC(obj_thisTrx.ID,
                                            obj_thisTrx.TRX_STATUS,
                                            (int)obj_thisTrx.PROCESS.Value,
                                            obj_thisTrx.MAC,
                                            obj_thisTrx.APPR_IN_ID,
                                            obj_thisTrx.APPR_IN_TIME )
                )
            {
                MessageBox1.Show("Trxmsg4: " + global::CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), global::CITAD.Common.MessageBoxType.Warning);
                btnApprove.Enabled = false;
                return;
            }
            // Check Status
            if (obj_thisTrx.TRX_STATUS == "000000000000000")
            {
                if (USE_ESIGN)
                {
                    // With e-sign on, Approve is enabled only when the cached permission flag is
                    // 1. First the signature details are loaded into the hidden fields for the
                    // signing script. If the flag is not 1, the button's state is left unchanged.
                    if (Session["ESIGN_IS_APPROVE"] != null && (int)Session["ESIGN_IS_APPROVE"] == 1)
                    {
                        fcnINIT_VALID_ESIGN_INFO(obj_thisTrx.ID, obj_thisTrx.E_SIGN);
                        btnApprove.Enabled = true;
                    }
                }
                else
                {
                    btnApprove.Enabled = true;
                }
            }
            else
            {
                btnApprove.Enabled = false;
            }
            // Read Only control
            SetReadOnlyUI(true);
        }

        /// <summary>
        /// Sets ReadOnly on most text boxes from the argument. The two radio buttons are always
        /// disabled, whatever the argument.
        /// </summary>
        private void SetReadOnlyUI(bool i_blIsReadOnly)
        {
            txtRelation_No.ReadOnly = i_blIsReadOnly;
            txtAmount.ReadOnly = i_blIsReadOnly;
            txtSerial_No.ReadOnly = i_blIsReadOnly;
            txtOCI_Code.ReadOnly = i_blIsReadOnly;
            txtDate.ReadOnly = i_blIsReadOnly;
            txtRCI_Code.ReadOnly = i_blIsReadOnly;
            txtUser_ID.ReadOnly = i_blIsReadOnly;
            txtAmount.ReadOnly = i_blIsReadOnly;
            txtCurrency.ReadOnly = i_blIsReadOnly;
            rdbAccept.Enabled = false;
            rdbReject.Enabled = false;
            txtDisplaySDTime.ReadOnly = i_blIsReadOnly;
            txtStatus.ReadOnly = i_blIsReadOnly;
            txtSD_Name.ReadOnly = i_blIsReadOnly;
            txtSD_Indentify.ReadOnly = i_blIsReadOnly;
            txtSD_Code.ReadOnly = i_blIsReadOnly;
            txtSD_ADDR.ReadOnly = i_blIsReadOnly;
            txtSD_ACCNT.ReadOnly = i_blIsReadOnly;
            txtO_Indirect_Code.ReadOnly = i_blIsReadOnly;
            txtRV_ACCNT.ReadOnly = i_blIsReadOnly;
            txtRV_ADDR.ReadOnly = i_blIsReadOnly;
            txtRV_Code.ReadOnly = i_blIsReadOnly;
            txtRV_Indentify.ReadOnly = i_blIsReadOnly;
            txtRV_Name.ReadOnly = i_blIsReadOnly;
            txtR_Indirect_Code.ReadOnly = i_blIsReadOnly;
            txtTax_Code.ReadOnly = i_blIsReadOnly;
            txtReference.ReadOnly = i_blIsReadOnly;
            txtContent.ReadOnly = i_blIsReadOnly;
            txtOPRT1.ReadOnly = i_blIsReadOnly;
            txtOPRT2.ReadOnly = i_blIsReadOnly;
            txtFeeCICode.ReadOnly = i_blIsReadOnly;
        }
        #endregion

        #region "Approve"
        /// <summary>
        /// Approves the current record inside one database transaction. It re-reads the record,
        /// rechecks the MAC and status, sets the new PROCESS, status, approver and time, recomputes
        /// the MAC over those values, writes an audit entry and commits.
        /// </summary>
        private void subApprove()
        {
            try
            {
                string strMsgKey = hidMsg_Key.Value;
                // With no key there is nothing to approve. The method returns before a transaction
                // is opened.
                if (strMsgKey == "")
                {
                    return;
                }

                TBLPRE_AUTH_DEBITXModule objPRE_AUTH_DEBITXModule = new TBLPRE_AUTH_DEBITXModule();
                objPRE_AUTH_DEBITXModule.BeginTransaction();

                try
                {
                    TBLPRE_AUTH_DEBITX objPRE_AUTH_DEBITX = new TBLPRE_AUTH_DEBITX();
                    objPRE_AUTH_DEBITX = objPRE_AUTH_DEBITXModule.GetById(strMsgKey,true);
                    if (objPRE_AUTH_DEBITX == null)
                    {
                        return;
                    }

                    // A stored MAC that differs from the one captured at display time means the
                    // record changed since it was shown. The user gets the current status and a
                    // warning instead of an approval.
                    if (hidMAC.Value != objPRE_AUTH_DEBITX.MAC)
                    {
                        btnApprove.Enabled = false;
                        txtStatus.Text = global::CITAD.Common.clsCommon.fcnGetStatus_R_Trx(objPRE_AUTH_DEBITX.ID, "TBLPRE_AUTH_DEBITX");
                        MessageBox1.Show("Trxmsg4: " + global::CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), global::CITAD.Common.MessageBoxType.Warning);
                        return;
                    }

                    // Approval goes ahead only from the initial status with PROCESS 8. Otherwise
                    // the current status is shown and Approve is disabled.
                    if (objPRE_AUTH_DEBITX.TRX_STATUS != "000000000000000" || objPRE_AUTH_DEBITX.PROCESS != 8)
                    {
                        txtStatus.Text = global::CITAD.Common.clsCommon.fcnGetStatus_R_Trx(objPRE_AUTH_DEBITX.ID, "TBLPRE_AUTH_DEBITX");
                        MessageBox1.Show("Trxmsg4: " + global::CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), global::CITAD.Common.MessageBoxType.Warning);
                        btnApprove.Enabled = false;
                        return;
                    }

                    // Without e-sign, PROCESS becomes 7. With e-sign it becomes 7 only when the
                    // session permission flag is 1, and 13 when the flag is missing or has any
                    // other value.
                    if (USE_ESIGN)
                    {
                        if (Session["ESIGN_IS_APPROVE"] != null)
                        {
                            if ((int)Session["ESIGN_IS_APPROVE"] == 1)
                            {

                                objPRE_AUTH_DEBITX.PROCESS = (short)7;  
                            }
                            else
                            {
                                objPRE_AUTH_DEBITX.PROCESS = (short)13;  
                            }
                        }
                        else
                        {
                            objPRE_AUTH_DEBITX.PROCESS = (short)13;  
                        }
                    }
                    else
                    {
                        objPRE_AUTH_DEBITX.PROCESS = (short)7;  
                    }
                    // Replaces the sixth character (index 5) with "1" and keeps the length at 15.
                    // For example, "000000000000000" becomes "000001000000000". A status shorter
                    // than 15 characters throws.
                    string strTrxStatus = objPRE_AUTH_DEBITX.TRX_STATUS.Substring(0, 5) + "1" + objPRE_AUTH_DEBITX.TRX_STATUS.Substring(6, 9); // Save doi trang thai Approve
                    objPRE_AUTH_DEBITX.TRX_STATUS = strTrxStatus;
                    objPRE_AUTH_DEBITX.APPR_IN_ID = (string)Session["gstrLoginID"];
                    // Update field Time
                    objPRE_AUTH_DEBITX.APPR_IN_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");

                    objPRE_AUTH_DEBITXModule.SaveOrUpdate(objPRE_AUTH_DEBITX);
                    objPRE_AUTH_DEBITXModule.Flush();

                    // The MAC is computed after status, process, approver and time are set, so it
                    // covers the new values. The record is then saved a second time with that MAC.
                    objPRE_AUTH_DEBITX.MAC = global::CITAD.Common.clsCommon.fcnCreateMAC(global::CITAD.Common.clsCommon.fcnMakeMessage(objPRE_AUTH_DEBITX.ID), // Msg_Key
                                                    objPRE_AUTH_DEBITX.TRX_STATUS, // Trx_status
                                                    (int)objPRE_AUTH_DEBITX.PROCESS, // Process
                                                    objPRE_AUTH_DEBITX.APPR_IN_ID,
                                                    objPRE_AUTH_DEBITX.APPR_IN_TIME );

                    objPRE_AUTH_DEBITXModule.SaveOrUpdate(objPRE_AUTH_DEBITX);

                    // Records the approval in the audit log with message type 4 and source "F". It
                    // uses the new status, process and MAC of the record.
                    global::CITAD.Common.clsCommon.fcnAudit(
                                            objPRE_AUTH_DEBITX.ID,// i_strMsgKey,
                                            (long)objPRE_AUTH_DEBITX.O_CI_ID, // i_strCi_ID,
                                            (string)Session["gstrLoginID"], // i_strUser_ID,
                                            Int64.Parse("4"), // i_strMessage_Type,
                                            (string)Application["gstrCI_Date"], // i_strCi_Date,
                                            objPRE_AUTH_DEBITX.TRX_STATUS,//i_strTrx_Status,
                                            objPRE_AUTH_DEBITX.MAC, // i_strMAC
                                            global::CITAD.Common.clsCommon.fcnMakeMessage(objPRE_AUTH_DEBITX.ID), // i_strMsg,
                                            objPRE_AUTH_DEBITX.MSG_REASON, // i_strMsg_Reason,
                                            "F", // i_strFrom,
                                            (long)objPRE_AUTH_DEBITX.PROCESS,//i_strProcess,
                                            objPRE_AUTH_DEBITX.SERIAL_NO, // i_lngSerial_No,
                                            objPRE_AUTH_DEBITX.TRX_DATE, // i_strTrx_Date,
                                            objPRE_AUTH_DEBITX.TRX_TYPE // i_strTrx_Type
                                           );

                    objPRE_AUTH_DEBITXModule.Commit();
                    btnApprove.Enabled = false;
                    // After the commit, Approve is disabled and the form is reloaded, so the
                    // screen shows the stored status and MAC.
                    subObjectToForm(strMsgKey);
                }
                catch (Exception)
                {
                    // Any failure after BeginTransaction rolls back, and the exception goes no
                    // further. The outer catch only covers errors raised before or during
                    // BeginTransaction.
                    objPRE_AUTH_DEBITXModule.Rollback();
                }

            }
            catch (Exception odbcError)
            {
                global::CITAD.Common.clsCommon.fcnWriteLogFile("CITAD.Modules.DuyetTraLoiTraSoatDen.frmAppIncom_PAD.Approve", odbcError.Message);
            }
        }
        #endregion
        #region "Xu ly hien thi giao dien"

        private void subPrevious()
        {
            try
            {
                // Navigation buttons are enabled only when the list holds more than one key.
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
                    // PreviousItem returns the key before the current one. An empty result leaves
                    // the form as it is.
                    string strMsgKey = m_objCITADSession.PreviousItem(hidMsg_Key.Value);
                    if (strMsgKey.Length > 0)
                    {
                        subObjectToForm(strMsgKey);
                    }
                }
            }
            catch (Exception odbcError)
            {
                global::CITAD.Common.clsCommon.fcnWriteLogFile("CITAD.Modules.KiemSoatLenhChuyenDen.frmAppIncom_PAD.Previous", odbcError.Message);
                // Logs the message, then rethrows it as a new Exception that carries only the
                // text.
                throw new Exception(odbcError.Message);
            }
        }

        /// <summary>
        /// Mirrors subPrevious but moves to NextItem. It uses the same button rule, empty-key
        /// handling and logging.
        /// </summary>
        private void subNext()
        {
            try
            {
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
                    string strMsgKey = m_objCITADSession.NextItem(hidMsg_Key.Value);
                    if (strMsgKey.Length > 0)
                    {
                        subObjectToForm(strMsgKey);
                    }
                }
            }
            catch (Exception odbcError)
            {
                global::CITAD.Common.clsCommon.fcnWriteLogFile("CITAD.Modules.KiemSoatLenhChuyenDen.frmAppIncom_PAD.Next", odbcError.Message);
                throw new Exception(odbcError.Message);
            }
        }

        private void subShowTotal(int i_intCurrent)
        {
            // Writes "current/total", for example "3/5" for the third of five keys.
            lblTotal.Text = i_intCurrent.ToString() + "/" + m_objCITADSession.Count.ToString();
        }

        #endregion

        #region "Xu ly mat tin"
        /// <summary>
        /// Turns dd/MM/yyyy into yyyyMMdd by taking day, month and year at fixed positions 0, 3 and
        /// 6. Empty input returns "". Input shorter than 10 characters after trimming throws.
        /// </summary>
        private string DateToString(string _InputStringDate)
        { // Inverse StringToDate function
            // Nhap vao theo format DD/MM/YYYY
            // Dua ra format YYYYMMDD
            if (_InputStringDate.Length == 0)
            {
                return "";
            }
            string strResult;
            _InputStringDate = _InputStringDate.Trim(); //dd/MM/yyyy
            string T_Date;
            string T_Month;
            string T_Year;

            T_Date = _InputStringDate.Substring(0, 2);
            T_Month = _InputStringDate.Substring(3, 2);
            T_Year = _InputStringDate.Substring(6, 4);

            strResult = T_Year + T_Month + T_Date;
            return strResult;
        }

        private string StringToDate(string _InputStringDate)
        { // Input: yyyyMMdd. Output: dd/MM/yyyy
            // Empty input returns "". Null input throws on Length, and input shorter than 8
            // characters after trimming throws in Substring.
            if (_InputStringDate.Length == 0)
            {
                return "";
            }
            string strResult;
            _InputStringDate = _InputStringDate.Trim(); //yyyyMMdd
            string T_Date;
            string T_Month;
            string T_Year;

            // Year, month and day are read at positions 0, 4 and 6 and joined with "/" as
            // dd/MM/yyyy.
            T_Year = _InputStringDate.Substring(0, 4);
            T_Month = _InputStringDate.Substring(4, 2);
            T_Date = _InputStringDate.Substring(6, 2);

            strResult = T_Date + "/" + T_Month + "/" + T_Year;
            return strResult;
        }

        #endregion

        /// <summary>
        /// Applies the session's language to the thread's culture and UI culture. ASP.NET calls
        /// this before the controls load, so text and formatting follow that language. Without a
        /// session language the default culture stays.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                // Khoi tao lai ngon ngu moi cho Page

                if (Session["gstrLanguage"] != null)
                {
                    string localeUse = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(localeUse);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception odbcError)
            {
                // An invalid culture name throws here, and the exception is rethrown unchanged to
                // the page.
                throw odbcError;
            }

        }

        #region "Event Handlers"
        /// <summary>
        /// Runs on every request. It recreates the key list and reads the e-sign switch, but the
        /// form is filled only on the first GET.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            m_objCITADSession = new CITADSession("pstrTrxList");
            USE_ESIGN = clsCommon.fcnGetENVControl("ESGNCHK") == "1";
            // On postbacks the controls keep their state, so the button handlers work from the
            // hidden key instead of reloading here.
            if (IsPostBack == false)
            {
                // check if default CA chua active/exist/expire -> khong cho approve
                if (USE_ESIGN)
                {
                    // Must run before subObjectToForm, because that method reads the
                    // ESIGN_IS_APPROVE flag this call caches in the session.
                    fcnInitESIGN_FUNCTION_INCOME();
                }

                if (m_objCITADSession.Count > 0)
                {
                    // Starts at the first key in the list. An empty list leaves the form blank and
                    // the buttons as they are.
                    hidMsg_Key.Value = m_objCITADSession.Item(0);
                    subObjectToForm(hidMsg_Key.Value);
                    if (m_objCITADSession.Count > 1)
                    {
                        btnNext.Enabled = true;
                        btnPrevious.Enabled = true;
                    }
                    else
                    {
                        btnNext.Enabled = false;
                        btnPrevious.Enabled = false;
                    }
                }
                btnApprove.Focus();
            }
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPrevious();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Disposes the key list before leaving. The redirect passes false, so the rest of this
            // request's page lifecycle still runs.
            m_objCITADSession.Dispose();
            Response.Redirect("frmApprove_TrxIncom.aspx", false);
        }

        protected void btnApprove_Click(object sender, EventArgs e)
        {
            // With no current key the click does nothing.
            if (hidMsg_Key.Value.Trim() == "")
            { return; }

            clsApproveTransaction objApproveTransaction = new clsApproveTransaction();
            string strResult = "";
            try
            {
                // fcnApproveINCOME gets the key, the captured MAC, the serial number, the login
                // and the client's e-sign results. A false return or any non-empty result text
                // counts as failure and is shown as is.
                if (!objApproveTransaction.fcnApproveINCOME(hidMsg_Key.Value.Trim(), hidMAC.Value, txtSerial_No.Text, Session["gstrLoginID"].ToString(), hidRESULT_VALID_ESIGN.Value, out strResult, hidESIGN_MESSAGE.Value) || (strResult != ""))
                {
                    MessageBox1.Show(strResult);
                }
                else
                {
                    // On success the record is reloaded, so the new status and MAC are displayed.
                    subObjectToForm(hidMsg_Key.Value.Trim());
                }
            }
            catch (Exception)
            {
                // Any exception from the approval call ends in the generic MSG001 warning.
                MessageBox1.Show("MSG001: " + global::CITAD.Common.clsCommon.fcnGetMessage("MSG001"), global::CITAD.Common.MessageBoxType.Warning);
            }
        }

        #endregion


        #region " KIEM TRA BO QUYEN KY SO"

        //Kiem tra quyen approve Ky so
        private void fcnInitESIGN_FUNCTION_INCOME()
        {
            // Checks once per session whether the user may approve with e-sign, and reports why
            // not. If allowed, it registers the client-side signing script that runs before the
            // Approve postback.
            string strUSER_ID = (string)Session["gstrLoginID"];
            string strCI_ID = (string)Application["gstrCI_ID"];
            string strCI_Date = (string)Application["gstrCI_Date"];

            // The permission result is cached in the session. Later pages and later loads reuse it
            // without calling fcnIsApprove_ESIGN again.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int iRESULT = clsCommon.fcnIsApprove_ESIGN(strUSER_ID, strCI_ID);
                Session["ESIGN_IS_APPROVE"] = iRESULT;
            }

            // Codes -1 to -5 each show their own error message. Other values that are not 1 show
            // nothing but are still blocked below.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), global::CITAD.Common.MessageBoxType.Error);
                    break;
                case -2:
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), global::CITAD.Common.MessageBoxType.Error);
                    break;
                case -3:
                    MessageBox1.Show("MSG277: " + clsCommon.fcnGetMessage("MSG277"), global::CITAD.Common.MessageBoxType.Error);
                    break;
                case -4:
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), global::CITAD.Common.MessageBoxType.Error);
                    break;
                case -5:
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), global::CITAD.Common.MessageBoxType.Error);
                    break;
            }

            if ((int)Session["ESIGN_IS_APPROVE"] != 1)
            {
                // With no permission, the client onclick returns false, so Approve never posts
                // back.
                this.btnApprove.Attributes.Add("onclick", "return false");
                return;
            }

            this.ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
            // With permission, Approve posts back only when the client-side fcnSign() returns
            // true.
            this.btnApprove.Attributes.Add("onclick", "return fcnSign();");

            // Kiem tra quyen ADMIN
            bool blIsAdmin = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 43, "PV");
            // Add Javascript Approve LC

            string lstrApprove = clsCommon.fcnRegisterFunctionSIGN_INCOME(strUSER_ID, strCI_ID, strCI_Date,
                                                                        hidUSER_CERT_APPR.ClientID, hidESIGN_CONTENT.ClientID,
                                                                        hidESIGN_MESSAGE.ClientID, hidRESULT_VALID_ESIGN.ClientID,
                                                                        blIsAdmin);

            // The registered script gets the client IDs of the four hidden fields, so it can read
            // the content to sign and write the certificate, message and validation result.
            this.ClientScript.RegisterStartupScript(typeof(Page), "JS_function", lstrApprove);
        }

        /// <summary>
        /// Prepares the hidden fields the signing script needs for one record. It returns false and
        /// sets the validation result to "0" when the approver's certificate is missing or fails
        /// its MAC check.
        /// </summary>
        private bool fcnINIT_VALID_ESIGN_INFO(string i_strMSG_KEY, string i_strESIGN)
        {
            // All four fields are cleared first, so values from a previously shown record never
            // carry over.
            hidESIGN_CONTENT.Value = "";
            hidESIGN_MESSAGE.Value = "";
            hidRESULT_VALID_ESIGN.Value = "";
            hidUSER_CERT_APPR.Value = "";

            // The stored signature is split by fixed position: content in characters 0–171, a
            // 14-character segment from 172, and an 8-character certificate key from 186. E_SIGN
            // shorter than 194 characters throws.
            string strESignedSST = i_strESIGN.Substring(172, 14);
            string strFingerprintUserAppr = i_strESIGN.Substring(186, 8);

            hidESIGN_CONTENT.Value = i_strESIGN.Substring(0, 172);
            // The message to sign is rebuilt from the key by fcnMakeESIGN_CONTENT.
            hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(i_strMSG_KEY); //Tao dong tin Ky so

            // lay XML user appr
            TBLCERT_INFOModule objCERTModule = new TBLCERT_INFOModule();
            TBLCERT_INFO objCERTInfo = new TBLCERT_INFO();

            // The 8-character segment is the ID used to find the approver's certificate record.
            objCERTInfo = objCERTModule.GetById(strFingerprintUserAppr);
            if (objCERTInfo == null)
            {
                hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }

            // A certificate whose own MAC does not check out is treated the same as a missing one.
            if (!clsCommon.fcnCheck_CERT_MAC(objCERTInfo.ID))
            {
                hidRESULT_VALID_ESIGN.Value = "0";

                return false;
            }

            // On success the certificate contents go to the client, and the validation result
            // stays empty.
            hidUSER_CERT_APPR.Value = objCERTInfo.CONTENTS;
            return true;
        }
        #endregion
    }

}
