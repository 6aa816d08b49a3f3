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
    /// The bank code table of the site (Modules/BangMaNganHang) as scripts/start-web.sh serves it,
    /// driven as Internet Explorer: a bank that admin saves through frmBankDetail.aspx is found by
    /// the search of frmCIList.aspx and is gone once it is deleted there.
    /// </summary>
    public class SettingsPagesTests
    {
        private const string C_strUserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)";
        private const string C_strField = "ctl00$ContentPlaceHolder1$";
        private const string C_strLogin = "Modules/Login/frmLogin.aspx";
        private const string C_strList = "Modules/BangMaNganHang/frmCIList.aspx";
        private const string C_strDetail = "Modules/BangMaNganHang/frmBankDetail.aspx";
        private CookieContainer m_objCookies;
        private string m_strSite;

        [Fact]
        public void BankSavedThroughTheDetailPageIsListedAndDeleted()
        {
            m_strSite = StartSite();
            string strID = "9" + DateTime.Now.ToString("HHmmssf");
            LogIn("admin", "citad123");

            // The menu items of these pages post back by their index (Mono): Ghi is 0, Tìm kiếm 4.
            string strPage = Send(C_strDetail, null);
            strPage = Send(C_strDetail, Form(strPage, C_strField + "txtCi_ID=" + strID, C_strField + "txtCi_Code=" + strID,
                C_strField + "txtBank_Name=NGAN HANG THU " + strID, C_strField + "txtBRANCH_NAME=HOI SO",
                "__EVENTTARGET=" + C_strField + "Menu1", "__EVENTARGUMENT=0"));
            Assert.Contains("IGB00R7", strPage);

            strPage = Query(strID);
            Assert.Contains("NGAN HANG THU " + strID, strPage);

            Send(C_strList, Form(strPage, C_strField + "grvCIList$ctl02$chkOne=on", C_strField + "btnOKDelete=x"));
            Assert.DoesNotContain("NGAN HANG THU " + strID, Query(strID));
        }

        /// <summary>The bank list searched for the code.</summary>
        private string Query(string i_strCode)
        {
            string strPage = Send(C_strList, null);
            return Send(C_strList, Form(strPage, C_strField + "txtCICode=" + i_strCode,
                "__EVENTTARGET=" + C_strField + "Menu1", "__EVENTARGUMENT=4"));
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
            string strRoot = Path.GetDirectoryName(typeof(SettingsPagesTests).Assembly.Location);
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
