using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The site as scripts/start-web.sh starts it (nginx, mono's FastCGI server, the database
    /// stand-in with its seed: user admin / citad123, PC CITAD-DEV), driven as Internet Explorer,
    /// the one browser the master admits.
    /// </summary>
    public class SiteStartTests
    {
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void LogInOpensTheDashboardWithTheMenuOfTheUser()
        {
            string strPage = m_objSite.LogIn("admin", "citad123");
            Assert.Contains("Giao dịch đi", strPage);
            Assert.Contains("Quan tri(ORACLE)", strPage);
            // Menu entries of TBLMENU_LIST that the user's group opens, under their parents.
            Assert.Contains("Giao dich", strPage);
            Assert.Contains("Tao lenh chuyen tien", strPage);
            Assert.Contains("Modules/TaoLenhChuyenTien/frmOrg.aspx", strPage);
        }

        [Fact]
        public void WrongPasswordIsRefused()
        {
            string strPage = m_objSite.LogIn("admin", "wrong");
            Assert.Contains("Tên đăng nhập hoặc mật khẩu không đúng.", strPage);
            // Still without a session: the dashboard sends the browser back to the log-in page.
            Assert.EndsWith(LoginPath, m_objSite.Send("Default.aspx", null, out strPage));
        }

        [Fact]
        public void LogOutReturnsToTheLogInPage()
        {
            string strPage = m_objSite.LogIn("admin", "citad123");
            Assert.EndsWith(LoginPath, m_objSite.Send("Default.aspx", Form(strPage, "__EVENTTARGET=ctl00$lbtLogout", "__EVENTARGUMENT="), out strPage));
            Assert.EndsWith(LoginPath, m_objSite.Send("Default.aspx", null, out strPage));
        }
    }
}
