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
    /// The site as scripts/start-web.sh starts it (nginx, mono's FastCGI server, the database
    /// stand-in with its seed: user admin / citad123, PC CITAD-DEV), driven as Internet Explorer,
    /// the one browser the master admits.
    /// </summary>
    public class SiteStartTests
    {
        private const string C_strUserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)";
        private const string C_strLoginPath = "/Modules/Login/frmLogin.aspx";
        private static readonly string Site = StartSite();
        private readonly CookieContainer m_objCookies = new CookieContainer();

        [Fact]
        public void LogInOpensTheDashboardWithTheMenuOfTheUser()
        {
            string strPage = LogIn("admin", "citad123");
            Assert.Contains("Giao dịch đi", strPage);
            Assert.Contains("Quan tri(ORACLE)", strPage);
            // Menu entries of TBLMENU_LIST that the user's group opens, under their parents.
            Assert.Contains("Giao dich", strPage);
            Assert.Contains("Tao lenh chuyen tien", strPage);
            Assert.Contains("Modules/TaoLenhChuyenTien/frmOrg.aspx", strPage);
        }

        [Fact]
        public void WrongPasswordIsRefused()
        {
            string strPage = LogIn("admin", "wrong");
            Assert.Contains("Tên đăng nhập hoặc mật khẩu không đúng.", strPage);
            // Still without a session: the dashboard sends the browser back to the log-in page.
            Assert.EndsWith(C_strLoginPath, Send("Default.aspx", null, null));
        }

        [Fact]
        public void LogOutReturnsToTheLogInPage()
        {
            string strPage = LogIn("admin", "citad123");
            Assert.EndsWith(C_strLoginPath, Send("Default.aspx", strPage, "__EVENTTARGET=" + Uri.EscapeDataString("ctl00$lbtLogout") + "&__EVENTARGUMENT="));
            Assert.EndsWith(C_strLoginPath, Send("Default.aspx", null, null));
        }

        /// <summary>Opens the site, which sends a new session to the log-in page, and posts it.</summary>
        private string LogIn(string i_strUser, string i_strPassword)
        {
            string strPage;
            Assert.EndsWith(C_strLoginPath, Send("", null, null, out strPage));
            Send("Modules/Login/frmLogin.aspx", strPage, "txtUserID=" + Uri.EscapeDataString(i_strUser)
                + "&txtPassword=" + Uri.EscapeDataString(i_strPassword) + "&hidMAC=CITAD-DEV&btnLogin=x", out strPage);
            return strPage;
        }

        private string Send(string i_strPath, string i_strPage, string i_strFields)
        {
            string strPage;
            return Send(i_strPath, i_strPage, i_strFields, out strPage);
        }

        /// <summary>
        /// Gets the path, or, with fields, posts the form of the given page back with its hidden
        /// state and those fields; follows redirects. Returns the path reached and its page.
        /// </summary>
        private string Send(string i_strPath, string i_strPage, string i_strFields, out string o_strPage)
        {
            HttpWebRequest objRequest = (HttpWebRequest)WebRequest.Create(Site + i_strPath);
            objRequest.UserAgent = C_strUserAgent;
            objRequest.CookieContainer = m_objCookies;
            objRequest.Timeout = 300000;
            if (i_strFields != null)
            {
                StringBuilder sbBody = new StringBuilder(i_strFields);
                foreach (string strName in new[] { "__VIEWSTATE", "__EVENTVALIDATION" })
                {
                    Match m = Regex.Match(i_strPage, "name=\"" + strName + "\"[^>]*value=\"([^\"]*)\"");
                    if (m.Success) sbBody.Append("&" + strName + "=" + Uri.EscapeDataString(WebUtility.HtmlDecode(m.Groups[1].Value)));
                }
                byte[] bytBody = Encoding.UTF8.GetBytes(sbBody.ToString());
                objRequest.Method = "POST";
                objRequest.ContentType = "application/x-www-form-urlencoded";
                using (Stream s = objRequest.GetRequestStream()) s.Write(bytBody, 0, bytBody.Length);
            }
            using (HttpWebResponse objResponse = (HttpWebResponse)objRequest.GetResponse())
            using (StreamReader r = new StreamReader(objResponse.GetResponseStream(), Encoding.UTF8))
            {
                o_strPage = r.ReadToEnd();
                return objResponse.ResponseUri.AbsolutePath;
            }
        }

        /// <summary>Runs scripts/start-web.sh (idempotent) and returns the address it prints.</summary>
        private static string StartSite()
        {
            string strRoot = Path.GetDirectoryName(typeof(SiteStartTests).Assembly.Location);
            while (!File.Exists(Path.Combine(strRoot, "scripts", "start-web.sh"))) strRoot = Path.GetDirectoryName(strRoot);
            ProcessStartInfo psi = new ProcessStartInfo("bash", "scripts/start-web.sh")
            {
                WorkingDirectory = strRoot,
                UseShellExecute = false,
                RedirectStandardOutput = true
            };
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
