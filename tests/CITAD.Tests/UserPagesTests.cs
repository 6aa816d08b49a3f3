using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Xunit;

namespace CITAD.Tests
{
    /// <summary>
    /// The user pages of 014 (CITAD.WEB.VB) as scripts/start-web.sh serves them, driven as Internet
    /// Explorer: a user that admin creates through Modules/TaoNguoiSuDung/UserDetail.aspx with
    /// "change the password at the next log-in" is sent by the log-in page to
    /// Modules/Login/frmChangePass.aspx, changes the password there and then logs in with it.
    /// </summary>
    public class UserPagesTests
    {
        private const string C_strUserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)";
        private const string C_strField = "ctl00$ContentPlaceHolder1$";
        private const string C_strLogin = "Modules/Login/frmLogin.aspx";
        private CookieContainer m_objCookies;
        private string m_strSite;

        [Fact]
        public void NewUserChangesThePasswordAtTheFirstLogIn()
        {
            m_strSite = StartSite();
            string strUser = "vb" + DateTime.Now.ToString("HHmmssfff");
            LogIn("admin", "citad123");
            string strPage = Send("Modules/TaoNguoiSuDung/UserDetail.aspx", null);
            Send("Modules/TaoNguoiSuDung/UserDetail.aspx", Form(strPage, C_strField + "txtFullName=NGUOI THU",
                C_strField + "txtUserID=" + strUser, C_strField + "txtPassWords=abc12345", C_strField + "txtReTypePassWords=abc12345",
                C_strField + "chkCHANGEPASSWORDATNEXTLOGIN=on", C_strField + "btnSave=x"));

            strPage = LogIn(strUser, "abc12345");
            Assert.Contains("value=\"" + strUser + "\"", strPage);
            strPage = Send("Modules/Login/frmChangePass.aspx", Form(strPage, "txtPasswords=abc12345", "txtNewPass=newpass99",
                "txtRetypeNewPass=newpass99", "btnSave=x"));
            Assert.Contains("Dbmsg22", strPage);

            Assert.Contains("Giao dịch đi", LogIn(strUser, "newpass99"));
        }

        /// <summary>Logs in with a new session; returns the page the log-in leads to.</summary>
        private string LogIn(string i_strUser, string i_strPassword)
        {
            m_objCookies = new CookieContainer();
            string strPage = Send(C_strLogin, null);
            return Send(C_strLogin, Form(strPage, "txtUserID=" + i_strUser, "txtPassword=" + i_strPassword, "hidMAC=CITAD-DEV", "btnLogin=x"));
        }

        /// <summary>
        /// The form of the page as the browser posts it back: its text and hidden inputs and checked
        /// boxes and radio buttons, then the given fields over them.
        /// </summary>
        private static string Form(string i_strPage, params string[] i_arrFields)
        {
            System.Collections.Specialized.NameValueCollection colFields = new System.Collections.Specialized.NameValueCollection();
            foreach (Match m in Regex.Matches(i_strPage, "<input([^>]*)>"))
            {
                string strName = Attr(m.Groups[1].Value, "name"), strType = (Attr(m.Groups[1].Value, "type") ?? "text").ToLower();
                if (strName == null || strType == "submit" || strType == "button" || strType == "image") continue;
                if ((strType == "checkbox" || strType == "radio") && !m.Groups[1].Value.Contains("checked")) continue;
                colFields[strName] = Attr(m.Groups[1].Value, "value") ?? "";
            }
            foreach (string strField in i_arrFields)
            {
                colFields[strField.Substring(0, strField.IndexOf('='))] = strField.Substring(strField.IndexOf('=') + 1);
            }
            StringBuilder sbBody = new StringBuilder();
            foreach (string strName in colFields.AllKeys)
            {
                sbBody.Append((sbBody.Length > 0 ? "&" : "") + Uri.EscapeDataString(strName) + "=" + Uri.EscapeDataString(colFields[strName]));
            }
            return sbBody.ToString();
        }

        private static string Attr(string i_strTag, string i_strName)
        {
            Match m = Regex.Match(i_strTag, "\\b" + i_strName + "=\"([^\"]*)\"");
            return m.Success ? WebUtility.HtmlDecode(m.Groups[1].Value) : null;
        }

        /// <summary>Gets the path, or posts the body to it; follows redirects; returns the page.</summary>
        private string Send(string i_strPath, string i_strBody)
        {
            HttpWebRequest objRequest = (HttpWebRequest)WebRequest.Create(m_strSite + i_strPath);
            objRequest.UserAgent = C_strUserAgent;
            objRequest.CookieContainer = m_objCookies;
            objRequest.Timeout = 300000;
            if (i_strBody != null)
            {
                byte[] bytBody = Encoding.UTF8.GetBytes(i_strBody);
                objRequest.Method = "POST";
                objRequest.ContentType = "application/x-www-form-urlencoded";
                using (Stream s = objRequest.GetRequestStream()) s.Write(bytBody, 0, bytBody.Length);
            }
            using (HttpWebResponse objResponse = (HttpWebResponse)objRequest.GetResponse())
            using (StreamReader r = new StreamReader(objResponse.GetResponseStream(), Encoding.UTF8))
            {
                return r.ReadToEnd();
            }
        }

        /// <summary>Runs scripts/start-web.sh (idempotent) and returns the address it prints.</summary>
        private static string StartSite()
        {
            string strRoot = Path.GetDirectoryName(typeof(UserPagesTests).Assembly.Location);
            while (!File.Exists(Path.Combine(strRoot, "scripts", "start-web.sh"))) strRoot = Path.GetDirectoryName(strRoot);
            ProcessStartInfo psi = new ProcessStartInfo("bash", "scripts/start-web.sh") { WorkingDirectory = strRoot, UseShellExecute = false, RedirectStandardOutput = true };
            using (Process p = Process.Start(psi))
            {
                string strOutput = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                Assert.Equal(0, p.ExitCode);
                return Regex.Match(strOutput, @"http://\S+/").Value;
            }
        }
    }
}
