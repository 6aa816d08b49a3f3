using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using CITAD.Core.Domain;
using CITAD.Data;
using MySqlConnector;
using Xunit;

namespace CITAD.Tests
{
    /// <summary>
    /// The browser of the site tests: the site as scripts/start-web.sh starts it (once a process;
    /// nginx, mono's FastCGI server, the database stand-in with its seed: user admin / citad123,
    /// PC CITAD-DEV), driven as Internet Explorer, the one browser the master admits, with the
    /// cookies (the session) of this instance; and the database the pages write to.
    /// </summary>
    internal class SiteClient
    {
        internal const string UserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)";
        internal const string Field = "ctl00$ContentPlaceHolder1$";
        internal const string LoginPath = "Modules/Login/frmLogin.aspx";
        internal const string CitadDb = "Server=127.0.0.1;Port=3307;Database=CITAD;User ID=citad;Password=citad";
        internal const string GatewayDb = "Server=127.0.0.1;Port=3307;Database=CITADGW;User ID=citad;Password=citad";
        private static readonly Lazy<string> s_strSite = new Lazy<string>(() => Regex.Match(Script("scripts/start-web.sh"), @"http://\S+/").Value);
        private readonly CookieContainer m_objCookies = new CookieContainer();
        private readonly string m_strSite;

        /// <summary>A new session on the site of scripts/start-web.sh.</summary>
        internal SiteClient() : this(s_strSite.Value) { }

        /// <summary>A new session on the site at the given address.</summary>
        internal SiteClient(string i_strSite)
        {
            m_strSite = i_strSite;
        }

        /// <summary>The checkout: the folder that holds scripts/.</summary>
        internal static string Root
        {
            get
            {
                string strRoot = Path.GetDirectoryName(typeof(SiteClient).Assembly.Location);
                while (!File.Exists(Path.Combine(strRoot, "scripts", "start-web.sh"))) strRoot = Path.GetDirectoryName(strRoot);
                return strRoot;
            }
        }

        /// <summary>Runs a script of scripts/ (with its arguments) in the checkout; returns what it prints.</summary>
        internal static string Script(string i_strCommand)
        {
            ProcessStartInfo psi = new ProcessStartInfo("bash", i_strCommand) { WorkingDirectory = Root, UseShellExecute = false, RedirectStandardOutput = true };
            using (Process p = Process.Start(psi))
            {
                string strOutput = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                Assert.Equal(0, p.ExitCode);
                return strOutput;
            }
        }

        /// <summary>Opens the site, which sends a new session to the log-in page, and logs in there; returns the page the log-in leads to.</summary>
        internal string LogIn(string i_strUser, string i_strPassword)
        {
            string strPage;
            Assert.EndsWith(LoginPath, Send("", null, out strPage));
            return Send(LoginPath, Form(strPage, "txtUserID=" + i_strUser, "txtPassword=" + i_strPassword, "hidMAC=CITAD-DEV", "btnLogin=x"));
        }

        /// <summary>Gets the path, or posts the body to it; follows redirects; returns the page.</summary>
        internal string Send(string i_strPath, string i_strBody)
        {
            string strPage;
            Send(i_strPath, i_strBody, out strPage);
            return strPage;
        }

        /// <summary>Gets the path, or posts the body to it; follows redirects; returns the path reached (or the status, if not OK) and its page.</summary>
        internal string Send(string i_strPath, string i_strBody, out string o_strPage)
        {
            HttpWebRequest objRequest = (HttpWebRequest)WebRequest.Create(m_strSite + i_strPath);
            objRequest.UserAgent = UserAgent;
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

        /// <summary>
        /// The form of the page as the browser posts it back: its text and hidden inputs, checked
        /// boxes and radio buttons, the selected (or first) option of each list, then the given fields over them.
        /// </summary>
        internal static string Form(string i_strPage, params string[] i_arrFields)
        {
            NameValueCollection colFields = new NameValueCollection();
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

        /// <summary>The value of the attribute in the tag, decoded; null if the tag has none.</summary>
        internal static string Attr(string i_strTag, string i_strName)
        {
            Match m = Regex.Match(i_strTag, "\\b" + i_strName + "=\"([^\"]*)\"");
            return m.Success ? WebUtility.HtmlDecode(m.Groups[1].Value) : null;
        }

        /// <summary>Runs the statement on the database with the parameters given as name, value, name, value ...</summary>
        internal static void Exec(string i_strConnection, string i_strSQL, params string[] i_arrNameValue)
        {
            using (MySqlConnection con = new MySqlConnection(i_strConnection))
            using (MySqlCommand cmd = Command(con, i_strSQL, i_arrNameValue))
            {
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>The first value the query returns, as text, with the parameters given as name, value ...</summary>
        internal static string Scalar(string i_strConnection, string i_strSQL, params string[] i_arrNameValue)
        {
            using (MySqlConnection con = new MySqlConnection(i_strConnection))
            using (MySqlCommand cmd = Command(con, i_strSQL, i_arrNameValue))
            {
                return Convert.ToString(cmd.ExecuteScalar());
            }
        }

        private static MySqlCommand Command(MySqlConnection i_con, string i_strSQL, string[] i_arrNameValue)
        {
            MySqlCommand cmd = new MySqlCommand(i_strSQL, i_con);
            for (int i = 0; i < i_arrNameValue.Length; i += 2) cmd.Parameters.AddWithValue(i_arrNameValue[i], i_arrNameValue[i + 1]);
            i_con.Open();
            return cmd;
        }

        /// <summary>The working date of the system (yyyyMMdd).</summary>
        internal static string GlobalDate()
        {
            return Scalar(CitadDb, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = 'GLOBAL_DATE'");
        }

        /// <summary>
        /// Saves, as the gateway writes them, an incoming debit order of 1,000 VND (key PAI4PAD + id,
        /// relation number PAD + id, serial number i_strSerial + "01") from 1301001 to this bank, and
        /// this bank's accepted reply to it waiting for approval (key LAO4PAD + id, serial number
        /// i_strSerial + "02").
        /// </summary>
        internal static void SaveDebitOrderWithReply(string i_strId, string i_strSerial)
        {
            Exec(CitadDb, "INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, MSG_TYPE, TRX_TYPE, SERIAL_NO, TRX_DATE, RELATION_NO, O_CI_ID, R_CI_ID, O_INDIRECT_ID, R_INDIRECT_ID, AMOUNT, CURRENCY, AUTHORIZED, TRX_STATUS, PROCESS) "
                + "VALUES (@k, '0200', '105001', @s, @d, @r, 1301001, 1202001, 1301001, 1202001, '1000', 'VND', '1', '000000000000000', 9)",
                "@k", "PAI4PAD" + i_strId, "@s", i_strSerial + "01", "@d", GlobalDate(), "@r", "PAD" + i_strId);
            Exec(CitadDb, "INSERT INTO TBLPRE_AUTH_DEBITX (MSG_KEY, MSG_TYPE, TRX_TYPE, SERIAL_NO, TRX_DATE, O_CI_ID, R_CI_ID, O_CI_ID_ORG, SERIAL_NO_ORG, TRX_DATE_ORG, TRX_STATUS, PROCESS, MAC) "
                + "VALUES (@k, '0200', '105003', @s, @d, 1202001, 1301001, 1301001, @o, @d, '000000000000000', 3, 'M')",
                "@k", "LAO4PAD" + i_strId, "@s", i_strSerial + "02", "@d", GlobalDate(), "@o", i_strSerial + "01");
        }

        /// <summary>Deletes what SaveDebitOrderWithReply saved under the id.</summary>
        internal static void DeleteDebitOrderWithReply(string i_strId)
        {
            Exec(CitadDb, "DELETE FROM TBLPRE_AUTH_DEBITX WHERE MSG_KEY = @k", "@k", "LAO4PAD" + i_strId);
            Exec(CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = @k", "@k", "PAI4PAD" + i_strId);
        }

        /// <summary>
        /// Saves through 009's module (DatabaseTests.Run) an outgoing transfer of 1,500,000 VND that
        /// this bank (1202001) sent on the date to the bank given, with key LFO4 + serial number.
        /// </summary>
        internal static void SaveSentTransfer(string i_strSerial, string i_strDate, string i_strRelationNo, int i_intRCiId, string i_strResponseCode, string i_strOrigId)
        {
            DatabaseTests.Run(new SentTransfer
            {
                Serial = i_strSerial, Date = i_strDate, RelationNo = i_strRelationNo,
                RCiId = i_intRCiId, ResponseCode = i_strResponseCode, OrigId = i_strOrigId
            }.Save);
        }

        /// <summary>The transfer SaveSentTransfer saves, carried into the domain of DatabaseTests.Run.</summary>
        [Serializable]
        private class SentTransfer
        {
            public string Serial, Date, RelationNo, ResponseCode, OrigId;
            public int RCiId;

            public void Save()
            {
                TBLTRANSACTIONMSG_ORG objOrg = new TBLTRANSACTIONMSG_ORG("LFO4" + Serial);
                objOrg.MSG_TYPE = "0200"; objOrg.TRX_TYPE = "101001"; objOrg.SERIAL_NO = Serial; objOrg.TRX_DATE = Date;
                objOrg.RELATION_NO = RelationNo; objOrg.O_CI_ID = 1202001; objOrg.R_CI_ID = RCiId; objOrg.O_INDIRECT_ID = 1202001;
                objOrg.R_INDIRECT_ID = RCiId; objOrg.AMOUNT = "1500000"; objOrg.CURRENCY = "VND"; objOrg.RESPONSE_CODE = ResponseCode;
                objOrg.SD_TIME = Date + "100000"; objOrg.TRX_STATUS = "000000010000000"; objOrg.PROCESS = 9;
                if (OrigId != null) objOrg.ORIG_ID = OrigId;
                TBLTRANSACTIONMSG_ORGModule objModule = new TBLTRANSACTIONMSG_ORGModule();
                objModule.BeginTransaction();
                objModule.Save(objOrg);
                objModule.Commit();
            }
        }
    }
}
