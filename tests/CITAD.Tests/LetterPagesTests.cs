/*
 * Drives the letter and fund return pages through SiteClient, logged in as admin. Data is set up
 * by saving transfers, by plain SQL on CitadDb, or through the data modules in DatabaseTests.Run
 * callbacks. Values those callbacks need pass through process environment variables, since the
 * callbacks take none. Serials come from the clock so each run finds its own rows. Dates read from
 * a page's date box as dd/MM/yyyy are turned into yyyyMMdd for the database, and some tests act in
 * a fresh session through a second SiteClient.
 */
using System;
using System.Net;
using System.Text.RegularExpressions;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using MySqlConnector;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The inquiry letter pages as scripts/start-web.sh serves them, driven as Internet Explorer: a
    /// letter about an outgoing transfer, typed into Modules/TaoLenhTraSoat/frmLetterMsgCreate.aspx
    /// and saved, lands in TBLLETTER_MSG waiting for approval.
    /// </summary>
    public class LetterPagesTests
    {
        private const string C_strPage = "Modules/TaoLenhTraSoat/frmLetterMsgCreate.aspx";
        /// <summary>
        /// Shared by the steps of one test. xUnit creates a new instance for each test, so sessions
        /// do not carry over between tests.
        /// </summary>
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void SavedLetterLandsInTheLetterTable()
        {
            m_objSite.LogIn("admin", "citad123");
            // The transfer asked about: sent by this bank on the working date the page shows.
            string strPage = m_objSite.Send(C_strPage, null);
            // The working date the page offers in its date box. Saving the transfer on it puts the
            // transfer on the day the page searches.
            string strDate = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtTrx_Date_Org\"[^>]*>").Value, "value");
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            Environment.SetEnvironmentVariable("LETTER_TEST_ORG", strSerial);
            // Reorders dd/MM/yyyy into yyyyMMdd: Substring(6,4) is the year, (3,2) the month and
            // (0,2) the day.
            SaveSentTransfer(strSerial, strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2), "LT" + strSerial, 1101014, "0000", null);
            // Naming the relation number box as the event target posts it back as its change
            // would, so the page looks the transfer up.
            strPage = m_objSite.Send(C_strPage, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No_Org", Field + "Flow=rdbSend",
                Field + "txtTrx_Date_Org=" + strDate, Field + "txtRelation_No_Org=LT" + strSerial));
            // Posting btnSave's name is how a clicked submit button reaches ASP.NET, here together
            // with the letter content.
            m_objSite.Send(C_strPage, Form(strPage, Field + "btnSave=x", Field + "txtLetter_Content=KIEM TRA LENH " + strSerial));
            // One letter is expected: PROCESS 3, made by admin, with the typed content. FindLetter
            // joins all matches with no separator, so no letter or a second letter fails the
            // check.
            Assert.Equal("3:admin:KIEM TRA LENH " + strSerial, DatabaseTests.Run(FindLetter));
        }

        /// <summary>
        /// A fund return saved in Modules/TaoLenhHoanChuyen/frmFundReturnCreate.aspx, found and chosen
        /// in Modules/KiemSoatLenhHoanChuyen/frmFundReturnApprove_List.aspx, opens in the approve page.
        /// </summary>
        [Fact]
        public void FundReturnChosenInTheApproveListOpensInTheApprovePage()
        {
            const string C_strCreate = "Modules/TaoLenhHoanChuyen/frmFundReturnCreate.aspx", C_strList = "Modules/KiemSoatLenhHoanChuyen/frmFundReturnApprove_List.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strCreate, null);
            string strDate = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtTrx_Date_Org_Day\"[^>]*>").Value, "value");
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            SaveSentTransfer(strSerial, strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2), "FR" + strSerial, 1101014, "0000", null);
            // Looks the transfer up by its relation number before the reason is typed and saved.
            strPage = m_objSite.Send(C_strCreate, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No_Org", Field + "txtRelation_No_Org=FR" + strSerial));
            m_objSite.Send(C_strCreate, Form(strPage, Field + "btnSave=x", Field + "txtReturn_Reason=HOAN CHUYEN " + strSerial));
            // The approver works in a session of his own, which the create page has not touched.
            SiteClient objApprover = new SiteClient();
            objApprover.LogIn("admin", "citad123");
            strPage = objApprover.Send(C_strList, null);
            // Searches the approve list for this run's relation number only.
            strPage = objApprover.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0", Field + "txtRelation_No=FR" + strSerial));
            // Select$0 is the grid's select command for its first row.
            strPage = objApprover.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "grvListTrx", "__EVENTARGUMENT=Select$0"));
            // The approve page must show the chosen return's original serial.
            Assert.Equal(strSerial, Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtSerial_No_Org\"[^>]*>").Value, "value"));
        }

        /// <summary>
        /// Fund return requests received today, a high value one (HR) and a low value one (LR), are
        /// labelled by their value in the list of Modules/DuyetTraLoiYeuCauHoanChuyenDen/frmTrx_FR_A.aspx.
        /// </summary>
        [Fact]
        public void FundReturnRequestsAreLabelledByTheirValueInTheReplyApproveList()
        {
            const string C_strList = "Modules/DuyetTraLoiYeuCauHoanChuyenDen/frmTrx_FR_A.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strList, null);
            string strDate = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtTRX_Date\"[^>]*>").Value, "value");
            // Seven digits here because a letter is appended for SERIAL_NO. A remainder of 1234567
            // gives serials 1234567H and 1234567L, and keys HR41234567 and LR41234567.
            string strSerial = (DateTime.Now.Ticks % 10000000).ToString("0000000");
            // Each entry is prefix:type. Substring(0,2) gives HR or LR, Substring(3) the type code
            // and Substring(0,1) the H or L suffix.
            foreach (string strType in new[] { "HR:209001", "LR:109001" })
            {
                Exec(CitadDb, "INSERT INTO TBLFUND_RETURN (MSG_KEY, TRX_TYPE, SERIAL_NO, TRX_DATE, O_CI_ID, R_CI_ID, TRX_STATUS, PROCESS, AMOUNT_ORG)"
                    + " VALUES (@k, @t, @s, @d, 1101014, 1202001, '000000000000000', 10, '1000000')", "@k", strType.Substring(0, 2) + "4" + strSerial,
                    "@t", strType.Substring(3), "@s", strSerial + strType.Substring(0, 1), "@d", strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2));
            }
            // Decoded so that labels written as HTML entities compare as plain text.
            strPage = WebUtility.HtmlDecode(m_objSite.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0", Field + "txtSerial_No=" + strSerial)));
            // Takes the third cell of the row whose first cell is the H serial; either language's
            // label passes.
            Assert.Contains(Regex.Match(strPage, "<td>" + strSerial + "H</td>\\s*<td>[^<]*</td>\\s*<td>([^<]*)</td>").Groups[1].Value, new[] { "High value", "Giá trị cao" });
            Assert.Contains(Regex.Match(strPage, "<td>" + strSerial + "L</td>\\s*<td>[^<]*</td>\\s*<td>([^<]*)</td>").Groups[1].Value, new[] { "Low value", "Giá trị thấp" });
        }

        /// <summary>
        /// A reply to a low value fund return request received today, opened from the list of
        /// Modules/TaoTraLoiYeuCauHoanChuyenDen/frmTrx_FR_C.aspx, that is not written because another
        /// session holds the request at the moment, is reported (MSG001).
        /// </summary>
        [Fact]
        public void FundReturnReplyThatIsNotWrittenIsReported()
        {
            const string C_strList = "Modules/TaoTraLoiYeuCauHoanChuyenDen/frmTrx_FR_C.aspx", C_strCreate = "Modules/TaoTraLoiYeuCauHoanChuyenDen/frmFR_Create.aspx";
            string strSerial = (DateTime.Now.Ticks % 10000000).ToString("0000000");
            // Key, serial and date joined by | for SaveFundReturnRequest, which splits them back
            // in that order.
            Environment.SetEnvironmentVariable("FR_REPLY_TEST", "LR4" + strSerial + "|" + strSerial + "|" + GlobalDate());
            DatabaseTests.Run(SaveFundReturnRequest);
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strList, null);
            strPage = m_objSite.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0", Field + "txtSerial_No=" + strSerial));
            // Choosing the first row opens the request; strPage now holds the form the reply is
            // posted from.
            strPage = m_objSite.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "grvListTrx", "__EVENTARGUMENT=Select$0"));
            using (MySqlConnection con = new MySqlConnection(CitadDb))
            {
                con.Open();
                // FOR UPDATE makes this transaction lock the request row. The transaction is never
                // committed, so the lock lasts until disposal, and the reply is posted while it
                // holds.
                using (MySqlTransaction t = con.BeginTransaction())
                using (MySqlCommand cmd = new MySqlCommand("SELECT MSG_KEY FROM TBLFUND_RETURN WHERE MSG_KEY = @k FOR UPDATE", con, t))
                {
                    cmd.Parameters.AddWithValue("@k", "LR4" + strSerial);
                    cmd.ExecuteScalar();
                    // With the row locked the reply cannot be written, and the page is expected to
                    // report MSG001.
                    Assert.Contains("MSG001", m_objSite.Send(C_strCreate, Form(strPage, Field + "btnReply=x", Field + "Reply=rdbAccept")));
                }
            }
        }

        /// <summary>
        /// The transfer typed into Modules/TaoLenhHoanChuyen/frmFundReturnCreate.aspx shows its
        /// receiver's code in the receiver's box.
        /// </summary>
        [Fact]
        public void FundReturnCreatePageShowsTheReceiverCodeOfTheTransfer()
        {
            const string C_strCreate = "Modules/TaoLenhHoanChuyen/frmFundReturnCreate.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strCreate, null);
            string strDate = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtTrx_Date_Org_Day\"[^>]*>").Value, "value");
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            SaveSentTransfer(strSerial, strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2), "RC" + strSerial, 1101014, "0000", null);
            // Sender and receiver codes differ, so the check fails if the page puts the sender's
            // code in the receiver box.
            Exec(CitadDb, "UPDATE TBLTRANSACTIONMSG_ORG SET SD_CODE = 'SD01', RV_CODE = 'RV02' WHERE MSG_KEY = @k", "@k", "LFO4" + strSerial);
            strPage = m_objSite.Send(C_strCreate, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No_Org", Field + "txtRelation_No_Org=RC" + strSerial));
            Assert.Equal("RV02", Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtRV_Code_Org\"[^>]*>").Value, "value"));
        }

        /// <summary>
        /// Two fund returns typed in one after the other on
        /// Modules/KiemSoatLenhHoanChuyen/frmFundReturnApprove.aspx: Previous goes back to the first.
        /// </summary>
        [Fact]
        public void PreviousOnTheFundReturnApprovePageGoesBackToTheOneTypedInBefore()
        {
            const string C_strCreate = "Modules/TaoLenhHoanChuyen/frmFundReturnCreate.aspx", C_strApprove = "Modules/KiemSoatLenhHoanChuyen/frmFundReturnApprove.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strCreate, null);
            string strDate = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtTrx_Date_Org_Day\"[^>]*>").Value, "value");
            // Modulo 99999999 keeps the remainder at most 99999998, so the second serial, one
            // higher, still fits in eight digits.
            long lngSerial = DateTime.Now.Ticks % 99999999;
            string[] arrSerial = { lngSerial.ToString("00000000"), (lngSerial + 1).ToString("00000000") };
            foreach (string strSerial in arrSerial)
            {
                SaveSentTransfer(strSerial, strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2), "FP" + strSerial, 1101014, "0000", null);
                // A fresh GET for each transfer, so the second save does not post the form left by
                // the first.
                strPage = m_objSite.Send(C_strCreate, null);
                strPage = m_objSite.Send(C_strCreate, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No_Org", Field + "txtRelation_No_Org=FP" + strSerial));
                m_objSite.Send(C_strCreate, Form(strPage, Field + "btnSave=x", Field + "txtReturn_Reason=HOAN CHUYEN " + strSerial));
            }
            SiteClient objApprover = new SiteClient();
            objApprover.LogIn("admin", "citad123");
            strPage = objApprover.Send(C_strApprove, null);
            foreach (string strSerial in arrSerial)
            {
                // Both fund returns are looked up one after the other in the same approver
                // session.
                strPage = objApprover.Send(C_strApprove, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No_Org", Field + "txtRelation_No_Org=FP" + strSerial));
            }
            // btnPrevios is the button's name as the page has it; after it, the first serial must
            // be showing.
            strPage = objApprover.Send(C_strApprove, Form(strPage, Field + "btnPrevios=x"));
            Assert.Equal(arrSerial[0], Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtSerial_No_Org\"[^>]*>").Value, "value"));
        }

        /// <summary>A low value fund return request (key|serial|date of FR_REPLY_TEST) from bank 01101014 to this bank, approved on receipt, with its MAC.</summary>
        private static void SaveFundReturnRequest()
        {
            // Key, serial and date in the order the reply test packed them.
            string[] arrValue = Environment.GetEnvironmentVariable("FR_REPLY_TEST").Split('|');
            TBLFUND_RETURN objFR = new TBLFUND_RETURN(arrValue[0]);
            objFR.MSG_TYPE = "0200"; objFR.TRX_TYPE = "109001"; objFR.SERIAL_NO = arrValue[1]; objFR.TRX_DATE = arrValue[2]; objFR.SD_TIME = arrValue[2] + "100000";
            // Sent from bank 1101014 to this bank (1202001), about a transfer this bank sent to
            // 1101014, with the same serial.
            objFR.O_CI_ID = 1101014; objFR.R_CI_ID = 1202001; objFR.O_CI_ID_ORG = 1202001; objFR.R_CI_ID_ORG = 1101014; objFR.AMOUNT_ORG = "1000000";
            objFR.SERIAL_NO_ORG = arrValue[1]; objFR.TRX_STATUS = "000001000000000"; objFR.PROCESS = 7; objFR.RETURN_REASON = "HOAN CHUYEN";
            TBLFUND_RETURNModule objModule = new TBLFUND_RETURNModule();
            objModule.BeginTransaction();
            objModule.Save(objFR);
            // Flush sends the saved row to the database before the message for the MAC is made
            // from objFR.ID. The MAC is assigned after that and before Commit.
            objModule.Flush();
            objFR.MAC = clsCommon.fcnCreateMAC(clsCommon.fcnMakeMessage(objFR.ID), objFR.TRX_STATUS, 7, null, null);
            objModule.Commit();
        }

        private static void FindLetter()
        {
            string strResult = "";
            foreach (TBLLETTER_MSG objLetter in new TBLLETTER_MSGModule().GetByQueryString("FROM TBLLETTER_MSG WHERE SERIAL_NO_ORG = '"
                + Environment.GetEnvironmentVariable("LETTER_TEST_ORG") + "'"))
            {
                // Each matching letter adds PROCESS, ORIG_ID and content joined by colons; an
                // empty result means no letter was found.
                strResult += objLetter.PROCESS + ":" + objLetter.ORIG_ID + ":" + objLetter.LETTER_CONTENT;
            }
            // The caller reads this back as the returned string.
            AppDomain.CurrentDomain.SetData("result", strResult);
        }
    }
}
