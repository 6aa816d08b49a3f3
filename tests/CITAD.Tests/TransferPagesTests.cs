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
    /// The transfer pages as scripts/start-web.sh serves them, driven as Internet Explorer: an
    /// outgoing transfer typed into Modules/TaoLenhChuyenTien/frmDetailOrg.aspx and saved lands in
    /// TBLTRANSACTIONMSG_ORG, and a cancel request for a sent transfer lands in TBLCANCEL_TRX.
    /// </summary>
    public class TransferPagesTests
    {
        private const string C_strUserAgent = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1; Trident/4.0)";
        private const string C_strField = "ctl00$ContentPlaceHolder1$";
        private const string C_strCancel = "Modules/TaoLenhHuyGiaoDich/DetailCancel.aspx";
        private readonly CookieContainer m_objCookies = new CookieContainer();
        private string m_strSite;

        [Fact]
        public void SavedTransferLandsInTheOutgoingTable()
        {
            m_strSite = StartSite();
            string strPage = Send("Modules/Login/frmLogin.aspx", null);
            Send("Modules/Login/frmLogin.aspx", Form(strPage, "txtUserID=admin", "txtPassword=citad123", "hidMAC=CITAD-DEV", "btnLogin=x"));
            string strRelationNo = (DateTime.Now.Ticks % 1000000000).ToString();
            strPage = Send("Modules/TaoLenhChuyenTien/frmDetailOrg.aspx", null);
            Send("Modules/TaoLenhChuyenTien/frmDetailOrg.aspx", Form(strPage, C_strField + "btnSave=x",
                C_strField + "txtRelation_No=" + strRelationNo, C_strField + "cboServ_Code=101001",
                C_strField + "txtRCI_Code=01301001", C_strField + "txtR_Indirect_Code=01301001", C_strField + "txtAmount=1234500",
                C_strField + "txtSD_Name=NGUYEN VAN A", C_strField + "txtSD_ACCNT=1234567", C_strField + "txtSD_ADDR=HA NOI",
                C_strField + "txtRV_Name=TRAN VAN B", C_strField + "txtRV_ACCNT=7654321", C_strField + "txtContent=THANH TOAN"));
            Assert.Contains("|" + strRelationNo + ":1234500:admin:101001|", DatabaseTests.Run(ListOutgoing));
        }

        /// <summary>
        /// A cancel request for a transfer sent today, typed into
        /// Modules/TaoLenhHuyGiaoDich/DetailCancel.aspx and saved, lands in TBLCANCEL_TRX as a
        /// low value cancel (the user's LC service covers the LF order).
        /// </summary>
        [Fact]
        public void CancelRequestForASentTransferLandsInTheCancelTable()
        {
            m_strSite = StartSite();
            string strPage = Send("Modules/Login/frmLogin.aspx", null);
            Send("Modules/Login/frmLogin.aspx", Form(strPage, "txtUserID=admin", "txtPassword=citad123", "hidMAC=CITAD-DEV", "btnLogin=x"));
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            Environment.SetEnvironmentVariable("CANCEL_TEST_ORG", strSerial);
            DatabaseTests.Run(SaveSentTransfer);
            strPage = Send(C_strCancel, null);
            strPage = Send(C_strCancel, Form(strPage, "__EVENTTARGET=" + C_strField + "txtRelation_No", C_strField + "txtRelation_No=HT" + strSerial));
            Send(C_strCancel, Form(strPage, C_strField + "btnSave=x", C_strField + "txtCancel_Reasion=HUY " + strSerial));
            Assert.Equal("101006:admin:HUY " + strSerial, DatabaseTests.Run(FindCancel));
        }

        private static void SaveSentTransfer()
        {
            string strSerial = Environment.GetEnvironmentVariable("CANCEL_TEST_ORG");
            string strDate = new clsDAL().fcnExecQuery("SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = 'GLOBAL_DATE'").Tables[0].Rows[0][0].ToString();
            TBLTRANSACTIONMSG_ORG objOrg = new TBLTRANSACTIONMSG_ORG("LFO4" + strSerial);
            objOrg.MSG_TYPE = "0200"; objOrg.TRX_TYPE = "101001"; objOrg.SERIAL_NO = strSerial; objOrg.TRX_DATE = strDate;
            objOrg.RELATION_NO = "HT" + strSerial; objOrg.O_CI_ID = 1202001; objOrg.R_CI_ID = 1301001; objOrg.O_INDIRECT_ID = 1202001;
            objOrg.R_INDIRECT_ID = 1301001; objOrg.AMOUNT = "1500000"; objOrg.CURRENCY = "VND"; objOrg.RESPONSE_CODE = "????";
            objOrg.SD_TIME = strDate + "100000"; objOrg.TRX_STATUS = "000000010000000"; objOrg.PROCESS = 9; objOrg.ORIG_ID = "admin";
            TBLTRANSACTIONMSG_ORGModule objModule = new TBLTRANSACTIONMSG_ORGModule();
            objModule.BeginTransaction();
            objModule.Save(objOrg);
            objModule.Commit();
        }

        private static void FindCancel()
        {
            string strResult = "";
            foreach (DataRow r in new clsDAL().fcnExecQuery("SELECT TRX_TYPE, ORIG_ID, CANCEL_REASON FROM TBLCANCEL_TRX WHERE SERIAL_NO_ORG = '"
                + Environment.GetEnvironmentVariable("CANCEL_TEST_ORG") + "'").Tables[0].Rows)
            {
                strResult += r["TRX_TYPE"] + ":" + r["ORIG_ID"] + ":" + r["CANCEL_REASON"];
            }
            AppDomain.CurrentDomain.SetData("result", strResult);
        }

        private static void ListOutgoing()
        {
            StringBuilder sbRows = new StringBuilder("|");
            foreach (DataRow r in new clsDAL().fcnExecQuery("SELECT RELATION_NO, AMOUNT, ORIG_ID, TRX_TYPE FROM TBLTRANSACTIONMSG_ORG").Tables[0].Rows)
            {
                sbRows.Append(r["RELATION_NO"] + ":" + r["AMOUNT"] + ":" + r["ORIG_ID"] + ":" + r["TRX_TYPE"] + "|");
            }
            AppDomain.CurrentDomain.SetData("result", sbRows.ToString());
        }

        /// <summary>
        /// The form of the page as the browser posts it back: its text and hidden inputs, checked
        /// boxes, the selected (or first) option of each list, then the given fields over them.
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
            string strRoot = Path.GetDirectoryName(typeof(TransferPagesTests).Assembly.Location);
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
