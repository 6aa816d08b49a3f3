using System;
using System.Text.RegularExpressions;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The user pages of 014 (CITAD.WEB.VB) as scripts/start-web.sh serves them, driven as Internet
    /// Explorer: a user that admin creates through Modules/TaoNguoiSuDung/UserDetail.aspx with
    /// "change the password at the next log-in" is sent by the log-in page to
    /// Modules/Login/frmChangePass.aspx, changes the password there and then logs in with it.
    /// </summary>
    public class UserPagesTests
    {
        [Fact]
        public void NewUserChangesThePasswordAtTheFirstLogIn()
        {
            string strUser = "vb" + DateTime.Now.ToString("HHmmssfff");
            SiteClient objSite = new SiteClient();
            objSite.LogIn("admin", "citad123");
            string strPage = objSite.Send("Modules/TaoNguoiSuDung/UserDetail.aspx", null);
            objSite.Send("Modules/TaoNguoiSuDung/UserDetail.aspx", Form(strPage, Field + "txtFullName=NGUOI THU",
                Field + "txtUserID=" + strUser, Field + "txtPassWords=abc12345", Field + "txtReTypePassWords=abc12345",
                Field + "chkCHANGEPASSWORDATNEXTLOGIN=on", Field + "btnSave=x"));

            objSite = new SiteClient();
            strPage = objSite.LogIn(strUser, "abc12345");
            Assert.Contains("value=\"" + strUser + "\"", strPage);
            strPage = objSite.Send("Modules/Login/frmChangePass.aspx", Form(strPage, "txtPasswords=abc12345", "txtNewPass=newpass99",
                "txtRetypeNewPass=newpass99", "btnSave=x"));
            Assert.Contains("Dbmsg22", strPage);

            Assert.Contains("Giao dịch đi", new SiteClient().LogIn(strUser, "newpass99"));
        }

        /// <summary>
        /// The password expiry list (Modules/ThongKeHetHanMatKhau/PasswordExpire.aspx, day count 0)
        /// holds a user whose period, begun on the last day of the month before the working date,
        /// ran out the day before that date, and not one whose period runs out on that date.
        /// </summary>
        [Fact]
        public void PasswordExpiryListCountsThePeriodInDaysAcrossTheMonthEnd()
        {
            DateTime dtDate = DateTime.ParseExact(GlobalDate(), "yyyyMMdd", null);
            Exec(CitadDb, "DELETE FROM TBLUSER WHERE USER_ID IN ('hethan1', 'hethan2')");
            Exec(CitadDb, "INSERT INTO TBLUSER (USER_ID, USER_NAME, PERIOD_TIME_CHANGE, LAST_TIME_CHANGE, IS_LOCKED) VALUES ('hethan1', 'HET HAN', @p1, @d, '0'), ('hethan2', 'CON HAN', @p2, @d, '0')",
                "@p1", (dtDate.Day - 1).ToString(), "@p2", dtDate.Day.ToString(), "@d", dtDate.AddDays(-dtDate.Day).ToString("yyyyMMdd") + "100000");
            try
            {
                SiteClient objSite = new SiteClient();
                objSite.LogIn("admin", "citad123");
                string strPage = objSite.Send("Modules/ThongKeHetHanMatKhau/PasswordExpire.aspx", null);
                Assert.Contains("USER_ID=\"hethan1\"", strPage);
                Assert.DoesNotContain("USER_ID=\"hethan2\"", strPage);
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLUSER WHERE USER_ID IN ('hethan1', 'hethan2')");
            }
        }

        [Fact]
        public void NewGroupIsDeletedThroughTheList()
        {
            Assert.Equal("0", DeleteNewGroup(null));
        }

        [Fact]
        public void GroupIsNotDeletedWithoutTheDeleteRight()
        {
            Assert.Equal("1", DeleteNewGroup("NEW|EDIT|"));
        }

        /// <summary>
        /// The service rights of a group, saved on Modules/PhanQuyenChoNhomNguoiSuDung/Group_RIGHT.aspx
        /// while the database refuses the change (a trigger stands in for its error), are answered
        /// with the error message, not with the message that they were saved.
        /// </summary>
        [Fact]
        public void GroupServiceRightsThatTheDatabaseRefusesAreNotReportedSaved()
        {
            SiteClient objSite = new SiteClient();
            objSite.LogIn("admin", "citad123");
            Exec(CitadDb, "DELETE FROM TBLGROUP_RIGHT WHERE GROUP_ID = 9902");
            Exec(CitadDb, "DELETE FROM TBLGROUP WHERE GROUP_ID = 9902");
            Exec(CitadDb, "INSERT INTO TBLGROUP (GROUP_ID, GROUP_NAME, IS_LOCKED) VALUES (9902, 'NHOMQUYEN', '0')");
            Exec(CitadDb, "INSERT INTO TBLGROUP_RIGHT (RIGHT_ID, GROUP_ID, USED) VALUES (2601, 9902, '1')");
            Exec(CitadDb, "CREATE OR REPLACE TRIGGER TRG_GROUP_RIGHT_REFUSED BEFORE UPDATE ON TBLGROUP_RIGHT FOR EACH ROW SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'refused'");
            try
            {
                // The service menu 26 in the rights tree, then Save (item 1).
                string strPage = OpenGroupRightsOfMenu(objSite, "NHOMQUYEN", "Tao lenh chuyen tien");
                strPage = objSite.Send(C_strGroupRight, Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=1"));
                Assert.Contains("MSG001", strPage);
                Assert.DoesNotContain("Hmsg6", strPage);
            }
            finally
            {
                Exec(CitadDb, "DROP TRIGGER IF EXISTS TRG_GROUP_RIGHT_REFUSED");
                Exec(CitadDb, "DELETE FROM TBLGROUP_RIGHT WHERE GROUP_ID = 9902");
                Exec(CitadDb, "DELETE FROM TBLGROUP WHERE GROUP_ID = 9902");
            }
        }

        /// <summary>
        /// On Group_RIGHT.aspx, an action menu whose action list names no action (ACTION_RIGHT
        /// empty) opens with its name and an empty grid.
        /// </summary>
        [Fact]
        public void GroupRightsOfAnActionMenuWithoutActionsOpenEmpty()
        {
            Exec(CitadDb, "INSERT INTO TBLMENU_LIST (MENU_ID, PARENT_ID, MENU_NAME_V, MENU_NAME_E, MENU_TYPE, ACTION_RIGHT, RUN_AT, VISIBLE, PATH, SQ) VALUES (9901, 1, 'Menu khong thao tac', 'No actions', 0, '', 'C', '1', '', 99)");
            try
            {
                SiteClient objSite = new SiteClient();
                objSite.LogIn("admin", "citad123");
                string strPage = OpenGroupRightsOfMenu(objSite, "QUANTRI", "Menu khong thao tac");
                Assert.Matches("lblRight\"[^>]*>Menu khong thao tac<", strPage);
                Assert.DoesNotContain("$chkUsed", strPage);
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLMENU_LIST WHERE MENU_ID = 9901");
            }
        }

        /// <summary>
        /// On Modules/TaoNguoiSuDung/UserList.aspx, users queried by a part of their ID and then
        /// paged through show the next page of those users only.
        /// </summary>
        [Fact]
        public void UserListFilteredByIdKeepsTheFilterOnTheNextPage()
        {
            const string C_strList = "Modules/TaoNguoiSuDung/UserList.aspx";
            int intSize = int.Parse(Scalar(CitadDb, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = 'GRID_SIZE'"));
            Exec(CitadDb, "DELETE FROM TBLUSER WHERE USER_ID LIKE 'loctrang%'");
            for (int i = 0; i <= intSize; i++)
            {
                Exec(CitadDb, "INSERT INTO TBLUSER (USER_ID, USER_NAME, PERIOD_TIME_CHANGE, LAST_TIME_CHANGE, IS_LOCKED) VALUES (@u, 'LOC TRANG', '30', '20240101100000', '0')",
                    "@u", "loctrang" + i.ToString("00"));
            }
            try
            {
                SiteClient objSite = new SiteClient();
                objSite.LogIn("admin", "citad123");
                string strPage = objSite.Send(C_strList, null);
                // Query (menu item 4) with the ID text, then the grid's second page.
                strPage = objSite.Send(C_strList, Form(strPage, Field + "txtUserID=loctrang", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=4"));
                strPage = objSite.Send(C_strList, Form(strPage, "__EVENTTARGET=" + Field + "dgvUser", "__EVENTARGUMENT=Page$2"));
                Assert.Single(Regex.Matches(strPage, "name=\"[^\"]*\\$chkOne\""));
                Assert.Contains(">loctrang", strPage);
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLUSER WHERE USER_ID LIKE 'loctrang%'");
            }
        }

        private const string C_strGroupList = "Modules/TaoNhomNguoiSuDung/GroupList.aspx";
        private const string C_strGroupRight = "Modules/PhanQuyenChoNhomNguoiSuDung/Group_RIGHT.aspx";

        /// <summary>The group's Permission (menu item 4) on the group list, then the menu in its rights tree.</summary>
        private static string OpenGroupRightsOfMenu(SiteClient i_objSite, string i_strGroup, string i_strMenu)
        {
            string strPage = i_objSite.Send(C_strGroupList, null);
            Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOne)\"(?:(?!\\$chkOne).)*>" + i_strGroup + "<", RegexOptions.Singleline);
            strPage = i_objSite.Send(C_strGroupList, Form(strPage, m.Groups[1].Value + "=on", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=4"));
            m = Regex.Match(strPage, "(sel\\|[0-9_]+)&#39;\\)\">" + i_strMenu + "<");
            return i_objSite.Send(C_strGroupRight, Form(strPage, "__EVENTTARGET=" + Field + "tvwPermission", "__EVENTARGUMENT=" + m.Groups[1].Value));
        }

        /// <summary>
        /// Admin ticks a new group with no users on Modules/TaoNhomNguoiSuDung/GroupList.aspx and
        /// confirms its deletion, the group menu's rights set to the ones given (null: as seeded);
        /// returns how many rows of the group are left.
        /// </summary>
        private static string DeleteNewGroup(string i_strRight)
        {
            SiteClient objSite = new SiteClient();
            objSite.LogIn("admin", "citad123");
            string strRight = Scalar(CitadDb, "SELECT ACTION_RIGHT FROM TBLMENU_GROUP WHERE MENU_ID = 14");
            Exec(CitadDb, "DELETE FROM TBLGROUP WHERE GROUP_ID = 9901");
            Exec(CitadDb, "INSERT INTO TBLGROUP (GROUP_ID, GROUP_NAME, IS_LOCKED) VALUES (9901, 'NHOMXOA', '0')");
            Exec(CitadDb, "UPDATE TBLMENU_GROUP SET ACTION_RIGHT = @r WHERE MENU_ID = 14", "@r", i_strRight ?? strRight);
            try
            {
                string strPage = objSite.Send(C_strGroupList, null);
                Match m = Regex.Match(strPage, "name=\"([^\"]*\\$chkOne)\"(?:(?!\\$chkOne).)*>NHOMXOA<", RegexOptions.Singleline);
                Assert.True(m.Success);
                objSite.Send(C_strGroupList, Form(strPage, m.Groups[1].Value + "=on", Field + "btnOKDelete=x"));
                return Scalar(CitadDb, "SELECT COUNT(*) FROM TBLGROUP WHERE GROUP_ID = 9901");
            }
            finally
            {
                Exec(CitadDb, "UPDATE TBLMENU_GROUP SET ACTION_RIGHT = @r WHERE MENU_ID = 14", "@r", strRight);
                Exec(CitadDb, "DELETE FROM TBLGROUP WHERE GROUP_ID = 9901");
            }
        }
    }
}
