/*
 * Shows fund-return records one at a time. The IDs of those records sit in a server-side list kept
 * under "pstrTrxList". For each return the form also shows the reply row matched to it, the
 * original transaction message and, when present, an interbank section parsed out of that
 * message's REFERENCE. Page_Load builds the list wrapper on every request and loads position 0 on
 * the first request; Previous and Next step through positions with wrap-around and keep the
 * current position in hidIndex. prcLoadFund_Return always runs prcResetValueofControl before
 * filling controls, and returning to the list disposes the wrapper and redirects to the page
 * recorded from the session.
 */
using System;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using NHibernate;
using AjaxControlToolkit;

using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;

namespace BRIVANEX.Web.Modules.HienThiNoiDungTraLoiHoanChuyenDen
{
    /// <summary>
    /// Code-behind for the web form; each protected control field is tied to the markup control
    /// with the same ID, so renaming one side requires renaming the other.
    /// </summary>
    public class frmFundReturnReply_View : System.Web.UI.Page
    {
        protected ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Label lblTrxType;
        protected TextBox txtTrx_Type;
        protected Label lblTrx_TypeName;
        protected Label lblSerial_NO;
        protected TextBox txtSerial_NO;
        protected Label lblO_CI_ID;
        protected TextBox txtO_CI_Code;
        protected Label lblO_CI_Name;
        protected Label lblTrx_Date;
        protected TextBox txtTrx_Date;
        protected Label lblR_CI_ID;
        protected TextBox txtR_CI_Code;
        protected Label lblR_CI_Name;
        protected Label lblTrx_DateX;
        protected TextBox txtTrx_DateX;
        protected Label lblSD_TIMEX;
        protected TextBox txtSD_TIMEX;
        protected Label lblUser_ID;
        protected TextBox txtUser_ID;
        protected Label lblTrxStatus;
        protected TextBox txtTrxStatus;
        protected Label lblReply;
        protected RadioButton rdbAccept;
        protected RadioButton rdbReject;
        protected Label lblReject_Reason;
        protected TextBox txtReject_Reason;
        protected Label lblOrgTrxInfo;
        protected Label lblSD_CI_ID_ORG;
        protected TextBox txtSD_CI_CODE_ORG;
        protected Label lblSD_CI_ORG_Name;
        protected Label lblSerial_No_ORG;
        protected TextBox txtSerial_No_ORG;
        protected Label lblRV_CI_ID_ORG;
        protected TextBox txtRV_CI_Code_ORG;
        protected Label lblRV_CI_ORG_Name;
        protected Label lblSD_TIME_ORG;
        protected TextBox txtSD_TIME_ORG;
        protected Label lblAmount;
        protected TextBox txtAmount;
        protected Label lblSD_Time;
        protected TextBox txtSendingTime;
        protected Label lblReturn_Reason;
        protected TextBox txtReturn_Reason;
        protected Label GroupBox1;
        protected Label lblSD_Name;
        protected TextBox txtSD_Name;
        protected Label lblSD_Code;
        protected TextBox txtSD_Code;
        protected Label lblSD_Accnt;
        protected TextBox txtSD_Accnt;
        protected Label lblO_Indirect_Id;
        protected TextBox txtO_Indirect_Code;
        protected Label lblO_Indirect_Name;
        protected Label lblReceiverInfor;
        protected Label lblRV_Name;
        protected TextBox txtRV_Name;
        protected Label lblRV_Code;
        protected TextBox txtRV_Code;
        protected Label lblRV_Code_Name;
        protected Label lblRV_Accnt;
        protected TextBox txtRV_Accnt;
        protected Label lblR_Indirect_Id;
        protected TextBox txtR_Indirect_Code;
        protected Label lblR_Indirect_Name;
        protected HtmlGenericControl fdsInterbankMarket;
        protected Label lblLNH;
        protected Label lblNgayGiaoDich;
        protected TextBox dtpTRX_Date;
        protected Label lblLoaiGiaoDich;
        protected TextBox txtTrxType;
        protected Label lblTrxTypeName;
        protected Label lblLaiSuat;
        protected TextBox txtLaiSuat;
        protected Label lblNam;
        protected Label lblKyHan;
        protected TextBox txtKyHan;
        protected Label lblNgay;
        protected Label lblLoaiTien;
        protected TextBox txtCurrency2;
        protected Label lblCurrency;
        protected Label lblLoaiGTCG;
        protected TextBox txtValuablePapers;
        protected Label lblValuablePapers;
        protected Button btnPrevious;
        protected Button btnNext;
        protected Button btnReturnList;
        protected Label lblIndexOf;
        protected Label lblCount;
        protected global::CITAD.Controls.MessageBox MessageBox1;
        protected HiddenField hidMAC;
        protected HiddenField hidTrx_Type;
        protected HiddenField hidFocusControlName;
        protected HiddenField hidO_CI_ID;
        /// <summary>
        /// Zero-based position of the shown record in the list; it travels with the rendered page
        /// so the Previous and Next handlers know where they are on a postback.
        /// </summary>
        protected HiddenField hidIndex;
        protected HiddenField hidUser_ID;
        protected HiddenField hidFRX_ID;
        protected HiddenField hidFR_ID;
        protected HiddenField hidR_CI_ID;
        protected HiddenField hidTrx_Status;
        protected HiddenField hidO_Indirect_ID;
        protected HiddenField hidR_Indirect_ID;
        /// <summary>
        /// Relative path under Modules used by Return to list; it is copied once from the session
        /// on the first request.
        /// </summary>
        protected HiddenField hidMasterForm;

        /// <summary>
        /// Wrapper over the list of fund-return IDs; as a plain field it is rebuilt in Page_Load on
        /// every request, including postbacks, before any click handler reads Count, Item or
        /// IndexOf.
        /// </summary>
        private CITADSession objBRIVANEXSession;

        /// <summary>
        /// Returns the session from the shared NHibernateSessionManager instance on each access.
        /// </summary>
        private ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }

        #region "EVENTS"

        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Created before the IsPostBack test because the click handlers, which run after
                // Page_Load, all use this field.
                objBRIVANEXSession = new CITADSession("pstrTrxList");
                // Wired on each request, before any handler on this page calls MessageBox1.Show.
                MessageBox1.ScriptManager1 = ScriptManager1;

                if (this.Page.IsPostBack == false)
                {
                    // If gstrLoginID is missing from the session, ToString throws and the catch
                    // shows MSG001 instead of loading a record.
                    hidUser_ID.Value = Session["gstrLoginID"].ToString();
                    txtUser_ID.Text = hidUser_ID.Value;

                    // With an empty list no record is loaded.
                    if (objBRIVANEXSession.Count > 0)
                    {
                        prcLoadFund_Return(0);
                    }

                    // The master-form path is moved into a hidden field so it survives later
                    // postbacks of this page, and the session entry is cleared once read.
                    if (Session["gstrMasterForm"] != null)
                    {
                        this.hidMasterForm.Value = (string)Session["gstrMasterForm"];
                        Session.Remove("gstrMasterForm");
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungTraLoiHoanChuyenDen.frmFundReturnReply_View.Page_Load", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            try
            {
                // Steps back one position with wrap-around. At position 0 the index becomes -1 and
                // is replaced by Count - 1, so with 5 records the view moves from 1/5 to 5/5. A
                // hidIndex that does not parse as Int16 falls into the catch.
                int intIndex = Int16.Parse(hidIndex.Value) - 1;
                if (intIndex < 0)
                {
                    intIndex = objBRIVANEXSession.Count - 1;
                }
                // Stored before loading, and prcLoadFund_Return writes the same value again.
                hidIndex.Value = intIndex.ToString();

                prcLoadFund_Return(intIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungTraLoiHoanChuyenDen.frmFundReturnReply_View.Previos", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                // Steps forward with wrap-around. With 5 records, position 4 gives 5, which
                // exceeds Count - 1 = 4, so the index returns to 0.
                int intIndex = Int16.Parse(hidIndex.Value) + 1;
                if (intIndex > objBRIVANEXSession.Count - 1)
                {
                    intIndex = 0;
                }
                hidIndex.Value = intIndex.ToString();

                prcLoadFund_Return(intIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("HienThiNoiDungTraLoiHoanChuyenDen.frmFundReturnReply_View.Next", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        protected void btnReturnList_Click(object sender, EventArgs e)
        {
            // Releases the list wrapper before leaving; this handler has no try block, so an
            // exception here is not turned into a message box.
            objBRIVANEXSession.Dispose();
            if (hidMasterForm.Value.Trim().Length > 0)
            {
                // Redirect with endResponse false does not stop the method, so the return keeps
                // execution from reaching the second redirect to the site root.
                Response.Redirect("../../Modules/" + hidMasterForm.Value.Trim(), false);
                return;
            }
            Response.Redirect("../../", false);
        }

        #endregion

        #region "METHODS"
        /// <summary>
        /// Fills the form for the record at the given list position. It reads the return row first,
        /// then a matching reply row that may override parties, times, user and status. After that
        /// come the original sender and receiver details, the hidden keys, the indirect parties and
        /// finally the original message with its interbank section.
        /// </summary>
        private void prcLoadFund_Return(int index)
        {
            try
            {
                // Reset must come first because it also disables Previous and Next; the enable
                // step right after depends on running later.
                prcResetValueofControl();
                hidIndex.Value = index.ToString();
                // Navigation is offered only with at least two records, since wrapping with one
                // record would reload the same one.
                if (objBRIVANEXSession.Count > 1)
                {
                    btnNext.Enabled = true;
                    btnPrevious.Enabled = true;
                }
                else
                {
                    btnNext.Enabled = false;
                    btnPrevious.Enabled = false;
                }

                // Item gives the fund-return ID at this position; GetById loads the row, and the
                // empty TBLFUND_RETURN created just before is replaced.
                string strFR_ID = objBRIVANEXSession.Item(index);
                TBLFUND_RETURNModule frModule = new TBLFUND_RETURNModule();
                TBLFUND_RETURN value = new TBLFUND_RETURN();
                value = frModule.GetById(strFR_ID);

                TBLCI_LISTModule ciListModule;
                TBLCI_LIST ciInfo;
                TBLSERVICE_LISTModule objService_ListModule;
                TBLSERVICE_LIST serviceMsgInfo;
                string strServiceMsgId;
                IList<TBLSERVICE_LIST> serveCodeServList;
                int intIndexCol;
                TBLFUND_RETURNXModule frxModule;
                TBLFUND_RETURNX frxinfo;
                string queryFRX;
                IList<TBLFUND_RETURNX> frxList;
                string queryString;
                IList<TBLSERVICE_LIST> listServiceMsgInfo;
                TBLCI_LISTModule sendCiListModule;
                IList<TBLCI_LIST> listCI_LIST;
                TBLCI_LIST sendCIInfo;
                TBLTRANSACTIONMSG_ORGModule tblMsgOrgModule;
                TBLTRANSACTIONMSG_ORG tblMsgOrginfo;
                IList<TBLTRANSACTIONMSG_ORG> listtblMsgOrginfo;
                TBLOPERATION2 tBLOPERATION2;
                string strLaiSuat;
                string strCD;
                TBLTRX_TYPEModule tBLTRX_TypeModule;
                TBLTRX_TYPE tBLTRX_TypeInfo;
                TBLCURRENCYModule tblCURRENCYModule;
                TBLCURRENCY tBLCURRENCYInfo;
                TBLVALUABLE_PAPERSModule tblVALUABLE_PAPERSModule;
                TBLVALUABLE_PAPERS tblValuablePapersInfo;

                // Chooses the user to display: PROCESS 7 uses APPR_IN_ID, while 8, 9 and every
                // other value use APPR_ID. A null ID leaves the box blank, since the reset cleared
                // the login ID that Page_Load put there.
                if (value.PROCESS == 7)
                {
                    if (value.APPR_IN_ID != null)
                    {
                        txtUser_ID.Text = value.APPR_IN_ID;
                    }
                }
                else if (value.PROCESS == 8)
                {
                    if (value.APPR_ID != null)
                    {
                        txtUser_ID.Text = value.APPR_ID;
                    }
                }
                else if (value.PROCESS == 9)
                {
                    if (value.APPR_ID != null)
                    {
                        txtUser_ID.Text = value.APPR_ID;
                    }
                }
                else if (value.APPR_ID != null)
                {
                    txtUser_ID.Text = value.APPR_ID;
                }

                // Status text comes from the return row here and is replaced further down when a
                // reply row exists.
                txtTrxStatus.Text = clsCommon.fcnGetStatus_S_Trx(value.ID, "TBLFUND_RETURN");
                if (value.SD_TIME_ORG != null)
                {
                    txtSD_TIME_ORG.Text = strConvertDateTime(value.SD_TIME_ORG);
                }
                // Only the empty string is tested here; a null SD_TIME still reaches
                // strConvertDateTime, which returns an empty string for it.
                if (value.SD_TIME != string.Empty)
                {
                    txtSendingTime.Text = strConvertDateTime(value.SD_TIME);
                }
                if (value.TRX_DATE != null)
                {
                    txtTrx_Date.Text = strConvertDateTime(value.TRX_DATE);
                }
                txtSerial_No_ORG.Text = value.SERIAL_NO_ORG;

                // Looks up CI_LIST by numeric ID for the current originator and receiver and for
                // the original ones. Each ID is turned into text and parsed as int, so a missing
                // ID throws and ends the load in the catch.
                ciListModule = new TBLCI_LISTModule();
                ciInfo = new TBLCI_LIST();
                ciInfo = ciListModule.GetById(int.Parse(value.O_CI_ID.ToString()));
                txtO_CI_Code.Text = ciInfo.CI_CODE;
                lblO_CI_Name.Text = ciInfo.CI_NAME;

                ciInfo = ciListModule.GetById(int.Parse(value.R_CI_ID.ToString()));
                txtR_CI_Code.Text = ciInfo.CI_CODE;
                lblR_CI_Name.Text = ciInfo.CI_NAME;

                ciInfo = ciListModule.GetById(int.Parse(value.O_CI_ID_ORG.ToString()));
                txtSD_CI_CODE_ORG.Text = ciInfo.CI_CODE;
                lblSD_CI_ORG_Name.Text = ciInfo.CI_NAME;

                ciInfo = null;
                ciInfo = ciListModule.GetById(int.Parse(value.R_CI_ID_ORG.ToString()));
                lblRV_CI_ORG_Name.Text = ciInfo.CI_NAME;
                txtRV_CI_Code_ORG.Text = ciInfo.CI_CODE;

                txtAmount.Text = clsCommon.fcnFomatAmount(value.AMOUNT_ORG);

                objService_ListModule = new TBLSERVICE_LISTModule();
                serviceMsgInfo = new TBLSERVICE_LIST();
                serviceMsgInfo = objService_ListModule.GetById(value.TRX_TYPE);
                // Builds an IN list from the first character of the return's service code. For a
                // code starting with X the text becomes 'XE','XT', so the query returns whichever
                // of those two service rows exist.
                string[] a = new string[] { "'", serviceMsgInfo.SERV_CODE.Substring(0, 1), "E','", serviceMsgInfo.SERV_CODE.Substring(0, 1), "T'" };
                strServiceMsgId = string.Concat(a);
                serveCodeServList = objService_ListModule.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE IN(" + strServiceMsgId + ")");

                //Neu la giao dich FE thi cho phep chon Accept hoac Reject, 
                //Nguoc lai thi ch? Accept.
                if ((serveCodeServList.Count > 0))
                {
                    // Two rows mean both variants exist, so both choices are open with Accept
                    // preselected. With one row, its second character decides: E allows only
                    // Accept, anything else allows only Reject and opens the reason box.
                    if ((serveCodeServList.Count == 2))
                    {
                        rdbReject.Enabled = true;
                        rdbAccept.Enabled = true;
                        rdbAccept.Checked = true;
                        txtReject_Reason.Text = "";
                        txtReject_Reason.Enabled = false;
                    }
                    else
                    {
                        if ((serveCodeServList[0].SERV_CODE.Substring(1, 1).ToUpper() == "E"))
                        {
                            rdbReject.Enabled = false;
                            rdbAccept.Enabled = true;
                            rdbAccept.Checked = true;
                            txtReject_Reason.Text = "";
                            txtReject_Reason.Enabled = false;
                        }
                        else
                        {
                            rdbReject.Enabled = true;
                            rdbAccept.Enabled = false;
                            rdbReject.Checked = true;
                            txtReject_Reason.Text = "";
                            txtReject_Reason.Enabled = true;
                        }
                    }
                }
                // Shows the one-based position, for example 3/5 for the third ID of five. The
                // position comes from searching the list for the loaded row's ID, not from the
                // index argument.
                intIndexCol = objBRIVANEXSession.IndexOf(value.ID.ToString());
                lblCount.Text = ((intIndexCol + 1) + ("/" + objBRIVANEXSession.Count));
                frxModule = new TBLFUND_RETURNXModule();
                frxinfo = new TBLFUND_RETURNX();
                // Finds the reply to this return: a TBLFUND_RETURNX row whose RET_ fields equal
                // the return's TRX_TYPE, TRX_DATE, O_CI_ID and SERIAL_NO. Each value is
                // quote-escaped before it goes into the query text, and when several rows match
                // only the first is used.
                queryFRX = ("From TBLFUND_RETURNX WHERE RET_TRX_TYPE ='" + (fcnEscapeQuote(value.TRX_TYPE) + ("' AND RET_TRX_DATE = \'" + (fcnEscapeQuote(value.TRX_DATE) + ("\' AND RET_O_CI_ID = \'" + (fcnEscapeQuote(value.O_CI_ID) + ("\' AND RET_SERIAL_NO = \'" + (fcnEscapeQuote(value.SERIAL_NO) + "\'"))))))));
                frxList = frxModule.GetByQueryString(queryFRX);
                // Everything in this block runs only when a reply exists, and it overwrites values
                // the return row set above.
                if ((frxList.Count > 0))
                {
                    frxinfo = frxList[0];
                    hidFRX_ID.Value = frxinfo.ID;
                    #region "Display Controls"
                    if ((frxinfo.O_CI_ID != null))
                    {
                        ciInfo = ciListModule.GetById(int.Parse(frxinfo.O_CI_ID.ToString()));
                        txtO_CI_Code.Text = ciInfo.CI_CODE;
                        lblO_CI_Name.Text = ciInfo.CI_NAME;
                    }
                    if ((frxinfo.R_CI_ID != null))
                    {
                        ciInfo = ciListModule.GetById(int.Parse(frxinfo.R_CI_ID.ToString()));
                        txtR_CI_Code.Text = ciInfo.CI_CODE;
                        lblR_CI_Name.Text = ciInfo.CI_NAME;
                    }
                    // CREATE_TIME is converted without a null test; strConvertDateTime returns an
                    // empty string for null.
                    txtTrx_DateX.Text = strConvertDateTime(frxinfo.CREATE_TIME);
                    if ((frxinfo.SD_TIME != null))
                    {
                        txtSD_TIMEX.Text = strConvertDateTime(frxinfo.SD_TIME);
                    }
                    // Chooses the reply user: PROCESS 3 shows ORIG_ID, 5 or 6 show APPR_ID, and
                    // any other value keeps the user chosen from the return row.
                    if ((frxinfo.PROCESS.ToString() == "3"))
                    {
                        txtUser_ID.Text = frxinfo.ORIG_ID;
                    }
                    else
                    {
                        if (((frxinfo.PROCESS.ToString() == "5") || (frxinfo.PROCESS.ToString() == "6")))
                        {
                            txtUser_ID.Text = frxinfo.APPR_ID;
                        }
                    }
                    // string.Compare orders null before the empty string, so a null reason also
                    // passes this test.
                    if ((string.Compare(frxinfo.REJECT_REASON, string.Empty) != 0))
                    {
                        txtReject_Reason.Text = frxinfo.REJECT_REASON;
                    }
                    #endregion
                    serviceMsgInfo = null;
                    // The list query checks for a service row whose TRX_TYPE column equals the
                    // reply's TRX_TYPE. The row actually used is then fetched by matching its ID
                    // column to that same value.
                    queryString = ("From TBLSERVICE_LIST WHERE TRX_TYPE=\'" + (fcnEscapeQuote(frxinfo.TRX_TYPE) + "\'"));
                    listServiceMsgInfo = objService_ListModule.GetByQueryString(queryString);
                    if ((listServiceMsgInfo.Count > 0))
                    {
                        serviceMsgInfo = listServiceMsgInfo[0];
                        #region "Tim Service Lastest Info"
                        serviceMsgInfo = objService_ListModule.GetByUniqueField("ID", frxinfo.TRX_TYPE);
                        // The second character of the reply's service code sets the radio buttons:
                        // E checks Accept, T checks Reject, and any other character leaves the
                        // choice made above.
                        switch (serviceMsgInfo.SERV_CODE.Substring(1, 1).ToUpper())
                        {
                            case "E":
                                rdbAccept.Checked = true;
                                rdbReject.Checked = false;
                                break;
                            case "T":
                                rdbReject.Checked = true;
                                rdbAccept.Checked = false;
                                break;
                        }
                        #endregion
                    }
                    txtTrxStatus.Text = clsCommon.fcnGetStatus_S_Trx(frxinfo.ID, "TBLFUND_RETURNX");
                    #region "Kiem tra MAC"
                    // Reopens the reason box for editing when a checked Reject meets all of these:
                    // the reply's MAC check passes, PROCESS is 6, and the reply's originator
                    // exactly equals the logged-in ID.
                    if (clsCommon.fcnCheckMAC(frxinfo.ID, frxinfo.TRX_STATUS, int.Parse(frxinfo.PROCESS.ToString()), frxinfo.MAC, frxinfo.APPR_IN_ID, frxinfo.APPR_IN_TIME))
                    {
                        if ((frxinfo.PROCESS.ToString() == "6" && (frxinfo.ORIG_ID == Session["gstrLoginID"].ToString())))
                        {
                            if (rdbReject.Checked == true)
                            {
                                txtReject_Reason.Enabled = true;
                                rdbAccept.Checked = false;
                            }
                        }
                    }
                    #endregion
                }
                txtReturn_Reason.Text = value.RETURN_REASON;
                #region "Orginal info"
                txtSD_Name.Text = value.SD_NAME_ORG;
                txtSD_Accnt.Text = value.SD_ACCNT_ORG;
                txtSD_Code.Text = value.SD_CODE_ORG;
                txtRV_Accnt.Text = value.RV_ACCNT_ORG;
                txtRV_Name.Text = value.RV_NAME_ORG;
                // Appending an empty string turns null into an empty string, so this test skips
                // both null and empty codes.
                if ((value.RV_CODE_ORG + "") != "")
                {
                    sendCiListModule = new TBLCI_LISTModule();
                    // Matches the receiver code against CI_CODE. If a row is found, the list's
                    // code and name are shown; otherwise the raw code is shown with a blank name.
                    listCI_LIST = sendCiListModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + fcnEscapeQuote(value.RV_CODE_ORG) + "'");
                    if (listCI_LIST.Count > 0)
                    {
                        sendCIInfo = listCI_LIST[0];
                        txtRV_Code.Text = sendCIInfo.CI_CODE;
                        lblRV_Code_Name.Text = sendCIInfo.CI_NAME;
                    }
                    else
                    {
                        txtRV_Code.Text = value.RV_CODE_ORG;
                        lblRV_Code_Name.Text = "";
                    }
                }
                #endregion
                // These hidden fields carry the return's keys and MAC into the rendered page. They
                // are set only after the steps above, so an exception earlier leaves them as the
                // reset left them.
                hidFR_ID.Value = value.ID;
                hidTrx_Type.Value = value.TRX_TYPE;
                hidTrx_Status.Value = value.TRX_STATUS;
                hidR_Indirect_ID.Value = value.R_INDIRECT_ORG.ToString();
                hidR_CI_ID.Value = value.R_CI_ID.ToString();
                hidO_Indirect_ID.Value = value.O_INDIRECT_ORG.ToString();
                hidO_CI_ID.Value = value.O_CI_ID.ToString();
                hidMAC.Value = value.MAC;

                // Indirect parties are looked up the same way as the direct ones, by parsing the
                // stored ID as an int.
                ciInfo = ciListModule.GetById(int.Parse(value.O_INDIRECT_ORG.ToString()));
                txtO_Indirect_Code.Text = ciInfo.CI_CODE;
                lblO_Indirect_Name.Text = ciInfo.CI_NAME;

                ciInfo = ciListModule.GetById(int.Parse(value.R_INDIRECT_ORG.ToString()));
                txtR_Indirect_Code.Text = ciInfo.CI_CODE;
                lblR_Indirect_Name.Text = ciInfo.CI_NAME;

                txtSerial_NO.Text = value.SERIAL_NO;
                txtSerial_No_ORG.Text = value.SERIAL_NO_ORG;

                tblMsgOrgModule = new TBLTRANSACTIONMSG_ORGModule();
                tblMsgOrginfo = new TBLTRANSACTIONMSG_ORG();
                // Finds the original transaction message by the return's original type, date,
                // serial number and originator. The first match drives the transaction type
                // display and the interbank section; without a match both stay blank and the
                // section stays hidden.
                queryString = "FROM TBLTRANSACTIONMSG_ORG where  TRX_TYPE = \'" + fcnEscapeQuote(value.TRX_TYPE_ORG) + "\' AND TRX_DATE = \'" + fcnEscapeQuote(value.TRX_DATE_ORG) + "\' AND SERIAL_NO=\'" + fcnEscapeQuote(value.SERIAL_NO_ORG) + "\' AND O_CI_ID=\'" + fcnEscapeQuote(value.O_CI_ID_ORG) + "\'";
                listtblMsgOrginfo = tblMsgOrgModule.GetByQueryString(queryString);
                if (listtblMsgOrginfo.Count > 0)
                {
                    tblMsgOrginfo = listtblMsgOrginfo[0];
                    serviceMsgInfo = objService_ListModule.GetById(tblMsgOrginfo.TRX_TYPE);
                    txtTrx_Type.Text = serviceMsgInfo.SERV_CODE;
                    // This test picks NAME_V only for vi-VN, while the interbank section below
                    // picks NAME_E only for en-US. For a language that is neither, the two labels
                    // therefore fall back to different names.
                    if ((Session["gstrLanguage"].ToString() == "vi-VN"))
                    {
                        lblTrx_TypeName.Text = serviceMsgInfo.NAME_V;
                    }
                    else
                    {
                        lblTrx_TypeName.Text = serviceMsgInfo.NAME_E;
                    }
                    #region "FundTranfer"
                    // Same null-or-empty test as above, applied to the message's OPERT2.
                    if ((tblMsgOrginfo.OPERT2 + "") != "")
                    {
                        // The interbank section is filled only when OPERT2 finds no TBLOPERATION2
                        // row; the same OPERT2 value is then used as a TBLTRX_TYPE ID.
                        tBLOPERATION2 = new TBLOPERATION2Module().GetById(tblMsgOrginfo.OPERT2.ToString());
                        if (tBLOPERATION2 == null)
                        {
                            // Reads REFERENCE by fixed positions. Characters 0-7 hold a
                            // day-month-year date, 8-12 fill txtLaiSuat, 13-16 fill txtKyHan and
                            // 17-18 give the currency ID. For type 902 only, the rest from 19 on
                            // is the valuable-papers ID. A shorter reference makes Substring throw
                            // and the load stops in the catch.
                            strLaiSuat = tblMsgOrginfo.REFERENCE;
                            strCD = strLaiSuat.Substring(0, 8);
                            // Example: with 12345678 as the first eight characters, the box shows
                            // 12/34/5678.
                            dtpTRX_Date.Text = (strCD.Substring(0, 2) + ("/" + (strCD.Substring(2, 2) + ("/" + strCD.Substring(4, 4)))));
                            tBLTRX_TypeModule = new TBLTRX_TYPEModule();
                            tBLTRX_TypeInfo = tBLTRX_TypeModule.GetById(tblMsgOrginfo.OPERT2.ToString());
                            txtTrxType.Text = tBLTRX_TypeInfo.ID;
                            if ((Session["gstrLanguage"].ToString() == "en-US"))
                            {
                                lblTrxTypeName.Text = tBLTRX_TypeInfo.NAME_E;
                            }
                            else
                            {
                                lblTrxTypeName.Text = tBLTRX_TypeInfo.NAME_V;
                            }
                            txtLaiSuat.Text = strLaiSuat.Substring(8, 5);
                            txtKyHan.Text = strLaiSuat.Substring(13, 4);
                            tblCURRENCYModule = new TBLCURRENCYModule();
                            tBLCURRENCYInfo = tblCURRENCYModule.GetById(strLaiSuat.Substring(17, 2));
                            txtCurrency2.Text = tBLCURRENCYInfo.ID;
                            lblCurrency.Text = tBLCURRENCYInfo.CURRENCY;
                            if ((tBLTRX_TypeInfo.ID.Equals("902") == true))
                            {
                                tblVALUABLE_PAPERSModule = new TBLVALUABLE_PAPERSModule();
                                // For a 22-character reference, this becomes Substring(19, 3),
                                // taking the last three characters as the papers ID.
                                tblValuablePapersInfo = tblVALUABLE_PAPERSModule.GetById(strLaiSuat.Substring(19, (strLaiSuat.Length - 19)));
                                txtValuablePapers.Text = tblValuablePapersInfo.ID;
                                if ((Session["gstrLanguage"].ToString() == "en-US"))
                                {
                                    lblValuablePapers.Text = tblValuablePapersInfo.NAME_E;
                                }
                                else
                                {
                                    lblValuablePapers.Text = tblValuablePapersInfo.NAME_V;
                                }
                            }
                            fdsInterbankMarket.Visible = true;
                        }
                        else
                        {
                            // Hidden when OPERT2 matches a TBLOPERATION2 row.
                            fdsInterbankMarket.Visible = false;
                        }
                    }
                    #endregion
                }
            }
            catch (Exception ex)
            {
                // Errors here are only logged and no message box is shown. The fields keep
                // whatever was filled before the failure, on top of the blank state left by the
                // reset.
                clsCommon.fcnWriteLogFile("HienThiNoiDungTraLoiHoanChuyenDen.frmFundReturnReply_View.prcLoadFund_Return", ex.Message);
            }
        }

        /// <summary>
        /// Decides whether the current user may act on a return and reports the refusal reason
        /// through strERR. Without a reply row it checks, in order, that the return exists, that
        /// its MAC verifies, that TRX_STATUS position 13 is not 1 and that position 5 is 1. With a
        /// reply row it checks the reply's MAC and position 13, then allows action only for PROCESS
        /// 6 or 3 by the same originator.
        /// </summary>
        private bool fcnIsAction(TBLFUND_RETURN frInfo, TBLFUND_RETURNX frxInfo, out string strERR)
        {
            if (frxInfo == null)
            {
                if ((frInfo == null))
                {
                    strERR = clsCommon.fcnGetMessage("IGB00R3");
                    return false;
                }
                else if ((clsCommon.fcnCheckMAC(frInfo.ID, frInfo.TRX_STATUS, int.Parse(frInfo.PROCESS.ToString()), frInfo.MAC, frInfo.APPR_IN_ID, frInfo.APPR_IN_TIME) == false))
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg4");
                    return false;
                }
                else if ((frInfo.TRX_STATUS.Substring(13, 1) == "1"))
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg60");
                    return false;
                }
                else if ((frInfo.TRX_STATUS.Substring(5, 1) != "1"))
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg55");
                    return false;
                }
            }
            else
            {
                if (clsCommon.fcnCheckMAC(frxInfo.ID, frxInfo.TRX_STATUS, int.Parse(frxInfo.PROCESS.ToString()), frxInfo.MAC, frxInfo.APPR_IN_ID, frxInfo.APPR_IN_TIME) == false)
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg4");
                    return false;
                }
                else if (frxInfo.TRX_STATUS.Substring(13, 1) == "1")
                {
                    strERR = clsCommon.fcnGetMessage("Trxmsg60");
                    return false;
                }
                else
                {
                    // Here the originator comparison ignores case, so an ORIG_ID differing from
                    // the login ID only in letter case still matches.
                    if (frxInfo.PROCESS.ToString() == "6" && frxInfo.ORIG_ID.ToUpper() == Session["gstrLoginID"].ToString().ToUpper())
                    {
                        strERR = "";
                        return true;
                    }
                    if (frxInfo.PROCESS.ToString() == "3" && frxInfo.ORIG_ID.ToUpper() == Session["gstrLoginID"].ToString().ToUpper())
                    {
                        strERR = "";
                        return true;
                    }
                    // A reply in any other process, or made by another user, is refused with the
                    // same message as a set position 13.
                    strERR = clsCommon.fcnGetMessage("Trxmsg60");
                    return false;
                }
            }
            // Reached only on the path without a reply row, after all four checks passed.
            strERR = "";
            return true;
        }

        #region "XX"
        /// <summary>
        /// Clears the form before a record is loaded. It blanks the displayed fields and most
        /// hidden keys, hides the interbank section, disables navigation, and clears both radio
        /// buttons and the reason box. On any exception it redirects to warning.aspx.
        /// </summary>
        private void prcResetValueofControl()
        {
            try
            {
                hidFRX_ID.Value = "";
                hidFR_ID.Value = "";
                hidTrx_Type.Value = "";
                hidTrx_Status.Value = "";
                hidR_Indirect_ID.Value = "";
                hidR_CI_ID.Value = "";
                hidO_Indirect_ID.Value = "";
                hidO_CI_ID.Value = "";

                //---Reset label
                txtTrx_Type.Text = "";
                lblTrx_TypeName.Text = "";
                txtO_CI_Code.Text = "";
                lblO_CI_Name.Text = "";
                txtSD_TIMEX.Text = "";
                txtSendingTime.Text = "";
                txtSD_CI_CODE_ORG.Text = "";
                txtRV_CI_Code_ORG.Text = "";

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

                //---Orginal Infor
                txtSD_Name.Text = "";
                txtSD_Accnt.Text = "";
                txtSD_Code.Text = "";
                txtRV_Accnt.Text = "";
                txtRV_Name.Text = "";
                txtRV_Code.Text = "";
                lblRV_Code_Name.Text = "";

                //---MT202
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

                hidFRX_ID.Value = "";
                // Navigation is turned off here; prcLoadFund_Return turns it back on afterwards
                // when the list has more than one record.
                btnNext.Enabled = false;
                btnPrevious.Enabled = false;

                //--- Panel Reject Reason
                txtReject_Reason.Text = "";
                txtReject_Reason.Enabled = false;
                rdbReject.Checked = false;
                rdbAccept.Checked = false;

            }
            catch (System.Exception)
            {
                // Uses the one-argument Redirect, which ends the response, unlike the handlers
                // above that pass false.
                Response.Redirect("warning.aspx");
            }
        }
        #endregion

        #region "UTIL"
        /// <summary>
        /// Formats compact date strings. A 14-character yyyyMMddHHmmss value gives DD/MM/YYYY
        /// hh:mm:ss, 8 characters give DD/MM/YYYY, and null or any other length gives an empty
        /// string. Example: 12345678 becomes 78/56/1234, and 12345678901234 becomes 78/56/1234
        /// 90:12:34.
        /// </summary>
        private string strConvertDateTime(string strDate)
        {
            if ((strDate != null))
            {
                if ((strDate.Length == 14))
                {
                    return (strDate.Substring(6, 2) + ("/" + (strDate.Substring(4, 2) + ("/" + (strDate.Substring(0, 4) + (" " + (strDate.Substring(8, 2) + (":" + (strDate.Substring(10, 2) + (":" + strDate.Substring(12, 2)))))))))));
                }
                else if ((strDate.Length == 8))
                {
                    return (strDate.Substring(6, 2) + ("/" + (strDate.Substring(4, 2) + ("/" + strDate.Substring(0, 4)))));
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
        /// Turns any value into text, with null giving an empty string. Each single quote is
        /// doubled so it stays inside the quoted literal of the query text, so a'b becomes a''b.
        /// </summary>
        private string fcnEscapeQuote(object objValue)
        {
            return (objValue + "").Replace("'", "''");
        }
        #endregion

        #endregion
        /// <summary>
        /// Sets the request culture from gstrLanguage, defaulting to en-US when that entry is
        /// absent. For en-US it sets the page's Culture and UICulture. For any other value it
        /// builds a CultureInfo and assigns it to the current thread, which throws if the name is
        /// not a known culture. The base call runs after either path.
        /// </summary>
        protected override void InitializeCulture()
        {
            string strCulture = "en-US";
            if(Session["gstrLanguage"] != null)
            {
                strCulture = (string)Session["gstrLanguage"];
            }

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
    }
}
