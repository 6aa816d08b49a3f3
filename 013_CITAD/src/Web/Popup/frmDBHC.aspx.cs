/*
 * Serves a lookup popup that lists rows of TBLVST_XNK in the list box lsb, filtered by a code term
 * and a name term. Each item shows the padded ID and the English or Vietnamese name, chosen by the
 * session language. A GET with mode=init returns before any work, which lets the page be requested
 * only to load it. The search button and both text boxes re-run the same filtered query, and
 * client handlers on the list box handle key presses and double-clicks in script.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using CITAD.Common;
using CITAD.Controls;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Web.Common;
using System.Data.SqlClient;
using System.Web.UI.HtmlControls;
using System.Globalization;
using System.Threading;



namespace CITAD.Web.Popup
{
    public partial class frmDBHC : System.Web.UI.Page
    {
        #region Page_Load
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                if (!Page.IsPostBack)
                {
                    // A warm-up request with mode=init stops here, so no query runs and no
                    // handlers are attached.
                    if ((Request.QueryString["mode"] != null) && (Request.QueryString["mode"].ToString() == "init"))
                    {
                        return;
                    }
                    lsb.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsb.Attributes.Add("ondblclick", "fcnGetObject()");
                    // A DBHCCode query value prefills the code filter, so the first list already
                    // matches it.
                    if (Request.QueryString["DBHCCode"] != null)
                    {
                        txtMa.Text  = Request.QueryString["DBHCCode"].Trim();
                    }
                    // The first list is filtered by the prefilled code and an empty name, which
                    // matches every name.
                    subGetData(txtMa.Text,txtTen.Text);
                    lsb.Focus();
                }
            }
            catch (Exception)
            {
            }
        }
        #endregion
        #region Button_Click
        protected void btnSearch_Click(object sender, EventArgs e)
        {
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
        #endregion

        #region subGetData
        /// <summary>
        /// Loads every row through GetAll and appends items without clearing lsb first, so the list
        /// must be empty when this is called.
        /// </summary>
        private void subGetData()
        {
            TBLVST_XNKModule objList = new TBLVST_XNKModule();
            IList<TBLVST_XNK> result = objList.GetAll();
            string strNAME = "";
            // phan do du lieu 
            for (int i = 0; i < result.Count; i++)
            {
                ListItem li = new ListItem();
                li.Value = result[i].ID;
                // Session["gstrLanguage"] must be set here. "en-US" shows NAME_E, and any other
                // value shows NAME_V.
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    strNAME = result[i].NAME_E;
                }
                else
                {
                    strNAME = result[i].NAME_V;
                }
                // The two decoded &nbsp; entities are non-breaking spaces, handed to fcnPadLeft to
                // pad the ID to width 2 before " - " and the name.
                li.Text = clsCommon.fcnPadLeft(result[i].ID, 2, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + strNAME;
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
        /// <summary>
        /// Clears lsb first, so repeated searches replace the list instead of adding to it.
        /// </summary>
        private void subGetData(string sMa, string sTen)
        {
            lsb.Items.Clear();
            TBLVST_XNKModule objList = new TBLVST_XNKModule();
            // Single quotes are removed from both terms ("O'Brien" becomes "OBrien") before they
            // go into the LIKE patterns. The name is compared in upper case on both sides, so the
            // name match ignores case. The name term is read from txtTen.Text, which is what every
            // caller passes as sTen.
            string strSQL = "FROM TBLVST_XNK WHERE MA_LH like '%" + sMa.Replace("'", "") + "%' AND UPPER(NAME_V) like '%" + txtTen.Text.Replace("'", "").ToUpper() + "%'";
            // GetByQueryString takes a query text that starts at FROM and names the entity
            // TBLVST_XNK.
            IList<TBLVST_XNK> result = objList.GetByQueryString(strSQL);
            string strNAME = "";
            // phan do du lieu 
            for (int i = 0; i < result.Count; i++)
            {
                ListItem li = new ListItem();
                li.Value = result[i].ID;
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    strNAME = result[i].NAME_E;
                }
                else
                {
                    strNAME = result[i].NAME_V;
                }
                li.Text = clsCommon.fcnPadLeft(result[i].ID, 2, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + strNAME;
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
            // Selecting the first item gives the keyboard and double-click handlers an item to act
            // on right away.
            if (lsb.Items.Count > 0)
            {
                lsb.Items[0].Selected = true;
            }
        }
        #endregion
        #region InitializeCulture
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string l_culture = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(l_culture);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;

                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                // A culture failure is raised again with only its message, so the original
                // exception type and stack are not carried along.
                throw new Exception(ex.Message);
            }
        }
        #endregion
    }
}
