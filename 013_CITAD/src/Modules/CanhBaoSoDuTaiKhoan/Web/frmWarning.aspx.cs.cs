/*
 * Shows the balance warnings recorded for the current CI date one at a time, with Previous and
 * Next paging. A query stores the matching row IDs in a CITADSession list named
 * "CanhBaoSoDuTaiKhoan", shows the first row, and records its ID in hidMsg_Key. Next and Previous
 * ask that list for the neighbour of the stored ID, reload the row, and refresh the buttons and
 * the "current/total" counter. Page_Load resets the buttons and the counter on every request; a
 * click handler, which runs afterwards in the same request, enables them again through
 * subSetButton.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Globalization;
using System.Threading;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;


namespace CITAD.Modules.CanhBaoSoDuTaiKhoan.Web
{
    public class frmWarning : System.Web.UI.Page
    {
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Label lblSerialNo;
        protected System.Web.UI.WebControls.TextBox txtSerialNo;
        protected System.Web.UI.WebControls.Label lblWarning_Time;
        protected System.Web.UI.WebControls.TextBox txtWarning_Time;
        protected System.Web.UI.WebControls.Label lblWarning_AMT;
        protected System.Web.UI.WebControls.TextBox txtWarning_AMT;
        protected System.Web.UI.WebControls.Label lblWarning_Level;
        protected System.Web.UI.WebControls.TextBox txtWarning_Level;
        protected System.Web.UI.WebControls.Label lblBalance_AMT;
        protected System.Web.UI.WebControls.TextBox txtBalance_AMT;
        protected System.Web.UI.WebControls.Button btnPrevious;
        protected System.Web.UI.WebControls.Button btnNext;
        protected System.Web.UI.WebControls.Button btnQuery;
        protected System.Web.UI.WebControls.Button btnClose;
        protected System.Web.UI.WebControls.Label Label6;
        protected System.Web.UI.WebControls.Label lblTotal;
        protected System.Web.UI.WebControls.HiddenField hidMsg_Key;
        protected CITAD.Controls.MessageBox MessageBox1;

        /// <summary>
        /// The row currently on screen and the module used for its queries; both are new objects on
        /// each request.
        /// </summary>
        private TBLWARNING_BALANCE v_TBLWARNING_BALANCE = new TBLWARNING_BALANCE();
        private TBLWARNING_BALANCEModule v_mdlTBLWARNING_BALANCEModule = new TBLWARNING_BALANCEModule();
        /// <summary>
        /// Created in Page_Load on every request; the paging methods read the ID list through it.
        /// </summary>
        private CITADSession m_objCITADSession;

        //WORK 38201 START
        protected override void InitializeCulture()
        {
            // Defaults to en-US when the session has no language. For en-US the page's Culture and
            // UICulture properties are set; any other culture is applied directly to the thread.
            string culture = "en-US";
            if (Session["gstrLanguage"] != null)
            {
                culture = (string)Session["gstrLanguage"];
            }

            if (culture == "en-US")
            {
                base.Culture = culture;
                base.UICulture = culture;
            }
            else
            {
                //  Give the thread the same Culture as the user
                CultureInfo ci = new System.Globalization.CultureInfo(culture);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }

            base.InitializeCulture();
        }
        //WORK 38201 END

        private void subBindingForm(TBLWARNING_BALANCE i_tblWARNING_BALANCE)
        {
            txtSerialNo.Text = i_tblWARNING_BALANCE.SERIAL_NO;
            // WARNING_TIME is read by position: characters 0–3 are the year, 4–5 the month, 6–7
            // the day, and 8–13 hours, minutes and seconds. The text is shown as day/month/year
            // followed by hh:mm:ss, so at least 14 characters are required.
            String l_TIME = i_tblWARNING_BALANCE.WARNING_TIME.Substring(6, 2) + "/" + i_tblWARNING_BALANCE.WARNING_TIME.Substring(4, 2) + "/" + i_tblWARNING_BALANCE.WARNING_TIME.Substring(0, 4);
            String l_HOUR = i_tblWARNING_BALANCE.WARNING_TIME.Substring(8, 2) + ":" + i_tblWARNING_BALANCE.WARNING_TIME.Substring(10, 2) + ":" + i_tblWARNING_BALANCE.WARNING_TIME.Substring(12, 2);
            txtWarning_Time.Text = l_TIME + " " + l_HOUR;

            // A null or empty amount leaves the box blank; otherwise clsCommon.fcnFomatAmount
            // formats it for display.
            if (i_tblWARNING_BALANCE.WARNING_AMT == null || i_tblWARNING_BALANCE.WARNING_AMT.ToString() == "")
            {
                txtWarning_AMT.Text = "";
            }
            else
            {
                txtWarning_AMT.Text = clsCommon.fcnFomatAmount(i_tblWARNING_BALANCE.WARNING_AMT);
            }
            if (i_tblWARNING_BALANCE.BALANCE_AMT == null || i_tblWARNING_BALANCE.BALANCE_AMT.ToString() == "")
            {
                txtWarning_Level.Text = "";
            }
            else
            {
                txtWarning_Level.Text = i_tblWARNING_BALANCE.BALANCE_AMT.ToString();
            }
            
            // The level box ends up showing WARNING_LEVEL as plain, unformatted text.
            txtWarning_Level.Text = i_tblWARNING_BALANCE.WARNING_LEVEL.ToString();
            if (i_tblWARNING_BALANCE.BALANCE_AMT == null || i_tblWARNING_BALANCE.BALANCE_AMT.ToString() == "")
            {
                txtBalance_AMT.Text = "";
            }
            else
            {
                txtBalance_AMT.Text = clsCommon.fcnFomatAmount(i_tblWARNING_BALANCE.BALANCE_AMT);
            }
            
        }
        private void subClearForm()
        {
            txtSerialNo.Text = "";
            txtBalance_AMT.Text = "";
            txtWarning_AMT.Text = "";
            txtWarning_Level.Text = "";
            txtWarning_Time.Text = "";
        }
        /// <summary>
        /// i_intPos is zero-based. The first position enables only Next, or neither button when
        /// there is a single row. The last enables only Previous, and a middle position enables
        /// both. With three rows and position 2, Next is off, Previous is on and the counter reads
        /// "3/3". An empty list leaves both buttons and the counter untouched.
        /// </summary>
        private void subSetButton(int i_intPos)
        {
            try
            {
                if (m_objCITADSession.Count > 0)
                {
                    int l_intCount = m_objCITADSession.Count;
                    if (i_intPos == 0)
                    {
                        if (l_intCount == 0)
                        {
                            btnNext.Enabled = false;
                            btnPrevious.Enabled = false;
                        }
                        if (l_intCount == 1)
                        {
                            btnNext.Enabled = false;
                            btnPrevious.Enabled = false;
                        }
                        else
                        {
                            btnNext.Enabled = true;
                            btnPrevious.Enabled = false;
                        }
                    }
                    else if (i_intPos == l_intCount - 1)
                    {
                        btnNext.Enabled = false;
                        btnPrevious.Enabled = true;
                    }
                    else
                    {
                        btnNext.Enabled = true;
                        btnPrevious.Enabled = true;
                    }
                    subShowTotal(i_intPos + 1, m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        private void subShowTotal(int i_intCurrent, int i_intTotal)
        {
            lblTotal.Text = i_intCurrent.ToString() + "/" + i_intTotal.ToString();
        }

        /// <summary>
        /// Same flow as btnQuery_Click, but the rows are ordered oldest first by WARNING_TIME.
        /// </summary>
        private void subQuery()
        {
            try
            {
                m_objCITADSession.Clear();
                // Filters on the application-wide CI date, with apostrophes doubled so the value
                // stays inside the SQL literal.
                string l_strSQL = "FROM TBLWARNING_BALANCE WHERE TRX_DATE='" + Application["gstrCI_Date"].ToString().Replace("'", "''") + "' ORDER BY WARNING_TIME";
                List<TBLWARNING_BALANCE> l_lstTBLWARNING_BALANCE = v_mdlTBLWARNING_BALANCEModule.GetByQueryString(l_strSQL);
                if (l_lstTBLWARNING_BALANCE.Count > 0)
                {
                    for (int i = 0; i < l_lstTBLWARNING_BALANCE.Count; i++)
                    {
                        m_objCITADSession.Add(l_lstTBLWARNING_BALANCE[i].ID.ToString());
                    }
                }
                if (m_objCITADSession.Count > 0)
                {
                    // Shows the first ID in the list, records it as the current key, and sets the
                    // buttons for position 0.
                    String l_strID = m_objCITADSession.Item(0);
                    v_TBLWARNING_BALANCE = v_mdlTBLWARNING_BALANCEModule.GetById(l_strID);
                    subBindingForm(v_TBLWARNING_BALANCE);
                    hidMsg_Key.Value = l_strID;
                    subSetButton(0);
                }
                else
                {
                    subClearForm();
                    MessageBox1.Show("IGB00R3: " + clsCommon.fcnGetMessage("IGB00R3"), MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// The page object is rebuilt on each request, so the hidden key is the only record of
        /// which row is on screen; the next ID is taken relative to it and its index drives the
        /// button states.
        /// </summary>
        private void subNextClick()
        {
            try
            {
                String l_strID = hidMsg_Key.Value.ToString();
                if (m_objCITADSession.Count > 0)
                {
                    String l_strNextID = m_objCITADSession.NextItem(l_strID);
                    v_TBLWARNING_BALANCE = v_mdlTBLWARNING_BALANCEModule.GetById(l_strNextID);
                    subBindingForm(v_TBLWARNING_BALANCE);
                    hidMsg_Key.Value = l_strNextID;
                    int l_intPos = m_objCITADSession.IndexOf(l_strNextID);
                    subSetButton(l_intPos);
                    this.subShowTotal(l_intPos + 1, m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Mirrors subNextClick, stepping to the preceding ID in the session list.
        /// </summary>
        private void subPreviousClick()
        {
            try
            {
                String l_strID = hidMsg_Key.Value.ToString();
                if (m_objCITADSession.Count > 0)
                {
                    String l_strPreviousID = m_objCITADSession.PreviousItem(l_strID);
                    v_TBLWARNING_BALANCE = v_mdlTBLWARNING_BALANCEModule.GetById(l_strPreviousID);
                    subBindingForm(v_TBLWARNING_BALANCE);
                    hidMsg_Key.Value = l_strPreviousID;
                    int l_intPos = m_objCITADSession.IndexOf(l_strPreviousID);
                    subSetButton(l_intPos);
                    this.subShowTotal(l_intPos + 1, m_objCITADSession.Count);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;
            try
            {
                // Recreated on every request, postbacks included, under the same list name that
                // the query and paging methods use.
                m_objCITADSession = new CITADSession("CanhBaoSoDuTaiKhoan");
                // Both buttons start disabled on each request; a click handler that shows a row
                // re-enables the right ones later in that request.
                btnNext.Enabled = false;
                btnPrevious.Enabled = false;
                lblTotal.Text = "0/0";
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                // Menu access comes back as comma-separated codes, and both ends are wrapped in
                // commas so 70 matches only a whole code: "1,70,170" becomes ",1,70,170," and
                // contains ",70,", while "170" alone would not match.
                int l_intMenu_Code = 70;
                string l_strMenu_Access = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (l_strMenu_Access.Contains("," + l_intMenu_Code + ",") == false)
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any error during the check, such as a failed lookup, also sends the user to the
                // default page.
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
        protected void btnQuery_Click(object sender, EventArgs e)
        {
            try
            {
                m_objCITADSession.Clear();
                // Unlike subQuery, this lists the newest warnings first, so position 0 is the
                // latest WARNING_TIME.
                string l_strSQL = "FROM TBLWARNING_BALANCE WHERE TRX_DATE='" + Application["gstrCI_Date"].ToString().Replace("'", "''") + "' ORDER BY WARNING_TIME DESC";
                List<TBLWARNING_BALANCE> l_lstTBLWARNING_BALANCE = v_mdlTBLWARNING_BALANCEModule.GetByQueryString(l_strSQL);
                if (l_lstTBLWARNING_BALANCE.Count > 0)
                {
                    for (int i = 0; i < l_lstTBLWARNING_BALANCE.Count; i++)
                    {
                        m_objCITADSession.Add(l_lstTBLWARNING_BALANCE[i].ID.ToString());
                    }
                }
                if (m_objCITADSession.Count > 0)
                {
                    String l_strID = m_objCITADSession.Item(0);
                    v_TBLWARNING_BALANCE = v_mdlTBLWARNING_BALANCEModule.GetById(l_strID);
                    subBindingForm(v_TBLWARNING_BALANCE);
                    hidMsg_Key.Value = l_strID;
                    subSetButton(0);
                }
                else
                {
                    subClearForm();
                    MessageBox1.Show("IGB00R3: " + clsCommon.fcnGetMessage("IGB00R3"), MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Leaves the page for the site's default page instead of a list page.
            Response.Redirect("~/Default.aspx");
        }
    }
}
