using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using MySqlConnector;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// Jobs of the site that used to stop in the code, driven as Internet Explorer on the site of
    /// scripts/start-web.sh: operation types kept through their list, incoming orders approved in
    /// bulk, page visits logged, the connection settings page, the gateway monitoring print.
    /// </summary>
    public class SiteJobsTests
    {
        private readonly SiteClient m_objSite = new SiteClient();

        /// <summary>Posts the page back as the item (by index, as Mono posts them) of its menu, with the fields given.</summary>
        private string Menu(string i_strPath, string i_strPage, string i_strMenu, int i_intItem, params string[] i_arrFields)
        {
            List<string> lstFields = new List<string>(i_arrFields) { "__EVENTTARGET=" + Field + i_strMenu, "__EVENTARGUMENT=" + i_intItem };
            return m_objSite.Send(i_strPath, Form(i_strPage, lstFields.ToArray()));
        }

        [Fact]
        public void OperationTypeIsAddedEditedAndDeletedThroughItsList()
        {
            const string C_strList = "Modules/LoaiNghiepVu/frmOperation1List.aspx", C_strDetail = "Modules/LoaiNghiepVu/frmOperation1Detail.aspx";
            Exec(CitadDb, "DELETE FROM TBLOPERATION1 WHERE OPERT1 = '97'");
            string strCount = Scalar(CitadDb, "SELECT COUNT(*) FROM TBLOPERATION1");
            m_objSite.LogIn("admin", "citad123");

            // New (item 1) opens an empty detail: an empty form is refused, a filled one saved.
            string strPage = Menu(C_strList, m_objSite.Send(C_strList, null), "Menu1", 1);
            strPage = m_objSite.Send(C_strDetail, Form(strPage, Field + "btnSave=x"));
            Assert.Equal(strCount, Scalar(CitadDb, "SELECT COUNT(*) FROM TBLOPERATION1"));
            m_objSite.Send(C_strDetail, Form(strPage, Field + "btnSave=x", Field + "txtEIS_OP1=97", Field + "txtName=THU 97"));
            Assert.Equal("THU 97", Scalar(CitadDb, "SELECT NAME FROM TBLOPERATION1 WHERE OPERT1 = '97'"));

            // The code's link opens it for editing.
            strPage = m_objSite.Send(C_strList, null);
            Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOne)\"(?:(?!\\$chkOne).)*&#39;(Select\\$\\d+)&#39;\\)\">97<", RegexOptions.Singleline);
            Assert.True(m.Success, "the code is listed");
            strPage = m_objSite.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "grvOperation", "__EVENTARGUMENT=" + m.Groups[2].Value));
            m_objSite.Send(C_strDetail, Form(strPage, Field + "btnSave=x", Field + "txtName=THU 97 SUA"));
            Assert.Equal("THU 97 SUA", Scalar(CitadDb, "SELECT NAME FROM TBLOPERATION1 WHERE OPERT1 = '97'"));

            // Ticked and confirmed, it is deleted.
            m_objSite.Send(C_strList, Form(m_objSite.Send(C_strList, null), m.Groups[1].Value + "=on", Field + "btnOKDelete=x"));
            Assert.Equal(strCount, Scalar(CitadDb, "SELECT COUNT(*) FROM TBLOPERATION1"));
        }

        [Fact]
        public void OperationTypeListOffersOnlyTheActionsOfTheRight()
        {
            m_objSite.LogIn("admin", "citad123");
            string strRight = Scalar(CitadDb, "SELECT ACTION_RIGHT FROM TBLMENU_GROUP WHERE MENU_ID = 8");
            Exec(CitadDb, "UPDATE TBLMENU_GROUP SET ACTION_RIGHT = 'EDIT|' WHERE MENU_ID = 8");
            try
            {
                // Edit (item 2) stays; New (1) and Delete (3) are not offered.
                string strPage = m_objSite.Send("Modules/LoaiNghiepVu/frmOperation1List.aspx", null);
                Func<int, string> fcnItem = i => "__doPostBack(&#39;" + Field + "Menu1&#39;,&#39;" + i + "&#39;)";
                Assert.Contains(fcnItem(2), strPage);
                Assert.DoesNotContain(fcnItem(1), strPage);
                Assert.DoesNotContain(fcnItem(3), strPage);
            }
            finally
            {
                Exec(CitadDb, "UPDATE TBLMENU_GROUP SET ACTION_RIGHT = @r WHERE MENU_ID = 8", "@r", strRight);
            }
        }

        [Fact]
        public void OperationTypeDetailsOpenedByTheirAddressKeepTheRightsOfTheirLists()
        {
            m_objSite.LogIn("admin", "citad123");
            foreach (int intMenu in new[] { 8, 9 })
            {
                string strPath = "Modules/LoaiNghiepVu/frmOperation" + (intMenu - 7) + "Detail.aspx", strPage;
                string strRight = Scalar(CitadDb, "SELECT ACTION_RIGHT FROM TBLMENU_GROUP WHERE MENU_ID = @m", "@m", intMenu.ToString());
                Exec(CitadDb, "UPDATE TBLMENU_GROUP SET ACTION_RIGHT = 'EDIT|' WHERE MENU_ID = @m", "@m", intMenu.ToString());
                try
                {
                    // A new code needs the NEW right; without the menu the page is not reached.
                    Assert.Contains("disabled", Regex.Match(m_objSite.Send(strPath, null), "<input[^>]*name=\"" + Regex.Escape(Field) + "btnSave\"[^>]*>").Value);
                    Exec(CitadDb, "UPDATE TBLMENU_GROUP SET USED = '0' WHERE MENU_ID = @m", "@m", intMenu.ToString());
                    Assert.EndsWith("Default.aspx", m_objSite.Send(strPath, null, out strPage));
                }
                finally
                {
                    Exec(CitadDb, "UPDATE TBLMENU_GROUP SET ACTION_RIGHT = @r, USED = '1' WHERE MENU_ID = @m", "@r", strRight, "@m", intMenu.ToString());
                }
            }
        }

        [Fact]
        public void CumulativeEntryAnswersAClearedDateAndAnAmountTypedWrong()
        {
            const string C_strPage = "Modules/NhapLuyKe/NhapLuyKe.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage;
            Assert.EndsWith("NhapLuyKe.aspx", m_objSite.Send(C_strPage, Form(m_objSite.Send(C_strPage, null), "__EVENTTARGET=" + Field + "dtpDate", Field + "dtpDate="), out strPage));
            Assert.EndsWith("NhapLuyKe.aspx", m_objSite.Send(C_strPage, Form(m_objSite.Send(C_strPage, null), Field + "btnSave=x", Field + "txtDR_Out_HF=12a"), out strPage));
        }

        [Fact]
        public void TickedIncomingOrdersAreApprovedTogether()
        {
            const string C_strList = "Modules/KiemSoatLenhChuyenDen/frmApprove_TrxIncom.aspx";
            Exec(CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY LIKE 'LFI8800%'");
            try
            {
                foreach (string strSerial in new[] { "88000001", "88000002" })
                {
                    Environment.SetEnvironmentVariable("INCOMING_TEST", strSerial + "|" + GlobalDate());
                    DatabaseTests.Run(SaveIncoming);
                }
                m_objSite.LogIn("admin", "citad123");
                string strPage = Menu(C_strList, m_objSite.Send(C_strList, null), "Menu1", 0);
                MatchCollection mc = Regex.Matches(strPage, "name=\"([^\"]*\\$chkOne)\"(?:(?!\\$chkOne).)*>8800000[12]<", RegexOptions.Singleline);
                Assert.Equal(2, mc.Count);

                Menu(C_strList, strPage, "Menu1", 1, mc[0].Groups[1].Value + "=on", mc[1].Groups[1].Value + "=on");
                Assert.Equal("2", Scalar(CitadDb, "SELECT COUNT(*) FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY LIKE 'LFI8800%' AND TRX_STATUS = '000001000000000' AND APPR_IN_ID = 'admin'"));
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY LIKE 'LFI8800%'");
            }
        }

        /// <summary>An incoming credit order (serial|date of INCOMING_TEST) from bank 01301001 to this bank, not approved, with its MAC.</summary>
        private static void SaveIncoming()
        {
            string[] arrValue = Environment.GetEnvironmentVariable("INCOMING_TEST").Split('|');
            TBLTRANSACTIONMSG_ORG objOrg = new TBLTRANSACTIONMSG_ORG("LFI" + arrValue[0]);
            objOrg.MSG_TYPE = "0200"; objOrg.TRX_TYPE = "101001"; objOrg.SERIAL_NO = arrValue[0]; objOrg.TRX_DATE = arrValue[1];
            objOrg.RELATION_NO = "IN" + arrValue[0]; objOrg.O_CI_ID = 1301001; objOrg.R_CI_ID = 1202001; objOrg.O_INDIRECT_ID = 1301001;
            objOrg.R_INDIRECT_ID = 1202001; objOrg.AMOUNT = "2500000"; objOrg.CURRENCY = "VND"; objOrg.SD_NAME = "NGUOI CHUYEN"; objOrg.RV_NAME = "NGUOI NHAN";
            objOrg.SD_TIME = arrValue[1] + "100000"; objOrg.TRX_STATUS = "000000000000000"; objOrg.PROCESS = 6;
            objOrg.MAC = clsCommon.fcnCreateMAC(clsCommon.fcnMakeMessage(objOrg), objOrg.TRX_STATUS, 6, null, null);
            TBLTRANSACTIONMSG_ORGModule objModule = new TBLTRANSACTIONMSG_ORGModule();
            objModule.BeginTransaction();
            objModule.Save(objOrg);
            objModule.Commit();
        }

        /// <summary>
        /// With e-signing on, a reply (accepted) to an incoming debit order opened from
        /// Modules/DuyetTraLoiLenhChuyenNoDenKhongXacNhan/Trx_PAD_A.aspx and approved after the
        /// approver's certificate was revoked is answered with the error message.
        /// </summary>
        [Fact]
        public void ReplyApprovedAfterTheCertificateWasRevokedIsAnswered()
        {
            const string C_strList = "Modules/DuyetTraLoiLenhChuyenNoDenKhongXacNhan/Trx_PAD_A.aspx";
            SaveDebitOrderWithReply("A01", "992000");
            Exec(CitadDb, "INSERT INTO TBLCERT_INFO (SERIAL_NUMBER, APPROVER_ID, CI_CODE, CERT_TYPE, CERT_STATUS, TIME_REVOKED, CONTENTS, TIME_EXPIRY, MAC) "
                + "VALUES ('PADCERT01', 'admin', '01202001', 'S', '00', '0', 'C', '20991231', @m)", "@m", clsCommon.fcnCreateMAC("01202001adminPADCERT01S000C20991231"));
            Exec(CitadDb, "UPDATE TBLENV_CONTROL SET VALUE = '1' WHERE TYPE = 'USE_ESIGN'");
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = m_objSite.Send(C_strList, null);
                strPage = m_objSite.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "cboTrxStatus", Field + "cboTrxStatus=10"));
                Match m = Regex.Match(strPage, "__doPostBack\\(&#39;([^&]*lbtRelation_No)&#39;,&#39;&#39;\\)\">PADA01<");
                Assert.True(m.Success, "the reply is listed");
                m_objSite.Send(C_strList, Form(strPage, "__EVENTTARGET=" + m.Groups[1].Value), out strPage);
                Exec(CitadDb, "UPDATE TBLCERT_INFO SET CERT_STATUS = '01' WHERE SERIAL_NUMBER = 'PADCERT01'");
                strPage = m_objSite.Send("Modules/DuyetTraLoiLenhChuyenNoDenKhongXacNhan/PAD_Approve.aspx", Form(strPage, Field + "btnApprove=x", Field + "hidESIGN_CONTENT=KY"));
                Assert.Contains("MSG001", strPage);
            }
            finally
            {
                Exec(CitadDb, "UPDATE TBLENV_CONTROL SET VALUE = '0' WHERE TYPE = 'USE_ESIGN'");
                Exec(CitadDb, "DELETE FROM TBLCERT_INFO WHERE SERIAL_NUMBER = 'PADCERT01'");
                DeleteDebitOrderWithReply("A01");
            }
        }

        /// <summary>One click on Inquiry of the overall limit page writes one audit row for the new inquiry.</summary>
        [Fact]
        public void OverallLimitInquiryIsAuditedOnce()
        {
            const string C_strPage = "Modules/VanTinHanMucTongThe/frmINQ_Overall_Limit.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strPage, Form(m_objSite.Send(C_strPage, null), Field + "btnInquiry=x"));
            string strSerial = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtSerialNo\"[^>]*>").Value, "value");
            Assert.False(string.IsNullOrEmpty(strSerial), "the new inquiry is shown");
            try
            {
                Assert.Equal("1", Scalar(CitadDb, "SELECT COUNT(*) FROM TBLTRANSACTIONMSG_AUDIT WHERE SERIAL_NO = @s AND TRX_DATE = @d", "@s", strSerial, "@d", GlobalDate()));
            }
            finally
            {
                // The inquiry's message would go first in the gateway's queue.
                Exec(CitadDb, "DELETE FROM TBLMESSAGE_QUEUE WHERE SERIAL_NO = @s AND TRX_DATE = @d", "@s", strSerial, "@d", GlobalDate());
            }
        }

        private const string C_strRegWarning = "Modules/TaoLenhDangKyCanhBao/frmRegWarning.aspx";

        /// <summary>Admin saves a new warning registration; returns the page and its serial number.</summary>
        private string SaveNewWarningRegistration(out string o_strSerial)
        {
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strRegWarning, Form(m_objSite.Send(C_strRegWarning, null), Field + "btnNew=x"));
            strPage = m_objSite.Send(C_strRegWarning, Form(strPage, Field + "btnSave=x", Field + "txtWarn_AMT_1=3000000", Field + "txtWarn_AMT_2=2000000", Field + "txtWarn_AMT_3=1000000"));
            o_strSerial = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtSerial_No\"[^>]*>").Value, "value");
            return strPage;
        }

        /// <summary>Posts the page back with the fields given while another session holds the registration's row.</summary>
        private string SendWhileWarningRegistrationLocked(string i_strSerial, string i_strPage, params string[] i_arrFields)
        {
            using (MySqlConnection con = new MySqlConnection(CitadDb))
            {
                con.Open();
                using (MySqlTransaction t = con.BeginTransaction())
                using (MySqlCommand cmd = new MySqlCommand("SELECT MSG_KEY FROM TBLREG_WARNING_BALANCE WHERE SERIAL_NO = @s FOR UPDATE", con, t))
                {
                    cmd.Parameters.AddWithValue("@s", i_strSerial);
                    cmd.ExecuteScalar();
                    return m_objSite.Send(C_strRegWarning, Form(i_strPage, i_arrFields));
                }
            }
        }

        /// <summary>
        /// A warning registration that another session holds at the moment is not deleted: the page
        /// says so (MSG001) and keeps showing it; once it is free, Delete removes it.
        /// </summary>
        [Fact]
        public void WarningRegistrationThatCannotBeDeletedIsReported()
        {
            string strSerial;
            string strPage = SaveNewWarningRegistration(out strSerial);
            strPage = SendWhileWarningRegistrationLocked(strSerial, strPage, Field + "btnDelete=x");
            Assert.Contains("MSG001", strPage);
            m_objSite.Send(C_strRegWarning, Form(strPage, Field + "btnDelete=x"));
            Assert.Equal("0", Scalar(CitadDb, "SELECT COUNT(*) FROM TBLREG_WARNING_BALANCE WHERE SERIAL_NO = @s", "@s", strSerial));
        }

        [Fact]
        public void VisitOfAMenuPageIsLogged()
        {
            const string C_strSQL = "SELECT COUNT(*) FROM TBLUSER_LOG WHERE MENU_ID = 9";
            m_objSite.LogIn("admin", "citad123");
            int intBefore = int.Parse(Scalar(CitadDb, C_strSQL));
            m_objSite.Send("Modules/LoaiNghiepVu/frmOperation2List.aspx", null);
            Assert.Equal(intBefore + 1, int.Parse(Scalar(CitadDb, C_strSQL)));
        }

        [Fact]
        public void ConnectionSettingsAreSavedOnlyWithTheSaveRight()
        {
            const string C_strSave = "name=\"" + Field + "btnSave\"";
            m_objSite.LogIn("admin", "citad123");
            Assert.DoesNotContain("disabled", Regex.Match(m_objSite.Send("Modules/Config/Config.aspx", null), "<input[^>]*" + Regex.Escape(C_strSave) + "[^>]*>").Value);
            string strRight = Scalar(CitadDb, "SELECT ACTION_RIGHT FROM TBLMENU_GROUP WHERE MENU_ID = 80");
            Exec(CitadDb, "UPDATE TBLMENU_GROUP SET ACTION_RIGHT = '' WHERE MENU_ID = 80");
            try
            {
                string strPage = m_objSite.Send("Modules/Config/Config.aspx", null);
                Assert.Contains("disabled", Regex.Match(strPage, "<input[^>]*" + Regex.Escape(C_strSave) + "[^>]*>").Value);
                // The gateway's are not saved either: a save would try the database given and answer MORG130 (none listens there).
                Assert.DoesNotContain("MORG130", m_objSite.Send("Modules/Config/Config.aspx", Form(strPage, Field + "txtDatabaseGTW=127.0.0.1:3399/CITADGW", Field + "btnSaveGTW=x")));
            }
            finally
            {
                Exec(CitadDb, "UPDATE TBLMENU_GROUP SET ACTION_RIGHT = @r WHERE MENU_ID = 80", "@r", strRight);
            }
        }

        /// <summary>
        /// Web.Config pointed at a port where no database listens: the site restarts on it, every
        /// page leads to Config.aspx, and once the working settings are saved there the site
        /// restarts and runs on them. Web.Config is then written back as it was.
        /// </summary>
        [Fact]
        public void StartWithoutDatabaseLeadsToTheSettingsWhoseSaveBringsTheSiteBack()
        {
            string strConfig = Path.Combine(Root, "013_CITAD", "src", "Web", "Web.Config");
            string strOriginal = File.ReadAllText(strConfig);
            try
            {
                File.WriteAllText(strConfig, strOriginal.Replace("127.0.0.1:3307/CITAD\"", "127.0.0.1:3399/CITAD\""));
                WaitFor(() =>
                {
                    SiteClient objSite = new SiteClient();
                    string strPage;
                    if (!objSite.Send("", null, out strPage).EndsWith("Config/Config.aspx") || !strPage.Contains("127.0.0.1:3399/CITAD")) return null;
                    strPage = objSite.Send("Modules/Config/Config.aspx", Form(strPage, Field + "txtDataBase=127.0.0.1:3307/CITAD", Field + "txtPassword=citad", Field + "btnSave=x"));
                    return strPage.Contains("MORG96") ? strPage : null;
                });
                WaitFor(() => m_objSite.LogIn("admin", "citad123").Contains("Giao dịch đi") ? "" : null);
            }
            finally
            {
                // The site restarts on it: the session of before is gone, then a log-in works.
                File.WriteAllText(strConfig, strOriginal);
                WaitFor(() => { string p; return m_objSite.Send("Default.aspx", null, out p).EndsWith(LoginPath) ? p : null; });
                WaitFor(() => new SiteClient().LogIn("admin", "citad123").Contains("Giao dịch đi") ? "" : null);
            }
        }

        /// <summary>Asks, a second apart, until the answer is not null (at most two minutes); returns it.</summary>
        private static string WaitFor(Func<string> i_fcnAsk)
        {
            for (int i = 0; i < 120; i++)
            {
                Thread.Sleep(1000);
                try
                {
                    string strAnswer = i_fcnAsk();
                    if (strAnswer != null) return strAnswer;
                }
                catch (Exception) { }
            }
            throw new TimeoutException("the site did not come to the expected state");
        }

        [Fact]
        public void UserLogQueryOnATimeOfHoursAndMinutesAnswersWithAMessage()
        {
            const string C_strUserLog = "Modules/ThongKeTruyCapUngDung/frmUserLog.aspx";
            m_objSite.LogIn("admin", "citad123");
            Assert.Contains("VMSG20", Menu(C_strUserLog, m_objSite.Send(C_strUserLog, null), "mnToolBar", 1, Field + "txtTimeFrom=10:30"));
        }

        [Fact]
        public void GatewayMonitoringPrintShowsNoRowsOfTheReportBefore()
        {
            const string C_strUserLog = "Modules/ThongKeTruyCapUngDung/frmUserLog.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage = Menu(C_strUserLog, m_objSite.Send(C_strUserLog, null), "mnToolBar", 2, Field + "txtDateTo=" + DateTime.Now.ToString("dd/MM/yyyy"));
            Assert.Contains("ACTION_TIME", strPage);

            // The viewer is left by the menu: the monitoring page prints its statistics alone.
            const string C_strMonitoring = "Modules/CIGATEWAY_Monitoring/frmCIGateWayProc.aspx";
            strPage = Menu(C_strMonitoring, m_objSite.Send(C_strMonitoring, null), "Menu1", 2);
            Assert.Contains("rptCIGATEWAY_Monitoring", strPage);
            Assert.DoesNotContain("ACTION_TIME", strPage);
        }

        /// <summary>
        /// A new warning registration that cannot be saved (no service WR to take its type from)
        /// is reported (MSG001); once the service is back, Save saves it as a new registration.
        /// </summary>
        [Fact]
        public void WarningRegistrationWhoseInsertFailsIsReportedAndSavedAnewLater()
        {
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strRegWarning, Form(m_objSite.Send(C_strRegWarning, null), Field + "btnNew=x"));
            string strSave = Form(strPage, Field + "btnSave=x", Field + "txtWarn_AMT_1=3000000", Field + "txtWarn_AMT_2=2000000", Field + "txtWarn_AMT_3=1000000");
            string strSerial = Attr(Regex.Match(strPage, "<input[^>]*name=\"[^\"]*txtSerial_No\"[^>]*>").Value, "value");
            Exec(CitadDb, "UPDATE TBLSERVICE_LIST SET SERV_CODE = 'W_' WHERE SERV_CODE = 'WR'");
            try
            {
                Assert.Contains("MSG001", m_objSite.Send(C_strRegWarning, strSave));
            }
            finally
            {
                Exec(CitadDb, "UPDATE TBLSERVICE_LIST SET SERV_CODE = 'WR' WHERE SERV_CODE = 'W_'");
            }
            m_objSite.Send(C_strRegWarning, strSave);
            Assert.Equal("1", Scalar(CitadDb, "SELECT COUNT(*) FROM TBLREG_WARNING_BALANCE WHERE SERIAL_NO = @s", "@s", strSerial));
            Exec(CitadDb, "DELETE FROM TBLREG_WARNING_BALANCE WHERE SERIAL_NO = @s", "@s", strSerial);
        }

        /// <summary>
        /// An edit of a warning registration that another session holds at the moment is not
        /// saved, and the page says so (MSG001).
        /// </summary>
        [Fact]
        public void WarningRegistrationWhoseEditFailsIsReported()
        {
            string strSerial;
            string strPage = SaveNewWarningRegistration(out strSerial);
            try
            {
                Assert.Contains("MSG001", SendWhileWarningRegistrationLocked(strSerial, strPage, Field + "btnSave=x", Field + "txtWarn_AMT_1=3500000"));
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLREG_WARNING_BALANCE WHERE SERIAL_NO = @s", "@s", strSerial);
            }
        }

        /// <summary>
        /// An overall limit or settlement balance inquiry that cannot be saved (the key it is given
        /// is taken) is reported (MSG001) instead of the page failing.
        /// </summary>
        [Theory]
        [InlineData("Modules/VanTinHanMucTongThe/frmINQ_Overall_Limit.aspx", "TBLINQ_OVERALL_LIMIT", "OI", "btnInquiry")]
        [InlineData("Modules/VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi/frmINQ_Balance.aspx", "TBLINQ_BALANCE", "BI", "btnTrxINQ")]
        public void InquiryThatCannotBeSavedIsReported(string i_strPage, string i_strTable, string i_strService, string i_strButton)
        {
            m_objSite.LogIn("admin", "citad123");
            string strKey = i_strService + "O" + GlobalDate().Substring(3, 1) + (long.Parse(Scalar(CitadDb, "SELECT COALESCE(MAX(CURRENTKEY), 0) FROM TBLGENKEY")) + 1).ToString("00000000");
            Exec(CitadDb, "INSERT INTO " + i_strTable + " (MSG_KEY) VALUES (@k)", "@k", strKey);
            try
            {
                Assert.Contains("MSG001", m_objSite.Send(i_strPage, Form(m_objSite.Send(i_strPage, null), Field + i_strButton + "=x")));
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM " + i_strTable + " WHERE MSG_KEY = @k", "@k", strKey);
            }
        }
    }
}
