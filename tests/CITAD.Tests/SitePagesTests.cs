using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Xunit;

namespace CITAD.Tests
{
    /// <summary>
    /// Every page of the site (the .aspx files under Modules/ and Popup/ of 013's site root) as
    /// scripts/start-web.sh serves it to the seeded user, driven as Internet Explorer.
    /// </summary>
    public class SitePagesTests
    {
        private const string C_strUserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)";
        private const string C_strGroupList = "Modules/TaoNhomNguoiSuDung/GroupList.aspx";
        private readonly CookieContainer m_objCookies = new CookieContainer();
        private string m_strSite;

        [Fact]
        public void EveryPageOpensForTheLoggedInUser()
        {
            string strRoot = Path.GetDirectoryName(typeof(SitePagesTests).Assembly.Location);
            while (!File.Exists(Path.Combine(strRoot, "scripts", "start-web.sh"))) strRoot = Path.GetDirectoryName(strRoot);
            m_strSite = StartSite(strRoot);
            string strWeb = Path.Combine(strRoot, "013_CITAD", "src", "Web");
            string strPage, strPath;
            Send("Modules/Login/frmLogin.aspx", null, out strPage);
            Send("Modules/Login/frmLogin.aspx", Form(strPage, "txtUserID=admin", "txtPassword=citad123", "hidMAC=CITAD-DEV", "btnLogin=x"), out strPage);

            List<string> lstFailed = new List<string>();
            foreach (string strFile in new[] { "Modules", "Popup" }.SelectMany(d => Directory.GetFiles(Path.Combine(strWeb, d), "*.aspx", SearchOption.AllDirectories)).OrderBy(f => f, StringComparer.Ordinal))
            {
                string strUrl = strFile.Substring(strWeb.Length + 1).Replace(Path.DirectorySeparatorChar, '/');
                if (strUrl.EndsWith("/frmLogin.aspx") || strUrl.EndsWith("/frmChangePass.aspx")) continue;
                try
                {
                    if (strUrl.EndsWith("/Group_RIGHT.aspx"))
                    {
                        // Opened from the group list for the group ticked there (Phân quyền).
                        Send(C_strGroupList, null, out strPage);
                        strPath = Send(C_strGroupList, Form(strPage, "ctl00$ContentPlaceHolder1$dgvGroup$ctl02$chkOne=on",
                            "__EVENTTARGET=ctl00$ContentPlaceHolder1$Menu1", "__EVENTARGUMENT=4"), out strPage);
                    }
                    else
                    {
                        // The report viewer needs its mode; it starts empty with "init".
                        strPath = Send(strUrl + (strUrl.EndsWith("/XemBaoCao.aspx") ? "?mode=init" : ""), null, out strPage);
                    }
                    if (strPath != "/" + strUrl || strPage.Contains("<title>Error ") || strPage.Contains("Server Error in"))
                    {
                        lstFailed.Add(strUrl + " -> " + strPath);
                    }
                }
                catch (WebException ex)
                {
                    lstFailed.Add(strUrl + " -> " + ex.Message);
                }
            }
            Assert.Empty(lstFailed);
        }

        /// <summary>
        /// The form of the page as the browser posts it back: its text and hidden inputs, checked
        /// boxes and radio buttons, the selected (or first) option of each list, then the given fields.
        /// </summary>
        private static string Form(string i_strPage, params string[] i_arrFields)
        {
            Dictionary<string, string> dicFields = new Dictionary<string, string>();
            foreach (Match m in Regex.Matches(i_strPage, "<input([^>]*)>"))
            {
                string strName = Attr(m.Groups[1].Value, "name"), strType = (Attr(m.Groups[1].Value, "type") ?? "text").ToLower();
                if (strName == null || strType == "submit" || strType == "button" || strType == "image") continue;
                if ((strType == "checkbox" || strType == "radio") && !m.Groups[1].Value.Contains("checked")) continue;
                dicFields[strName] = Attr(m.Groups[1].Value, "value") ?? "";
            }
            foreach (Match m in Regex.Matches(i_strPage, "<select[^>]*name=\"([^\"]*)\"[^>]*>(.*?)</select>", RegexOptions.Singleline))
            {
                Match o = Regex.Match(m.Groups[2].Value, "<option[^>]*selected[^>]*value=\"([^\"]*)\"");
                if (!o.Success) o = Regex.Match(m.Groups[2].Value, "<option[^>]*value=\"([^\"]*)\"");
                if (o.Success) dicFields[WebUtility.HtmlDecode(m.Groups[1].Value)] = WebUtility.HtmlDecode(o.Groups[1].Value);
            }
            foreach (string strField in i_arrFields)
            {
                dicFields[strField.Substring(0, strField.IndexOf('='))] = strField.Substring(strField.IndexOf('=') + 1);
            }
            return string.Join("&", dicFields.Select(f => Uri.EscapeDataString(f.Key) + "=" + Uri.EscapeDataString(f.Value)).ToArray());
        }

        private static string Attr(string i_strTag, string i_strName)
        {
            Match m = Regex.Match(i_strTag, "\\b" + i_strName + "=\"([^\"]*)\"");
            return m.Success ? WebUtility.HtmlDecode(m.Groups[1].Value) : null;
        }

        /// <summary>Gets the path, or posts the body to it; follows redirects; returns the path reached and its page.</summary>
        private string Send(string i_strPath, string i_strBody, out string o_strPage)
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
                o_strPage = r.ReadToEnd();
                return objResponse.StatusCode == HttpStatusCode.OK ? objResponse.ResponseUri.AbsolutePath : objResponse.StatusCode.ToString();
            }
        }

        /// <summary>Runs scripts/start-web.sh (idempotent) and returns the address it prints.</summary>
        private static string StartSite(string i_strRoot)
        {
            ProcessStartInfo psi = new ProcessStartInfo("bash", "scripts/start-web.sh") { WorkingDirectory = i_strRoot, UseShellExecute = false, RedirectStandardOutput = true };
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
