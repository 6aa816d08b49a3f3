/*
 * Popup page that lists the entries of TBLVALUABLE_PAPERS in a list box. On the first request it
 * attaches client key-press and double-click handlers, fills the list in the session's language
 * and selects the first item; a mode=init query string skips all of that. Errors during load are
 * written to the log file rather than shown.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using CITAD.Core.Domain;
using CITAD.Common;
using CITAD.Data;
using System.Threading;
using System.Globalization;

namespace CITAD.Web.Popup
{
    public class frmValueablePapers : System.Web.UI.Page
    {
        protected HtmlHead Head1;
        protected HtmlForm form1;
        protected Label lblCode;
        protected Label lblName;
        protected ListBox lsb;
        protected Button btnChon;
        protected Button btnDong;

        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                if (!Page.IsPostBack)
                {
                    // mode=init returns before handlers are attached or data is loaded, leaving
                    // the list empty.
                    if (Request.QueryString["mode"] != null && Request.QueryString["mode"].ToString() == "init")
                    {
                        return;
                    }

                    // The list box's keypress and double-click events call the page script
                    // functions fcnOnKeyPress and fcnGetObject.
                    lsb.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsb.Attributes.Add("ondblclick", "fcnGetObject()");
                    subGetData();

                    lsb.Focus();
                }
            }
            catch (Exception Ex)
            {
                clsCommon.fcnWriteLogFile("frmValueablePapers", Ex.Message);
            }
        }

        #region "Function"
        private void subGetData()
        {
            TBLVALUABLE_PAPERSModule objValuePapers = new TBLVALUABLE_PAPERSModule();
            List<TBLVALUABLE_PAPERS> lstValue = objValuePapers.GetAll();
            for (int i = 0; i<lstValue.Count; i++)
            {
                ListItem li = new ListItem();
                li.Value = lstValue[i].ID;
                string name = "";
                // Only the exact value "en-US" selects NAME_E; any other language uses NAME_V, and
                // a missing session language throws, which Page_Load logs.
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    name = lstValue[i].NAME_E;
                }
                else
                {
                    name = lstValue[i].NAME_V;
                }
                // Text is the ID passed through clsCommon.fcnPadLeft with width 2 and two
                // non-breaking spaces decoded from the entities, followed by " - " and the name.
                li.Text = clsCommon.fcnPadLeft(lstValue[i].ID,2,Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + name;

                // Row styles alternate by index: item 0 gets grid-alternating, item 1 grid-row,
                // and so on.
                if (i % 2 == 1)
                {
                    li.Attributes.Add("class", "grid-row");
                }
                else
                {
                    li.Attributes.Add("class", "grid-alternating");
                }
                lsb.Items.Add(li);
            }

            if (lsb.Items.Count > 0)
            {
                lsb.Items[0].Selected = true;
            }
            
        }
        #endregion
        /// <summary>
        /// Same culture setup as the other pages: the session language is applied to both thread
        /// cultures, and failures are rethrown carrying only the message.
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
    }
}
