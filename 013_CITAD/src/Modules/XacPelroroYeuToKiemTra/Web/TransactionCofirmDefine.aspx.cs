/*
 * Edits the configuration for the current processing date: a 2-step or 3-step flow, five re-input
 * flags and three action flags, stored in TBLDATE_STEP and TBLENV_CONTROL. Page_PreLoad sends
 * users without menu access to the default page. Page_Load sets Save's state from the user's
 * action rights and fills the form from storage only on the first request. Checkbox and radio
 * postbacks change which controls are enabled: a checked re-input flag switches confirm off, and a
 * checked confirm clears the re-input flags. btnSave runs subSave, which writes the step and then
 * the flags, and reloads the form through subViewData.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Threading;
using System.Globalization;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
namespace CITAD.Modules.XacPelroroYeuToKiemTra.Web
{
    /// <summary>
    /// Code-behind for the web form; the protected fields are bound to the markup's controls by ID,
    /// and state between requests lives in those controls and in Application and Session values.
    /// </summary>
    public class TransactionCofirmDefine : System.Web.UI.Page
    {
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Label grbStep;
        protected RadioButton rdb2Step;
        protected RadioButton rdb3Step;
        protected Label grbConfirm;
        /// <summary>
        /// The five re-input flags map, in order, to character positions 0 to 4 of the REINPUTITEMS
        /// environment value; subViewData reads them from there and subSave writes them back.
        /// </summary>
        protected CheckBox chkTrx_Type_CHK;
        protected CheckBox chkR_Bank_CHK;
        protected CheckBox chkAmount_CHK;
        protected CheckBox chkO_Indireck_Bank_CHK;
        protected CheckBox chkR_Indireck_Bank_CHK;
        protected Label grbAction;
        /// <summary>
        /// Action flags stored as "1" or "0" under MOREIMPORT, CONFIRM_MULTI_TRX and
        /// APPROVE_MULTI_TRX respectively.
        /// </summary>
        protected CheckBox chkImport;
        protected CheckBox chkComfirm;
        protected CheckBox chkApprove;
        protected Button btnSave;
        protected Button btnClose;
        protected CITAD.Controls.MessageBox MessageBox1;

        /// <summary>
        /// 2-step layout: the re-input flags are locked and confirm is disabled, leaving import and
        /// approve editable; checked states are not changed, so boxes already checked stay checked
        /// but greyed.
        /// </summary>
        private void subRdb2Step_CheckedChanged()
        {
            chkTrx_Type_CHK.Enabled = false;
            chkR_Bank_CHK.Enabled = false;
            chkAmount_CHK.Enabled = false;
            chkO_Indireck_Bank_CHK.Enabled = false;
            chkR_Indireck_Bank_CHK.Enabled = false;

            chkImport.Enabled = true;
            chkComfirm.Enabled = false;
            chkApprove.Enabled = true;
        }
        /// <summary>
        /// 3-step layout: every flag is enabled; callers such as rdb3Step_CheckedChanged then
        /// narrow this down.
        /// </summary>
        private void subRdb3Step_CheckedChanged()
        {
            chkTrx_Type_CHK.Enabled = true;
            chkR_Bank_CHK.Enabled = true;
            chkAmount_CHK.Enabled = true;
            chkO_Indireck_Bank_CHK.Enabled = true;
            chkR_Indireck_Bank_CHK.Enabled = true;

            chkImport.Enabled = true;
            chkComfirm.Enabled = true;
            chkApprove.Enabled = true;
        }
        /// <summary>
        /// Persists the form in two separate transactions: the date's step row first, committed on
        /// its own, then the environment flags; if the second part throws, the step change is
        /// already committed.
        /// </summary>
        private void subSave()
        {
            String strTrx_Date = Application["gstrCI_Date"].ToString().Trim();
            // Stays "3" when neither radio button is checked.
            String istep = "3";
            if (rdb2Step.Checked == true)
            {
                istep = "2";
            }
            else
            {
                if (rdb3Step.Checked == true)
                {
                    istep = "3";
                }
            }
            TBLDATE_STEPModule objStep = new TBLDATE_STEPModule();
            objStep.BeginTransaction();
            // Looks up the step row for the current processing date; only the first match is
            // updated.
            List<TBLDATE_STEP> iLst = objStep.GetByQueryString("FROM TBLDATE_STEP WHERE TRX_DATE = '" + strTrx_Date.Replace("'", "''") + "'");
            if (iLst.Count > 0)
            {
                TBLDATE_STEP objTRX_STEP = iLst[0];
                objTRX_STEP.STEP = istep;
                objStep.SaveOrUpdate(objTRX_STEP);
                objStep.Commit();
            }
            else
            {
                // No row yet for this date, so a new one is created whose ID is the date string.
                TBLDATE_STEP objTRX_STEP=new TBLDATE_STEP();
                objTRX_STEP.ID=strTrx_Date;
                objTRX_STEP.STEP=istep;
                objStep.Save(objTRX_STEP);
                objStep.Commit();
            }
            TBLENV_CONTROLModule objEnv = new TBLENV_CONTROLModule();
            objEnv.BeginTransaction();
            TBLENV_CONTROL objEnv_Control = objEnv.GetById("REINPUTITEMS");
            // REINPUTITEMS must hold at least five characters, or the Substring calls below throw
            // ArgumentOutOfRangeException; each block replaces one position and keeps everything
            // else, including any characters after the fifth.
            String strSaveData=objEnv_Control.VALUE;
            if (chkTrx_Type_CHK.Checked == true)
            {
                // Example: stored "01100" with only Trx_Type checked becomes "11100", then "10100"
                // once R_Bank is cleared, then "10000" after Amount, and stays "10000" through the
                // last two positions.
                strSaveData = "1" + strSaveData.Substring(1, strSaveData.Length - 1);
            }
            else
            {
                strSaveData = "0" + strSaveData.Substring(1, strSaveData.Length - 1);
            }
            if (chkR_Bank_CHK.Checked == true)
            {
                strSaveData = strSaveData.Substring(0, 1) + "1" + strSaveData.Substring(2, strSaveData.Length - 2);
            }
            else
            {
                strSaveData = strSaveData.Substring(0, 1) + "0" + strSaveData.Substring(2, strSaveData.Length - 2);
            }
            if (chkAmount_CHK.Checked == true)
            {
                strSaveData = strSaveData.Substring(0, 2) + "1" + strSaveData.Substring(3, strSaveData.Length - 3);
            }
            else
            {
                strSaveData = strSaveData.Substring(0, 2) + "0" + strSaveData.Substring(3, strSaveData.Length - 3);
            }
            if (chkO_Indireck_Bank_CHK.Checked == true)
            {
                strSaveData = strSaveData.Substring(0, 3) + "1" + strSaveData.Substring(4, strSaveData.Length - 4);
            }
            else
            {
                strSaveData = strSaveData.Substring(0, 3) + "0" + strSaveData.Substring(4, strSaveData.Length - 4);
            }
            if (chkR_Indireck_Bank_CHK.Checked == true)
            {
                strSaveData = strSaveData.Substring(0, 4) + "1" + strSaveData.Substring(5, strSaveData.Length - 5);
            }
            else
            {
                strSaveData = strSaveData.Substring(0, 4) + "0" + strSaveData.Substring(5, strSaveData.Length - 5);
            }
            objEnv_Control.VALUE = strSaveData;
            objEnv.SaveOrUpdate(objEnv_Control);
            
            TBLENV_CONTROL objEnvMoreImport = objEnv.GetById("MOREIMPORT");
            if (chkImport.Checked == true)
            {
                objEnvMoreImport.VALUE = "1";
            }
            else
            {
                objEnvMoreImport.VALUE = "0";
            }
            objEnv.SaveOrUpdate(objEnvMoreImport);

            TBLENV_CONTROL objEnvConfirm = objEnv.GetById("CONFIRM_MULTI_TRX");
            if (chkComfirm.Checked == true)
            {
                objEnvConfirm.VALUE = "1";
            }
            else
            {
                objEnvConfirm.VALUE = "0";
            }
            objEnv.SaveOrUpdate(objEnvConfirm);

            // Approve is written only while its box is enabled; rdb3Step_CheckedChanged disables
            // it when any re-input flag is set, and APPROVE_MULTI_TRX then keeps its stored value.
            // Import and confirm are written either way.
            if (chkApprove.Enabled)
            {
                TBLENV_CONTROL objEnvApprove = objEnv.GetById("APPROVE_MULTI_TRX");
                if (chkApprove.Checked == true)
                {
                    objEnvApprove.VALUE = "1";
                }
                else
                {
                    objEnvApprove.VALUE = "0";
                }

                objEnv.SaveOrUpdate(objEnvApprove);
            }
            
            objEnv.Commit();
            // Reloads the form from storage so the page shows what was saved, including the lock
            // applied when transactions already exist.
            subViewData();
            MessageBox1.Show("IGB00R20: " + clsCommon.fcnGetMessage("IGB00R20"), CITAD.Common.MessageBoxType.Info);

        }
        /// <summary>
        /// Fills the form from storage and applies the enable rules; called on the first request
        /// and after each save.
        /// </summary>
        private void subViewData()
        {
            try
            {
                String strTrx_Date = Application["gstrCI_Date"].ToString().Trim();
                // A date without a step row is shown as 2-step.
                String isetp = "2";
                Boolean bIsStep = false;
                TBLDATE_STEPModule objStep = new TBLDATE_STEPModule();
                objStep.BeginTransaction();
                List<TBLDATE_STEP> iLst = objStep.GetByQueryString("FROM TBLDATE_STEP WHERE TRX_DATE = '" + strTrx_Date.Replace("'", "''") + "'");
                if (iLst.Count > 0)
                {
                    isetp = iLst[0].STEP;
                }
                if (isetp == "3")
                {
                    rdb2Step.Checked = false;
                    rdb3Step.Checked = true;
                    subRdb3Step_CheckedChanged();
                    bIsStep = false;
                }
                else
                {
                    rdb2Step.Checked = true;
                    rdb3Step.Checked = false;
                    subRdb2Step_CheckedChanged();
                    // Remembers the 2-step choice for the lock logic further down.
                    bIsStep = true;
                }
                String strGetData;
                // Positions 0 to 4 are read as flags; a value shorter than five characters throws,
                // and the catch below rethrows it.
                strGetData = clsCommon.fcnGetENVControl("REINPUTITEMS");
                chkTrx_Type_CHK.Checked = (strGetData.Substring(0, 1) == "1");
                chkR_Bank_CHK.Checked =   (strGetData.Substring(1, 1) == "1");
                chkAmount_CHK.Checked = (strGetData.Substring(2, 1) == "1");
                chkO_Indireck_Bank_CHK.Checked = (strGetData.Substring(3, 1) == "1");
                chkR_Indireck_Bank_CHK.Checked = (strGetData.Substring(4, 1) == "1");
                
                strGetData = clsCommon.fcnGetENVControl("APPROVE_MULTI_TRX");
                chkApprove.Checked = (strGetData == "1");

                strGetData = clsCommon.fcnGetENVControl("CONFIRM_MULTI_TRX");
                chkComfirm.Checked = (strGetData == "1");

                strGetData = clsCommon.fcnGetENVControl("MOREIMPORT");
                chkImport.Checked = strGetData == "1" ;


                String sCI_ID = Application["gstrCI_ID"].ToString();
                string strTRX_DATE = Application["gstrCI_Date"].ToString();

                // Looks for TBLTRANSACTIONMSG_ORG rows for the current date whose O_CI_ID is this
                // CI; if any exist, both radio buttons are disabled so the step can no longer be
                // changed.
                string strMsg_Sql = "FROM TBLTRANSACTIONMSG_ORG";

                strMsg_Sql = strMsg_Sql + " WHERE (TRX_DATE = '" + strTRX_DATE.Replace("'", "''") + "')";
                strMsg_Sql = strMsg_Sql + " AND (O_CI_ID = '" + sCI_ID.Replace("'", "''") + "')";
                TBLTRANSACTIONMSG_ORGModule objTrx_Org = new TBLTRANSACTIONMSG_ORGModule();
                List<TBLTRANSACTIONMSG_ORG> iLstTrx_Org = objTrx_Org.GetByQueryString(strMsg_Sql);
                if (iLstTrx_Org.Count != 0)
                {
                    rdb2Step.Enabled = false;
                    rdb3Step.Enabled = false;

                    // Unlike subRdb2Step_CheckedChanged, the locked 2-step view keeps confirm
                    // enabled.
                    if ( bIsStep == true)
                    {
                        chkTrx_Type_CHK.Enabled = false;
                        chkR_Bank_CHK.Enabled = false;
                        chkAmount_CHK.Enabled = false;
                        chkO_Indireck_Bank_CHK.Enabled = false;
                        chkR_Indireck_Bank_CHK.Enabled = false;

                        chkImport.Enabled = true;
                        chkComfirm.Enabled = true;
                        chkApprove.Enabled = true;
                    }
                    else
                    {
                        chkTrx_Type_CHK.Enabled = true;
                        chkR_Bank_CHK.Enabled = true;
                        chkAmount_CHK.Enabled = true;
                        chkO_Indireck_Bank_CHK.Enabled = true;
                        chkR_Indireck_Bank_CHK.Enabled = true;

                        chkImport.Enabled = true;
                        chkComfirm.Enabled = true;
                        chkApprove.Enabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception carrying only the message, so the original
                // exception type and stack trace are not passed on.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Keeps confirm off while any re-input flag is set: one or more checked flags clear and
        /// disable confirm, and none checked re-checks and enables it. Errors are logged, not
        /// rethrown.
        /// </summary>
        private void SetCheckType()
        {
            try
            {
                if ((chkTrx_Type_CHK.Checked == true) ||
                    (chkR_Bank_CHK.Checked == true) ||
                    (chkAmount_CHK.Checked == true) ||
                    (chkO_Indireck_Bank_CHK.Checked == true) ||
                    (chkR_Indireck_Bank_CHK.Checked == true))
                {
                    chkComfirm.Checked = false;
                    chkComfirm.Enabled = false;
                }
                else
                {
                    chkComfirm.Checked = true;
                    chkComfirm.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TransactionconfirmDefine.SetCheckType", ex.Message);
            }

        }
        /// <summary>
        /// Mirror of SetCheckType driven by confirm: when confirm is checked, the five re-input
        /// flags are cleared and left disabled; otherwise they are enabled with their current
        /// values.
        /// </summary>
        private void checkAllowAction()
        {
            try
            {
                chkTrx_Type_CHK.Enabled = false;
                chkR_Bank_CHK.Enabled = false;
                chkAmount_CHK.Enabled = false;
                chkO_Indireck_Bank_CHK.Enabled = false;
                chkR_Indireck_Bank_CHK.Enabled = false;

                if (chkComfirm.Checked == true)
                {
                    chkTrx_Type_CHK.Checked = false;
                    chkR_Bank_CHK.Checked = false;
                    chkAmount_CHK.Checked = false;
                    chkO_Indireck_Bank_CHK.Checked = false;
                    chkR_Indireck_Bank_CHK.Checked = false;
                }
                else
                {
                    chkTrx_Type_CHK.Enabled = true;
                    chkR_Bank_CHK.Enabled = true;
                    chkAmount_CHK.Enabled = true;
                    chkO_Indireck_Bank_CHK.Enabled = true;
                    chkR_Indireck_Bank_CHK.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TransactionconfirmDefine.checkAllowAction", ex.Message);
            }

        }
        /// <summary>
        /// Enables Save only when the user's action-right string for this menu contains "SAVE"
        /// anywhere; a missing login ID in Session throws on ToString.
        /// </summary>
        private void subLoadButtons()
        {

            String sAction;
            int sMenu_ID;
            sMenu_ID = (int)CitadMenuID.XacPelroroYeuToKiemTra;
            sAction = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), sMenu_ID);
            if (sAction.IndexOf("SAVE") >= 0)
            {
                btnSave.Enabled = true;
            }
            else
            {
                btnSave.Enabled = false;
                return;
            }
            
        }

        /// <summary>
        /// Save's state is recomputed on every request, but the form is filled only on the first
        /// one, so postbacks keep the user's edits.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            // MessageBox1 needs the page's script manager before any Show call.
            MessageBox1.ScriptManager1 = ScriptManager1;
            subLoadButtons();
            if (!this.Page.IsPostBack)
            {  
               subViewData();              
            }
        }
        void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                String strGetPermission = "";
                int iMenu_ID = (int)CitadMenuID.XacPelroroYeuToKiemTra;
                // Commas are added around the access list so only whole IDs match: list "12,3"
                // becomes ",12,3,", which contains ",3," but not ",2,".
                strGetPermission = "," + clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";
                if (strGetPermission.Contains("," + iMenu_ID + ",") == false)
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch
            {
                // Any failure while checking, such as a missing session value, also sends the user
                // to the default page.
                Response.Redirect("~/Default.aspx");
            }
        }
        protected void btnSave_Click(object sender, EventArgs e)
        {
            subSave();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Passing false lets the current request finish instead of ending the response at
            // once.
            Response.Redirect("~/Default.aspx",false);
        }

        protected void rdb2Step_CheckedChanged(object sender, EventArgs e)
        {
            subRdb2Step_CheckedChanged();          
        }

        /// <summary>
        /// After everything is enabled, 3-step with any re-input flag set clears and disables all
        /// three action flags; with none set, checkAllowAction aligns the re-input flags with
        /// confirm.
        /// </summary>
        protected void rdb3Step_CheckedChanged(object sender, EventArgs e)
        {
            subRdb3Step_CheckedChanged();

            if (rdb3Step.Checked == true)
            {
                if ((chkTrx_Type_CHK.Checked == true) ||
                    (chkR_Bank_CHK.Checked == true) ||
                    (chkAmount_CHK.Checked == true) ||
                    (chkO_Indireck_Bank_CHK.Checked == true) ||
                    (chkR_Indireck_Bank_CHK.Checked == true))
                {
                    chkImport.Checked = false;
                    chkComfirm.Checked = false;
                    chkApprove.Checked = false;
                    chkImport.Enabled = false;
                    chkComfirm.Enabled = false;
                    chkApprove.Enabled = false;
                }
                else
                {
                    checkAllowAction();
                }
            }
            
        }

        protected void chkImport_CheckedChanged(object sender, EventArgs e)
        {
            MessageBox1.Show("BMSG19: " + clsCommon.fcnGetMessage("bMsg19"), CITAD.Common.MessageBoxType.Question);
        }

        protected void chkComfirm_CheckedChanged(object sender, EventArgs e)
        {
            // The enable rules run before the message so the page reflects the new confirm state.
            checkAllowAction();
            MessageBox1.Show("MORG141: " + clsCommon.fcnGetMessage("MORG141"), CITAD.Common.MessageBoxType.Question);
        }
        
        protected void chkApprove_CheckedChanged(object sender, EventArgs e)
        {
            MessageBox1.Show("MORG141: " + clsCommon.fcnGetMessage("MORG141"), CITAD.Common.MessageBoxType.Question);
        }

        /// <summary>
        /// Applies the session's language to both thread cultures before base.InitializeCulture; an
        /// unknown culture name throws and is rethrown with only its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (String)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(selectedLanguage);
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

        /// <summary>
        /// Each of the five re-input checkboxes runs the same rule, so confirm reflects their
        /// combined state.
        /// </summary>
        protected void chkTrx_Type_CHK_CheckedChanged(object sender, EventArgs e)
        {
            SetCheckType();
        }

        protected void chkR_Bank_CHK_CheckedChanged(object sender, EventArgs e)
        {
            SetCheckType();
        }

        protected void chkAmount_CHK_CheckedChanged(object sender, EventArgs e)
        {
            SetCheckType();
        }

        protected void chkO_Indireck_Bank_CHK_CheckedChanged(object sender, EventArgs e)
        {
            SetCheckType();
        }

        protected void chkR_Indireck_Bank_CHK_CheckedChanged(object sender, EventArgs e)
        {
            SetCheckType();
        }
    }
}
