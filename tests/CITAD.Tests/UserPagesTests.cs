using System;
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
    }
}
