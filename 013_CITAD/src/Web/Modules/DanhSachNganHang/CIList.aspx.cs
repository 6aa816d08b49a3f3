/*
 * Shows a selectable list of in-use credit institutions, each item showing its code and name, with
 * client-side handlers for keypress and double-click. Filters come from the query string
 * (direct-only, an excluded code, a fee-recipient mode that hides searching, a preset code) and
 * from a code-prefix search box. Page_Load rebuilds the list on every request, and the search
 * events rebuild it again, which is harmless because the list is cleared first.
 */
#region using
using System;
using System.Collections;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using System.Threading;

using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
#endregion

namespace CITAD.Web.Modules.DanhSachNganHang
{
    public partial class CIList : System.Web.UI.Page
    {
        #region PRIVATE METHOD
        private void subGetCIList()
        {
            try
            {
                lsbCI.Items.Clear();
                // Quotes are stripped because the text is placed directly into the HQL string
                // below.
                string CI_CODE = txtTieuChiLoc.Text.Trim().Replace("'", "");
                string hql = "FROM TBLCI_LIST WHERE USED ='U' ";

                // Any Direct parameter, whatever its value, limits the list to direct
                // institutions.
                if (Request.QueryString["Direct"] != null)
                {
                    hql += " AND DIRECT_TYPE = '1' ";
                }

                if (CI_CODE.Length != 0)
                {
                    // Prefix match: typing a code start lists every code that begins with it.
                    hql += " AND CI_CODE LIKE '" + CI_CODE + "%'";
                }

                if (Request.QueryString["NotCICode"] != null)
                {
                    string ciCode;
                    // Leaves out one institution, with quotes stripped the same way as the search
                    // text. A blank value adds no condition.
                    ciCode = Request.QueryString["NotCICode"].Replace("'", "");
                    if (ciCode.Trim().Length > 0)
                        hql += " AND CI_CODE <> '" + ciCode + "'";
                }

                hql += " ORDER BY CI_CODE ";
                TBLCI_LISTModule mdlCI_LIST = new TBLCI_LISTModule();
                IList<TBLCI_LIST> lstCI_LIST = mdlCI_LIST.GetByQueryString(hql);

                for (int i = 0; i < lstCI_LIST.Count; i++)
                {
                    ListItem pItem = new ListItem();
                    pItem.Value = lstCI_LIST[i].ID.ToString();
                    // Pads the code to 12 characters with decoded non-breaking spaces before the
                    // name, so the names line up in the list.
                    pItem.Text = clsCommon.fcnPadLeft(lstCI_LIST[i].CI_CODE, 12, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + lstCI_LIST[i].CI_NAME.Trim();
                    // Alternates row styles by index: odd items get grid-row and even items get
                    // grid-alternating.
                    if (i % 2 == 1)
                    {
                        pItem.Attributes.Add("class", "grid-row");
                    }
                    else
                    {
                        pItem.Attributes.Add("class", "grid-alternating");
                    }
                    lsbCI.Items.Add(pItem);
                }

                lblCount.Text = lstCI_LIST.Count.ToString();
                ScriptManager1.SetFocus(txtTieuChiLoc);

                // A single match is preselected and focused, so the user can pick it straight
                // away.
                if (lsbCI.Items.Count == 1)
                {
                    lsbCI.SelectedIndex = 0;

                    if (lsbCI.Items.Count == 1)
                    {
                        ScriptManager1.SetFocus(lsbCI);
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("DanhSachNganHang.CIList.subGetCIList", ex.Message);
                throw (ex);
            }
        }
        #endregion

        #region EVENTS
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                if (!Page.IsPostBack)
                {
                    // In init mode the first request returns before subGetCIList, so the list
                    // starts empty.
                    if (Request.QueryString["mode"] != null && Request.QueryString["mode"].ToString() == "init")
                        return;

                    lsbCI.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsbCI.Attributes.Add("ondblclick", "fcnGetCI()");

                    txtTieuChiLoc.Focus();
                    //Neu la nguoi huong thu phi
                    if (Request.QueryString["FeeCIList"] != null)
                    {
                        txtTieuChiLoc.Enabled = false;
                        btnSearch.Enabled = false;
                        tblSearch.Visible = false;
                    }
                    else if (Request.QueryString["CICode"] != null)
                    {
                        txtTieuChiLoc.Text = Request.QueryString["CICode"].Trim();
                    }
                }
                // Runs on postbacks too, so the list reflects the current filter text before any
                // event handler runs.
                subGetCIList();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("DanhSachNganHang.CIList.Page_Load", ex.Message);
            }
        }

        protected void txtTieuChiLoc_TextChanged(object sender, EventArgs e)
        {
            try
            {
                subGetCIList();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("DanhSachNganHang.CIList.txtTieuChiLoc_TextChanged", ex.Message);
            }
        }

        protected void btnSearch_Click(object sender, EventArgs e)
        {
            try
            {
                subGetCIList();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("DanhSachNganHang.CIList.btnSearch_Click", ex.Message);
            }
        }

        #endregion

        #region Protected method
        /// <summary>
        /// Applies the session language when present. Otherwise the default culture is kept.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string lang = (string)Session["gstrLanguage"];
                    CultureInfo culture = new CultureInfo(lang);

                    Thread.CurrentThread.CurrentCulture = culture;
                    Thread.CurrentThread.CurrentUICulture = culture;
                }

                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                // Wraps the failure in a new exception that keeps only the original message.
                throw new Exception(ex.Message);
            }
        }
        #endregion
    }
}
