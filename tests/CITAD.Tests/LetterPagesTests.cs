using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using CITAD.Core.Domain;
using CITAD.Data;
using Xunit;

namespace CITAD.Tests
{
    /// <summary>
    /// The inquiry letter pages as scripts/start-web.sh serves them, driven as Internet Explorer: a
    /// letter about an outgoing transfer, typed into Modules/TaoLenhTraSoat/frmLetterMsgCreate.aspx
    /// and saved, lands in TBLLETTER_MSG waiting for approval.
    /// </summary>
    public class LetterPagesTests
    {
        private const string C_strUserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)";
        private const string C_strField = "ctl00$ContentPlaceHolder1$";
        private const string C_strPage = "Modules/TaoLenhTraSoat/frmLetterMsgCreate.aspx";
        private readonly CookieContainer m_objCookies = new CookieContainer();
        private string m_strSite;

        [Fact]
        public void SavedLetterLandsInTheLetterTable()
        {
            m_strSite = StartSite();
            string strPage = Send("Modules/Login/frmLogin.aspx", null);
            Send("Modules/Login/frmLogin.aspx", Form(strPage, "txtUserID=admin", "txtPassword=citad123", "hidMAC=CITAD-DEV", "btnLogin=x"));
            // The transfer asked about: sent by this bank on the working date the page shows.
            strPage = Send(C_strPage, null);
            string strDate = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtTrx_Date_Org\"[^>]*>").Value, "value");
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            Environment.SetEnvironmentVariable("LETTER_TEST_ORG", strSerial + "|" + strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2));
            DatabaseTests.Run(SaveOriginal);
            strPage = Send(C_strPage, Form(strPage, "__EVENTTARGET=" + C_strField + "txtRelation_No_Org", C_strField + "Flow=rdbSend",
                C_strField + "txtTrx_Date_Org=" + strDate, C_strField + "txtRelation_No_Org=LT" + strSerial));
            Send(C_strPage, Form(strPage, C_strField + "btnSave=x", C_strField + "txtLetter_Content=KIEM TRA LENH " + strSerial));
            Assert.Equal("3:admin:KIEM TRA LENH " + strSerial, DatabaseTests.Run(FindLetter));
        }

        private static void SaveOriginal()
        {
            string[] arrOrg = Environment.GetEnvironmentVariable("LETTER_TEST_ORG").Split('|');
            TBLTRANSACTIONMSG_ORG objOrg = new TBLTRANSACTIONMSG_ORG("LFO4" + arrOrg[0]);
            objOrg.MSG_TYPE = "0200"; objOrg.TRX_TYPE = "101001"; objOrg.SERIAL_NO = arrOrg[0]; objOrg.TRX_DATE = arrOrg[1];
            objOrg.RELATION_NO = "LT" + arrOrg[0]; objOrg.O_CI_ID = 1202001; objOrg.R_CI_ID = 1101014; objOrg.O_INDIRECT_ID = 1202001;
            objOrg.R_INDIRECT_ID = 1101014; objOrg.AMOUNT = "1500000"; objOrg.CURRENCY = "VND"; objOrg.RESPONSE_CODE = "0000";
            objOrg.SD_TIME = arrOrg[1] + "100000"; objOrg.TRX_STATUS = "000000010000000"; objOrg.PROCESS = 9;
            TBLTRANSACTIONMSG_ORGModule objModule = new TBLTRANSACTIONMSG_ORGModule();
            objModule.BeginTransaction();
            objModule.Save(objOrg);
            objModule.Commit();
        }

        private static void FindLetter()
        {
            string[] arrOrg = Environment.GetEnvironmentVariable("LETTER_TEST_ORG").Split('|');
            string strResult = "";
            foreach (TBLLETTER_MSG objLetter in new TBLLETTER_MSGModule().GetByQueryString("FROM TBLLETTER_MSG WHERE SERIAL_NO_ORG = '" + arrOrg[0] + "'"))
            {
                strResult += objLetter.PROCESS + ":" + objLetter.ORIG_ID + ":" + objLetter.LETTER_CONTENT;
            }
            AppDomain.CurrentDomain.SetData("result", strResult);
        }

        /// <summary>
        /// The form of the page as the browser posts it back: its inputs (checked boxes only), the
        /// selected (or first) option of each list, then the given fields over them.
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
            foreach (Match m in Regex.Matches(i_strPage, "<select[^>]*name=\"([^\"]*)\"[^>]*>(.*?)</select>", RegexOptions.Singleline))
            {
                Match o = Regex.Match(m.Groups[2].Value, "<option[^>]*selected[^>]*value=\"([^\"]*)\"");
                if (!o.Success) o = Regex.Match(m.Groups[2].Value, "<option[^>]*value=\"([^\"]*)\"");
                if (o.Success) colFields[WebUtility.HtmlDecode(m.Groups[1].Value)] = WebUtility.HtmlDecode(o.Groups[1].Value);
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
            string strRoot = Path.GetDirectoryName(typeof(LetterPagesTests).Assembly.Location);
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
