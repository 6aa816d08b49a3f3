/*
 * Popup that lists every TBLTRX_TYPE record once, on the first request, for a client-side script
 * to choose from. Unlike the other popups, it has no filter boxes or postback handlers.
 */
using System;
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
    public partial class frmTrxType : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                if (!Page.IsPostBack)
                {

                    // With mode=init, the page renders an empty list with no client handlers
                    // attached.
                    if (Request.QueryString["mode"] != null && Request.QueryString["mode"].ToString() == "init")
                    {
                        return;
                    }

                    lsb.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsb.Attributes.Add("ondblclick", "fcnGetObject()");
                    subGetData();
                    lsb.Focus();


                }
            }
            catch (Exception)
            {

            }
        }
        /// <summary>
        /// Builds one item per record: the value is its ID, and the text is the ID padded to width
        /// 2, then " - " and NAME_E for an exact "en-US" session language or NAME_V otherwise.
        /// Styles alternate starting with "grid-alternating", and the first item ends up selected.
        /// </summary>
        private void subGetData()
        {

            TBLTRX_TYPEModule v_mdlTRX_TYPE = new TBLTRX_TYPEModule();
            System.Collections.Generic.List<TBLTRX_TYPE> lst = v_mdlTRX_TYPE.GetAll();
            string strTEN = "";
            for (int i = 0; i < lst.Count; i++)
            {
                ListItem itm = new ListItem();
                itm.Value = lst[i].ID;
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    strTEN = lst[i].NAME_E;
                }
                else
                {
                    strTEN = lst[i].NAME_V;
                }
                itm.Text = clsCommon.fcnPadLeft(lst[i].ID, 2, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + strTEN;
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
                lsb.Items[0].Selected = true;
            }
        }

        /// <summary>
        /// The thread culture changes only when the session holds a language; the base method runs
        /// in either case.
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
    }
}
