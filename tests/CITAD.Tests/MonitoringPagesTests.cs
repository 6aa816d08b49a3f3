/*
 * Drives the gateway monitoring pages over HTTP through a logged-in SiteClient session and checks
 * what they show or write in the gateway database. A test seeds its rows with Exec, logs in, GETs
 * a page, and posts that page's form back through Form with a few fields set over it, usually
 * __EVENTTARGET on Menu1 and an __EVENTARGUMENT index. It then asserts on the returned HTML or on
 * a value read back with Scalar. Seeded rows use fixed keys, so a test that seeds deletes them
 * before inserting and again in a finally block, and a run left unfinished does not disturb the
 * next one.
 */
using System.Text.RegularExpressions;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The gateway monitoring pages (Modules/CIGATEWAY_Monitoring) on the site that
    /// scripts/start-web.sh starts, driven as Internet Explorer with the seeded user: an incoming
    /// transaction of the gateway database is chosen on frmExport.aspx and exported again; the
    /// orders of an error file and the letters of a letter file show the names of their statuses.
    /// </summary>
    public class MonitoringPagesTests
    {
        /// <summary>
        /// The seeded transaction's relation number; the cleanup deletes by it and the page regex
        /// looks for it as link text.
        /// </summary>
        private const string C_strRelationNo = "MONEXP01";
        private const string C_strExport = "Modules/CIGATEWAY_Monitoring/frmExport.aspx";
        /// <summary>
        /// Holds the cookie session, so LogIn must come before any page is sent within a test.
        /// </summary>
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void ExportMarksTheCheckedIncomingTransactionForANewResultFile()
        {
            // The row is dated with the system's working date (yyyyMMdd from TBLENV_CONTROL), not
            // with the clock's date.
            string strDate = GlobalDate();
            // Clears a row left by an earlier run; a second row with this relation number could
            // make the regex and the Scalar read see different rows.
            Exec(GatewayDb, "DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", "@r", C_strRelationNo);
            // The row starts with CHECK_CODE 07 and CREATE_FILE_RESULT_FLAG 1, and the check after
            // the export expects 05 and 0, so both columns must change.
            Exec(GatewayDb, "INSERT INTO TBLTRANSACTIONMSG_GTW (TRX_DATE, TRX_TYPE, SERIAL_NO, O_CI_CODE, R_CI_CODE, AMOUNT, RELATION_NO, CHECK_CODE, TYPE_FLAG, CREATE_FILE_RESULT_FLAG)"
                + " VALUES (@d, '101001', '00009901', '01101014', '01202001', '150000', @r, '07', '0', '1')", "@r", C_strRelationNo, "@d", strDate);
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strExport, null);

                // The row of the transaction: its check box, then its relation number as the link.
                Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOneInTrans)\"(?:(?!\\$chkOneInTrans).)*>" + C_strRelationNo + "<", RegexOptions.Singleline);
                // Group 1 is the check box of this row alone: the tempered
                // (?:(?!\$chkOneInTrans).)* cannot run past another row's check box, and
                // Singleline lets it span the row's line breaks.
                Assert.True(m.Success, "the transaction is listed");
                // Ticks the found box and posts Menu1 item 2, the item this test takes as the
                // export.
                strPage = m_objSite.Send(C_strExport, Form(strPage, m.Groups[1].Value + "=on", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=2"));

                Assert.Contains("GTW_EXP01", strPage);
                // The query joins both columns as "CHECK_CODE|FLAG", so one comparison covers the
                // two; "05|0" means code 05 and flag 0.
                Assert.Equal("05|0", Scalar(GatewayDb, "SELECT CHECK_CODE || '|' || CREATE_FILE_RESULT_FLAG FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", "@r", C_strRelationNo));
            }
            finally
            {
                // Removes the row whether or not an assertion failed.
                Exec(GatewayDb, "DELETE FROM TBLTRANSACTIONMSG_GTW WHERE RELATION_NO = @r", "@r", C_strRelationNo);
            }
        }

        /// <summary>A date typed shorter than dd/MM/yyyy is refused with a message; the query still answers, with no rows.</summary>
        [Fact]
        public void QueryOnAShortDateIsAnswered()
        {
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strExport, null);
            // The three-argument Send returns the path reached, or the status text if the response
            // is not OK; EndsWith thus shows the post stayed on frmExport.aspx. "1/1/2024" has 8
            // characters against the 10 of dd/MM/yyyy.
            Assert.EndsWith(C_strExport, m_objSite.Send(C_strExport, Form(strPage, Field + "txtDate=1/1/2024", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0"), out strPage));
            // The refusal is recognised by the text Vmsg20 in the page.
            Assert.Contains("Vmsg20", strPage);
        }

        [Fact]
        public void OutgoingFilesKeepTheLastStatusOfTheListAsFilterOnReturn()
        {
            // C_strClean runs both before the inserts and in finally, so the two file names never
            // stay behind.
            const string C_strPath = "Modules/CIGATEWAY_Monitoring/frmCIGateWayProc.aspx", C_strClean = "DELETE FROM TBLFILES_GTW WHERE FILE_NAME IN ('CIFSTA03', 'CIFSTA04')";
            Exec(GatewayDb, C_strClean);
            // "Xu ly thanh cong" (03) is the last status of the list, which is ordered by its name.
            Exec(GatewayDb, "INSERT INTO TBLFILES_GTW (FILE_NAME, FILE_TYPE, FILE_STATUS, TRX_DATE, TRX_CNT, SUCC_CNT, ERR_CNT, ProcessingTime) VALUES ('CIFSTA03', '01', '03', @d, 0, 0, 0, @d || '080000'), ('CIFSTA04', '01', '04', @d, 0, 0, 0, @d || '080000')", "@d", GlobalDate());
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strPath, null);
                // Reads the drop-down's full client name from the page rather than assuming it
                // starts with Field.
                string strStatus = Regex.Match(strPage, "name=\"([^\"]*\\$cboFileStatus)\"").Groups[1].Value;
                // The page this post returns is not kept; the test checks what a later, plain GET
                // shows.
                m_objSite.Send(C_strPath, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0", strStatus + "=03"));
                // A GET with no body, in the same cookie session, must still apply status 03 as
                // its filter.
                strPage = m_objSite.Send(C_strPath, null);
                Assert.Contains("CIFSTA03", strPage);
                // The file with status 04 is the control: it disappears only if the filter really
                // is 03.
                Assert.DoesNotContain("CIFSTA04", strPage);
            }
            finally
            {
                Exec(GatewayDb, C_strClean);
            }
        }

        [Fact]
        public void SelectedFilesShowTheStatusNamesOfTheirOrdersAndLetters()
        {
            // Several statements in one string, run by a single Exec call.
            const string C_strRelation = "MONSTA01", C_strClean = "DELETE FROM TBLFILES_GTW WHERE FILE_NAME IN ('CIMONSTA', 'CILTMONSTA');"
                + " DELETE FROM FILEERRORDETAIL WHERE FILE_NAME = 'CIMONSTA'; DELETE FROM TBLTRANSACTIONMSG_GTW WHERE FILE_NAME = 'CIMONSTA';"
                + " DELETE FROM TBLLETTERMSG_GTW WHERE FILE_NAME = 'CILTMONSTA'";
            string strDate = GlobalDate();
            Exec(GatewayDb, C_strClean);
            // An order file with one order that succeeded (CHECK_CODE 03) and one line in error; a letter file whose letter succeeded.
            Exec(GatewayDb, "INSERT INTO TBLFILES_GTW (FILE_NAME, FILE_TYPE, FILE_STATUS, TRX_DATE, TRX_CNT, SUCC_CNT, ERR_CNT, ProcessingTime) VALUES ('CIMONSTA', '01', '04', @d, 2, 1, 1, @d || '080000');"
                + " INSERT INTO FILEERRORDETAIL (TRX_DATE, FILE_NAME, LINEPOSITION, MSGCONTENT, ERRORMSG, CREATEDON, PROCESSINGTIME) VALUES (@d, 'CIMONSTA', 2, 'x', '1315 ', @d, @d || '080000');"
                + " INSERT INTO TBLTRANSACTIONMSG_GTW (TRX_DATE, TRX_TYPE, SERIAL_NO, O_CI_CODE, R_CI_CODE, AMOUNT, RELATION_NO, CHECK_CODE, TYPE_FLAG, FILE_NAME, FILEPROCESSINGTIME, LINEPOSITION)"
                + " VALUES (@d, '101001', '00009902', '01202001', '01101014', '150000', @r, '03', '0', 'CIMONSTA', @d || '080000', 1);"
                + " INSERT INTO TBLFILES_GTW (FILE_NAME, FILE_TYPE, FILE_STATUS, TRX_DATE, TRX_CNT, SUCC_CNT, ERR_CNT, ProcessingTime) VALUES ('CILTMONSTA', '16', '03', @d, 1, 1, 0, @d || '081000');"
                + " INSERT INTO TBLLETTERMSG_GTW (TRX_DATE, TRX_TYPE, SERIAL_NO, O_CI_CODE, R_CI_CODE, RELATION_NO_ORG, AMOUNT_ORG, CHECK_CODE, FILE_NAME, FILEPROCESSINGTIME, LINEPOSITION)"
                + " VALUES (@d, '106001', '00009903', '01202001', '01101014', @r, '150000', '03', 'CILTMONSTA', @d || '081000', 1)", "@d", strDate, "@r", C_strRelation);
            try
            {
                m_objSite.LogIn("admin", "citad123");
                // Each entry holds a page name and the file name to click, separated by a space
                // and split below.
                foreach (string strFile in new[] { "frmCIGateWayProcError.aspx CIMONSTA", "frmLetterGWMonitoring.aspx CILTMONSTA" })
                {
                    string strPath = "Modules/CIGATEWAY_Monitoring/" + strFile.Split(' ')[0], strPage = m_objSite.Send(strPath, null);
                    // The link's quotes arrive HTML-encoded as &#39;; group 1 is the control id
                    // whose link text is the wanted file name.
                    string strLink = Regex.Match(strPage, "__doPostBack\\(&#39;([^&]*\\$lblFILE_NAME)&#39;[^>]*>" + strFile.Split(' ')[1] + "<").Groups[1].Value;
                    // Posting that id as __EVENTTARGET is the postback a click on the link would
                    // make.
                    strPage = m_objSite.Send(strPath, Form(strPage, "__EVENTTARGET=" + strLink, "__EVENTARGUMENT="));
                    // Whitespace is collapsed to single spaces so the pattern can match without
                    // Singleline; (?:(?!</tr>).)* keeps the match inside the row holding MONSTA01,
                    // so "Thanh cong" must appear in that same row.
                    Assert.Matches(C_strRelation + "(?:(?!</tr>).)*Thanh cong", Regex.Replace(strPage, "\\s+", " "));
                }
            }
            finally
            {
                // Deletes the files, the error line, the order and the letter whatever the
                // outcome.
                Exec(GatewayDb, C_strClean);
            }
        }
    }
}
