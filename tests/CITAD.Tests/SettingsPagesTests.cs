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

            m_objSite.Send(C_strList, Form(strPage, Field + "grvCIList$ctl02$chkOne=on", Field + "btnOKDelete=x"));
            Assert.DoesNotContain("NGAN HANG THU " + strID, Query(strID));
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
