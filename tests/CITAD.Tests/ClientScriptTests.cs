/*
 * Drives the running site over HTTP through SiteClient, logged in as admin, and checks the pages,
 * the shared script and the database rows that the pages' scripts and buttons lead to. Each step
 * either fetches a page (null body) or posts back the last page's form with some fields
 * overridden, so a test builds its state (a saved order, a chosen language) in order through the
 * same client. Rows a test adds are removed in a finally block, or are found by a relation number
 * drawn from the clock.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Text.RegularExpressions;
using Xunit;
using static CITAD.Tests.SiteClient;

namespace CITAD.Tests
{
    /// <summary>
    /// The site's client side as Internet Explorer gets it from scripts/start-web.sh: every function
    /// that the pages' code-behind attaches to their fields and buttons is defined by the page or by
    /// the script that CITAD.Master includes (js/CITAD-prototype.js); F2 in the currency box opens
    /// the list of currencies; and the check page's return
    /// stores the reason that its prompt puts into hidMsg_Reason.
    /// </summary>
    public class ClientScriptTests
    {
        /// <summary>
        /// The order form's path, relative to the site; the first three pages checked and the order
        /// saved by the check-page tests come from it.
        /// </summary>
        private const string C_strOrder = "Modules/TaoLenhChuyenTien/frmDetailOrg.aspx";
        /// <summary>
        /// xUnit builds a new instance of the class for each test, so each test gets its own client
        /// and logs in afresh.
        /// </summary>
        private readonly SiteClient m_objSite = new SiteClient();

        [Fact]
        public void EveryFunctionThePagesAttachIsDefined()
        {
            m_objSite.LogIn("admin", "citad123");
            string strOrder = m_objSite.Send(C_strOrder, null);
            // The script tag's src starts with "/", and the group takes the path without it, so it
            // is sent the same way as the page paths.
            string strScript = m_objSite.Send(Regex.Match(strOrder, "<script[^>]*src=\"/([^\"]*CITAD-prototype\\.js)\"").Groups[1].Value, null);
            // The order form with its interbank and its state treasury boxes shown, then the other pages that call them.
            List<string> lstPages = new List<string> { strOrder,
                m_objSite.Send(C_strOrder, Form(strOrder, "__EVENTTARGET=" + Field + "chkInterbankMarket", Field + "chkInterbankMarket=on")),
                m_objSite.Send(C_strOrder, Form(strOrder, "__EVENTTARGET=" + Field + "chkKBNN", Field + "chkKBNN=on")) };
            // These pages are only fetched as they first appear; their attached handlers are
            // checked like the order form's.
            foreach (string strPath in new[] { "KiemTraLenhChuyenTien/frmDetailConf", "KiemSoatLenhChuyenTien/frmDetailApprove",
                "ChuyenDoiTuLVSangHV/frmConvertLVtoHV_Detail", "TaoTraLoiTraSoatDen/DanhSachLenhTraSoatDen", "TaoTraLoiLenhChuyenNoDenKhongXacNhan/frmTrx_PAD_C",
                "DuyetTraLoiLenhChuyenNoDenKhongXacNhan/Trx_PAD_A", "TraCuuDuLieu/frmLookUp_Trx", "TaoTraLoiYeuCauHoanChuyenDen/frmTrx_FR_C",
                "DuyetTraLoiYeuCauHoanChuyenDen/frmTrx_FR_A", "TaoLenhHoanChuyen/frmFundReturnCreate_List", "TaoLenhTraSoat/frmLetterMsgCreate",
                "TaoTraLoiYeuCauHoanChuyenDen/frmFR_Create", "DuyetTraLoiYeuCauHoanChuyenDen/frmTrx_FR_Approve", "KiemSoatLenhHoanChuyen/frmFundReturnApprove" })
            {
                lstPages.Add(m_objSite.Send("Modules/" + strPath + ".aspx", null));
            }
            List<string> lstMissing = new List<string>();
            foreach (string strPage in lstPages)
            {
                // The form's action names the page in the failure messages.
                string strTitle = Regex.Match(strPage, "<form[^>]*action=\"([^\"]*)\"").Groups[1].Value;
                Assert.True(strPage.Contains("CITAD-prototype.js"), strTitle);
                // Only inline event attributes written with double quotes are scanned; handlers
                // attached in script are not.
                foreach (Match m in Regex.Matches(strPage, "\\son(?:click|change|blur|keydown|keyup|mouseover|dblclick)=\"([^\"]*)\""))
                {
                    // Takes each bare call in the decoded handler text. The lookbehind skips
                    // member calls and names inside strings, so in "return
                    // fcnCheck(document.getElementById('x'))" only fcnCheck is taken.
                    foreach (Match f in Regex.Matches(WebUtility.HtmlDecode(m.Groups[1].Value), "(?<![\\w.$'\"])([A-Za-z_$][\\w$]*)\\s*\\("))
                    {
                        string strName = f.Groups[1].Value;
                        // Keywords, browser functions and the functions that ASP.NET's own scripts
                        // define (__doPostBack, WebForm_ and Menu_ ones) are not looked for on the
                        // page.
                        if (Regex.IsMatch(strName, "^(confirm|setTimeout|if|return|__doPostBack|WebForm_\\w*|Menu_\\w*)$")) continue;
                        // A name counts as defined if "function name(" appears in the page or in
                        // the shared script. Missing names are collected, not asserted one at a
                        // time, so one run reports every page and name.
                        if (!Regex.IsMatch(strPage + strScript, "function\\s+" + Regex.Escape(strName) + "\\s*\\(")) lstMissing.Add(strTitle + ": " + strName);
                    }
                }
            }
            Assert.Empty(lstMissing);
            // The order form calls onMBoxOK_Click, so the scan above covered that function too.
            Assert.Contains("onMBoxOK_Click()", strOrder);
        }

        /// <summary>
        /// F2 in the order form's currency box opens Popup/frmCurrency.aspx, which lists the seeded currencies.
        /// </summary>
        [Fact]
        public void CurrencyBoxOpensTheListOfCurrencies()
        {
            m_objSite.LogIn("admin", "citad123");
            string strOrder = m_objSite.Send(C_strOrder, null);
            string strScript = m_objSite.Send(Regex.Match(strOrder, "<script[^>]*src=\"/([^\"]*CITAD-prototype\\.js)\"").Groups[1].Value, null);
            // The shared script's currency handler must pass the box on to fcnShowList with the
            // currency popup's path.
            Assert.Matches("function fcnShowCurrencyList\\(i_objText\\) \\{\\s*return fcnShowList\\(i_objText, 'Popup/frmCurrency\\.aspx'", strScript);
            string strList = m_objSite.Send("Popup/frmCurrency.aspx", null);
            // The popup lists each seeded currency as "code - name", with the code as the option
            // value.
            Assert.Matches("<option[^>]*value=\"VND\">VND - Dong Viet Nam</option>", strList);
            Assert.Matches("<option[^>]*value=\"USD\">USD - Do la My</option>", strList);
        }

        /// <summary>
        /// In English (the master's language link), the list of tax offices (Popup/frmCQT.aspx) shows their English names.
        /// </summary>
        [Fact]
        public void TaxOfficeListShowsTheEnglishNamesInEnglish()
        {
            // Removing the row first lets a run that was cut short before its cleanup be repeated.
            Exec(CitadDb, "DELETE FROM TBLVST_CQT WHERE CQT_ID = 99001");
            Exec(CitadDb, "INSERT INTO TBLVST_CQT (CQT_ID, MA_CQTHU, NAME_V, NAME_E, USED) VALUES (99001, '9901', 'CHI CUC THUE THU', 'TAX OFFICE', 'U')");
            try
            {
                string strPage = m_objSite.LogIn("admin", "citad123");
                // Posting back the master's linkLang switches the language of this client's
                // session before the popup is read.
                m_objSite.Send("Default.aspx", Form(strPage, "__EVENTTARGET=ctl00$linkLang", "__EVENTARGUMENT="));
                // With English chosen, the option text is the office code followed by NAME_E, not
                // NAME_V.
                Assert.Matches("<option[^>]*value=\"9901\"[^>]*>9901 - TAX OFFICE</option>", m_objSite.Send("Popup/frmCQT.aspx?CQTCode=9901", null));
            }
            finally
            {
                Exec(CitadDb, "DELETE FROM TBLVST_CQT WHERE CQT_ID = 99001");
            }
        }

        /// <summary>
        /// An order typed and saved on the order form, opened from the check list
        /// (Modules/KiemTraLenhChuyenTien/frmConf.aspx), is returned with a reason: Return asks for it
        /// (a prompt that fills hidMsg_Reason), and the reason posted lands in MSG_REASON.
        /// </summary>
        [Fact]
        public void ReturnOnTheCheckPageStoresTheTypedReason()
        {
            m_objSite.LogIn("admin", "citad123");
            // At most nine digits from the clock, e.g. ticks ending in 123456789 give "123456789";
            // it varies between runs, so the exact search below finds this run's order.
            string strRelationNo = (DateTime.Now.Ticks % 1000000000).ToString();
            string strPage = m_objSite.Send(C_strOrder, null);
            // Saves a new order with the fields the form needs; the relation number is what
            // identifies it later.
            m_objSite.Send(C_strOrder, Form(strPage, Field + "btnSave=x",
                Field + "txtRelation_No=" + strRelationNo, Field + "cboServ_Code=101001",
                Field + "txtRCI_Code=01301001", Field + "txtR_Indirect_Code=01301001", Field + "txtAmount=1234500",
                Field + "txtSD_Name=NGUYEN VAN A", Field + "txtSD_ACCNT=1234567", Field + "txtSD_ADDR=HA NOI",
                Field + "txtRV_Name=TRAN VAN B", Field + "txtRV_ACCNT=7654321", Field + "txtContent=THANH TOAN"));
            strPage = m_objSite.Send("Modules/KiemTraLenhChuyenTien/frmConf.aspx", null);
            // Searches the check list through Menu1 with the exact-match box set, so the grid
            // holds this order's row.
            strPage = m_objSite.Send("Modules/KiemTraLenhChuyenTien/frmConf.aspx", Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0",
                Field + "txtRelation_No=" + strRelationNo, Field + "chkTimChinhXac=on"));
            // The row's link renders as __doPostBack('...grvListTrx','Select$n') with the quotes
            // HTML-encoded as &#39;. The match takes the grid's name and the select argument from
            // the link whose text is this relation number.
            Match r = Regex.Match(strPage, "__doPostBack\\(&#39;([^&]*grvListTrx)&#39;,&#39;(Select\\$\\d+)&#39;\\)\">" + strRelationNo + "<");
            // Replays that postback to select the row; the page returned holds the Return button,
            // and its form is posted to frmDetailConf.aspx below.
            strPage = m_objSite.Send("Modules/KiemTraLenhChuyenTien/frmConf.aspx", Form(strPage, "__EVENTTARGET=" + r.Groups[1].Value, "__EVENTARGUMENT=" + r.Groups[2].Value));
            string strAsk = Regex.Match(strPage, "<input[^>]*id=\"ctl00_ContentPlaceHolder1_btnReturn\"[^>]*>").Value;
            // Reads the name of the function that Return's onclick returns, so the next check
            // follows whatever name the page uses.
            string strFunction = Regex.Match(WebUtility.HtmlDecode(Attr(strAsk, "onclick") ?? ""), "return (\\w+)\\(\\)").Groups[1].Value;
            // Before its first closing brace, that function must call prompt and refer to the
            // hidden field's client id, so the typed reason goes into hidMsg_Reason.
            Assert.Matches("function " + strFunction + "\\(\\) \\{[^}]*prompt\\([^}]*'ctl00_ContentPlaceHolder1_hidMsg_Reason'", strPage);
            // Posts Return with the reason already in hidMsg_Reason, as the prompt would leave it.
            m_objSite.Send("Modules/KiemTraLenhChuyenTien/frmDetailConf.aspx", Form(strPage, Field + "btnReturn=x", Field + "hidMsg_Reason=SAI TEN NGUOI NHAN"));
            // The reason posted must be stored as MSG_REASON on the order's row.
            Assert.Equal("SAI TEN NGUOI NHAN", Scalar(CitadDb, "SELECT MSG_REASON FROM TBLTRANSACTIONMSG_ORG WHERE RELATION_NO = @r", "@r", strRelationNo));
        }

        /// <summary>
        /// A state budget order whose revenue content has no KLN element opens on the check page
        /// with its taxpayer shown and no error.
        /// </summary>
        [Fact]
        public void BudgetOrderWithoutKlnOpensOnTheCheckPage()
        {
            m_objSite.LogIn("admin", "citad123");
            string strRelationNo = (DateTime.Now.Ticks % 1000000000).ToString();
            string strPage = m_objSite.Send(C_strOrder, null);
            m_objSite.Send(C_strOrder, Form(strPage, Field + "btnSave=x",
                Field + "txtRelation_No=" + strRelationNo, Field + "cboServ_Code=101001",
                Field + "txtRCI_Code=01301001", Field + "txtR_Indirect_Code=01301001", Field + "txtAmount=1234500",
                Field + "txtSD_Name=NGUYEN VAN A", Field + "txtSD_ACCNT=1234567", Field + "txtSD_ADDR=HA NOI",
                Field + "txtRV_Name=TRAN VAN B", Field + "txtRV_ACCNT=7654321", Field + "txtContent=THANH TOAN"));
            // Gives the saved order a budget REFERENCE and revenue content with no KLN element;
            // LTH is present but empty.
            Exec(CitadDb, "UPDATE TBLTRANSACTIONMSG_ORG SET REFERENCE = 'IBPSVST000', CONTENT_EX = @c WHERE RELATION_NO = @r", "@c",
                "<?xml version=\"1.0\" ?><VST><STC>1</STC><SCT>1</SCT><KCT>1</KCT><TNT>CONG TY NOP THUE</TNT><DNT>HA NOI</DNT><MST>0106680443</MST>"
                + "<MDB>001</MDB><CQT>1</CQT><TCQ>CUC THUE</TCQ><NNT>20240101</NNT><LTH></LTH><TKN>01</TKN></VST>", "@r", strRelationNo);
            strPage = m_objSite.Send("Modules/KiemTraLenhChuyenTien/frmConf.aspx", null);
            strPage = m_objSite.Send("Modules/KiemTraLenhChuyenTien/frmConf.aspx", Form(strPage, "__EVENTTARGET=" + Field + "Menu1", "__EVENTARGUMENT=0",
                Field + "txtRelation_No=" + strRelationNo, Field + "chkTimChinhXac=on"));
            Match r = Regex.Match(strPage, "__doPostBack\\(&#39;([^&]*grvListTrx)&#39;,&#39;(Select\\$\\d+)&#39;\\)\">" + strRelationNo + "<");
            strPage = m_objSite.Send("Modules/KiemTraLenhChuyenTien/frmConf.aspx", Form(strPage, "__EVENTTARGET=" + r.Groups[1].Value, "__EVENTARGUMENT=" + r.Groups[2].Value));
            // The taxpayer name from TNT appears as a field value on the check page.
            Assert.Contains("value=\"CONG TY NOP THUE\"", strPage);
            // MSG001 is not on the page.
            Assert.DoesNotContain("MSG001", strPage);
        }
    }
}
