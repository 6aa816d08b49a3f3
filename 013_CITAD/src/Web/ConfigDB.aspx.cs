/*
 * Master page that frames the database configuration screens. Page_Load fills the banner with the
 * working date, the user name and the page title, and shows a connection-error message when the
 * application flag ciConnected is "0". The logout link writes a log-off record when a
 * hardware-session ID is in the session, clears the login keys and redirects to the login page by
 * an absolute URL built by fcnGetBaseURL. The language button toggles the session language, saves
 * it in a cookie and reloads the previous page.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate.Dialect.Function;

namespace CITAD.Web
{
    public partial class ConfigDB : System.Web.UI.MasterPage
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                string strGlobalDate;
                if (Application["gstrCI_Date"] != null)
                {
                    strGlobalDate = (string)Application["gstrCI_Date"];
                    // The stored working date is parsed by clsCommon.fcnShortDateExact and shown
                    // as day/month/year.
                    lblCIDate.Text = clsCommon.fcnShortDateExact(strGlobalDate).ToString("dd/MM/yyyy");
                }

                string userLogin;
                if (Session["gstrLoginName"] != null)
                {
                    userLogin = (string)Session["gstrLoginName"];
                    lblUserID.Text = userLogin;
                }
                else
                    lblLogout.Text = "";

                string message = clsCommon.fcnGetMessage("MORG131");
                // An empty result for key MORG131 means there is no stored text, so the built-in
                // Vietnamese message is used.
                if (message == "")
                    message = "Lỗi kết nối tới cơ sở dữ liệu CITAD GATEWAY. Xin vui lòng cập nhật lại thông tin";
                // The form title is copied before the browser title gets its version prefix below,
                // so the form label shows the bare page title.
                lblFormTitle.Text = this.Page.Title;
                
                try
                {
                    string _strCiVer = clsCommon.fcnGetENVControl("CI_VERSION");
                    // Falls back to "CITAD" when CI_VERSION has no value. A failed lookup is
                    // ignored, and the title is then left as it was.
                    if (_strCiVer == "")
                        _strCiVer = "CITAD";
                    this.Page.Title = _strCiVer + " - 01/01/2017 - " + this.Page.Title;
                }
                catch (Exception ex)
                { }

                // Application["ciConnected"] is set to "0" at start-up when the database check
                // fails and to "1" when it succeeds.
                if ((string)Application["ciConnected"] == "0")
                    lblMessage.Text = message;
                else
                    lblMessage.Text = "";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ConfigDB.Master.Load", ex.Message);
            }
        }

        protected void lbtLogout_Click(object sender, EventArgs e)
        {
            // The key checked here is "HDD_ID", while subLogoff reads "HDD_id".
            if (Session["HDD_ID"] != null)
            {
                subLogoff();
            }
            else
            {
                subRemoveSession();
            }

            // The redirect is absolute, built from the current request, so it works from any
            // module folder depth.
            Response.Redirect(fcnGetBaseURL() + "Modules/Login/frmLogin.aspx");
        }

        /// <summary>
        /// Lay ra Url cua ung dung.
        /// </summary>
        /// <returns></returns>
        public string fcnGetBaseURL()
        {
            string strProtocol = Request.ServerVariables["SERVER_PORT_SECURE"];
            if (strProtocol == null || strProtocol == "0")
                strProtocol = "http://";
            else
                strProtocol = "https://";

            string strServer_name = Request.Url.Host;
            string strServer_port = Request.ServerVariables["SERVER_PORT"];
            // Ports 80 and 443 are dropped whatever the protocol. A missing port variable is also
            // treated as the default port.
            if (strServer_port == null || strServer_port == "80" || strServer_port == "443")
                strServer_port = "";
            else
                strServer_port = ":" + strServer_port;

            string strApplication = Request.ApplicationPath;
            // A root application path "/" has length 1 and already ends the URL, so a slash is
            // added only after a virtual directory name.
            if (strApplication.Length > 1)
                strApplication = strApplication + "/";
            string url = strProtocol + strServer_name + strServer_port + strApplication;
            
            return url;
        }

        /// <summary>
        /// Xoa bien session.
        /// </summary>
        private void subRemoveSession()
        {
            // Only the login ID and menu cache are removed. The language and other session keys
            // stay for the login page.
            Session.Remove("gstrLoginID");
            Session.Remove("arr_citad_menu");
        }      

        protected void imbLanguage_Click(object sender, ImageClickEventArgs e)
        {
            try
            {
                if (Session["gstrLanguage"] != null && Application["isDBConnected"] != "0")
                {
                    string strLanguage = Session["gstrLanguage"].ToString();
                    // Only "en-US" switches to Vietnamese. Any other stored value switches to
                    // English. The icon always shows the language the next click would choose.
                    if (strLanguage == "en-US")
                    {
                        Session["gstrLanguage"] = "vi-VN";
                        imbLanguage.ImageUrl = "~/images/menu/gb.gif";  //thay icon                      
                    }
                    else  // vi
                    {
                        Session["gstrLanguage"] = "en-US";
                        imbLanguage.ImageUrl = "~/images/menu/vn.gif";  //thay icon                                                
                    }
                    // The choice is also stored in a cookie, and the redirect to the referring
                    // page reloads it under the new culture.
                    HttpCookie language = new HttpCookie("gstrLanguage", Session["gstrLanguage"].ToString());
                    Response.SetCookie(language);
                    Response.Redirect(Request.UrlReferrer.AbsoluteUri);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Master.subLogoff", ex.Message);
            }
        }

        /// <summary>
        /// Ghi thoi diem thoat.
        /// </summary>
        private void subLogoff()
        {
            // Created before the try block so that the catch block can check it for an open
            // transaction and roll it back.
            TBLUSER_LOGModule mdlUserLog = new TBLUSER_LOGModule();
            try
            {
                // With the database marked down, nothing is written.
                if (Application["isDBConnected"] != "0")
                {
                    string loginUser = (string)Session["gstrLoginID"];
                    long HDD_id = (long)Session["HDD_id"];
                    mdlUserLog.BeginTransaction();
                    TBLUSER_LOG logUser = new TBLUSER_LOG();
                    // The action time is a 14-digit local timestamp, for example 14:05:09 gives a
                    // string ending in "140509".
                    logUser.ACTION_TIME = DateTime.Now.ToString("yyyyMMddHHmmss");
                    logUser.USER_ID = loginUser;
                    logUser.HDD_ID = HDD_id;
                    mdlUserLog.Save(logUser);
                    // The login keys are cleared before the commit. The finally block clears them
                    // again, so they are removed whether or not the write succeeds.
                    subRemoveSession();
                    mdlUserLog.Commit();
                }
            }
            catch (Exception ex)
            {
                if (mdlUserLog.HaveTransaction())
                    mdlUserLog.Rollback();
                clsCommon.fcnWriteLogFile("Master.subLogoff", ex.Message);
            }
            finally
            {
                subRemoveSession();
            }
        }
    }
}
