/*
 * Popup that lists the entries from TBLVST_CQT whose USED is 'U', filtered by code prefix and name
 * text, for a client-side script to pick from. Page_Load fills the list on the first request
 * unless the query string asks for "init" mode. Later, either text box change or the search button
 * re-runs subGetData, which rebuilds the list from scratch. The display name follows the session
 * language.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using System.Data.SqlClient;
namespace CITAD.Web.Popup
{
    public partial class frmCQT : System.Web.UI.Page
    {
        /// <summary>
        /// The thread culture is changed only when the session holds a language; otherwise the
        /// request keeps its default culture.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string strLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(strLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Runs only on the first request; postbacks come from the text boxes or the search
                // button, whose handlers reload the list themselves.
                if (!Page.IsPostBack)
                {

                    // With mode=init, the page returns early and renders with an empty list and no
                    // client handlers on it.
                    if (Request.QueryString["mode"] != null && Request.QueryString["mode"].ToString() == "init")
                    {
                        return;
                    }
                    // A key press or a double-click on the list calls the page's own script
                    // functions.
                    lsb.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsb.Attributes.Add("ondblclick", "fcnGetObject()");
                    if (Request.QueryString["CQTCode"]!=null)
                    {
                        // A CQTCode value in the query string pre-fills the code filter, so the
                        // first list is already narrowed to that prefix.
                        txtMa.Text = Request.QueryString["CQTCode"].Trim();
                    }
                    subGetData(txtMa.Text, txtTen.Text);
                    lsb.Focus();


                }
            }
            catch (Exception)
            {
            }
        }

        protected void txtMa_TextChanged(object sender, EventArgs e)
        {
            subGetData(txtMa.Text, txtTen.Text);
        }

        protected void txtTen_TextChanged(object sender, EventArgs e)
        {
            subGetData(txtMa.Text, txtTen.Text);
        }

        protected void btnSearch_Click(object sender, EventArgs e)
        {
            subGetData(txtMa.Text, txtTen.Text);
        }
        /// <summary>
        /// Maps each row to a TBLCQT using the MA_CQTHU, NAME_V and NAME_E columns; USED is left
        /// unset.
        /// </summary>
        private List<TBLCQT> GetListTBLCQTfromDataTable(DataTable dt)
        {
            List<TBLCQT> lstResult = new List<TBLCQT>();
            TBLCQT item;
            foreach (DataRow row in dt.Rows)
            {
                item = new TBLCQT();
                item.MA_CQTHU = row["MA_CQTHU"].ToString();
                item.NAME_V = row["NAME_V"].ToString();
                item.NAME_E = row["NAME_E"].ToString();
                lstResult.Add(item);
            }
            return lstResult;
        }

        /// <summary>
        /// The filters are read from txtMa and txtTen directly, trimmed, with single quotes
        /// removed.
        /// </summary>
        private void subGetData(string sMa, string sTen)
        {
            lsb.Items.Clear();
            string maCQThue = txtMa.Text.Trim().Replace("'", "");
            string tenCQThue = txtTen.Text.Trim().Replace("'", "");
            string strSQL = "SELECT * FROM TBLVST_CQT WHERE USED ='U' ";
            if (maCQThue.Length > 0)
                strSQL = strSQL + " AND MA_CQTHU LIKE '" + maCQThue + "%'";
            if (!string.IsNullOrEmpty(tenCQThue))
                strSQL = strSQL + " AND UPPER(NAME_V) LIKE '%" + tenCQThue.ToUpper() + "%'";
            strSQL += " ORDER BY MA_CQTHU ";
            clsDAL p_cDAL = new clsDAL();
            DataSet ds = p_cDAL.fcnExecQuery(strSQL);
            DataTable dt = ds.Tables[0];
            if (dt == null)
                return;
            List<TBLCQT> lstCQT = GetListTBLCQTfromDataTable(dt);
            string strTEN = "";
            for (int i = 0; i < lstCQT.Count; i++)
            {
                ListItem itm = new ListItem();
                itm.Value = lstCQT[i].MA_CQTHU;
                // This needs the session language to be set; an exact "en-US" shows NAME_E, and
                // any other value shows NAME_V.
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    strTEN = lstCQT[i].NAME_E;
                }
                else
                {
                    strTEN = lstCQT[i].NAME_V;
                }
                // Each item reads as the code, padded to width 2 with non-breaking spaces, then "
                // - " and the name; the item's value is the bare code.
                itm.Text = clsCommon.fcnPadLeft(lstCQT[i].MA_CQTHU, 2, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + strTEN;
                // Odd indexes get "grid-row" and even ones "grid-alternating", so the first item
                // uses the alternating style.
                if (i % 2 == 1)
                {
                    itm.Attributes.Add("class", "grid-row");
                }
                else
                {
                    itm.Attributes.Add("class", "grid-alternating");
                }
                lsb.Items.Add(itm);
            }
            if (lsb.Items.Count > 0)
            {
                // The first match is preselected, so a choice made without clicking still returns
                // an item.
                lsb.Items[0].Selected = true;
            }
        }               
    }

    /// <summary>
    /// Row holder for one TBLVST_CQT entry, marked serializable. subGetData fills only the code and
    /// the two name properties.
    /// </summary>
    [Serializable]
    public class TBLCQT
    {
        private string _ma_cqt;
        private string _name_v;
        private string _name_e;
        private string _used;

        public TBLCQT()
        {
        }

        public string MA_CQTHU
        {
            get { return _ma_cqt; }
            set { _ma_cqt = value; }
        }
        public string NAME_V
        {
            get { return _name_v; }
            set { _name_v = value; }
        }
        public string NAME_E
        {
            get { return _name_e; }
            set { _name_e = value; }
        }
        public string USED
        {
            get { return _used; }
            set { _used = value; }
        }
    }
}
