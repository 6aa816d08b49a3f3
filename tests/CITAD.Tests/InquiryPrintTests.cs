/*
 * Drives the inquiry letter print page through SiteClient after putting rows straight into the
 * database. The two print tests save two sent transfers under a serial taken from the clock. They
 * then run SaveLetters, which reads that serial from a process environment variable, seals the
 * transfers with a MAC and saves one letter about each. The page is then searched, ticked and
 * posted, and the outcome is checked in the returned HTML and in the transfers' TRX_STATUS.
 */
using System;
using System.Linq;
using System.Text.RegularExpressions;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The print of inquiry letters (Modules/InYeuCauTraSoat/InYeuCauTraSoat.aspx) as Internet
    /// Explorer drives it: "Tra soát đi", two letters ticked, "In" opens the report and marks the
    /// transactions they ask about as printed.
    /// </summary>
    public class InquiryPrintTests
    {
        private const string C_strPage = "Modules/InYeuCauTraSoat/InYeuCauTraSoat.aspx";

        [Fact]
        public void TwoTickedLettersArePrintedAndMarked()
        {
            // Six digits from the clock keep each run's rows apart. A remainder of 42317 formats
            // as 042317, giving transfers 04231701 and 04231702 and letter serials TS0423171 and
            // TS0423172.
            string strSerial = (DateTime.Now.Ticks % 1000000).ToString("000000");
            // SaveLetters takes no arguments, so the serial reaches it through the process
            // environment.
            Environment.SetEnvironmentVariable("PRINT_TEST_SERIAL", strSerial);
            for (int i = 1; i <= 2; i++) SaveSentTransfer(strSerial + "0" + i, GlobalDate(), "TS" + strSerial + i, 1101014, "0000", null);
            DatabaseTests.Run(SaveLetters);
            SiteClient objSite = new SiteClient();
            objSite.LogIn("admin", "citad123");
            string strPage = objSite.Send(C_strPage, null);
            // Posts menu item 0 with the TS prefix plus serial as the filter.
            strPage = objSite.Send(C_strPage, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0", Field + "txtSoHieuGD=TS" + strSerial));
            // Every checkbox named with chkOne is posted as on, which ticks it as a browser would.
            // A count of two shows that the filter found this run's two letters.
            string[] arrTicks = Regex.Matches(strPage, "name=\"([^\"]*chkOne)\"").Cast<Match>().Select(m => m.Groups[1].Value + "=on").ToArray();
            Assert.Equal(2, arrTicks.Length);
            // Menu item 1 is Print. The out overload also gives the address the request ended at,
            // which must be the report viewer.
            string strReached = objSite.Send(C_strPage, Form(strPage, arrTicks.Concat(new[] { "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=1" }).ToArray()), out strPage);
            Assert.EndsWith("XemBaoCao.aspx", strReached);
            Assert.Contains("TS" + strSerial + "1", strPage);
            // The amount as the session's language (Vietnamese) writes it.
            Assert.Contains("1.500.000", strPage);
            for (int i = 1; i <= 2; i++)
            {
                // The 11th character of each transfer's TRX_STATUS is the printed mark checked
                // here, keyed LFO4 plus the transfer number.
                Assert.Equal("1", Scalar(CitadDb, "SELECT SUBSTR(TRX_STATUS, 11, 1) FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = @k", "@k", "LFO4" + strSerial + "0" + i));
            }
        }

        [Fact]
        public void PrintedLettersAreNotOfferedForPrintWithoutTheReprintRight()
        {
            string strSerial = (DateTime.Now.Ticks % 1000000).ToString("000000");
            Environment.SetEnvironmentVariable("PRINT_TEST_SERIAL", strSerial);
            for (int i = 1; i <= 2; i++) SaveSentTransfer(strSerial + "0" + i, GlobalDate(), "TS" + strSerial + i, 1101014, "0000", null);
            DatabaseTests.Run(SaveLetters);
            // Marks both transfers as printed beforehand: the 11th character of this status is 1,
            // the mark the first test expects after printing.
            Exec(CitadDb, "UPDATE TBLTRANSACTIONMSG_ORG SET TRX_STATUS = '000000010011000' WHERE MSG_KEY LIKE @k", "@k", "LFO4" + strSerial + "%");
            // The reprint right is menu 28, which the seed gives through the service rights.
            const string C_strRight = "UPDATE TBLGROUP_RIGHT SET USED = @u WHERE RIGHT_ID IN (SELECT RIGHT_ID FROM TBLMENU_SERVICE WHERE MENU_ID = 28)";
            // Turns the reprint right off for every group. The finally block sets it back to 1
            // whatever happens, so later tests against the same database see it.
            Exec(CitadDb, C_strRight, "@u", "0");
            try
            {
                SiteClient objSite = new SiteClient();
                objSite.LogIn("admin", "citad123");
                // The filter asks for printed letters (rdbPrinted), so the two marked ones are
                // listed.
                string strPage = objSite.Send(C_strPage, Form(objSite.Send(C_strPage, null), "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0", Field + "Print=rdbPrinted", Field + "txtSoHieuGD=TS" + strSerial));
                Assert.Contains("TS" + strSerial + "1", strPage);
                // Neither Print (item 1) nor Reprint (2) is offered.
                Assert.DoesNotMatch("__doPostBack\\(&#39;" + Regex.Escape(Field) + "Menu1&#39;,&#39;[12]&#39;\\)", strPage);
            }
            finally
            {
                Exec(CitadDb, C_strRight, "@u", "1");
            }
        }

        [Fact]
        public void ReceivedLettersAreListedWithARelationNumberTyped()
        {
            SiteClient objSite = new SiteClient();
            objSite.LogIn("admin", "citad123");
            string strPage = objSite.Send(C_strPage, null);
            // rdbTraSoatDen switches the list to received letters, and only the TS prefix is typed
            // as the relation number.
            string strReached = objSite.Send(C_strPage, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0", Field + "Chieu=rdbTraSoatDen", Field + "txtSoButtoan=TS"), out strPage);
            Assert.EndsWith("InYeuCauTraSoat.aspx", strReached);
            // The total label must show a count followed by a space, even if that count is zero.
            Assert.Matches("lblTong\"[^>]*>[^<]*: \\d+ ", strPage);
        }

        /// <summary>
        /// Seals the two transfers with their MAC (as the site's approval leaves them) and saves a
        /// sent inquiry letter about each, accepted by the central server.
        /// </summary>
        private static void SaveLetters()
        {
            string strSerial = Environment.GetEnvironmentVariable("PRINT_TEST_SERIAL");
            TBLTRANSACTIONMSG_ORGModule objOrgs = new TBLTRANSACTIONMSG_ORGModule();
            TBLLETTER_MSGModule objLetters = new TBLLETTER_MSGModule();
            // Both transfer updates and both letter saves happen between BeginTransaction and
            // Commit on the transfer module.
            objOrgs.BeginTransaction();
            for (int i = 1; i <= 2; i++)
            {
                TBLTRANSACTIONMSG_ORG objOrg = objOrgs.GetById("LFO4" + strSerial + "0" + i);
                // The MAC is computed from the message built from the row and from its status,
                // process and approval fields, as GetById read them.
                objOrg.MAC = clsCommon.fcnCreateMAC(clsCommon.fcnMakeMessage(objOrg), objOrg.TRX_STATUS, (int)objOrg.PROCESS, objOrg.APPR_IN_ID, objOrg.APPR_IN_TIME);
                objOrgs.Update(objOrg);
                TBLLETTER_MSG objLetter = new TBLLETTER_MSG("TSO" + strSerial + "0" + i);
                objLetter.TRX_TYPE = "106001"; objLetter.SERIAL_NO = "TS" + strSerial + i; objLetter.TRX_DATE = objOrg.TRX_DATE;
                objLetter.O_CI_ID = 1202001; objLetter.R_CI_ID = 1101014; objLetter.RESPONSE_CODE = "0000"; objLetter.TRX_STATUS = "000000000000000";
                // The _ORG fields copy the transfer's type, date, sender and serial, which ties
                // each letter to its transfer.
                objLetter.TRX_TYPE_ORG = objOrg.TRX_TYPE; objLetter.TRX_DATE_ORG = objOrg.TRX_DATE; objLetter.O_CI_ID_ORG = objOrg.O_CI_ID;
                objLetter.SERIAL_NO_ORG = objOrg.SERIAL_NO; objLetter.LETTER_CONTENT = "TRA SOAT " + strSerial; objLetter.CREATE_TIME = objOrg.TRX_DATE + "090000";
                objLetters.Save(objLetter);
            }
            objOrgs.Commit();
        }
    }
}
