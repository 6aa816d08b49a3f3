using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// Every page of the site (the .aspx files under Modules/ and Popup/ of 013's site root) as
    /// scripts/start-web.sh serves it to the seeded user, driven as Internet Explorer.
    /// </summary>
    public class SitePagesTests
    {
        private const string C_strGroupList = "Modules/TaoNhomNguoiSuDung/GroupList.aspx";
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void EveryPageOpensForTheLoggedInUser()
        {
            string strWeb = Path.Combine(Root, "013_CITAD", "src", "Web");
            string strPage, strPath;
            m_objSite.LogIn("admin", "citad123");

            List<string> lstFailed = new List<string>();
            foreach (string strFile in new[] { "Modules", "Popup" }.SelectMany(d => Directory.GetFiles(Path.Combine(strWeb, d), "*.aspx", SearchOption.AllDirectories)).OrderBy(f => f, StringComparer.Ordinal))
            {
                string strUrl = strFile.Substring(strWeb.Length + 1).Replace(Path.DirectorySeparatorChar, '/');
                if (strUrl.EndsWith("/frmLogin.aspx") || strUrl.EndsWith("/frmChangePass.aspx")) continue;
                try
                {
                    if (strUrl.EndsWith("/Group_RIGHT.aspx"))
                    {
                        // Opened from the group list for the group ticked there (Phân quyền).
                        strPage = m_objSite.Send(C_strGroupList, null);
                        strPath = m_objSite.Send(C_strGroupList, Form(strPage, Field + "dgvGroup$ctl02$chkOne=on",
                            "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=4"), out strPage);
                    }
                    else
                    {
                        // The report viewer needs its mode; it starts empty with "init".
                        strPath = m_objSite.Send(strUrl + (strUrl.EndsWith("/XemBaoCao.aspx") ? "?mode=init" : ""), null, out strPage);
                    }
                    if (strPath != "/" + strUrl || strPage.Contains("<title>Error ") || strPage.Contains("Server Error in"))
                    {
                        lstFailed.Add(strUrl + " -> " + strPath);
                    }
                }
                catch (WebException ex)
                {
                    lstFailed.Add(strUrl + " -> " + ex.Message);
                }
            }
            Assert.Empty(lstFailed);
        }

        /// <summary>Printing the unused-users list with a date typed shorter than dd/MM/yyyy answers with the page, not an error.</summary>
        [Fact]
        public void NotUsingPrintOnAShortDateIsAnswered()
        {
            const string C_strPath = "Modules/ThongKeKhongSuDungChuongTrinh/NotUsing.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strPath, null);
            Assert.EndsWith(C_strPath, m_objSite.Send(C_strPath, Form(strPage, Field + "txtDateFrom=1/1/2024", "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=2"), out strPage));
        }

        /// <summary>Saving a PC's name on PCDetail.aspx opened without a PC chosen on the list warns (IGB00R15) instead of failing.</summary>
        [Fact]
        public void PCDetailSaveWithNoPCChosenWarns()
        {
            const string C_strPath = "Modules/MayThamGiaHeThong/PCDetail.aspx";
            m_objSite.LogIn("admin", "citad123");
            string strPage = m_objSite.Send(C_strPath, null);
            Assert.EndsWith(C_strPath, m_objSite.Send(C_strPath, Form(strPage, Field + "txtCOMPUTER_NAME=PC01", Field + "TinhTrang=rdbDangSuDung", Field + "btnSave=x"), out strPage));
            Assert.Contains("IGB00R15", strPage);
        }
    }
}
