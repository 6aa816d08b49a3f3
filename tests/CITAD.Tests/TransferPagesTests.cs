using System;
using System.Data;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using CITAD.Data;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The transfer pages as scripts/start-web.sh serves them, driven as Internet Explorer: an
    /// outgoing transfer typed into Modules/TaoLenhChuyenTien/frmDetailOrg.aspx and saved lands in
    /// TBLTRANSACTIONMSG_ORG, and a cancel request for a sent transfer lands in TBLCANCEL_TRX.
    /// </summary>
    public class TransferPagesTests
    {
        private const string C_strCancel = "Modules/TaoLenhHuyGiaoDich/DetailCancel.aspx";
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void SavedTransferLandsInTheOutgoingTable()
        {
            m_objSite.LogIn("admin", "citad123");
            string strRelationNo = (DateTime.Now.Ticks % 1000000000).ToString();
            string strPage = m_objSite.Send("Modules/TaoLenhChuyenTien/frmDetailOrg.aspx", null);
            m_objSite.Send("Modules/TaoLenhChuyenTien/frmDetailOrg.aspx", Form(strPage, Field + "btnSave=x",
                Field + "txtRelation_No=" + strRelationNo, Field + "cboServ_Code=101001",
                Field + "txtRCI_Code=01301001", Field + "txtR_Indirect_Code=01301001", Field + "txtAmount=1234500",
                Field + "txtSD_Name=NGUYEN VAN A", Field + "txtSD_ACCNT=1234567", Field + "txtSD_ADDR=HA NOI",
                Field + "txtRV_Name=TRAN VAN B", Field + "txtRV_ACCNT=7654321", Field + "txtContent=THANH TOAN"));
            Assert.Contains("|" + strRelationNo + ":1234500:admin:101001|", DatabaseTests.Run(ListOutgoing));
        }

        /// <summary>An order saved without a receiving bank code is refused with the message that names it.</summary>
        [Fact]
        public void OrderWithoutReceivingBankListsTheMissingCode()
        {
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send("Modules/TaoLenhChuyenTien/frmDetailOrg.aspx", null);
            strPage = m_objSite.Send("Modules/TaoLenhChuyenTien/frmDetailOrg.aspx", Form(strPage, Field + "btnSave=x",
                Field + "txtRelation_No=" + (DateTime.Now.Ticks % 1000000000), Field + "cboServ_Code=101001", Field + "txtAmount=1234500",
                Field + "txtSD_Name=NGUYEN VAN A", Field + "txtSD_ACCNT=1234567", Field + "txtSD_ADDR=HA NOI",
                Field + "txtRV_Name=TRAN VAN B", Field + "txtRV_ACCNT=7654321", Field + "txtContent=THANH TOAN"));
            Assert.Contains("Chưa nhập mã ngân hàng nhận.", WebUtility.HtmlDecode(strPage));
        }

        /// <summary>
        /// On the transaction lookup of a head office, with its box ticked, switching to incoming
        /// puts the code of the branch chosen (not its ID) into the receiving bank's box.
        /// </summary>
        [Fact]
        public void LookupOfAHeadOfficeSwitchedToIncomingShowsTheBranchCode()
        {
            const string C_strLookup = "Modules/TraCuuDuLieu/frmLookUp_Trx.aspx";
            string strType = Scalar(CitadDb, "SELECT CI_TYPE FROM TBLCI_LIST WHERE CI_ID = 1202001");
            Exec(CitadDb, "UPDATE TBLCI_LIST SET CI_TYPE = 'H' WHERE CI_ID = 1202001");
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strLookup, null);
                strPage = m_objSite.Send(C_strLookup, Form(strPage, "__EVENTTARGET=" + Field + "rdbDuLieuRPC", Field + "DataCenter=rdbDuLieuRPC"));
                strPage = m_objSite.Send(C_strLookup, Form(strPage, "__EVENTTARGET=" + Field + "chkHoiSo", Field + "chkHoiSo=on"));
                // A ticked box is posted as a browser posts it ("on").
                strPage = m_objSite.Send(C_strLookup, Form(strPage, "__EVENTTARGET=" + Field + "rdbDen", Field + "DiDen=rdbDen", Field + "chkHoiSo=on"));
                Assert.Equal("01202001", Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtR_CI_CODE\"[^>]*>").Value, "value"));
            }
            finally
            {
                Exec(CitadDb, "UPDATE TBLCI_LIST SET CI_TYPE = @t WHERE CI_ID = 1202001", "@t", strType);
            }
        }

        /// <summary>
        /// A cancel request for a transfer sent today, typed into
        /// Modules/TaoLenhHuyGiaoDich/DetailCancel.aspx and saved, lands in TBLCANCEL_TRX as a
        /// low value cancel (the user's LC service covers the LF order).
        /// </summary>
        [Fact]
        public void CancelRequestForASentTransferLandsInTheCancelTable()
        {
            m_objSite.LogIn("admin", "citad123");
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            Environment.SetEnvironmentVariable("CANCEL_TEST_ORG", strSerial);
            SaveSentTransfer(strSerial, GlobalDate(), "HT" + strSerial, 1301001, "????", "admin");
            string strPage = m_objSite.Send(C_strCancel, null);
            strPage = m_objSite.Send(C_strCancel, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No", Field + "txtRelation_No=HT" + strSerial));
            m_objSite.Send(C_strCancel, Form(strPage, Field + "btnSave=x", Field + "txtCancel_Reasion=HUY " + strSerial));
            Assert.Equal("101006:admin:HUY " + strSerial, DatabaseTests.Run(FindCancel));
        }

        /// <summary>
        /// A cancel request ticked on Modules/KiemSoatLenhHuyGiaoDich/AppCancel.aspx and approved,
        /// then approved again from the same page (sent twice), is refused the second time with
        /// the message that names its serial number.
        /// </summary>
        [Fact]
        public void CancelApprovedTwiceFromTheListNamesTheRefusal()
        {
            const string C_strList = "Modules/KiemSoatLenhHuyGiaoDich/AppCancel.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            SaveSentTransfer(strSerial, GlobalDate(), "HT" + strSerial, 1301001, "????", "admin");
            string strPage = m_objSite.Send(C_strCancel, null);
            strPage = m_objSite.Send(C_strCancel, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No", Field + "txtRelation_No=HT" + strSerial));
            m_objSite.Send(C_strCancel, Form(strPage, Field + "btnSave=x", Field + "txtCancel_Reasion=HUY " + strSerial));

            strPage = m_objSite.Send(C_strList, null);
            Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOne)\"(?:(?!\\$chkOne).)*>HT" + strSerial + "<.*?<td>(\\d+)</td>", RegexOptions.Singleline);
            Assert.True(m.Success, "the cancel is listed");
            string strApprove = Form(strPage, m.Groups[1].Value + "=on", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=1");
            try
            {
                m_objSite.Send(C_strList, strApprove);
                Assert.Contains("<li>" + m.Groups[2].Value + " (", m_objSite.Send(C_strList, strApprove));
            }
            finally
            {
                // The approved cancel's message would go first in the gateway's queue.
                Exec(CitadDb, "DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY IN (SELECT MSG_KEY FROM TBLCANCEL_TRX WHERE SERIAL_NO_ORG = @s)", "@s", strSerial);
            }
        }

        /// <summary>
        /// On Modules/TaoLenhHuyGiaoDich/DetailCancel.aspx, after a cancel request was saved (and so
        /// listed), a sent transfer without one looked up in new state and then Previous shows the
        /// listed request and its position.
        /// </summary>
        [Fact]
        public void PreviousFromATransferWithoutCancelShowsTheListedCancel()
        {
            m_objSite.LogIn("admin", "citad123");
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            string strOther = ((DateTime.Now.Ticks + 1) % 100000000).ToString("00000000");
            SaveSentTransfer(strSerial, GlobalDate(), "HT" + strSerial, 1301001, "????", "admin");
            SaveSentTransfer(strOther, GlobalDate(), "HT" + strOther, 1301001, "????", "admin");
            string strPage = m_objSite.Send(C_strCancel, null);
            strPage = m_objSite.Send(C_strCancel, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No", Field + "txtRelation_No=HT" + strSerial));
            strPage = m_objSite.Send(C_strCancel, Form(strPage, Field + "btnSave=x", Field + "txtCancel_Reasion=HUY " + strSerial));
            strPage = m_objSite.Send(C_strCancel, Form(strPage, Field + "btnNew=x"));
            strPage = m_objSite.Send(C_strCancel, Form(strPage, "__EVENTTARGET=" + Field + "txtRelation_No", Field + "txtRelation_No=HT" + strOther));
            strPage = m_objSite.Send(C_strCancel, Form(strPage, Field + "btnPrevios=x"));
            Assert.Equal("HT" + strSerial, Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtRelation_No\"[^>]*>").Value, "value"));
            Assert.Equal("1 / 1", Regex.Match(strPage, "id=\"[^\"]*lblTongSo\"[^>]*>([^<]*)<").Groups[1].Value);
        }

        /// <summary>
        /// Modules/DuyetTraLoiLenhChuyenNoDenKhongXacNhan/Trx_PAD_A.aspx queried by the serial
        /// number of an incoming debit order lists the order with its accepted reply.
        /// </summary>
        [Fact]
        public void DebitReplyListQueriedBySerialNumberListsTheOrder()
        {
            const string C_strList = "Modules/DuyetTraLoiLenhChuyenNoDenKhongXacNhan/Trx_PAD_A.aspx";
            SaveDebitOrderWithReply("S01", "994000");
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strList, null);
                // Query (menu item 3) with the serial number.
                strPage = m_objSite.Send(C_strList, Form(strPage, Field + "txtSerial_No=99400001", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=3"));
                Assert.DoesNotContain("MSG001", strPage);
                Assert.Contains(">PADS01<", strPage);
            }
            finally
            {
                DeleteDebitOrderWithReply("S01");
            }
        }

        /// <summary>
        /// On the transaction lookup, a high value order found at the RPC under the interbank
        /// service (LNH), ticked and opened with Details, is shown on the detail page.
        /// </summary>
        [Fact]
        public void LookupAtTheRpcOfAnInterbankOrderOpensItsDetails()
        {
            const string C_strLookup = "Modules/TraCuuDuLieu/frmLookUp_Trx.aspx";
            string strSerial = (DateTime.Now.Ticks % 100000000).ToString("00000000");
            Exec(CitadDb, "INSERT INTO TBLHV_COMPARE (O_CI_ID, SERIAL_NO, TRX_DATE, TRX_TYPE, RESPONSE_CODE, R_CI_ID, O_INDIRECT_ID, R_INDIRECT_ID, AMOUNT, CURRENCY, OPERT2, RELATION_NO)"
                + " VALUES (1202001, @s, @d, '201001', '1000', 1301001, 1202001, 1301001, '2500000', 'VND', '901', @s)", "@s", strSerial, "@d", GlobalDate());
            // Named as an operation, the code is shown by its name rather than parsed out of the reference.
            Exec(CitadDb, "INSERT INTO TBLOPERATION2 (OPERT2, NAME) VALUES ('901', 'Cho vay lien ngan hang')");
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strLookup, null);
                strPage = m_objSite.Send(C_strLookup, Form(strPage, "__EVENTTARGET=" + Field + "rdbDuLieuRPC", Field + "DataCenter=rdbDuLieuRPC"));
                strPage = m_objSite.Send(C_strLookup, Form(strPage, Field + "cboDichVu=LNH", Field + "cboTinhTrang=STMSG15_Value",
                    "__EVENTTARGET=" + Field + "mnuItem", "__EVENTARGUMENT=0"));
                Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOne)\"(?:(?!\\$chkOne).)*>" + strSerial + "<", RegexOptions.Singleline);
                Assert.True(m.Success, "the order is listed");
                strPage = m_objSite.Send(C_strLookup, Form(strPage, m.Groups[1].Value + "=on", "__EVENTTARGET=" + Field + "mnuItem", "__EVENTARGUMENT=1"));
                Assert.Equal(strSerial, Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtSerial_No\"[^>]*>").Value, "value"));
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLHV_COMPARE WHERE SERIAL_NO = @s", "@s", strSerial);
                Exec(CitadDb, "DELETE FROM TBLOPERATION2 WHERE OPERT2 = '901'");
            }
        }

        /// <summary>
        /// The lookup's report (In bảng kê, menu item 2) of an order queried with its receiving
        /// bank's code prints that order.
        /// </summary>
        [Fact]
        public void LookupReportOfAnOrderQueriedByItsReceivingBankPrintsIt()
        {
            const string C_strLookup = "Modules/TraCuuDuLieu/frmLookUp_Trx.aspx";
            string strSerial = (DateTime.Now.Ticks % 1000000).ToString("000000") + "01";
            SaveSentTransfer(strSerial, GlobalDate(), "BK" + strSerial, 1301001, "0000", null);
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strLookup, Form(m_objSite.Send(C_strLookup, null), Field + "txtR_CI_CODE=01301001", Field + "txtSoHieuGD=" + strSerial,
                    Field + "cboTinhTrang=STMSG15_Value", "__EVENTTARGET=" + Field + "mnuItem", "__EVENTARGUMENT=0"));
                Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOne)\"(?:(?!\\$chkOne).)*>" + strSerial + "<", RegexOptions.Singleline);
                Assert.True(m.Success, "the order is listed");
                Assert.EndsWith("XemBaoCao.aspx", m_objSite.Send(C_strLookup, Form(strPage, m.Groups[1].Value + "=on", "__EVENTTARGET=" + Field + "mnuItem", "__EVENTARGUMENT=2"), out strPage));
                Assert.Contains("BK" + strSerial, strPage);
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = @k", "@k", "LFO4" + strSerial);
            }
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
    }
}
