/*
 * Displays a message that other code leaves in session state under the gstrListError key. The
 * message is cleared after one display, but only when no statusCode query value is present. The
 * session's gstrLanguage value sets the thread culture before the page renders, and the retry
 * button sends the user back to the default page.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using NHibernate;
using System.Globalization;
using System.Threading;


using System.Security.Cryptography;

using CITAD.Data;
using CITAD.Web;

namespace CITAD.Web
{
    /// <summary>
    /// Description :Hiển thị thông báo lỗi
    /// </summary>
    public partial class error : System.Web.UI.Page
    {
        private const string C_strError = "gstrListError";

        protected void Page_Load(object sender, EventArgs e)
        {
            if (Request.QueryString["statusCode"] != null)
            {
                return;
            }

            if (Session[C_strError] != null)
            {
                lblListMessage.Text = (string)Session[C_strError];
                // Removing the entry ensures the same message is not shown again on the next
                // visit.
                Session.Remove(C_strError);
            }

        }

        protected override void InitializeCulture()
        { 
            try{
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
                throw new Exception (ex.Message);
            }         
        }

        protected void btnRetry_Click(object sender, EventArgs e)
        {
            try
            { 
                // Passing false skips ending the response, so the catch below is reached only by
                // other failures. Those failures store a message and reload this page.
                Response.Redirect("~/Default.aspx", false);
            }
            catch (Exception)
            {
                Session[C_strError] = ("Không khởi tạo được 1 số thông tin về ngân hàng. <br />Kết nối Database thất bại hoặc không tồn tại thông tin ngân hàng.");
                Response.Redirect("~/error.aspx");
            }
        }
    }
}
