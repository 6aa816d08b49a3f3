using System.Text.RegularExpressions;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The gateway monitoring pages (Modules/CIGATEWAY_Monitoring) on the site that
    /// scripts/start-web.sh starts, driven as Internet Explorer with the seeded user: an incoming
    /// transaction of the gateway database is chosen on frmExport.aspx and exported again.
    /// </summary>
    public class MonitoringPagesTests
    {
        private const string C_strRelationNo = "MONEXP01";
        private const string C_strExport = "Modules/CIGATEWAY_Monitoring/frmExport.aspx";
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void ExportMarksTheCheckedIncomingTransactionForANewResultFile()
        {
            string strDate = GlobalDate();
            Exec(GatewayDb, "DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", "@r", C_strRelationNo);
            Exec(GatewayDb, "INSERT INTO TBLTRANSACTIONMSG_GTW (TRX_DATE, TRX_TYPE, SERIAL_NO, O_CI_CODE, R_CI_CODE, AMOUNT, RELATION_NO, CHECK_CODE, TYPE_FLAG, CREATE_FILE_RESULT_FLAG)"
                + " VALUES (@d, '101001', '00009901', '01101014', '01202001', '150000', @r, '07', '0', '1')", "@r", C_strRelationNo, "@d", strDate);
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strExport, null);

                // The row of the transaction: its check box, then its relation number as the link.
                Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOneInTrans)\"(?:(?!\\$chkOneInTrans).)*>" + C_strRelationNo + "<", RegexOptions.Singleline);
                Assert.True(m.Success, "the transaction is listed");
                strPage = m_objSite.Send(C_strExport, Form(strPage, m.Groups[1].Value + "=on", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=2"));

                Assert.Contains("GTW_EXP01", strPage);
                Assert.Equal("05|0", Scalar(GatewayDb, "SELECT CHECK_CODE || '|' || CREATE_FILE_RESULT_FLAG FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", "@r", C_strRelationNo));
            }
            finally
            {
                Exec(GatewayDb, "DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", "@r", C_strRelationNo);
            }
        }
    }
}
