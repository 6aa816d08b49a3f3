using System.Net;
using System.Text.RegularExpressions;
using Xunit;
using static CITAD.Tests.SiteClient;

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
            Exec(CitadDb, "INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, SERIAL_NO, TRX_DATE, O_CI_ID, R_CI_ID, CURRENCY, AMOUNT, SD_ACCNT, RV_ACCNT, E_SIGN)"
                + " VALUES (@k, 'DBG00001', '20260101', 1202001, 1301001, 'VND', '150000', '1234567', '7654321', @s)", "@k", MsgKey, "@s", sign + "20260101120000" + CertSerial);
            Exec(CitadDb, "INSERT INTO TBLCERT_INFO (SERIAL_NUMBER, APPROVER_ID, CONTENTS) VALUES (@c, 'admin', 'CERT-CONTENT')", "@c", CertSerial);
            try
            {
                SiteClient web = new SiteClient(url);
                string page = web.Send("Check.aspx", null);
                string answer = web.Send("Check.aspx", Form(page, "txtSERIAL_NO=DBG00001", "txtTRX_DATE=20260101", "txtO_CI_CODE=01202001", "btnCheck=Kiểm tra"));

                Assert.Equal(sign, Field(answer, "txtE_SIGN"));
                // The fields of the seeded TBLESIGN_CONTENT_FORMAT of 101001 (LF).
                Assert.Equal("20260101DBG000010120200101301001VND0000000000000015000000" + "1234567".PadRight(25) + "7654321".PadRight(25),
                    Field(answer, "txtESIGN_MESSAGE"));
                Assert.Equal(CertSerial, Field(answer, "txtSERIAL_NUMBER"));
                Assert.Equal("CERT-CONTENT", Field(answer, "txtCERT_CONTENT"));
            }
            finally
            {
                Clean();
            }
        }

        private static void Clean()
        {
            Exec(CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = @k", "@k", MsgKey);
            Exec(CitadDb, "DELETE FROM TBLCERT_INFO WHERE SERIAL_NUMBER = @c", "@c", CertSerial);
        }

        /// <summary>The text of a text box or text area of the page, as the browser gets it.</summary>
        private static string Field(string html, string id)
        {
            Match m = Regex.Match(html, "<textarea[^>]* id=\"" + id + "\">\\r?\\n?([^<]*)</textarea>|<input[^>]* value=\"([^\"]*)\"[^>]* id=\"" + id + "\"");
            Assert.True(m.Success, id + " not on the page: " + html);
            return WebUtility.HtmlDecode(m.Groups[1].Success ? m.Groups[1].Value : m.Groups[2].Value);
        }

        /// <summary>Starts the debug site (scripts/start-debug.sh) and returns the address it prints last.</summary>
        private static string Start()
        {
            string[] lines = Script("scripts/start-debug.sh --no-build").Trim().Split('\n');
            return lines[lines.Length - 1].Trim();
        }
    }
}
