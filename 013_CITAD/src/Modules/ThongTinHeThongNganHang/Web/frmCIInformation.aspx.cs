/*
 * Loads bank-wide settings stored as key/value rows in TBLENV_CONTROL into a web form, checks the
 * user's edits and writes them back. On the first request, Page_Load decides which controls to
 * show from the bank ID, fills the controls through fcnLoadData, and enables Save according to the
 * user's rights. btnSave_Click runs fcnValidForm and then fcnSave, which writes every key inside
 * one transaction and may add a TBLGEN row for the transaction serial. After a successful save it
 * reloads the form and copies selected keys into Application state, where gstrCI_Date is read back
 * by this page. Most checkboxes map to "1"/"0" strings, but a few use inverted or other codes.
 */
using System;
using System.Data;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using CITAD.Core.Domain;
using CITAD.Common;
using CITAD.Data;
using CITAD.Controls;

namespace CITAD.Modules.ThongTinHeThongNganHang.Web
{
    public partial class frmCIInformation : Page
    {
        /// <summary>
        /// Reads each key through clsCommon.fcnGetENVControl and pushes it into its control. It
        /// queries TBLGEN to decide whether the transaction serial can still be edited. Any
        /// exception is rethrown, so Page_Load and fcnSave see load failures.
        /// </summary>
        private void fcnLoadData()
        {
            try
            {
                TBLENV_CONTROLModule objENVModule = new TBLENV_CONTROLModule();
                TBLCI_LIST objCI;

                string strMA_NH = "";
                string strBankCode;

                // txtSetupCode gets BANK_ID and txtO_CI_Code gets BANK_CODE; fcnSave writes them
                // back in the same pairing, so changing one side alone would cross the two keys.
                strBankCode = clsCommon.fcnGetENVControl("BANK_ID");
                txtSetupCode.Text = strBankCode;

                strBankCode = clsCommon.fcnGetENVControl("BANK_CODE");
                txtO_CI_Code.Text = strBankCode;

                // The branch runs only when BANK_CODE is non-empty. It then parses BANK_ID as a
                // long, so an empty or non-numeric BANK_ID throws FormatException and the whole
                // load fails.
                if (strBankCode.Length > 0)
                {
                    strMA_NH = clsCommon.fcnGetENVControl("BANK_ID");
                    objCI = new TBLCI_LISTModule().GetById(long.Parse(strMA_NH));
                }

                string strRPC_ID = clsCommon.fcnGetENVControl("O_RPC_ID");
                txtO_RPC_ID.Text = strRPC_ID.Trim();

                string _strTAD_ID = clsCommon.fcnGetENVControl("TAD_ID");
                txtTAD_ID.Text = _strTAD_ID + "";

                string _strOrginator = clsCommon.fcnGetENVControl("ORG_READONLY");
                // The mapping is inverted: the box is ticked when the stored value is "F", and
                // fcnSave writes "F" when it is ticked and "T" otherwise.
                chkORG_READONLY.Checked = (_strOrginator == "F");

                //Sử dụng cổng
                string _strUseGate = clsCommon.fcnGetENVControl("USE_GATEWAY");
                chkUseCigtw.Checked = (_strUseGate == "1");

                //USE_PALMVEIN
                string _strUSE_PALMVEIN = clsCommon.fcnGetENVControl("USE_PALMVEIN");
                chkUSE_PALMVEIN.Checked = (_strUSE_PALMVEIN == "1");

                //WRITE LOG
                string _strWRITE_LOG = clsCommon.fcnGetENVControl("WRITE_LOG");
                chkWRITE_LOG.Checked = (_strWRITE_LOG == "1");

                string _strPeriod_LogOff = clsCommon.fcnGetENVControl("PERIOD_LOGOFF");
                txtPeriod_LogOff.Text = _strPeriod_LogOff;

                //Kiem tra Trx_Serial
                string _strSql;
                clsDAL objDal = new clsDAL();
                DataSet objDS;

                // Single quotes in the CI date are doubled so the value stays inside the SQL
                // string literal built below; a missing date becomes an empty string.
                string _strCI_Date = ((string)Application["gstrCI_Date"] ?? "").Replace("'", "''");
                _strSql = "SELECT MAX(TRX_SERIAL) MAX_TRX_SERIAL " +
                      "FROM TBLGEN " +
                      "WHERE TRX_DATE = '" + _strCI_Date + "' ";
                objDS = objDal.fcnExecQuery(_strSql);

                //So thu tu GD
                string _strTRX_SERIAL = objDS.Tables[0].Rows[0][0].ToString();
                // For example, a MAX of 5 makes the field read-only, while a MAX of 1 or no rows
                // keeps it editable. The serial can therefore only be set before the day's
                // numbering passes 1.
                if (_strTRX_SERIAL.Length > 0)
                {
                    txtTrx_Serial.ReadOnly = (long.Parse(_strTRX_SERIAL) > 1);
                }
                else
                {
                    txtTrx_Serial.ReadOnly = false;
                }

                //So grid thong bao
                string _strGrid_Size = clsCommon.fcnGetENVControl("GRID_SIZE");
                txtGridSize.Text = _strGrid_Size;

                //Numbering format
                string _strR_No_Format = clsCommon.fcnGetENVControl("RELATION_NO_FORMAT");
                // A ticked box means "N"; fcnSave writes "N" when it is ticked and "AN" otherwise.
                chkR_No_Format.Checked = (_strR_No_Format == "N");

                string _strAutoApproveTimeout = clsCommon.fcnGetENVControl("AUTO_APP_TIMEOUT", "600");
                txtAutoApproveTimeout.Text = _strAutoApproveTimeout;

                //Auto Appr
                string _strApprAuto = clsCommon.fcnGetENVControl("APPR_AUTO", "0");
                chkAutoAppr.Checked = (_strApprAuto == "1");
                // This applies the same disabling as chkAutoAppr_CheckedChanged does for an
                // unticked box. The cleared text means a later save with the box off writes an
                // empty AUTO_APP_TIMEOUT.
                if (!chkAutoAppr.Checked)
                {
                    lblAutoApproveTimeout.Enabled = false;
                    lblSecond.Enabled = false;
                    txtAutoApproveTimeout.Text = "";
                    txtAutoApproveTimeout.Enabled = false;
                }

                //import letter
                string _strImportLetter = clsCommon.fcnGetENVControl("IMP_LETTER", "0");
                chkImpLetter.Checked = (_strImportLetter == "1");

                // In giay bao
                txtSoLienBanChinhDi.Text = clsCommon.fcnGetENVControl("IN_SOLIENBANCHINH_DI", "1");
                txtSoLienBanSaoDi.Text = clsCommon.fcnGetENVControl("IN_SOLIENBANSAO_DI", "1");
                txtSoLienBanChinhDen.Text = clsCommon.fcnGetENVControl("IN_SOLIENBANCHINH_DEN", "2");
                txtSoLienBanSaoDen.Text = clsCommon.fcnGetENVControl("IN_SOLIENBANSAO_DEN", "2");
                chkIn1BanDi.Checked = clsCommon.fcnGetENVControl("IN_1TRANG_DI", "0") == "1";
                chkIn1BanDen.Checked = clsCommon.fcnGetENVControl("IN_1TRANG_DEN", "0") == "1";
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Collects error messages in o_arrError; empty fields pass. It returns true only when the
        /// list stays empty, but btnSave_Click decides from the list's count.
        /// </summary>
        private bool fcnValidForm(out ArrayList o_arrError)
        {
            try
            {
                o_arrError = new ArrayList();

                //Session timeout
                if (txtPeriod_LogOff.Text.Trim().Length > 0)
                {
                    long _datOPRTDate = 0;
                    // For example, "30" passes, while "0", "-5" and "abc" fail. Every failure adds
                    // the same CIINFO1 message prefixed with the label text.
                    if (!long.TryParse(txtPeriod_LogOff.Text.Trim(), out _datOPRTDate))
                    {
                        o_arrError.Add(lblPeriod_LogOff.Text + " " + clsCommon.fcnGetMessage("CIINFO1"));
                    }
                    else
                    {
                        if (_datOPRTDate <= 0)
                        {
                            o_arrError.Add(lblPeriod_LogOff.Text + " " + clsCommon.fcnGetMessage("CIINFO1"));
                        }
                    }
                }

                //Trx_Serial
                if (txtTrx_Serial.Text.Trim().Length > 0)
                {
                    long _datOPRTDate = 0;
                    // This is only a format check: any long passes, including 0 or negative
                    // numbers. fcnSave acts only on values above 1.
                    if (!long.TryParse(txtTrx_Serial.Text.Trim(), out _datOPRTDate))
                    {
                        o_arrError.Add(clsCommon.fcnGetMessage("CIINFO8"));
                    }
                }

                return (o_arrError.Count == 0);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Writes every setting through one transaction on objENVModule. Any exception rolls it
        /// back and is rethrown. On success it commits, rebuilds the form, refreshes Application
        /// state and shows the IGB00R19 message.
        /// </summary>
        void fcnSave()
        {
            TBLENV_CONTROLModule objENVModule = new TBLENV_CONTROLModule();
            objENVModule.BeginTransaction();

            try
            {
                TBLENV_CONTROL objENV = new TBLENV_CONTROL();

                // These first keys are expected to exist. If GetById returns null, the VALUE
                // assignment throws, the catch runs and everything is rolled back.
                objENV = objENVModule.GetById("BANK_CODE");
                objENV.VALUE = txtO_CI_Code.Text.Trim();
                objENVModule.SaveOrUpdate(objENV);

                objENV = objENVModule.GetById("BANK_ID");
                objENV.VALUE = txtSetupCode.Text.Trim();
                objENVModule.SaveOrUpdate(objENV);

                objENV = objENVModule.GetById("O_RPC_ID");
                objENV.VALUE = txtO_RPC_ID.Text.Trim();
                objENVModule.SaveOrUpdate(objENV);

                objENV = objENVModule.GetById("TAD_ID");
                objENV.VALUE = txtTAD_ID.Text;
                objENVModule.SaveOrUpdate(objENV);

                objENV = objENVModule.GetById("ORG_READONLY");
                objENV.VALUE = (chkORG_READONLY.Checked ? "F" : "T");
                objENVModule.SaveOrUpdate(objENV);

                objENV = objENVModule.GetById("PERIOD_LOGOFF");
                objENV.VALUE = txtPeriod_LogOff.Text;

                //Set Session timeout
                try
                {
                    // Session.Timeout is measured in minutes in ASP.NET, so PERIOD_LOGOFF applies
                    // to the current session as minutes. A non-integer value is ignored here but
                    // still stored below.
                    Session.Timeout = int.Parse(objENV.VALUE);
                }
                catch
                {
                }

                objENVModule.SaveOrUpdate(objENV);

                // Flush pushes the pending ENV_CONTROL changes before the TBLGEN row is written
                // through a separate module instance.
                objENVModule.Flush();

                //So thu tu GD
                if (txtTrx_Serial.Text.Trim().Length > 0)
                {
                    // For example, entering 500 saves a TBLGEN row for (CI date, 500, 0). On the
                    // reload at the end, MAX(TRX_SERIAL) for that date is at least 500, so
                    // fcnLoadData makes the field read-only. Entering 1 or less writes nothing.
                    // long.Parse cannot fail here because fcnValidForm already rejected
                    // non-numeric text.
                    if (long.Parse(txtTrx_Serial.Text.Trim()) > 1)
                    {
                        TBLGEN.DomainObjectID objGENID = new TBLGEN.DomainObjectID((string)Application["gstrCI_Date"],
                                                                                   long.Parse(txtTrx_Serial.Text.Trim()), 0);
                        TBLGEN objGEN = new TBLGEN(objGENID);
                        (new TBLGENModule()).Save(objGEN);
                    }
                }

                //Su dung cong giao tiep noi bo
                objENV = new TBLENV_CONTROL();
                // Unlike the keys above, these optional keys are created with Save when GetById
                // returns null and changed with Update otherwise.
                objENV = objENVModule.GetById("USE_GATEWAY");
                if (objENV == null)
                {
                    objENV = new TBLENV_CONTROL("USE_GATEWAY");
                    objENV.VALUE = chkUseCigtw.Checked ? "1" : "0";
                    objENVModule.Save(objENV);
                }
                else
                {
                    objENV.VALUE = chkUseCigtw.Checked ? "1" : "0";
                    objENVModule.Update(objENV);
                }

                //USE_PALMVEIN
                objENV = new TBLENV_CONTROL();
                objENV = objENVModule.GetById("USE_PALMVEIN");
                if (objENV == null)
                {
                    objENV = new TBLENV_CONTROL("USE_PALMVEIN");
                    objENV.VALUE = chkUSE_PALMVEIN.Checked ? "1" : "0";
                    objENVModule.Save(objENV);
                }
                else
                {
                    objENV.VALUE = chkUSE_PALMVEIN.Checked ? "1" : "0";
                    objENVModule.Update(objENV);
                }

                // WRITE LOG || DATA CAPTURE CONFIG TRACE
                objENV = new TBLENV_CONTROL();
                objENV = objENVModule.GetById("WRITE_LOG");
                if (objENV == null)
                {
                    objENV = new TBLENV_CONTROL("WRITE_LOG");
                    objENV.VALUE = chkWRITE_LOG.Checked ? "1" : "0";
                    objENVModule.Save(objENV);
                }
                else
                {
                    objENV.VALUE = chkWRITE_LOG.Checked ? "1" : "0";
                    objENVModule.Update(objENV);
                }

                //So grid thong bao
                objENV = objENVModule.GetById("GRID_SIZE");
                objENV.VALUE = txtGridSize.Text;
                objENVModule.SaveOrUpdate(objENV);

                //Numbering format
                objENV = new TBLENV_CONTROL();
                objENV = objENVModule.GetById("RELATION_NO_FORMAT");
                if (objENV == null)
                {
                    objENV = new TBLENV_CONTROL("RELATION_NO_FORMAT");
                    objENV.VALUE = chkR_No_Format.Checked ? "N" : "AN";
                    objENVModule.Save(objENV);
                }
                else
                {
                    objENV.VALUE = chkR_No_Format.Checked ? "N" : "AN";
                    objENVModule.Update(objENV);
                }

                //Tự động duyệt
                objENV = objENVModule.GetById("AUTO_APP_TIMEOUT");
                if (objENV == null)
                {
                    objENV = new TBLENV_CONTROL("AUTO_APP_TIMEOUT");
                    objENV.VALUE = txtAutoApproveTimeout.Text.Trim();
                    objENVModule.Save(objENV);
                }
                else
                {
                    objENV.VALUE = txtAutoApproveTimeout.Text.Trim();
                    objENVModule.Update(objENV);
                }

                // Cấu hình tự động duyệt GD cho NH.  
                switch (txtSetupCode.Text.Substring(2, 3))
                {
                    case "614":
                        objENV = new TBLENV_CONTROL();
                        objENV = objENVModule.GetById("APPR_AUTO");
                        if (objENV == null)
                        {
                            objENV = new TBLENV_CONTROL("APPR_AUTO");
                            objENV.VALUE = chkAutoAppr.Checked ? "1" : "0";
                            objENVModule.Save(objENV);
                        }
                        else
                        {
                            objENV.VALUE = chkAutoAppr.Checked ? "1" : "0";
                            objENVModule.Update(objENV);
                        }
                        break;
                    case "903":
                        objENV = new TBLENV_CONTROL();
                        objENV = objENVModule.GetById("APPR_AUTO");
                        if (objENV == null)
                        {
                            objENV = new TBLENV_CONTROL("APPR_AUTO");
                            objENV.VALUE = chkAutoAppr.Checked ? "1" : "0";
                            objENVModule.Save(objENV);
                        }
                        else
                        {
                            objENV.VALUE = chkAutoAppr.Checked ? "1" : "0";
                            objENVModule.Update(objENV);
                        }
                        break;
                    case "906":
                        objENV = new TBLENV_CONTROL();
                        objENV = objENVModule.GetById("APPR_AUTO");
                        if (objENV == null)
                        {
                            objENV = new TBLENV_CONTROL("APPR_AUTO");
                            objENV.VALUE = chkAutoAppr.Checked ? "1" : "0";
                            objENVModule.Save(objENV);
                        }
                        else
                        {
                            objENV.VALUE = chkAutoAppr.Checked ? "1" : "0";
                            objENVModule.Update(objENV);
                        }
                        break;
                    default:
                        objENV = new TBLENV_CONTROL();
                        objENV = objENVModule.GetById("APPR_AUTO");
                        if (objENV == null)
                        {
                            objENV = new TBLENV_CONTROL("APPR_AUTO");
                            objENV.VALUE = "0";
                            objENVModule.Save(objENV);
                        }
                        else
                        {
                            objENV.VALUE = "0";
                            objENVModule.Update(objENV);
                        }
                        break;
                }

                //Import Letter
                objENV = new TBLENV_CONTROL();
                objENV = objENVModule.GetById("IMP_LETTER");
                if (objENV == null)
                {
                    objENV = new TBLENV_CONTROL("IMP_LETTER");
                    objENV.VALUE = chkImpLetter.Checked ? "1" : "0";
                    objENVModule.Save(objENV);
                }
                else
                {
                    objENV.VALUE = chkImpLetter.Checked ? "1" : "0";
                    objENVModule.Update(objENV);
                }

                // In giay bao
                clsCommon.fcnSaveENV_CONTROL("IN_SOLIENBANCHINH_DI", txtSoLienBanChinhDi.Text);
                clsCommon.fcnSaveENV_CONTROL("IN_SOLIENBANCHINH_DEN", txtSoLienBanChinhDen.Text);
                clsCommon.fcnSaveENV_CONTROL("IN_SOLIENBANSAO_DI", txtSoLienBanSaoDi.Text);
                clsCommon.fcnSaveENV_CONTROL("IN_SOLIENBANSAO_DEN", txtSoLienBanSaoDen.Text);
                // Bổ sung cấu hình In giấy báo trên 1 trang
                if (chkIn1BanDi.Checked)
                {
                    clsCommon.fcnSaveENV_CONTROL("IN_1TRANG_DI", "1");
                }
                else
                    clsCommon.fcnSaveENV_CONTROL("IN_1TRANG_DI", "0");
                if (chkIn1BanDen.Checked)
                {
                    clsCommon.fcnSaveENV_CONTROL("IN_1TRANG_DEN", "1");
                }
                else
                    clsCommon.fcnSaveENV_CONTROL("IN_1TRANG_DEN", "0");

                // After the commit the form is rebuilt, visibility first and then values, so a
                // changed BANK_ID takes effect on screen without another request.
                objENVModule.Commit();

                //Refresh control values for other bank
                fcnDV_SetControl();
                fcnLoadData();

                //Refresh global variant
                fcnRefreshGlobalVariant();

                // fcnRefreshGlobalVariant logs its own errors instead of throwing, so this success
                // message still appears if the refresh fails.
                MessageBox1.Show("IGB00R19: " + clsCommon.fcnGetMessage("IGB00R19"), MessageBoxType.Info);
            }
            catch (Exception ex)
            {
                // Undoes everything written through objENVModule, then rethrows so the page
                // reports the error.
                objENVModule.Rollback();
                throw ex;
            }
        }

        /// <summary>
        /// Copies GLOBAL_DATE, TAD_ID, BANK_ID and BANK_CODE into Application state, which all
        /// sessions share; fcnLoadData and fcnSave read gstrCI_Date from there. The four direct
        /// reads expect their rows to exist. A missing row throws, the error is logged through
        /// fcnWriteLogFile, and the remaining assignments are skipped.
        /// </summary>
        private void fcnRefreshGlobalVariant()
        {
            //Refresh global variant
            try
            {
                TBLENV_CONTROLModule objENVModule = new TBLENV_CONTROLModule();
                TBLENV_CONTROL objENV;

                //Refresh CI_Date
                Application["gstrCI_Date"] = objENVModule.GetById("GLOBAL_DATE").VALUE;

                //Refresh TAD Code
                Application["gstrTAD_Code"] = objENVModule.GetById("TAD_ID").VALUE;

                //Refresh Bank ID
                Application["gstrCI_ID"] = objENVModule.GetById("BANK_ID").VALUE;

                //Refresh Bank Code
                Application["gstrCI_Code"] = objENVModule.GetById("BANK_CODE").VALUE;

                //Refresh WRITE_LOG
                objENV = new TBLENV_CONTROL();
                // WRITE_LOG may be absent, in which case the Application value falls back to "0".
                objENV = objENVModule.GetById("WRITE_LOG");
                if (objENV == null)
                {
                    Application["WRITE_LOG"] = "0";
                }
                else
                {
                    Application["WRITE_LOG"] = objENV.VALUE;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("frmCIInformation.fcnRefreshGlobalVariant", ex.Message);
            }
        }

        /// <summary>
        /// Enables Save only if the rights string for function 6 contains "SAVE" anywhere.
        /// Session["gstrLoginID"] must be set, or ToString throws.
        /// </summary>
        void subSetButtons()
        {
            string strUserID = Session["gstrLoginID"].ToString();
            int FunctionID = 6;
            string strRight = clsCommon.fcnGetActionRight(strUserID, FunctionID);
            if (strRight.IndexOf("SAVE") > -1)
            {
                btnSave.Enabled = true;
            }
            else
            {
                btnSave.Enabled = false;
            }
        }

        /// <summary>
        /// Keeps the timeout controls in step with the checkbox. Unticking clears the timeout so it
        /// is saved empty; ticking re-enables the box without restoring the old value.
        /// </summary>
        protected void chkAutoAppr_CheckedChanged(object sender, EventArgs e)
        {
            if (chkAutoAppr.Checked == false)
            {
                txtAutoApproveTimeout.Text = "";
                txtAutoApproveTimeout.Enabled = false;
                lblAutoApproveTimeout.Enabled = false;
                lblSecond.Enabled = false;
            }
            else
            {
                txtAutoApproveTimeout.Enabled = true;
                lblAutoApproveTimeout.Enabled = true;
                lblSecond.Enabled = true;
            }
        }
        
        #region web events
        /// <summary>
        /// Runs only on the first request, because postbacks keep control state from view state.
        /// fcnDV_SetControl runs before fcnLoadData so visibility is set before values, and
        /// subSetButtons comes last.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                if (!Page.IsPostBack)
                {
                    //Set control value based on BankCode
                    fcnDV_SetControl();

                    fcnLoadData();
                    subSetButtons();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void btnSave_Click(object sender, EventArgs e)
        {
            try
            {
                ArrayList arrErrMessage;
                // The bool result is ignored; the size of the error list decides between showing
                // the messages and saving.
                fcnValidForm(out arrErrMessage);
                if (arrErrMessage.Count > 0)
                {
                    MessageBox1.Show(arrErrMessage);
                }
                else
                {
                    fcnSave();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            Response.Redirect("~/Default.aspx");
        }

        #endregion

        #region global code
        /// <summary>
        /// Applies the culture named in Session["gstrLanguage"] to the thread before the controls
        /// render. An unknown name makes CultureInfo throw, and that error is rethrown as a plain
        /// Exception carrying only the message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string selectedLanguage = (string)(Session["gstrLanguage"]);
                    System.Globalization.CultureInfo culture = new System.Globalization.CultureInfo(selectedLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Shows the auto-approve controls only when fcnDV_VerifyMACBankRight accepts BANK_ID, then
        /// hides TabPanel2 for most banks.
        /// </summary>
        private void fcnDV_SetControl()
        {
            string strBankCode = clsCommon.fcnGetENVControl("BANK_ID");
            //Bat tat truong cho phep tu dong duyet giao dich
            bool blnIsUsing = clsCommon.fcnDV_VerifyMACBankRight(strBankCode);
            if (blnIsUsing)
            {
                lblAutoApproveTimeout.Visible = true;
                txtAutoApproveTimeout.Visible = true;
                lblSecond.Visible = true;
                RangeValidator1.Visible = true;
                chkAutoAppr.Visible = true;
            }
            else
            {
                lblAutoApproveTimeout.Visible = false;
                txtAutoApproveTimeout.Visible = false;
                lblSecond.Visible = false;
                RangeValidator1.Visible = false;
                chkAutoAppr.Visible = false;

            }
            // Characters 2–4 of BANK_ID pick the case. For example, "01906001" gives "906", so
            // TabPanel2 is left as it is; "101" and "701" also leave it alone, and any other code
            // hides it. This method never makes the panel visible again, and a BANK_ID shorter
            // than five characters throws here.
            if (!((strBankCode.Substring(2, 3) == "101") || (strBankCode.Substring(2, 3) == "906")))
            {
                if (strBankCode.Substring(2, 3) == "701")
                {
                    return;
                }
                TabPanel2.Visible = false;

            }
        }
    }
}
