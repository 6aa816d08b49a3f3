using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
namespace CITAD.Web.Popup
{
    /// <summary>
    /// The list of currencies (TBLCURRENCY) that F2 in the order form's currency box opens: the code
    /// and the name in the session's language; the chosen code goes back through window.returnValue.
    /// </summary>
    public partial class frmCurrency : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                if (!Page.IsPostBack)
                {
                    lsb.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsb.Attributes.Add("ondblclick", "fcnGetObject()");
                    List<TBLCURRENCY> lst = new TBLCURRENCYModule().GetAll();
                    for (int i = 0; i < lst.Count; i++)
                    {
                        string strTEN = Session["gstrLanguage"].ToString() == "en-US" ? lst[i].NAME_E : lst[i].NAME_V;
                        lsb.Items.Add(new ListItem(lst[i].ID + " - " + strTEN, lst[i].ID));
                    }
                    if (lsb.Items.Count > 0)
                    {
                        lsb.Items[0].Selected = true;
                    }
                    lsb.Focus();
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("frmCurrency", ex.Message);
            }
        }
    }
}
