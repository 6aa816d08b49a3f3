/*
 * An ASP.NET page with a title label, a text box and two buttons, whose only logic sets the
 * request thread's culture from the session language.
 */
#region using directives

using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using CITAD.Common;
using CITAD.Core;
using CITAD.Data;
using System.Globalization;
using System.Resources;
using System.Threading;

#endregion

namespace CITAD.Modules.LyDoThoaiDuyet.Web
{
    public class frmReason : System.Web.UI.Page
    {
        protected HtmlHead Head1;
        protected HtmlForm form1;
        protected Label lblFormTitle;
        protected TextBox txtLyDo;
        protected Button btnDongY;
        protected Button btnHuyBo;

        #region Language
        protected override void InitializeCulture()
        {
            try
            {
                // Without a session language, the thread keeps its default culture.
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (String)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(selectedLanguage);
                    Thread.CurrentThread.CurrentCulture = ci;
                    // CurrentCulture governs number and date formatting; CurrentUICulture governs
                    // which localized resources load.
                    Thread.CurrentThread.CurrentUICulture = ci;
                }

                base.InitializeCulture();
            }

            catch (Exception ex)
            {
                // Any failure, such as an unrecognized culture name, is rethrown as a plain
                // Exception carrying only the message text.
                throw new Exception(ex.Message);
            }
        }
        #endregion
    }
}
