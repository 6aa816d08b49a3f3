/*
 * Shows one incoming fund-return record at a time from a key list kept in the session, and lets
 * the user approve it. Page_Load builds the CITADSession list. On first load it sets up e-signing
 * when the ESGNCHK control is "1" and loads the first key. Previous and Next move through the list
 * and reload through subLoadFRDetail, which fills the form, checks the record's MAC and then
 * enables or disables Approve. The loaded record sits in v_tblTBLFR for the rest of the request,
 * and its key and MAC reach later postbacks through hidMsg_Key and hidMAC. The Approve button
 * hands the work to clsApproveTransaction and then reloads the record.
 */
namespace CITAD.Modules.KiemSoatLenhChuyenDen.Web
{
    using System;
    using CITAD.Common;
    using CITAD.Core.Domain;
    using CITAD.Data;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Threading;
    using System.Web.UI;
    using CITAD.Web;
    using BRIVANEX.PREFIX;
    using NHibernate;

    public partial class frmApprove_FR : Page
    {
        /// <summary>
        /// The data-access modules and the working record are recreated on every request.
        /// v_tblTBLFR holds a loaded record only after subLoadFRDetail or subApprove has run in the
        /// current request; before that it is an empty new instance.
        /// </summary>
        TBLFUND_RETURNModule mdlTBLFUND_RETURN = new TBLFUND_RETURNModule();
        TBLFUND_RETURN v_tblTBLFR = new TBLFUND_RETURN();
        TBLCI_LISTModule mdlCI_LIST = new TBLCI_LISTModule();
        TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
        /// <summary>
        /// Set in Page_Load on each request from the ESGNCHK control value. It decides whether
        /// subButtonApprove fills the e-sign hidden fields.
        /// </summary>
        private bool USE_ESIGN = false;
        #region Getters / Setters

        /// <summary>
        /// Each read asks NHibernateSessionManager for the session, so the HQL queries in
        /// subLoadFRDetail go through whatever session the manager returns for this request.
        /// </summary>
        private NHibernate.ISession NHibernateSession
        {
            get
            {
                return global::CITAD.Data.NHibernateSessionManager.Instance.GetSession();
            }
        }
        #endregion

        /// <summary>
        /// The key list that Previous and Next move through. Page_Load rebuilds it on each request
        /// from the "pstrTrxList" name, and subLoadFRDetail removes keys that no longer have a
        /// record.
        /// </summary>
        private CITADSession objCITADSession;
         
        #region Events

        /// <summary>
        /// Uses the language stored in Session["gstrLanguage"] and falls back to en-US. For en-US
        /// the page Culture and UICulture properties are set. Any other name is built into a
        /// CultureInfo and put on the current thread; the constructor throws for a name it does not
        /// recognise.
        /// </summary>
        protected override void InitializeCulture()
        {
            string UICulture = "en-US";
            if (Session["gstrLanguage"] != null)
            {
                UICulture = (string)Session["gstrLanguage"];
            }
            if (UICulture == "en-US")
            {
                this.Culture = UICulture;
                this.UICulture = UICulture;
            }
            else
            {
                CultureInfo ci = new CultureInfo(UICulture);
                Thread.CurrentThread.CurrentCulture = ci;
                Thread.CurrentThread.CurrentUICulture = ci;
            }
            base.InitializeCulture();
        }
        #region Methods

        #region Clear Form

        /// <summary>
        /// Xóa dữ liệu trên form
        /// </summary>
        
        private void subClearForm()
        {
            // Resets the key, code, name, amount and interbank fields and hides the interbank
            // block again. It runs first in each load so the previous record's values do not carry
            // over into fields the new record leaves empty.
            try
            {
                hidMsg_Key.Value = "";
                txtTrx_Type.Text = "";
                lblTrx_TypeName.Text = "";
                txtO_CI_Code.Text = "";
                lblO_CI_Name.Text = "";
                txtR_CI_Code.Text = "";
                lblR_CI_Name.Text = "";
                txtO_Indirect_Code.Text = "";
                lblO_Indirect_Name.Text = "";
                txtR_Indirect_Code.Text = "";
                lblR_Indirect_Name.Text = "";
                txtSerial_NO.Text = "";
                txtTrx_DateX.Text = "";
                txtTrx_Date.Text = "";
                txtUser_ID.Text = "";
                txtTrxStatus.Text = "";
                txtSerial_No_ORG.Text = "";
                txtSD_TIME_ORG.Text = "";
                txtAmount.Text = "";
                txtReturn_Reason.Text = "";
                txtSD_Name.Text = "";
                txtSD_Accnt.Text = "";
                txtSD_Code.Text = "";
                txtRV_Accnt.Text = "";
                txtRV_Name.Text = "";
                txtRV_Code.Text = "";
                lblRV_Code_Name.Text = "";
                fdsInterbankMarket.Visible = false;
                //Interbank Market
                dtpTRX_Date.Text = "";
                txtTrxType.Text = "";
                lblTrxTypeName.Text = "";
                txtLaiSuat.Text = "";
                txtKyHan.Text = "";
                txtCurrency2.Text = "";
                lblCurrency.Text = "";
                txtValuablePapers.Text = "";
                lblValuablePapers.Text = "";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_FR.SubClearForm", ex.Message);
                throw ex;
            }
        }
        #endregion

        #region subButtonApprove - Kiểm tra trạng thái của lệnh chuyển đến (SEND, RETURN)
        /// <summary>
        /// Decides whether Approve is clickable for the record in v_tblTBLFR. A failed MAC check
        /// disables it and shows Trxmsg4. Otherwise it is enabled only while TRX_STATUS is the
        /// all-zero 15-character string. When e-signing is on and Session["ESIGN_IS_APPROVE"]
        /// equals 1, the stored E_SIGN is unpacked into the hidden fields. Exceptions are logged
        /// and swallowed, so the button keeps its previous state.
        /// </summary>
        private void subButtonApprove()
        {
            try
            {
                if(clsCommon.fcnCheckMAC(v_tblTBLFR.ID, v_tblTBLFR.TRX_STATUS, (int)v_tblTBLFR.PROCESS, v_tblTBLFR.MAC, v_tblTBLFR.APPR_IN_ID, v_tblTBLFR.APPR_IN_TIME)==false)
                {
                    btnApprove.Enabled = false;
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"),
                        global::CITAD.Common.MessageBoxType.Info);
                    return;
                }

                if (v_tblTBLFR.TRX_STATUS == "000000000000000")
                {
                    btnApprove.Enabled = true;
                    if (USE_ESIGN)
                    {
                        if (Session["ESIGN_IS_APPROVE"] != null && (int)Session["ESIGN_IS_APPROVE"] == 1)  
                        {
                            fcnINIT_VALID_ESIGN_INFO(v_tblTBLFR.ID, v_tblTBLFR.E_SIGN);
                        }
                    }
                }
                else
                {
                    btnApprove.Enabled = false;
                }

                
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_FR.subButtonDelete", ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Turns compact timestamps into display text by fixed positions. A 14-character value laid
        /// out as year(4) month(2) day(2) hour(2) minute(2) second(2) becomes dd/MM/yyyy HH:mm:ss,
        /// and an 8-character date becomes dd/MM/yyyy. Null or any other length gives an empty
        /// string. The digits themselves are not checked.
        /// </summary>
        private string subFormatDateTime(string strDate)
        {

            if (strDate != null)
            {
                if (strDate.Length == 14)
                {
                    return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4) +
                           " " + strDate.Substring(8, 2) + ":" + strDate.Substring(10, 2) + ":" +
                           strDate.Substring(12, 2);
                }
                else
                {
                    if(strDate.Length==8)
                    {
                         return strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);
                    }
                    else
                    {
                        return "";
                    }
                   
                }
            }
            return "";
        }

        #region Approve

        /// <summary>
        /// Approves the record keyed by hidMsg_Key inside a transaction on a local module instance.
        /// The stored MAC must equal the hidMAC value captured at load, and the status must still
        /// be all zeros with PROCESS 8. Any exception rolls the transaction back and is logged, not
        /// rethrown.
        /// </summary>
        private void subApprove() //ham duyet
        {
            TBLFUND_RETURNModule mdlTBLFUND_RETURN = new TBLFUND_RETURNModule();
		
            mdlTBLFUND_RETURN.BeginTransaction();
            try
            {
                TBLFUND_RETURN objTBLFUND_RETURN = new TBLFUND_RETURN();
                // v_tblTBLFR is replaced even when the lookup gives null. A null result ends the
                // method without a message.
                objTBLFUND_RETURN = mdlTBLFUND_RETURN.GetById(hidMsg_Key.Value, true);
                v_tblTBLFR = objTBLFUND_RETURN;
                if (objTBLFUND_RETURN == null)
                {
                    return;
                }

                //Kiem tra mac
                if (hidMAC.Value != objTBLFUND_RETURN.MAC)
                {
                    btnApprove.Enabled = false;
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"),
                        global::CITAD.Common.MessageBoxType.Info);
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(objTBLFUND_RETURN.ID, "TBLFUND_RETURN");
                    return;
                }
                if (objTBLFUND_RETURN.TRX_STATUS == "000000000000000" && objTBLFUND_RETURN.PROCESS == 8) //Kiem tra dieu kien duyet
                {
                    // Sets only the sixth character to "1". For example, "000000000000000" becomes
                    // "000001000000000": the first five characters, then "1", then the remaining
                    // nine.
                    objTBLFUND_RETURN.TRX_STATUS = objTBLFUND_RETURN.TRX_STATUS.Substring(0, 5) + "1" +
                                                   objTBLFUND_RETURN.TRX_STATUS.Substring(6, 9);
                    objTBLFUND_RETURN.PROCESS = 7;
                    objTBLFUND_RETURN.APPR_IN_ID = (string)Session["gstrLoginID"];
                    // The approval time is the application's CI date string followed by the server
                    // clock as HHmmss. An 8-digit CI date therefore yields the 14-character form
                    // that subFormatDateTime can display.
                    objTBLFUND_RETURN.APPR_IN_TIME = this.Application["gstrCI_Date"].ToString()+DateTime.Now.ToString("HHmmss");
                    mdlTBLFUND_RETURN.SaveOrUpdate(objTBLFUND_RETURN);
                    // The MAC is built only after this flush, over the new status, PROCESS,
                    // approver and time, and is then saved a second time. This keeps the stored
                    // MAC in step with the approved values.
                    mdlTBLFUND_RETURN.Flush();

                    objTBLFUND_RETURN.MAC = clsCommon.fcnCreateMAC(clsCommon.fcnMakeMessage(objTBLFUND_RETURN.ID), objTBLFUND_RETURN.TRX_STATUS,
                                     (int)objTBLFUND_RETURN.PROCESS, objTBLFUND_RETURN.APPR_IN_ID, objTBLFUND_RETURN.APPR_IN_TIME);
                    mdlTBLFUND_RETURN.SaveOrUpdate(objTBLFUND_RETURN);
                    // The audit entry records the approved state with the literal 4 and "F", using
                    // the new MAC and the message text rebuilt from the ID.
                    clsCommon.fcnAudit(objTBLFUND_RETURN.ID, (long)objTBLFUND_RETURN.O_CI_ID, (string)Session["gstrLoginID"],
                                          long.Parse("4"), (string)Application["gstrCI_Date"],objTBLFUND_RETURN.TRX_STATUS, 
                                          objTBLFUND_RETURN.MAC, clsCommon.fcnMakeMessage(objTBLFUND_RETURN.ID), objTBLFUND_RETURN.MSG_REASON,
                                          "F", (long)objTBLFUND_RETURN.PROCESS, objTBLFUND_RETURN.SERIAL_NO, objTBLFUND_RETURN.TRX_DATE, objTBLFUND_RETURN.TRX_TYPE);
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(objTBLFUND_RETURN.ID, "TBLFUND_RETURN");
                    mdlTBLFUND_RETURN.Commit();
                }
                else
                {
                    // Any other status or PROCESS value disables Approve, refreshes the status
                    // text and shows Trxmsg4.
                    btnApprove.Enabled = false;
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(objTBLFUND_RETURN.ID, "TBLFUND_RETURN");
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"),
                        global::CITAD.Common.MessageBoxType.Info);
                    return;
                }

            }
            catch (Exception ex)
            {
                mdlTBLFUND_RETURN.Rollback();
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_FR.subApprove", ex.Message);
            }
        }
        #endregion Approve

        #region Previous Record
        /// <summary>
        /// Moves to the key before the current one. When the list yields an empty key but still has
        /// entries, it falls back to the first key; with an empty list nothing is loaded.
        /// Exceptions are logged and rethrown to the caller.
        /// </summary>
        private void subPrevious()
        {
            try
            {
                string v_MsgKey = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim());
                if (v_MsgKey.Length == 0 && objCITADSession.Count > 0) v_MsgKey = objCITADSession.Item(0);
                if (v_MsgKey.Length > 0)
                {
                    subLoadFRDetail(v_MsgKey);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_FR.subPrevious", ex.Message);
                throw ex;
            }
        }
        #endregion

        #region Next Record
        /// <summary>
        /// Uses the same fallback as subPrevious in the forward direction. An empty result from
        /// NextItem loads the first key if any remain.
        /// </summary>
        private void subNext()
        {
            try
            {
                string v_MsgKey = objCITADSession.NextItem(hidMsg_Key.Value.Trim());
                if (v_MsgKey.Length == 0 && objCITADSession.Count > 0) v_MsgKey = objCITADSession.Item(0);
                if (v_MsgKey.Length > 0)
                {
                    subLoadFRDetail(v_MsgKey);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_FR.subNext", ex.Message);
                throw ex;
            }
        }
        #endregion

        #region Update UI
        /// <summary>
        /// Both navigation buttons follow one rule: they are enabled only when the list has at
        /// least two keys. With a single key, Previous and Next would only reload the same record.
        /// </summary>
        private void subUpdateUI()
        {
            try
            {
                btnNext.Enabled = btnPrevious.Enabled = objCITADSession.Count > 1;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_FR.subUpdateUI", ex.Message);
                throw ex;
            }
        }
        #endregion

        #region Load FR Detail
        /// <summary>
        /// Fills the form for one message key and leaves the record in v_tblTBLFR, hidMsg_Key and
        /// hidMAC for later postbacks. A key with no row is dropped from the navigation list. The
        /// service, CI, currency and related lookups use their result directly, so a missing row
        /// throws. Any exception is logged and swallowed, which leaves the form partly filled.
        /// </summary>
        private void subLoadFRDetail(string strMsgKey)
        {
            try
            {
                subClearForm();
                List<TBLFUND_RETURN> arrTBLFUND_RETURNs;
                arrTBLFUND_RETURNs = new List<TBLFUND_RETURN>(NHibernateSession.CreateQuery("FROM TBLFUND_RETURN WHERE MSG_KEY = :msgKey")
                    .SetString("msgKey", strMsgKey).List<TBLFUND_RETURN>());
                // When no row matches, the key is removed from the list and the form stays
                // cleared. The counter and the buttons are not refreshed on this path.
                if (arrTBLFUND_RETURNs.Count == 0)
                {
                    objCITADSession.Remove(strMsgKey);
                    return;
                }
                v_tblTBLFR = arrTBLFUND_RETURNs[0];
                hidMsg_Key.Value = v_tblTBLFR.ID;
                hidMAC.Value = v_tblTBLFR.MAC;
                // The service code and name come from the original transaction type TRX_TYPE_ORG,
                // not from this return's own TRX_TYPE.
                txtTrx_Type.Text = mdlTBLSERVICE_LIST.GetById(v_tblTBLFR.TRX_TYPE_ORG).SERV_CODE;
                lblTrx_TypeName.Text = clsCommon.fcnGetServiceNameByID(v_tblTBLFR.TRX_TYPE_ORG);
                TBLCI_LIST objTBLCI_LIST;
                objTBLCI_LIST = mdlCI_LIST.GetById((long)v_tblTBLFR.O_CI_ID);
                txtO_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                lblO_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                objTBLCI_LIST = mdlCI_LIST.GetById((long)v_tblTBLFR.R_CI_ID);
                txtR_CI_Code.Text = objTBLCI_LIST.CI_CODE;
                lblR_CI_Name.Text = objTBLCI_LIST.CI_NAME;
                txtSerial_NO.Text = v_tblTBLFR.SERIAL_NO;
                txtTrx_Date.Text = subFormatDateTime(v_tblTBLFR.TRX_DATE);
                txtTrx_DateX.Text = subFormatDateTime(v_tblTBLFR.CREATE_TIME);
                // The user shown depends on PROCESS: APPR_ID when it is 8, and APPR_IN_ID
                // otherwise.
                if ((short)v_tblTBLFR.PROCESS == 8) txtUser_ID.Text = v_tblTBLFR.APPR_ID;
                else txtUser_ID.Text = v_tblTBLFR.APPR_IN_ID;
                txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(v_tblTBLFR.ID, "TBLFUND_RETURN");
                // Calling .Value on a null original CI ID throws, which ends the load through the
                // catch.
                objTBLCI_LIST = mdlCI_LIST.GetById(v_tblTBLFR.O_CI_ID_ORG.Value);
                txtSD_CI_CODE_ORG.Text = objTBLCI_LIST.CI_CODE;
                lblSD_CI_ORG_Name.Text = objTBLCI_LIST.CI_NAME;
                objTBLCI_LIST = mdlCI_LIST.GetById(v_tblTBLFR.R_CI_ID_ORG.Value);
                txtRV_CI_Code_ORG.Text = objTBLCI_LIST.CI_CODE;
                lblRV_CI_ORG_Name.Text = objTBLCI_LIST.CI_NAME;
                txtAmount.Text = clsCommon.fcnFomatAmount(v_tblTBLFR.AMOUNT_ORG);
                txtReturn_Reason.Text = v_tblTBLFR.RETURN_REASON;
                txtSerial_No_ORG.Text = v_tblTBLFR.SERIAL_NO_ORG;
                txtSD_TIME_ORG.Text = subFormatDateTime(v_tblTBLFR.SD_TIME_ORG);
                txtSendingTime.Text = subFormatDateTime(v_tblTBLFR.SD_TIME);
                txtSD_Name.Text = v_tblTBLFR.SD_NAME_ORG;
                txtSD_Accnt.Text = v_tblTBLFR.SD_ACCNT_ORG;
                txtSD_Code.Text = v_tblTBLFR.SD_CODE_ORG;
                // The indirect code is shown as the string form of the stored value, and its name
                // is looked up by that text.
                txtO_Indirect_Code.Text = v_tblTBLFR.O_INDIRECT_ORG.ToString();
                lblO_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCICode(txtO_Indirect_Code.Text);
                txtRV_Name.Text = v_tblTBLFR.RV_NAME_ORG;
                txtRV_Accnt.Text = v_tblTBLFR.RV_ACCNT_ORG;
                // The receiver code is optional. Null or empty leaves the cleared fields as they
                // are, and a code with no TBLCI_LIST match is shown raw with a blank name.
                if ((v_tblTBLFR.RV_CODE_ORG ?? "") != "")
                {
                    List<TBLCI_LIST> arrTBLCI_LISTs = new List<TBLCI_LIST>(NHibernateSession.CreateQuery("FROM TBLCI_LIST WHERE CI_CODE = :ciCode")
                        .SetString("ciCode", v_tblTBLFR.RV_CODE_ORG).List<TBLCI_LIST>());
                    if (arrTBLCI_LISTs.Count > 0)
                    {
                        TBLCI_LIST objTBLCI_LIST1 = arrTBLCI_LISTs[0];
                        txtRV_Code.Text = objTBLCI_LIST1.CI_CODE;
                        lblRV_Code_Name.Text = objTBLCI_LIST1.CI_NAME;
                    }
                    else
                    {
                        txtRV_Code.Text = v_tblTBLFR.RV_CODE_ORG;
                        lblRV_Code_Name.Text = "";
                    }
                }

                string strWhere;
                List<TBLTRANSACTIONMSG_ORG> arrTRANSACTION_ORGs;
                // Finds the original transaction by serial number, original CI, date and type.
                // Only the first match is used, and only its OPERT2 and REFERENCE affect the
                // interbank block.
                strWhere = "FROM TBLTRANSACTIONMSG_ORG WHERE SERIAL_NO = :serialNo" +
                           " AND O_CI_ID = :oCiId AND TRX_DATE = :trxDate" +
                           " AND TRX_TYPE = :trxType ";
                arrTRANSACTION_ORGs = new List<TBLTRANSACTIONMSG_ORG>(NHibernateSession.CreateQuery(strWhere)
                    .SetString("serialNo", Convert.ToString(v_tblTBLFR.SERIAL_NO_ORG))
                    .SetString("oCiId", Convert.ToString(v_tblTBLFR.O_CI_ID_ORG))
                    .SetString("trxDate", Convert.ToString(v_tblTBLFR.TRX_DATE_ORG))
                    .SetString("trxType", Convert.ToString(v_tblTBLFR.TRX_TYPE_ORG))
                    .List<TBLTRANSACTIONMSG_ORG>());
                if (arrTRANSACTION_ORGs.Count > 0)
                {
                    TBLTRANSACTIONMSG_ORG objTRANSACTION_ORG = arrTRANSACTION_ORGs[0];
                    if ((objTRANSACTION_ORG.OPERT2 ?? "") != "")
                    {
                        TBLOPERATION2Module tblOPERATION2 = new TBLOPERATION2Module();
                        TBLOPERATION2 v_OPERATION2 = tblOPERATION2.GetById(objTRANSACTION_ORG.OPERT2.ToString());
                        // The interbank block is filled only when OPERT2 is set and has no
                        // TBLOPERATION2 row. When such a row exists, the block stays hidden.
                        if (v_OPERATION2 == null)
                        {
                            string v_strVALUE_INFORMATION;
                            v_strVALUE_INFORMATION = objTRANSACTION_ORG.REFERENCE;
                            // REFERENCE is read by fixed positions. Characters 0-7 are split 2/2/4
                            // and joined with slashes, 8-12 go to txtLaiSuat, 13-16 to txtKyHan,
                            // and 17-18 are the currency ID. From 19 to the end is the
                            // valuable-papers ID when the type is "902". A REFERENCE shorter than
                            // 19 characters throws.
                            string v_strTRX_DATE = v_strVALUE_INFORMATION.Substring(0, 8);
                            dtpTRX_Date.Text = v_strTRX_DATE.Substring(0, 2) + '/' +
                                               v_strTRX_DATE.Substring(2, 2) + '/' +
                                               v_strTRX_DATE.Substring(4, 4);
                            TBLTRX_TYPEModule tRX_TYPEModule = new TBLTRX_TYPEModule();
                            TBLTRX_TYPE tRX_TYPE = tRX_TYPEModule.GetById(objTRANSACTION_ORG.OPERT2.ToString());
                            txtTrxType.Text = tRX_TYPE.ID;
                            // Session["gstrLanguage"] is read with ToString here, so unlike
                            // InitializeCulture this path throws when the language was never set.
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTrxTypeName.Text = tRX_TYPE.NAME_E;
                            }
                            else
                            {
                                lblTrxTypeName.Text = tRX_TYPE.NAME_V;
                            }

                            txtLaiSuat.Text = v_strVALUE_INFORMATION.Substring(8, 5);
                            txtKyHan.Text = v_strVALUE_INFORMATION.Substring(13, 4);
                            TBLCURRENCYModule tblCURRENCY = new TBLCURRENCYModule();
                            TBLCURRENCY objCURRENCY =
                                tblCURRENCY.GetById(v_strVALUE_INFORMATION.Substring(17, 2));
                            txtCurrency2.Text = objCURRENCY.ID;
                            lblCurrency.Text = objCURRENCY.CURRENCY;
                            if (tRX_TYPE.ID.Equals("902"))
                            {
                                TBLVALUABLE_PAPERSModule tblVALUABLE_PAPERS = new TBLVALUABLE_PAPERSModule();
                                TBLVALUABLE_PAPERS objVALUABLE_PAPERS =
                                    tblVALUABLE_PAPERS.GetById(v_strVALUE_INFORMATION.Substring(19, v_strVALUE_INFORMATION.Length - 19));
                                txtValuablePapers.Text = objVALUABLE_PAPERS.ID;
                                if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblValuablePapers.Text = objVALUABLE_PAPERS.NAME_E;
                                }
                                else
                                {
                                    lblValuablePapers.Text = objVALUABLE_PAPERS.NAME_V;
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
                txtR_Indirect_Code.Text = v_tblTBLFR.R_INDIRECT_ORG.ToString();
                lblR_Indirect_Name.Text = clsCommon.fcnGetCIName_ByCICode(txtR_Indirect_Code.Text);
                // Shows the position counter; for example, the third of five keys displays "3/5".
                lblTotal.Text = (objCITADSession.IndexOf(strMsgKey) + 1) + "/" + objCITADSession.Count;

                TBLFUND_RETURNX objTBLFUND_RETURNX = new TBLFUND_RETURNX();
                // Looks for a TBLFUND_RETURNX row that refers back to this return by its own type,
                // date, CI and serial number. Its CREATE_TIME, when present, is shown in
                // txtSD_TIMEX.
                string strReturnX = "From TBLFUND_RETURNX WHERE RET_TRX_TYPE = :retTrxType AND RET_TRX_DATE = :retTrxDate AND RET_O_CI_ID = :retOCiId AND RET_SERIAL_NO = :retSerialNo";
                List <TBLFUND_RETURNX> arrTBLFUND_RETURNXs = new List<TBLFUND_RETURNX>(NHibernateSession.CreateQuery(strReturnX)
                    .SetString("retTrxType", Convert.ToString(v_tblTBLFR.TRX_TYPE))
                    .SetString("retTrxDate", Convert.ToString(v_tblTBLFR.TRX_DATE))
                    .SetString("retOCiId", Convert.ToString(v_tblTBLFR.O_CI_ID))
                    .SetString("retSerialNo", Convert.ToString(v_tblTBLFR.SERIAL_NO))
                    .List<TBLFUND_RETURNX>());
                if (arrTBLFUND_RETURNXs.Count > 0 && arrTBLFUND_RETURNXs[0].CREATE_TIME != null)
                {
                    txtSD_TIMEX.Text = subFormatDateTime(arrTBLFUND_RETURNXs[0].CREATE_TIME);
                }
                 
                // A MAC mismatch returns before subUpdateUI and subButtonApprove. The navigation
                // buttons keep their previous state and Approve is forced off.
                if (clsCommon.fcnCheckMAC(strMsgKey, v_tblTBLFR.TRX_STATUS, (int)v_tblTBLFR.PROCESS, v_tblTBLFR.MAC, v_tblTBLFR.APPR_IN_ID, v_tblTBLFR.APPR_IN_TIME) == false)
                {
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_R_Trx(strMsgKey, "TBLFUND_RETURN");
                    MessageBox1.Show("Trxmsg4: " + clsCommon.fcnGetMessage("Trxmsg4"),
                        global::CITAD.Common.MessageBoxType.Info);
                    btnApprove.Enabled = false;
                    return;
                }
               
                subUpdateUI();
                subButtonApprove();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_FR.subLoadFRDetail", ex.Message);
            }
        }
        #endregion

       #endregion
        #region Events
        /// <summary>
        /// Rebuilds USE_ESIGN and the key list on every request, because both live in fields that
        /// do not survive postbacks. The e-sign setup and the first record load run only on the
        /// initial GET. Exceptions are logged and rethrown.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                USE_ESIGN = clsCommon.fcnGetENVControl("ESGNCHK") == "1";
                objCITADSession = new CITADSession("pstrTrxList");
                if (this.Page.IsPostBack == false)
                {
                    if (USE_ESIGN)
                    {
                        fcnInitESIGN_FUNCTION_INCOME();
                    }
                    if (objCITADSession.Count > 0)
                    {
                        subLoadFRDetail(objCITADSession.Item(0));
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_FR.Page_Load", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Passes the approval to clsApproveTransaction with the key and MAC captured at load, the
        /// serial number, the login, and the e-sign result and message from the hidden fields. A
        /// false result or any error text shows that text. Success reloads the record so the status
        /// and buttons reflect the change, and an exception shows MSG001 instead.
        /// </summary>
        protected void btnApprove_Click(object sender, EventArgs e)
        {
            clsApproveTransaction clsApprove = new clsApproveTransaction();
            string strMsgErr="";
            try
            {
                if (clsApprove.fcnApproveINCOME(hidMsg_Key.Value.Trim(), hidMAC.Value, txtSerial_NO.Text, Session["gstrLoginID"].ToString(), hidRESULT_VALID_ESIGN.Value, out strMsgErr, hidESIGN_MESSAGE.Value) == false || strMsgErr != "")
                {
                    MessageBox1.Show(strMsgErr);
                }
                else
                {
                    subLoadFRDetail(hidMsg_Key.Value.Trim());
                }
            }
            catch (Exception)
            {
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"),
                global::CITAD.Common.MessageBoxType.Info);
            }
        }

        /// <summary>
        /// The call after subPrevious checks Approve again against whatever record v_tblTBLFR holds
        /// after the move.
        /// </summary>
        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPrevious();
            subButtonApprove();
        }

        /// <summary>
        /// Works the same way as Previous: after the move, Approve is checked again against
        /// v_tblTBLFR.
        /// </summary>
        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNext();
            subButtonApprove();
        }

        /// <summary>
        /// Disposes the key list and redirects with endResponse false, so the response is not ended
        /// and the rest of the page lifecycle still runs.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            objCITADSession.Dispose();
            Response.Redirect("frmApprove_TrxIncom.aspx", false);
        }
        #endregion
        #region E-SIGN
        /// <summary>
        /// Checks once per session whether the login may e-sign and caches the result in
        /// Session["ESIGN_IS_APPROVE"]. Each result from -1 to -5 shows its own warning. Only 1
        /// wires Approve to the client fcnSign script and registers the signing functions. Any
        /// other value makes the button's onclick return false, so clicking it does not submit.
        /// </summary>
        private void fcnInitESIGN_FUNCTION_INCOME()
        {
            string i_strLoginID = (string)Session["gstrLoginID"];
            string i_strCI_ID = (string)Application["gstrCI_ID"];
            string i_strCI_Time = (string)Application["gstrCI_Date"];

            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int v_intISAPRV;
                v_intISAPRV = clsCommon.fcnIsApprove_ESIGN(i_strLoginID, i_strCI_ID);
                Session["ESIGN_IS_APPROVE"] = v_intISAPRV;
            }

            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), global::CITAD.Common.MessageBoxType.Warning);
                    break;
                case -2:
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), global::CITAD.Common.MessageBoxType.Warning);
                    break;
                case -3:
                    MessageBox1.Show("MSG277: " + clsCommon.fcnGetMessage("MSG277"), global::CITAD.Common.MessageBoxType.Warning);
                    break;
                case -4:
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), global::CITAD.Common.MessageBoxType.Warning);
                    break;
                case -5:
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), global::CITAD.Common.MessageBoxType.Warning);
                    break;
            }

            if ((int)Session["ESIGN_IS_APPROVE"] == 1)
            {
                ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request));
                btnApprove.Attributes.Add("onclick", "return fcnSign();");
            }
            else
            {
                btnApprove.Attributes.Add("onclick", "return false");
                return;
            }

            bool v_blnIsAppr;
            v_blnIsAppr = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 43, "PV"); //Check user nay co quyen duyet I-43 hay khong
            string v_strJSFunc;
            // The client IDs of the four hidden fields are passed so the generated script can work
            // with them. Two of them, hidRESULT_VALID_ESIGN and hidESIGN_MESSAGE, are read in
            // btnApprove_Click.
            v_strJSFunc = clsCommon.fcnRegisterFunctionSIGN_INCOME(i_strLoginID, i_strCI_ID, i_strCI_Time, hidUSER_CERT_APPR.ClientID, hidESIGN_CONTENT.ClientID, hidESIGN_MESSAGE.ClientID, hidRESULT_VALID_ESIGN.ClientID, v_blnIsAppr);

            ClientScript.RegisterStartupScript(typeof(Page), "JS_function", v_strJSFunc);
        }

        /// <summary>
        /// Unpacks a stored E_SIGN value for the client signing script. All four hidden fields are
        /// emptied first so no value from an earlier record remains. The result field is set to "0"
        /// only on failure; success leaves it empty and puts the certificate contents in
        /// hidUSER_CERT_APPR.
        /// </summary>
        private bool fcnINIT_VALID_ESIGN_INFO(string i_strMSG_KEY, string i_strESIGN)
        {
            hidESIGN_CONTENT.Value = "";
            hidESIGN_MESSAGE.Value = "";
            hidRESULT_VALID_ESIGN.Value = "";
            hidUSER_CERT_APPR.Value = "";

            // Uses a fixed layout: characters 0-171 are the content, 172-185 a 14-character time
            // and 186-193 the certificate ID. A value shorter than 194 characters throws here.
            string v_strDateSign = i_strESIGN.Substring(172, 14);
            string v_strCert = i_strESIGN.Substring(186, 8);

            hidESIGN_CONTENT.Value = i_strESIGN.Substring(0, 172);
            // The message is rebuilt from the key rather than taken from E_SIGN.
            hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(i_strMSG_KEY);

            TBLCERT_INFOModule tblCERT_INFOModule = new TBLCERT_INFOModule();
            TBLCERT_INFO v_CERT_INFO = new TBLCERT_INFO();
            v_CERT_INFO = tblCERT_INFOModule.GetById(v_strCert);
            // A missing certificate, or one whose MAC check fails, sets the result to "0" and
            // returns false.
            if (v_CERT_INFO == null)
            {
                hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }

            if (clsCommon.fcnCheck_CERT_MAC(v_CERT_INFO.ID) == false)
            {
                hidRESULT_VALID_ESIGN.Value = "0";
                return false;
            }

            hidUSER_CERT_APPR.Value = v_CERT_INFO.CONTENTS;

            return true;
        }

        #endregion
        #endregion
    }
}
