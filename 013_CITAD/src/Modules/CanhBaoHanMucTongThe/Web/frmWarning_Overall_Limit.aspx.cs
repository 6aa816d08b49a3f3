/*
 * Shows the overall-limit warning records for the current transaction date one at a time, with
 * Previous and Next buttons to move between them. btnQuery_Click loads the matching record IDs
 * into m_objCITADSession, binds the first record and enables buttons through subSetButton. The
 * hidden field hidMsg_Key holds the ID on screen, so each navigation click starts from it, asks
 * the session list for the neighbouring ID, reloads that record and writes the new ID back.
 * Page_Load runs on every request before the click handlers, so it resets the buttons and counter,
 * and each handler then turns on what applies.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Common;

using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Modules.CanhBaoHanMucTongThe.Web
{
    public partial class frmWarning_Overall_Limit : System.Web.UI.Page
    {
        #region Declare
        TBLWARNING_OVERALL_LIMITModule v_mdlWARNING_OVERALL_LIMIT = new TBLWARNING_OVERALL_LIMITModule();
        TBLWARNING_OVERALL_LIMIT v_TBLWARNING_OVERALL_LIMIT;
        CITADSession m_objCITADSession;
        #endregion

        #region Page.Init
        /// <summary>
        /// When the session holds no language, "en-US" is used. That value is set through the
        /// page's Culture and UICulture properties; any other value is set directly on the current
        /// thread, and then the base method runs.
        /// </summary>
        protected override void InitializeCulture()
        {
            #region Thiết lập Culture cho Page
            String strLanguage = "en-US";

            if (Session["gstrLanguage"] != null)
            {
                strLanguage = (String)Session["gstrLanguage"];
            }

            if (strLanguage == "en-US")
            {
                this.Culture = strLanguage;
                this.UICulture = strLanguage;
            }
            else
            {
                System.Globalization.CultureInfo ci;
                ci = new System.Globalization.CultureInfo(strLanguage);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }
            #endregion Thiết lập Culture cho Page
            base.InitializeCulture();
        }

        /// <summary>
        /// Looks up the code for a given ID in TBLCI_LIST and returns the first match's CI_CODE, or
        /// an empty string when no row matches. Single quotes in the ID are doubled so it stays
        /// inside the quoted literal in the query.
        /// </summary>
        private String fcnGetCI_Code_ByCI_ID(String sCI_ID)
        {
            String strRet = "";
            TBLCI_LISTModule v_mdlCI_LIST = new TBLCI_LISTModule();
            System.Collections.Generic.List<TBLCI_LIST> lst = v_mdlCI_LIST.GetByQueryString("FROM TBLCI_LIST WHERE CI_ID ='" + sCI_ID.Replace("'", "''") + "'");
            if (lst.Count > 0) { strRet = lst[0].CI_CODE.ToString(); }
            return strRet;
        }
        /// <summary>
        /// Copies one record into the form's text boxes. Null or empty fields become blank text
        /// instead of being formatted.
        /// </summary>
        private void subBindingForm(TBLWARNING_OVERALL_LIMIT i_tblWARNING_OVERALL_LIMIT)
        {


            // The code must be written before the next line, because the name lookup reads it back
            // from txtCi_CODE; an ID with no match leaves both the code and the name lookup
            // working on an empty string.
            txtCi_CODE.Text = fcnGetCI_Code_ByCI_ID(Convert.ToString(i_tblWARNING_OVERALL_LIMIT.R_CI_ID));
            lblCI_Name.Text = clsCommon.fcnGetCIName_ByCICode(txtCi_CODE.Text);
            txtSerialNo.Text = i_tblWARNING_OVERALL_LIMIT.SERIAL_NO;
            if (i_tblWARNING_OVERALL_LIMIT.WARNING_TIME == null || i_tblWARNING_OVERALL_LIMIT.WARNING_TIME.ToString() == "")
            {
                txtWarning_Time.Text = "";
            }
            else
            {
                // WARNING_TIME is read as yyyyMMddHHmmss: characters 0-3, 4-5 and 6-7 are reversed
                // into a dd/MM/yyyy date, and 8-13 become HH:mm:ss. A non-empty value shorter than
                // 14 characters makes Substring throw.
                String strWarningDate = i_tblWARNING_OVERALL_LIMIT.WARNING_TIME.Substring(6, 2) + "/" + i_tblWARNING_OVERALL_LIMIT.WARNING_TIME.Substring(4, 2) + "/" + i_tblWARNING_OVERALL_LIMIT.WARNING_TIME.Substring(0, 4);
                String strWarningTime = i_tblWARNING_OVERALL_LIMIT.WARNING_TIME.Substring(8, 2) + ":" + i_tblWARNING_OVERALL_LIMIT.WARNING_TIME.Substring(10, 2) + ":" + i_tblWARNING_OVERALL_LIMIT.WARNING_TIME.Substring(12, 2);
                txtWarning_Time.Text = strWarningDate + " " + strWarningTime;
            }
            if (i_tblWARNING_OVERALL_LIMIT.OVERALL_LIMIT == null || i_tblWARNING_OVERALL_LIMIT.OVERALL_LIMIT.ToString() == "")
            {
                txtOverall_Limit.Text = "";
            }
            else
            {
                txtOverall_Limit.Text = clsCommon.fcnFomatAmount(i_tblWARNING_OVERALL_LIMIT.OVERALL_LIMIT);
            }
            if (i_tblWARNING_OVERALL_LIMIT.CURRENT_LIMIT == null || i_tblWARNING_OVERALL_LIMIT.CURRENT_LIMIT.ToString() == "")
            {
                txtCurrent_Limit.Text = "";
            }
            else
            {
                txtCurrent_Limit.Text = clsCommon.fcnFomatAmount(i_tblWARNING_OVERALL_LIMIT.CURRENT_LIMIT);
            }
            txtCurrent_Warning_Level.Text = i_tblWARNING_OVERALL_LIMIT.CURRENT_WARN_LEVEL;
            if (i_tblWARNING_OVERALL_LIMIT.WARNING_COUNT == null || i_tblWARNING_OVERALL_LIMIT.WARNING_COUNT.ToString() == "")
            {
                txtWarning_Count.Text = "";
            }
            else
            {
                // The count is passed through the same amount formatter as the two limits.
                txtWarning_Count.Text = clsCommon.fcnFomatAmount(i_tblWARNING_OVERALL_LIMIT.WARNING_COUNT);
            }
        }
        /// <summary>
        /// Blanks every field that subBindingForm fills. hidMsg_Key, the buttons and lblTotal are
        /// left as they are.
        /// </summary>
        private void subClearForm()
        {
            txtCi_CODE.Text = "";
            txtSerialNo.Text = "";
            txtWarning_Time.Text = "";
            txtOverall_Limit.Text = "";
            txtCurrent_Limit.Text = "";
            txtCurrent_Warning_Level.Text = "";
            txtWarning_Count.Text = "";
            lblCI_Name.Text = "";
        }

        #endregion

        #region Event handle function

        #region Procedure

        /// <summary>
        /// Enables Previous and Next for a zero-based position in the session ID list, then updates
        /// the counter. With 3 IDs, position 0 enables only Next, position 2 enables only Previous,
        /// and position 1 enables both. With a single ID, both stay off. An empty list changes
        /// nothing.
        /// </summary>
        private void subSetButton(int i_intPos)
        {
            try
            {
                if (m_objCITADSession.Count > 0)
                {
                    int intNum = m_objCITADSession.Count;
                    if (i_intPos == 0)
                    {
                        if (intNum == 0)
                        {
                            this.btnNext.Enabled = false;
                            this.btnPrevious.Enabled = false;
                        }
                        if (intNum == 1)
                        {
                            this.btnNext.Enabled = false;
                            this.btnPrevious.Enabled = false;
                        }
                        else
                        {
                            this.btnNext.Enabled = true;
                            this.btnPrevious.Enabled = false;
                        }
                    }
                    else if (i_intPos == intNum - 1)
                    {
                        this.btnNext.Enabled = false;
                        this.btnPrevious.Enabled = true;
                    }
                    else
                    {
                        this.btnNext.Enabled = true;
                        this.btnPrevious.Enabled = true;
                    }
                    // The counter is one-based, so position 0 of 3 shows "1/3".
                    subShowTotal(i_intPos + 1, this.m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        private void subShowTotal(int i_intCurrent, int i_intTotal)
        {
            this.lblTotal.Text = i_intCurrent.ToString() + "/" + i_intTotal.ToString();
        }
        #endregion

        #region Procedure event handle function
        /// <summary>
        /// Moves to the ID after the one stored in hidMsg_Key, loads and binds that record, and
        /// stores the new ID back so the next click continues from it. The button state comes from
        /// the new ID's index in the list.
        /// </summary>
        private void subNextClick()
        {
            try
            {
                String strCurrent_MsgId = hidMsg_Key.Value.ToString();
                if (m_objCITADSession.Count > 0)
                {
                    string strTempId = m_objCITADSession.NextItem(strCurrent_MsgId);
                    v_TBLWARNING_OVERALL_LIMIT = v_mdlWARNING_OVERALL_LIMIT.GetById(strTempId);
                    subBindingForm(v_TBLWARNING_OVERALL_LIMIT);
                    hidMsg_Key.Value = strTempId;
                    int intPos = m_objCITADSession.IndexOf(strTempId);
                    subSetButton(intPos);
                    subShowTotal(intPos + 1, this.m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

        }

        /// <summary>
        /// Mirror of subNextClick using PreviousItem: loads the neighbouring record, saves its ID
        /// in hidMsg_Key and recomputes the buttons from its index.
        /// </summary>
        private void subPreviousClick()
        {
            try
            {
                String strCurrent_MsgId = hidMsg_Key.Value.ToString();
                if (m_objCITADSession.Count > 0)
                {
                    string strTempId = m_objCITADSession.PreviousItem(strCurrent_MsgId);
                    v_TBLWARNING_OVERALL_LIMIT = v_mdlWARNING_OVERALL_LIMIT.GetById(strTempId);
                    subBindingForm(v_TBLWARNING_OVERALL_LIMIT);
                    hidMsg_Key.Value = strTempId;
                    int intPos = m_objCITADSession.IndexOf(strTempId);
                    subSetButton(intPos);
                    subShowTotal(intPos + 1, this.m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region main event handle
        /// <summary>
        /// The message box gets the page's script manager before anything else, outside the try, so
        /// it can show messages during partial postbacks.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;
            try
            {
                // A new session wrapper is built on every request. The Next and Previous handlers
                // that run later in the same request depend on it exposing the IDs added by an
                // earlier btnQuery_Click.
                m_objCITADSession = new CITADSession("CanhBaoHanMucTongThe");
                // These defaults hold whenever no handler overrides them, for example after a
                // query that finds nothing.
                btnNext.Enabled = false;
                btnPrevious.Enabled = false;
                lblTotal.Text = "0/0";
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }


        }

        /// <summary>
        /// Sends the user to the home page unless their menu-access list contains form ID 69. Any
        /// failure while checking also redirects there.
        /// </summary>
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            //check permission
            try
            {
                int intFormID = 69;
                // Commas are added on both ends so only a whole entry matches. For example,
                // "1,69,70" becomes ",1,69,70," and contains ",69,", while "1,169" does not.
                String strChucnang = "," + CITAD.Common.clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";
                if (!(strChucnang.Contains("," + intFormID + ",")))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }

        }

        protected void btnPrevious_Click(object sender, EventArgs e)
        {
            subPreviousClick();
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            subNextClick();
        }

        /// <summary>
        /// Rebuilds the ID list from records whose TRX_DATE equals the application-wide
        /// gstrCI_Date, newest WARNING_TIME first, then shows the first one.
        /// </summary>
        protected void btnQuery_Click(object sender, EventArgs e)
        {
            try
            {
                // The old list is cleared first, so a repeated query never appends duplicates to
                // the earlier results.
                m_objCITADSession.Clear();
                String strSQL = "FROM TBLWARNING_OVERALL_LIMIT WHERE TRX_DATE='" + Application["gstrCI_Date"].ToString() + "' ORDER BY WARNING_TIME DESC";
                System.Collections.Generic.List<TBLWARNING_OVERALL_LIMIT> lst = v_mdlWARNING_OVERALL_LIMIT.GetByQueryString(strSQL);
                if (lst.Count > 0)
                {
                    for (int i = 0; i < lst.Count; i++)
                    {
                        m_objCITADSession.Add(lst[i].ID.ToString());
                    }
                }
                if (m_objCITADSession.Count > 0)
                {
                    string strTempId = m_objCITADSession.Item(0);
                    v_TBLWARNING_OVERALL_LIMIT = v_mdlWARNING_OVERALL_LIMIT.GetById(strTempId);
                    subBindingForm(v_TBLWARNING_OVERALL_LIMIT);
                    hidMsg_Key.Value = strTempId;
                    // Position 0 is passed because the first ID is the one bound above; this also
                    // sets the counter to "1/n".
                    subSetButton(0);
                }
                else
                {
                    // With no matches, the fields are emptied, and the buttons and "0/0" counter
                    // keep the defaults set in Page_Load.
                    subClearForm();
                    MessageBox1.Show("IGB00R3: " + clsCommon.fcnGetMessage("IGB00R3"), CITAD.Common.MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            Response.Redirect("~/Default.aspx");
        }
        #endregion


        #endregion
    }
}
