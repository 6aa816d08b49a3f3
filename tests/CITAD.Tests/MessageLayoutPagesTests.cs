using System;
using System.Text.RegularExpressions;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The seeded message layouts and gateway names as the site's pages use them, driven as
    /// Internet Explorer: a cancel request approved in Modules/KiemSoatLenhHuyGiaoDich/AppCancel.aspx
    /// is queued with its content, and the gateway monitoring page names a file's status.
    /// </summary>
    public class MessageLayoutPagesTests
    {
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void ApprovedCancelRequestIsQueuedWithItsContent()
        {
            const string C_strCancel = "Modules/TaoLenhHuyGiaoDich/DetailCancel.aspx", C_strApprove = "Modules/KiemSoatLenhHuyGiaoDich/AppCancel.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            SaveSentTransfer(strSerial, GlobalDate(), "HQ" + strSerial, 1301001, "????", "admin");
            string strPage = m_objSite.Send(C_strCancel, null);
            strPage = m_objSite.Send(C_strCancel, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No", Field + "txtRelation_No=HQ" + strSerial));
            m_objSite.Send(C_strCancel, Form(strPage, Field + "btnSave=x", Field + "txtCancel_Reasion=HUY " + strSerial));
            strPage = m_objSite.Send(C_strApprove, null);
            strPage = m_objSite.Send(C_strApprove, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=3", Field + "txtRelation_No=HQ" + strSerial));
            m_objSite.Send(C_strApprove, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=1", Regex.Match(strPage, "name=\"([^\"]*chkOne)\"").Groups[1].Value + "=on"));
            // The head, then the receiver, the order cancelled (type, date, sender, serial number,
            // currency, amount in minor units) and the reason.
            string strContent = Scalar(CitadDb, "SELECT Q.MSG_CONTENT FROM TBLMESSAGE_QUEUE Q, TBLCANCEL_TRX C WHERE Q.MSG_KEY = C.MSG_KEY AND C.SERIAL_NO_ORG = @s", "@s", strSerial);
            Assert.StartsWith("IBPS0200101006", strContent);
            // Sent by no gateway here: it leaves the queue, so that the gateway's tests find only their own.
            Exec(CitadDb, "DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY IN (SELECT MSG_KEY FROM TBLCANCEL_TRX WHERE SERIAL_NO_ORG = @s)", "@s", strSerial);
            Assert.Contains("01301001    1301001 101001" + GlobalDate() + "1202001 " + strSerial + "VND" + "150000000".PadLeft(22, '0') + "HUY " + strSerial, strContent);
        }

        [Fact]
        public void GatewayMonitoringNamesTheFileStatus()
        {
            Exec(GatewayDb, "DELETE FROM TBLFILES_GTW WHERE FILE_NAME = 'CIOCS_NAMES'");
            Exec(GatewayDb, "INSERT INTO TBLFILES_GTW (FILE_NAME, FILE_TYPE, FILE_STATUS, TRX_DATE, TRX_CNT, SUCC_CNT, ERR_CNT, ProcessingTime) VALUES ('CIOCS_NAMES', '01', '04', @d, 2, 1, 1, @d || '080000')", "@d", GlobalDate());
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send("Modules/CIGATEWAY_Monitoring/frmCIGateWayProc.aspx", null);
                Assert.Matches("CIOCS_NAMES(?:(?!</tr>).)*Co ban ghi loi", Regex.Replace(strPage, "\\s+", " "));
            }
            finally
            {
                Exec(GatewayDb, "DELETE FROM TBLFILES_GTW WHERE FILE_NAME = 'CIOCS_NAMES'");
            }
        }
    }
}
