/*
 * Shows the balance warnings for the current transaction date one at a time and lets the user step
 * forward and back through them. Every navigation reloads the full list of warnings whose TRX_DATE
 * starts with the first eight characters of pstrGlobal_Trx_Date, ordered by TRX_DATE. It then
 * finds the record on screen by the ID kept in Session["txtMsg_key1"] and moves one position from
 * it. subShowWarningData is the one place that fills the text boxes and stores that ID, so the
 * session key and the display stay in step. Page_Load overwrites the field defaults from Session
 * and Application on every request, before any query runs.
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
using System.Globalization;
using System.Threading;
using System.Security.Principal;
using System.Data.SqlClient;

using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;

namespace CITAD.Modules.TaoLenhDangKyCanhBao.Web
{
    public partial class frmWarning : System.Web.UI.Page 
    {
        private CITAD.Common.PersonAs pPersonAs;

        /// <summary>
        /// Defaults used only when the matching Session or Application entry is absent. A new page
        /// object is built for each request, so Page_Load sets these again every time.
        /// </summary>
        private string pstrLogin_ID = "admin";
        private string pstrCI_ID = "1";
        private string pstrCI_Code = "50101020";
        /// <summary>
        /// Only the first eight characters are used, as the prefix in GetListOfWarning's LIKE
        /// filter. The value must therefore have at least eight characters, or Substring throws.
        /// </summary>
        private string pstrGlobal_Trx_Date = "20070825";
        private string pstrTAD_ID = "2";
        const string CitadDateFormat = "yyyyMMddHHmmss";

        string strLang;

        private string sNoWarningDataText;

        CITAD.Common.clsCommon comm = new CITAD.Common.clsCommon();
        CITAD.Data.clsDAL dal = new CITAD.Data.clsDAL();

        //Constants --------------
        string sProcess = "3";
        string sTrx_Status = "110000000000000";

        /// <summary>
        /// The culture comes from Session["gstrLanguage"] and falls back to vi-VN. It is set here
        /// because ASP.NET calls InitializeCulture before the controls are built, so number and
        /// date formatting for the whole request follow it.
        /// </summary>
        protected override void InitializeCulture()
        {
        
                if (Session["gstrLanguage"] == null)
                {
                    strLang = "vi-VN";
                }
                else
                {
                    strLang = Session["gstrLanguage"].ToString();
                }
                System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(strLang);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;

                base.InitializeCulture();
        }

        /// <summary>
        /// The error label and close button are reset on every request, so a message or close
        /// button from an earlier postback does not linger.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            lblError1.Text = "";
            btnClose1.Visible = false;
            

            if (Session["gstrLoginID"] != null)
            {
                pstrLogin_ID = Session["gstrLoginID"].ToString();
            }

            if (Application["gstrCI_ID"] != null)
            {
                pstrCI_ID = Application["gstrCI_ID"].ToString();
            }

            if (Application["gstrCI_Code"] != null)
            {
                pstrCI_Code = Application["gstrCI_Code"].ToString();
            }

            if (Application["gstrCI_Date"] != null)
            {
                pstrGlobal_Trx_Date = Application["gstrCI_Date"].ToString();
            }

            if (Application["gstrTAD_Code"] != null)
            {
                pstrTAD_ID = Application["gstrTAD_Code"].ToString();
            }

            // Only the first load queries by itself. On postbacks the button handlers decide what
            // to show, and the text boxes keep their view-state values until then.
            if (!IsPostBack)
            {
                fcnGetWarning1();
            }
        }

        #region Event Handlers
        protected void btnPrev1_Click(object sender, EventArgs e)
        {
            subPrev1();
        }

        protected void btnNext1_Click(object sender, EventArgs e)
        {
            subNext1();
        }

        protected void btnQuery1_Click(object sender, EventArgs e)
        {
            fcnGetWarning1();
        }

        protected void btnClose1_Click(object sender, EventArgs e)
        {
            Response.Redirect("http://" + Request.Url.Host + ":" + Request.Url.Port.ToString());
        }
        #endregion

        #region Normal Func

        

        /// <summary>
        /// Closes the modal popup that ShowMsg opens.
        /// </summary>
        protected void btnMsgBoxOK_Click(object sender, EventArgs e)
        {
            programmaticModalPopup.Hide();
        }
        #endregion


        /// <summary>
        /// Returns false when the login ID, CI ID, CI code or TAD code entry is null, checking them
        /// in the order shown. The gstrCI_Date entry is read as a DateTime rather than as a string.
        /// </summary>
        private bool CheckEnvironmentalVariables()
        {
            if (((string)Application["gstrCI_ID"]) == null)
            {
                return false;
            }

            if (((string)Application["gstrCI_Code"]) == null)
            {
                return false;
            }

            if (((string)Session["gstrLoginID"]) == null)
            {
                return false;
            }

            if (((DateTime)Application["gstrCI_Date"]) == null)
            {
                return false;
            }

            if (((string)Application["gstrTAD_Code"]) == null)
            {
                return false;
            }

            return true;
        }

        #region Warning

        /// <summary>
        /// Blanks the five display fields and the hidden key, and disables both navigation buttons.
        /// Callers that show a record turn the buttons back on afterwards. Session["txtMsg_key1"]
        /// is left as it was.
        /// </summary>
        private void ClearForm1()
        {
            try
            {
                this.txtSerial_No1.Text = "";
                this.txtWarning_Time.Text = "";
                this.txtWarning_AMT.Text = "";
                this.txtWarning_Rate.Text = "";
                this.txtBalance_AMT.Text = "";

                this.txtMsg_key1.Value = "";

                btnNext1.Enabled = false;
                btnPrev1.Enabled = false;

            }
            catch (Exception ex)
            {
                // Each method in this region rethrows with its own name in front, building a chain
                // such as "subNext1() -> subShowWarningData() -> ...". Only the message is carried
                // forward.
                throw new Exception("ClearForm1() -> " + ex.Message);
            }
        }

        /// <summary>
        /// If nothing has been shown yet, there is no key in the session and it falls back to
        /// showing the first warning. Otherwise it reloads the list and moves one step past the
        /// record whose ID matches the stored key.
        /// </summary>
        private void subNext1()
        {
            int CurrObjIndex;
            TBLWARNING_BALANCE NextWarning;

            try
            {
                //If there is not form1 information result
                if (Session["txtMsg_key1"] == null)
                {
                    fcnGetWarning1();

                    return;
                }

                //Get the current message key
                string sCurrentMsg_key = Session["txtMsg_key1"].ToString();

                //Get list of warning from the beginning of today
                List<TBLWARNING_BALANCE> lstWarning = GetListOfWarning();

                //Get next warning information
                CurrObjIndex = GetNextObjectIndex1(lstWarning, sCurrentMsg_key);

                // -1 means the key was not found or the current record is already the last one. In
                // that case the display and the buttons stay as they were.
                if (CurrObjIndex == -1) return;

                //Retrieve the found warning
                NextWarning = lstWarning[CurrObjIndex];

                //Show this warning info
                subShowWarningData(NextWarning);

                //Set state for buttons
                btnPrev1.Enabled = CurrObjIndex > 0;
                // With three warnings and the current one at index 1, the next shown is index 2.
                // Next is then disabled because 2 < 2 is false, and Prev is enabled.
                btnNext1.Enabled = CurrObjIndex < lstWarning.Count - 1;
            }
            catch (Exception ex)
            {
                throw new Exception("subNext1() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Mirrors subNext1 but steps one position back. With the current record at index 1, index
        /// 0 is shown and Prev becomes disabled.
        /// </summary>
        private void subPrev1()
        {
            try
            {
                //If there is not form1 information result
                if (Session["txtMsg_key1"] == null)
                {
                    fcnGetWarning1();

                    return;
                }

                //Get list of warning from the beginning of today
                List<TBLWARNING_BALANCE> lstWarning = GetListOfWarning();

                //Get the current message key
                string sCurrentMsg_key = Session["txtMsg_key1"].ToString();
                int CurrObjIndex = GetPrevObjectIndex1(lstWarning, sCurrentMsg_key);

                if (CurrObjIndex == -1) return;

                //Retrieve the found warning
                TBLWARNING_BALANCE PrevWarning = lstWarning[CurrObjIndex];

                //Show this warning info
                subShowWarningData(PrevWarning);

                //Set state for buttons
                btnPrev1.Enabled = CurrObjIndex > 0;
                btnNext1.Enabled = CurrObjIndex < lstWarning.Count - 1;
            }
            catch (Exception ex)
            {
                throw new Exception("subPrev1() -> " + ex.Message);
            }
        }

        /// <summary>
        /// An empty list clears the form, which also disables both buttons. Otherwise the first
        /// warning is shown, with Prev off and Next on only when there is more than one warning.
        /// </summary>
        private void fcnGetWarning1()
        {
            try
            {
                //Get list of warning from the beginning of today
                List<TBLWARNING_BALANCE> lstWarning = GetListOfWarning();

                //If there is not any result
                if (lstWarning.Count == 0)
                {
                    //Clear the form
                    ClearForm1();

                    //Exit function
                    return;
                }

                //Get the first warning and show it
                TBLWARNING_BALANCE warning = lstWarning[0];
                subShowWarningData(warning);

                //Set button for navigation
                btnPrev1.Enabled = false;
                btnNext1.Enabled = lstWarning.Count > 1;

                if (lstWarning.Count <= 0)
                {
                    ShowMsg(lblError1, sNoWarningDataText);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("fcnGetWarning1() -> " + ex.Message);
            }
        }

        

        /// <summary>
        /// ClearForm1 runs first and disables both buttons, so every caller sets the button state
        /// after this call returns.
        /// </summary>
        private void subShowWarningData(TBLWARNING_BALANCE warning)
        {
            try
            {
                ClearForm1();

                this.txtSerial_No1.Text = warning.SERIAL_NO;

                // WARNING_TIME is stored as yyyyMMddHHmmss or yyyyMMdd text and is shown as
                // dd/MM/yyyy HH:mm:ss. A date-only value shows as 00:00:00.
                DateTime WarningTime = CitadString2Date(warning.WARNING_TIME);
                this.txtWarning_Time.Text = WarningTime.ToString("dd/MM/yyyy HH:mm:ss");

                this.txtWarning_AMT.Text = clsCommon.fcnFomatAmount(warning.WARNING_AMT);
                this.txtWarning_Rate.Text = warning.WARNING_LEVEL;
                this.txtBalance_AMT.Text = clsCommon.fcnFomatAmount(warning.BALANCE_AMT);
                
                // This ID is the key that GetNextObjectIndex1 and GetPrevObjectIndex1 later match
                // against obj.ID.
                Session["txtMsg_key1"] = ((DomainObject<string>)warning).ID;
            }
            catch (Exception ex)
            {
                throw new Exception("subShowWarningData() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Builds a query string in NHibernate HQL form. It matches records whose TRX_DATE begins
        /// with the eight-character date, and the ORDER BY fixes the navigation order. Because the
        /// list is reloaded on each click and lookups go by ID, each step is taken from the record
        /// on screen even if rows were added since the last click.
        /// </summary>
        private List<TBLWARNING_BALANCE> GetListOfWarning()
        {
            string strQuery;

            try
            {
                TBLWARNING_BALANCEModule mdlTBLWARNING_BALANCE = 
                    new TBLWARNING_BALANCEModule();

                strQuery = "from TBLWARNING_BALANCE where TRX_DATE like '" + pstrGlobal_Trx_Date.Substring(0, 8) + "%' order by TRX_DATE ";

                List<TBLWARNING_BALANCE> lstObj = mdlTBLWARNING_BALANCE.GetByQueryString(strQuery);

                return lstObj;
            }
            catch (Exception ex)
            {
                throw new Exception("GetListOfWarning() -> " + ex.Message);
            }
        }

        /// <summary>
        /// FindIndex returns -1 when the ID is missing. A new index is returned only when the
        /// record is found and is not last. With a Count of 3: found at 0 gives 1, found at 2 gives
        /// -1, and not found gives -1.
        /// </summary>
        private int GetNextObjectIndex1(List<TBLWARNING_BALANCE> lstWarning,
            string CurrentMSG_Key)
        {
            int CurrentObjectIndex;

            try
            {
                CurrentObjectIndex = lstWarning.FindIndex(delegate(TBLWARNING_BALANCE obj)
                {
                    return obj.ID == CurrentMSG_Key;
                });

                //Just increase index if it's really in side list
                if (lstWarning.Count - 1 > CurrentObjectIndex
                    && CurrentObjectIndex >= 0)
                {
                    CurrentObjectIndex++;
                }
                else //if not specify index of Next valid value as -1
                {
                    CurrentObjectIndex = -1;
                }

                return CurrentObjectIndex;

            }
            catch (Exception ex)
            {
                throw new Exception("GetNextObjectIndex1() -> " + ex.Message);
            }
        }

        /// <summary>
        /// A new index is returned only when the record is found and is past the first position.
        /// With a Count of 3: found at 2 gives 1, found at 0 gives -1, and not found gives -1.
        /// </summary>
        private int GetPrevObjectIndex1(List<TBLWARNING_BALANCE> lstWarning,
            string CurrentMSG_Key)
        {
            int CurrentObjectIndex;

            try
            {
                CurrentObjectIndex = lstWarning.FindIndex(delegate(TBLWARNING_BALANCE obj)
                {
                    return obj.ID == CurrentMSG_Key;
                });

                //Just decrease index if it's really in side list
                if (lstWarning.Count > CurrentObjectIndex
                    && CurrentObjectIndex > 0)
                {
                    CurrentObjectIndex--;
                }
                else //if not specify index of Prev valid value as -1
                {
                    CurrentObjectIndex = -1;
                }

                return CurrentObjectIndex;

            }
            catch (Exception ex)
            {
                throw new Exception("GetPrevObjectIndex1() -> " + ex.Message);
            }
        }

        /// <summary>
        /// An eight-character value is padded with "000000", so it becomes midnight of that day.
        /// Fields are read by fixed position: year at 0, then month, day, hour, minute and second
        /// in pairs from 4. Shorter strings make Substring throw, and out-of-range parts make the
        /// DateTime constructor throw. Both are rethrown with this method's name.
        /// </summary>
        private DateTime CitadString2Date(string CitadString)
        {
            try
            {
                DateTime dateTime;

                string sStr = CitadString;

                if (CitadString.Length == 8)
                {
                    sStr = CitadString + "000000";
                }

                dateTime = new DateTime(
                    int.Parse(sStr.Substring(0, 4)),
                    int.Parse(sStr.Substring(4, 2)),
                    int.Parse(sStr.Substring(6, 2)),
                    int.Parse(sStr.Substring(8, 2)),
                    int.Parse(sStr.Substring(10, 2)),
                    int.Parse(sStr.Substring(12, 2))
                    );

                return dateTime;
            }
            catch (Exception ex)
            {
                throw new Exception("CitadString2Date() -> " + ex.Message);
            }
        }

        /// <summary>
        /// Puts the text into lblTitle inside the modal popup and shows the popup;
        /// btnMsgBoxOK_Click hides it again.
        /// </summary>
        private void ShowMsg(Label lblErr, string strErrMsg)
        {
            try
            {
                lblTitle.Text = strErrMsg;

                programmaticModalPopup.Show();

                string script = "<script language ='javascript' type ='text/javascript'>";
                script += " alert('" + strErrMsg + "'); ";
                script += "</script>";
                
            }
            catch (Exception ex)
            {
                throw new Exception("ShowMsg() -> " + ex.Message);
            }
        }

        #endregion
    }
}
