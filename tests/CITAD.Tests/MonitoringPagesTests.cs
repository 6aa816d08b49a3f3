using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using MySqlConnector;
using Xunit;

namespace CITAD.Tests
{
    /// <summary>
    /// The gateway monitoring pages (Modules/CIGATEWAY_Monitoring) on the site that
    /// scripts/start-web.sh starts, driven as Internet Explorer with the seeded user: an incoming
    /// transaction of the gateway database is chosen on frmExport.aspx and exported again.
    /// </summary>
    public class MonitoringPagesTests
    {
        private const string C_strUserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)";
        private const string C_strRelationNo = "MONEXP01";
        private const string C_strGateway = "Server=127.0.0.1;Port=3307;Database=CITADGW;User ID=citad;Password=citad";
        private readonly CookieContainer m_objCookies = new CookieContainer();

        [Fact]
        public void ExportMarksTheCheckedIncomingTransactionForANewResultFile()
        {
            string strSite = StartSite();
            string strDate = Scalar("Server=127.0.0.1;Port=3307;Database=CITAD;User ID=citad;Password=citad",
                "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = 'GLOBAL_DATE'");
            Exec("DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", strDate);
            Exec("INSERT INTO TBLTRANSACTIONMSG_GTW (TRX_DATE, TRX_TYPE, SERIAL_NO, O_CI_CODE, R_CI_CODE, AMOUNT, RELATION_NO, CHECK_CODE, TYPE_FLAG, CREATE_FILE_RESULT_FLAG)"
                + " VALUES (@d, '101001', '00009901', '01101014', '01202001', '150000', @r, '07', '0', '1')", strDate);
            try
            {
                string strPage = Send(strSite + "Modules/Login/frmLogin.aspx", null, null);
                Send(strSite + "Modules/Login/frmLogin.aspx", strPage, "txtUserID=admin&txtPassword=citad123&hidMAC=CITAD-DEV&btnLogin=x");
                strPage = Send(strSite + "Modules/CIGATEWAY_Monitoring/frmExport.aspx", null, null);

                // The row of the transaction: its check box, then its relation number as the link.
                Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOneInTrans)\"(?:(?!\\$chkOneInTrans).)*>" + C_strRelationNo + "<", RegexOptions.Singleline);
                Assert.True(m.Success, "the transaction is listed");
                strPage = Send(strSite + "Modules/CIGATEWAY_Monitoring/frmExport.aspx", strPage, Uri.EscapeDataString(m.Groups[1].Value)
                    + "=on&__EVENTTARGET=" + Uri.EscapeDataString("ctl00$ContentPlaceHolder1$Menu1") + "&__EVENTARGUMENT=2");

                Assert.Contains("GTW_EXP01", strPage);
                Assert.Equal("05|0", Scalar(C_strGateway, "SELECT CHECK_CODE || '|' || CREATE_FILE_RESULT_FLAG FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", strDate));
            }
            finally
            {
                Exec("DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", strDate);
            }
        }

        /// <summary>
        /// Gets the address, or posts the form of the given page back as the browser does (its
        /// hidden and text fields and checked radio buttons) with the given fields.
        /// </summary>
        private string Send(string i_strUrl, string i_strPage, string i_strFields)
        {
            HttpWebRequest objRequest = (HttpWebRequest)WebRequest.Create(i_strUrl);
            objRequest.UserAgent = C_strUserAgent;
            objRequest.CookieContainer = m_objCookies;
            objRequest.Timeout = 300000;
            if (i_strFields != null)
            {
                NameValueCollection colFields = new NameValueCollection();
                foreach (Match m in Regex.Matches(i_strPage, "<input (?=[^>]*type=\"(?:hidden|text|radio)\")(?![^>]*disabled)[^>]*>"))
                {
                    if (m.Value.Contains("type=\"radio\"") && !m.Value.Contains("checked")) continue;
                    colFields[WebUtility.HtmlDecode(Regex.Match(m.Value, "name=\"([^\"]*)\"").Groups[1].Value)]
                        = WebUtility.HtmlDecode(Regex.Match(m.Value, "value=\"([^\"]*)\"").Groups[1].Value);
                }
                foreach (string strPair in i_strFields.Split('&'))
                    colFields[Uri.UnescapeDataString(strPair.Split('=')[0])] = Uri.UnescapeDataString(strPair.Substring(strPair.IndexOf('=') + 1));
                StringBuilder sbBody = new StringBuilder();
                foreach (string strName in colFields.AllKeys)
                    sbBody.Append((sbBody.Length > 0 ? "&" : "") + Uri.EscapeDataString(strName) + "=" + Uri.EscapeDataString(colFields[strName]));
                byte[] bytBody = Encoding.UTF8.GetBytes(sbBody.ToString());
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

        private static void Exec(string i_strSQL, string i_strDate)
        {
            using (MySqlConnection con = new MySqlConnection(C_strGateway))
            using (MySqlCommand cmd = new MySqlCommand(i_strSQL, con))
            {
                cmd.Parameters.AddWithValue("@r", C_strRelationNo);
                cmd.Parameters.AddWithValue("@d", i_strDate);
                con.Open();
                cmd.ExecuteNonQuery();
            }
        }

        private static string Scalar(string i_strConnection, string i_strSQL, string i_strDate = "")
        {
            using (MySqlConnection con = new MySqlConnection(i_strConnection))
            using (MySqlCommand cmd = new MySqlCommand(i_strSQL, con))
            {
                cmd.Parameters.AddWithValue("@r", C_strRelationNo);
                cmd.Parameters.AddWithValue("@d", i_strDate);
                con.Open();
                return Convert.ToString(cmd.ExecuteScalar());
            }
        }

        /// <summary>Runs scripts/start-web.sh (idempotent) and returns the address it prints.</summary>
        private static string StartSite()
        {
            string strRoot = Path.GetDirectoryName(typeof(MonitoringPagesTests).Assembly.Location);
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
