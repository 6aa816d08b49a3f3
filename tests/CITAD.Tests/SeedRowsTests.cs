/*
 * Exercises pages whose output depends on the seeded code tables and menu. Each test logs in
 * through SiteClient, creates or seeds its own rows, posts forms, then checks page text or values
 * read back from the CITAD database with Scalar. Some rows are written with plain SQL through
 * Exec. Others go through the domain modules inside DatabaseTests.Run, which takes a method with
 * no arguments, so SaveDebitReply receives its date through the SEED_TEST_DATE environment
 * variable. Keys taken from DateTime.Now.Ticks give each run its own rows, and finally blocks
 * delete what was seeded.
 */
using System;
using System.Text.RegularExpressions;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The site's jobs that read the code tables and the menu of db/seed.sql, as scripts/start-web.sh
    /// serves them, driven as Internet Explorer with the seeded user.
    /// </summary>
    public class SeedRowsTests
    {
        /// <summary>
        /// One cookie session per instance; each test calls LogIn on it first.
        /// </summary>
        private readonly SiteClient m_objSite = new SiteClient();

        /// <summary>A transfer saved on frmDetailOrg is listed on Audit.aspx with the names of its action and its state.</summary>
        [Fact]
        public void AuditListsASavedTransferWithItsActionAndState()
        {
            m_objSite.LogIn("admin", "citad123");
            // Ticks modulo 1,000,000,000 keeps at most nine digits; for example, ticks ending in
            // 123456789 give "123456789". Leading zeros are dropped, so the number can be shorter.
            string strRelationNo = (DateTime.Now.Ticks % 1000000000).ToString();
            string strPage = m_objSite.Send("Modules/TaoLenhChuyenTien/frmDetailOrg.aspx", null);
            // Posts btnSave with the fields of a complete transfer; the page returned is not
            // checked, only the row it saves.
            m_objSite.Send("Modules/TaoLenhChuyenTien/frmDetailOrg.aspx", Form(strPage, Field + "btnSave=x", Field + "txtRelation_No=" + strRelationNo,
                Field + "cboServ_Code=101001", Field + "txtRCI_Code=01301001", Field + "txtR_Indirect_Code=01301001", Field + "txtAmount=1000",
                Field + "txtSD_Name=A", Field + "txtSD_ACCNT=1", Field + "txtRV_Name=B", Field + "txtRV_ACCNT=2", Field + "txtContent=C"));
            // The serial number is assigned by the save, so it is read back by relation number to
            // find the audit row.
            string strSerial = Scalar(CitadDb, "SELECT SERIAL_NO FROM TBLTRANSACTIONMSG_ORG WHERE RELATION_NO = @r", "@r", strRelationNo);

            strPage = m_objSite.Send("Modules/ThongKeThongTinSuDungChuongTrinh/Audit.aspx", null);
            // Menu1 item 1 with chkInput ticked gives the list of input actions that the row
            // pattern below searches.
            strPage = m_objSite.Send("Modules/ThongKeThongTinSuDungChuongTrinh/Audit.aspx", Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=1", Field + "chkInput=on"));
            // The cells must come in this order: action name, any one cell, the serial, LF, then
            // the state name.
            Assert.Matches("<td>Nhap</td><td>[^<]*</td><td>" + strSerial + "</td><td>LF</td><td>Cho kiem tra</td>", strPage);
        }

        /// <summary>
        /// A reply of the receiving bank to the bank's own debit order is listed on
        /// frmApprove_TrxIncom (menu 43) and approved on frmAppIncomm_PAD.
        /// </summary>
        [Fact]
        public void ReplyToADebitOrderIsListedAndApprovedUnderMenu43()
        {
            const string C_strList = "Modules/KiemSoatLenhChuyenDen/frmApprove_TrxIncom.aspx";
            // Run takes a method with no arguments, so the working date reaches SaveDebitReply
            // through the process environment.
            Environment.SetEnvironmentVariable("SEED_TEST_DATE", GlobalDate());
            DatabaseTests.Run(SaveDebitReply);
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strList, null);
                // Posting the radio button as event target, with the group set to it, switches the
                // list to this kind of transaction.
                strPage = m_objSite.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "rdbPADX", Field + "grprdbPayment=rdbPADX"));
                // 99100002 is the reply's serial from SaveDebitReply; group 1 is the check box
                // name of its row.
                Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOne)\"(?:(?!\\$chkOne).)*>99100002<", RegexOptions.Singleline);
                Assert.True(m.Success, "the reply is listed");
                // The out page is the page the post ends on, whose form carries btnApprove.
                m_objSite.Send(C_strList, Form(strPage, m.Groups[1].Value + "=on", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=2"), out strPage);
                m_objSite.Send("Modules/KiemSoatLenhChuyenDen/frmAppIncomm_PAD.aspx", Form(strPage, Field + "btnApprove=x"));
                // SaveDebitReply leaves the reply at PROCESS 8; approval is expected to set it to
                // 7.
                Assert.Equal("7", Scalar(CitadDb, "SELECT PROCESS FROM TBLPRE_AUTH_DEBITX WHERE MSG_KEY = 'LAI4SEED01'"));
            }
            finally
            {
                // Removes both rows saved by SaveDebitReply.
                Exec(CitadDb, "DELETE FROM TBLPRE_AUTH_DEBITX WHERE MSG_KEY = 'LAI4SEED01'");
                Exec(CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = 'PAO4SEED01'");
            }
        }

        /// <summary>
        /// The bank's debit order PAO4SEED01 to 1301001 and the receiving bank's acceptance of it
        /// (105003) waiting for approval, with its MAC as clsCommon checks it.
        /// </summary>
        private static void SaveDebitReply()
        {
            string strDate = Environment.GetEnvironmentVariable("SEED_TEST_DATE");
            // The order is stored as already processed (PROCESS 9), so only its reply waits for
            // action.
            TBLTRANSACTIONMSG_ORG objOrg = new TBLTRANSACTIONMSG_ORG("PAO4SEED01");
            objOrg.MSG_TYPE = "0200"; objOrg.TRX_TYPE = "105001"; objOrg.SERIAL_NO = "99100001"; objOrg.TRX_DATE = strDate;
            objOrg.O_CI_ID = 1202001; objOrg.R_CI_ID = 1301001; objOrg.AMOUNT = "1000"; objOrg.CURRENCY = "VND"; objOrg.PROCESS = 9;
            TBLPRE_AUTH_DEBITX objReply = new TBLPRE_AUTH_DEBITX("LAI4SEED01");
            objReply.MSG_TYPE = "0200"; objReply.TRX_TYPE = "105003"; objReply.SERIAL_NO = "99100002"; objReply.TRX_DATE = strDate;
            // The reply points back to the order through O_CI_ID_ORG, SERIAL_NO_ORG 99100001 and
            // TRX_DATE_ORG, all matching the order.
            objReply.O_CI_ID = 1301001; objReply.R_CI_ID = 1202001; objReply.O_CI_ID_ORG = 1202001; objReply.SERIAL_NO_ORG = "99100001";
            objReply.TRX_DATE_ORG = strDate; objReply.TRX_STATUS = "000000000000000"; objReply.PROCESS = 8;
            TBLPRE_AUTH_DEBITXModule objModule = new TBLPRE_AUTH_DEBITXModule();
            objModule.BeginTransaction();
            new TBLTRANSACTIONMSG_ORGModule().Save(objOrg);
            objModule.Save(objReply);
            // The reply is saved and flushed first, so the message built from its ID can be
            // signed; the MAC is then stored with Update before the single Commit.
            objModule.Flush();
            objReply.MAC = clsCommon.fcnCreateMAC(clsCommon.fcnMakeMessage(objReply.ID), objReply.TRX_STATUS, 8, null, null);
            objModule.Update(objReply);
            objModule.Commit();
        }

        /// <summary>"Van tin" on the detail of an order left without response creates its inquiry (LI) and queues it with its content.</summary>
        [Fact]
        public void InquiryAboutAnOrderWithoutResponseIsCreatedAndQueued()
        {
            // "NR" plus the last six digits of the ticks, zero-padded: ticks ending in 042137 give
            // NR042137, and the relation number becomes NRNR042137.
            string strSerial = "NR" + (DateTime.Now.Ticks % 1000000).ToString("000000");
            SaveSentTransfer(strSerial, GlobalDate(), "NR" + strSerial, 1301001, "????", "admin");
            // A queue row for the order's own key, LFO4 plus serial, with PROCESS 'P'.
            Exec(CitadDb, "INSERT INTO TBLMESSAGE_QUEUE (MSG_KEY, TRX_TYPE, SERIAL_NO, TRX_DATE, PROCESS) VALUES (@k, '101001', @s, @d, 'P')",
                "@k", "LFO4" + strSerial, "@s", strSerial, "@d", GlobalDate());
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send("Modules/LenhChuyenTienDiChoXuLy/NoResponse.aspx", null);
                // Group 1 is the id of the lbtRelation_No link whose text is this order's relation
                // number.
                Match m = Regex.Match(strPage, "__doPostBack\\(&#39;([^&]*lbtRelation_No)&#39;,&#39;&#39;\\)\">NR" + strSerial + "<");
                Assert.True(m.Success, "the order is listed");
                m_objSite.Send("Modules/LenhChuyenTienDiChoXuLy/NoResponse.aspx", Form(strPage, "__EVENTTARGET=" + m.Groups[1].Value), out strPage);
                // The detail page reached by the click carries btnInquiry, posted here.
                strPage = m_objSite.Send("Modules/LenhChuyenTienDiChoXuLy/frmNoResponseDetail.aspx", Form(strPage, Field + "btnInquiry=x"));

                Assert.Contains("Tạo vấn tin thành công", strPage);
                // One value joins the inquiry's TRX_TYPE, the queue row's PROCESS and the first 14
                // characters of its content, all found through SERIAL_NO_ORG.
                Assert.Equal("101002|F|IBPS0200101002", Scalar(CitadDb, "SELECT I.TRX_TYPE || '|' || Q.PROCESS || '|' || SUBSTR(Q.MSG_CONTENT, 1, 14) FROM TBLINQ_TRX I INNER JOIN TBLMESSAGE_QUEUE Q ON Q.MSG_KEY = I.MSG_KEY"
                    + " WHERE I.SERIAL_NO_ORG = @s", "@s", strSerial));
            }
            finally
            {
                // Queue rows are deleted before TBLINQ_TRX because the subquery finds the
                // inquiry's key through those rows.
                Exec(CitadDb, "DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = @k OR MSG_KEY IN (SELECT MSG_KEY FROM TBLINQ_TRX WHERE SERIAL_NO_ORG = @s)", "@k", "LFO4" + strSerial, "@s", strSerial);
                Exec(CitadDb, "DELETE FROM TBLINQ_TRX WHERE SERIAL_NO_ORG = @s", "@s", strSerial);
                Exec(CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = @k", "@k", "LFO4" + strSerial);
            }
        }

        /// <summary>The bond report (ZENTARELGovBond) shows a sent order's answer with its description.</summary>
        [Fact]
        public void BondReportShowsTheAnswerOfASentOrder()
        {
            string strDate = GlobalDate();
            // Answer code 1000 is what the report must show before its description.
            Exec(CitadDb, "INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, TRX_TYPE, SERIAL_NO, TRX_DATE, O_CI_ID, R_CI_ID, AMOUNT, RESPONSE_CODE, PROCESS, REFERENCE)"
                + " VALUES ('LFO4SEEDGB', '101001', 'SEEDGB01', @d, 1202001, 1301001, '2500', '1000', 9, 'VSDGOVBOND0000000001')", "@d", strDate);
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send("Modules/ZENTARELGovBond/ZENTARELGovBond.aspx", null);
                // Converts yyyyMMdd to dd/MM/yyyy: 20240315 becomes 15/03/2024.
                strPage = m_objSite.Send("Modules/ZENTARELGovBond/ZENTARELGovBond.aspx", Form(strPage, Field + "btnIn=x",
                    Field + "txtNgayGiaoDich=" + strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4)));
                // Without Singleline, . stops at line breaks, so the serial and the answer must be
                // on one line.
                Assert.Matches("SEEDGB01<.*1000:Thanh cong<", strPage);
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = 'LFO4SEEDGB'");
            }
        }

        /// <summary>frmUserLog names the log-out and the log-in that the master and the log-in page write, in whatever order rows of one second come.</summary>
        [Fact]
        public void UserLogNamesLogOutAndLogIn()
        {
            // The page after the log-in holds the master's log-out link posted below.
            string strPage = m_objSite.LogIn("admin", "citad123");
            // The wait moves dtmFrom, which is filtered to the second, past the rows of this first
            // log-in.
            System.Threading.Thread.Sleep(1000);
            DateTime dtmFrom = DateTime.Now;
            m_objSite.Send("Default.aspx", Form(strPage, "__EVENTTARGET=ctl00$lbtLogout", "__EVENTARGUMENT="));
            m_objSite.LogIn("admin", "citad123");
            string strToday = dtmFrom.ToString("dd/MM/yyyy");
            strPage = m_objSite.Send("Modules/ThongKeTruyCapUngDung/frmUserLog.aspx", null);
            // mnToolBar item 1 queries from today at dtmFrom's time until today.
            strPage = m_objSite.Send("Modules/ThongKeTruyCapUngDung/frmUserLog.aspx", Form(strPage, "__EVENTTARGET=" + Field + "mnToolBar", "__EVENTARGUMENT=1",
                Field + "txtDateFrom=" + strToday, Field + "txtTimeFrom=" + dtmFrom.ToString("HH:mm:ss"), Field + "txtDateTo=" + strToday));
            Assert.Contains("Dang xuat<", strPage);
            Assert.Contains("Dang nhap<", strPage);
        }

        /// <summary>The menu leads to each screen that no other link reached, and the screen opens for the seeded group.</summary>
        [Fact]
        public void MenuLeadsToTheScreensNothingElseReaches()
        {
            // The page reached after the log-in carries the menu whose links are checked.
            string strMenu = m_objSite.LogIn("admin", "citad123");
            foreach (string strPath in new[] { "ChuyenDoiTuLVSangHV/frmConvertLVtoHV.aspx", "KhoaMoKhoaGiaoDich/KhoaMoKhoaGiaoDich.aspx",
                "TinhTrangGiaoDichGuiDi/frmMessageQueue.aspx", "KiemSoatLenhChuyenDen/frmApprove_TrxIncom.aspx?ReMAC=1", "TraCuuDuLieu/frmLookUpTrx_MLNS.aspx",
                "TraCuuDuLieu/frmCollaborationCollect.aspx", "TraCuuDuLieu/frmCertInfo.aspx", "CIGATEWAY_Monitoring/frmCIGateWayProcError.aspx",
                "CIGATEWAY_Monitoring/frmExport.aspx" })
            {
                Assert.Contains("href=\"Modules/" + strPath + "\"", strMenu);
                // ResponseUri.AbsolutePath has no query, hence the Split; a redirect elsewhere or
                // a non-OK status text fails the comparison.
                Assert.Equal("/Modules/" + strPath.Split('?')[0], m_objSite.Send("Modules/" + strPath, null, out string strPage));
            }
        }
    }
}
