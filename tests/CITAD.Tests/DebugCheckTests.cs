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
    /// The debug page 010 (Check.aspx) on its own site, started by scripts/start-debug.sh: a
    /// transaction's serial number, date and bank code bring up its stored signature, the content
    /// that was signed and the signer's certificate.
    /// </summary>
    public class DebugCheckTests
    {
        private const string MsgKey = "LF20260101DBGCHK01";
        private const string CertSerial = "DBGCERT1";

        [Fact]
        public void CheckShowsTheStoredSignatureAndSignedContent()
        {
            string url = Start();
            string sign = new string('S', 171) + "=";
            Clean();
            Exec("INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, SERIAL_NO, TRX_DATE, O_CI_ID, AMOUNT, E_SIGN) VALUES (@k, 'DBG00001', '20260101', 1202001, '150000', @s)",
                "@k", MsgKey, "@s", sign + "20260101120000" + CertSerial);
            Exec("INSERT INTO TBLCERT_INFO (SERIAL_NUMBER, APPROVER_ID, CONTENTS) VALUES (@c, 'admin', 'CERT-CONTENT')", "@c", CertSerial);
            Exec("INSERT INTO TBLESIGN_CONTENT_FORMAT (TRX_TYPE, FIELD_CODE, FIELD_INDEX, FIELD_LEN, FIELD_TYPE, TABLE_NAME) VALUES"
                + " ('101001', 'SERIAL_NO', 1, 10, 'C', @t), ('101001', 'AMOUNT', 2, 12, 'N', @t)", "@t", "TBLTRANSACTIONMSG_ORG");
            try
            {
                using (WebClient web = new WebClient { Encoding = Encoding.UTF8 })
                {
                    string page = web.DownloadString(url + "Check.aspx");
                    NameValueCollection form = new NameValueCollection();
                    foreach (Match m in Regex.Matches(page, "<input type=\"hidden\" name=\"(__\\w+)\" id=\"\\w+\" value=\"([^\"]*)\""))
                        form[m.Groups[1].Value] = WebUtility.HtmlDecode(m.Groups[2].Value);
                    form["txtSERIAL_NO"] = "DBG00001";
                    form["txtTRX_DATE"] = "20260101";
                    form["txtO_CI_CODE"] = "01202001";
                    form["btnCheck"] = "Kiểm tra";
                    string answer = Encoding.UTF8.GetString(web.UploadValues(url + "Check.aspx", form));

                    Assert.Equal(sign, Field(answer, "txtE_SIGN"));
                    Assert.Equal("DBG00001  000015000000", Field(answer, "txtESIGN_MESSAGE"));
                    Assert.Equal(CertSerial, Field(answer, "txtSERIAL_NUMBER"));
                    Assert.Equal("CERT-CONTENT", Field(answer, "txtCERT_CONTENT"));
                }
            }
            finally
            {
                Clean();
            }
        }

        private static void Clean()
        {
            Exec("DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = @k", "@k", MsgKey);
            Exec("DELETE FROM TBLCERT_INFO WHERE SERIAL_NUMBER = @c", "@c", CertSerial);
            Exec("DELETE FROM TBLESIGN_CONTENT_FORMAT WHERE TRX_TYPE = '101001' AND TABLE_NAME = @t", "@t", "TBLTRANSACTIONMSG_ORG");
        }

        /// <summary>The text of a text box or text area of the page, as the browser gets it.</summary>
        private static string Field(string html, string id)
        {
            Match m = Regex.Match(html, "<textarea[^>]* id=\"" + id + "\">\\r?\\n?([^<]*)</textarea>|<input[^>]* value=\"([^\"]*)\"[^>]* id=\"" + id + "\"");
            Assert.True(m.Success, id + " not on the page: " + html);
            return WebUtility.HtmlDecode(m.Groups[1].Success ? m.Groups[1].Value : m.Groups[2].Value);
        }

        private static string Start()
        {
            string root = Path.GetDirectoryName(typeof(DebugCheckTests).Assembly.Location);
            while (!File.Exists(Path.Combine(root, "scripts", "start-debug.sh"))) root = Path.GetDirectoryName(root);
            ProcessStartInfo psi = new ProcessStartInfo("bash", "scripts/start-debug.sh --no-build")
            { WorkingDirectory = root, UseShellExecute = false, RedirectStandardOutput = true };
            using (Process p = Process.Start(psi))
            {
                string output = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                Assert.Equal(0, p.ExitCode);
                return output.Trim().Split('\n')[output.Trim().Split('\n').Length - 1].Trim();
            }
        }

        private static void Exec(string sql, params string[] nameValue)
        {
            using (MySqlConnection con = new MySqlConnection("Server=127.0.0.1;Port=3307;Database=CITAD;User ID=citad;Password=citad"))
            using (MySqlCommand cmd = new MySqlCommand(sql, con))
            {
                for (int i = 0; i < nameValue.Length; i += 2) cmd.Parameters.AddWithValue(nameValue[i], nameValue[i + 1]);
                con.Open();
                cmd.ExecuteNonQuery();
            }
        }
    }
}
