/*
 * Code-behind for a popup page that lists TBLVST_XNK records in the ListBox lsb so one can be
 * picked. On the first request it loads every record, wires the list's keypress and double-click
 * to client script, and focuses it. The search button and both filter text boxes call a filtered
 * reload that rebuilds the list from a query on the code and name text. Both loaders label items
 * as the padded ID plus a name chosen by the session language, which InitializeCulture also
 * applies to the thread before the page loads.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

namespace CITAD.Web.Popup
{
    public partial class frmXNK : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Postbacks skip this block, so the list is built only on first load and by the
                // search handlers after that.
                if (!Page.IsPostBack)
                {
                    if (Request.QueryString["mode"] != null)
                    {
                        // With mode=init the page returns early, leaving the list empty and the
                        // client handlers unattached.
                        if (Request.QueryString["mode"].ToString() == "init") return;
                    }
                    lsb.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsb.Attributes.Add("ondblclick", "fcnGetObject()");                    
                    subGetData();
                    lsb.Focus();
                }
            }
            catch (Exception err) { }
        }

        protected void btnSearch_Click(object sender, EventArgs e)
        {
            // The search button and both text-changed events run the same filtered reload from
            // both boxes.
            subGetData(txtMa.Text, txtTen.Text);
        }

        protected void txtMa_TextChanged(object sender, EventArgs e)
        {
            subGetData(txtMa.Text, txtTen.Text);
        }

        protected void txtTen_TextChanged(object sender, EventArgs e)
        {
            subGetData(txtMa.Text, txtTen.Text);
        }

        /// <summary>
        /// Unfiltered load: appends every row from GetAll without clearing lsb first.
        /// </summary>
        private void subGetData()
        {
            global::CITAD.Data.TBLVST_XNKModule bo = new Data.TBLVST_XNKModule();
            System.Collections.Generic.List<global::CITAD.Core.Domain.TBLVST_XNK> lst = bo.GetAll();            
            string sTen = "";
            for (int i = 0; i < lst.Count; i++)
            {
                ListItem item = new ListItem();
                item.Value = lst[i].ID;
                // Only the exact value "en-US" selects NAME_E; any other language gets NAME_V.
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    sTen = lst[i].NAME_E;
                }
                else
                {
                    sTen = lst[i].NAME_V;
                }
                // ID goes to fcnPadLeft with width 2 and two non-breaking spaces from HtmlDecode
                // as padding, then " - " and the chosen name.
                item.Text = global::CITAD.Common.clsCommon.fcnPadLeft(lst[i].ID, 2, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + sTen;
                // Index 0 gets grid-alternating and index 1 gets grid-row, so the classes
                // alternate from the first item.
                if (i % 2 == 1)
                {
                    item.Attributes.Add("class", "grid-row");
                }
                else
                {
                    item.Attributes.Add("class", "grid-alternating");
                }
                lsb.Items.Add(item);                
            }
            // Preselecting the first item gives the keypress and double-click handlers a selection
            // when the list is not empty.
            if (lsb.Items.Count > 0)
            {
                lsb.Items[0].Selected = true;
            }
        }

        private void subGetData(string sMa, string sTen)
        {
            // Clearing first makes the results replace the current list instead of adding to it.
            this.lsb.Items.Clear();
            global::CITAD.Data.TBLVST_XNKModule bo = new Data.TBLVST_XNKModule();
            // Matches MA_LH against sMa and NAME_V against the current txtTen text, with single
            // quotes removed from both values.
            string strQuery = "FROM TBLVST_XNK WHERE MA_LH like '%" + sMa.Replace("'", "") + "%' AND NAME_V like '%" + txtTen.Text.Replace("'", "") + "%'";
            System.Collections.Generic.List<global::CITAD.Core.Domain.TBLVST_XNK> lst = bo.GetByQueryString(strQuery);
            string sTenHienThi = "";
            for (int i = 0; i < lst.Count; i++)
            {
                ListItem item = new ListItem();
                item.Value = lst[i].ID;
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    sTenHienThi = lst[i].NAME_E;
                }
                else
                {
                    sTenHienThi = lst[i].NAME_V;
                }
                item.Text = global::CITAD.Common.clsCommon.fcnPadLeft(lst[i].ID, 2, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + sTenHienThi;
                if (i % 2 == 1)
                {
                    item.Attributes.Add("class", "grid-row");
                }
                else
                {
                    item.Attributes.Add("class", "grid-alternating");
                }
                lsb.Items.Add(item);
            }
            if (lsb.Items.Count > 0)
            {
                lsb.Items[0].Selected = true;
            }
        }

        /// <summary>
        /// Runs before Page_Load and sets both the formatting and UI culture from the session
        /// language when one is stored.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (this.Session["gstrLanguage"] != null)
                {
                    string strLangCulture = (string)this.Session["gstrLanguage"];

                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(strLangCulture);

                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;

                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                // A failure here is raised again as a new exception that keeps only the original
                // message.
                throw new Exception(ex.Message);
            }
        }
    }
}
