using System;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The bank code table of the site (Modules/BangMaNganHang) as scripts/start-web.sh serves it,
    /// driven as Internet Explorer: a bank that admin saves through frmBankDetail.aspx is found by
    /// the search of frmCIList.aspx and is gone once it is deleted there.
    /// </summary>
    public class SettingsPagesTests
    {
        private const string C_strList = "Modules/BangMaNganHang/frmCIList.aspx";
        private const string C_strDetail = "Modules/BangMaNganHang/frmBankDetail.aspx";
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void BankSavedThroughTheDetailPageIsListedAndDeleted()
        {
            string strID = "9" + DateTime.Now.ToString("HHmmssf");
            m_objSite.LogIn("admin", "citad123");

            // The menu items of these pages post back by their index (Mono): Ghi is 0, Tìm kiếm 4.
            string strPage = m_objSite.Send(C_strDetail, null);
            strPage = m_objSite.Send(C_strDetail, Form(strPage, Field + "txtCi_ID=" + strID, Field + "txtCi_Code=" + strID,
                Field + "txtBank_Name=NGAN HANG THU " + strID, Field + "txtBRANCH_NAME=HOI SO",
                "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0"));
            Assert.Contains("IGB00R7", strPage);

            strPage = Query(strID);
            Assert.Contains("NGAN HANG THU " + strID, strPage);

            // The list that the delete shows again no longer holds the bank, nor does a new search.
            Assert.DoesNotContain("NGAN HANG THU " + strID, m_objSite.Send(C_strList, Form(strPage, Field + "grvCIList$ctl02$chkOne=on", Field + "btnOKDelete=x")));
            Assert.DoesNotContain("NGAN HANG THU " + strID, Query(strID));
        }

        /// <summary>
        /// Two banks ticked for delete, of which the database refuses the second (a trigger stands
        /// in for its error): the refusal is shown (MSG001's text) with the list of what is left.
        /// </summary>
        [Fact]
        public void BankThatTheDatabaseRefusesToDeleteIsReportedAndStaysListed()
        {
            string strID = "8" + DateTime.Now.ToString("HHmmssf");
            Exec(CitadDb, "INSERT INTO TBLCI_LIST (CI_ID, CI_CODE, CI_NAME, USED) VALUES (@a, @a, 'NGAN HANG XOA', 'U'), (@b, @b, 'NGAN HANG GIU', 'U')", "@a", strID + "1", "@b", strID + "2");
            Exec(CitadDb, "CREATE OR REPLACE TRIGGER TRG_CI_LIST_REFUSED BEFORE DELETE ON TBLCI_LIST FOR EACH ROW BEGIN IF OLD.CI_NAME = 'NGAN HANG GIU' THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'refused'; END IF; END");
            try
            {
                m_objSite.LogIn("admin", "citad123");
                string strPage = Query(strID);
                strPage = m_objSite.Send(C_strList, Form(strPage, Field + "grvCIList$ctl02$chkOne=on", Field + "grvCIList$ctl03$chkOne=on", Field + "btnOKDelete=x"));
                Assert.Contains("Có lỗi xảy ra", strPage);
                Assert.DoesNotContain("NGAN HANG XOA", strPage);
                Assert.Contains("NGAN HANG GIU", strPage);
            }
            finally
            {
                Exec(CitadDb, "DROP TRIGGER IF EXISTS TRG_CI_LIST_REFUSED");
                Exec(CitadDb, "DELETE FROM TBLCI_LIST WHERE CI_ID IN (@a, @b)", "@a", strID + "1", "@b", strID + "2");
            }
        }

        /// <summary>Grid size, key provider and language typed into frmENV_CONTROL.aspx (opened by its address) are saved.</summary>
        [Fact]
        public void EnvironmentSettingsTypedAreSaved()
        {
            const string C_strPath = "Modules/ThongTinHeThongNganHang/frmENV_CONTROL.aspx";
            const string C_strSQL = "SELECT GROUP_CONCAT(VALUE ORDER BY TYPE SEPARATOR '|') FROM TBLENV_CONTROL WHERE TYPE IN ('GRID_SIZE', 'IKEY_PROVIDER', 'LANGUAGE')";
            string[] arrBefore = Scalar(CitadDb, C_strSQL).Split('|');
            m_objSite.LogIn("admin", "citad123");
            try
            {
                m_objSite.Send(C_strPath, Form(m_objSite.Send(C_strPath, null), Field + "txtGRID_SIZE=15", Field + "txtIKEY_PROVIDER=THU", Field + "txtLANGUAGE=en", Field + "btnSave=x"));
                Assert.Equal("15|THU|EN", Scalar(CitadDb, C_strSQL));
            }
            finally
            {
                Exec(CitadDb, "UPDATE TBLENV_CONTROL SET VALUE = CASE TYPE WHEN 'GRID_SIZE' THEN @g WHEN 'IKEY_PROVIDER' THEN @i ELSE @l END WHERE TYPE IN ('GRID_SIZE', 'IKEY_PROVIDER', 'LANGUAGE')",
                    "@g", arrBefore[0], "@i", arrBefore[1], "@l", arrBefore[2]);
            }
        }

        /// <summary>The bank list searched for the code.</summary>
        private string Query(string i_strCode)
        {
            string strPage = m_objSite.Send(C_strList, null);
            return m_objSite.Send(C_strList, Form(strPage, Field + "txtCICode=" + i_strCode,
                "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=4"));
        }
    }
}
