using System;
using System.Net;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using CITAD.Data;
using CITAD.Common;
using System.Collections;
using CITAD.Core.Domain;
using System.Collections.Generic;
using AjaxControlToolkit;

namespace CITAD.Web
{
    public partial class CITAD : System.Web.UI.MasterPage
    {
        private const string C_strError = "gstrListError";
        private const long C_lngMenuInitializing = 27;
        #region "Methods"
        /// <summary>
        /// Applies BROWSER_TIMEOUT, in seconds with a default of 300, to the content page's script
        /// manager so long operations are not cut off by the AJAX postback timeout.
        /// </summary>
        private void SetTimeOut()
        {
            String strAjaxTimeOut = clsCommon.fcnGetENVControl("BROWSER_TIMEOUT", "300");
            // A blank or non-numeric setting leaves the script manager's own timeout unchanged.
            if (strAjaxTimeOut.Trim() == "") { return; }
            Int32 intAsyncPostBackTimeout;
            if (!Int32.TryParse(strAjaxTimeOut, out intAsyncPostBackTimeout)) { return; }

            // Only direct children of ContentPlaceHolder1 are searched, and only the first
            // matching manager is changed.
            foreach (System.Web.UI.Control c in ContentPlaceHolder1.Controls)
            {
                // Exact type comparison is used, so ToolkitScriptManager, which derives from
                // ScriptManager, needs its own branch.
                if (c.GetType() == typeof(ScriptManager))
                {
                    ScriptManager smCont = (ScriptManager)c;
                    smCont.AsyncPostBackTimeout = intAsyncPostBackTimeout;
                    break;
                }
                else if (c.GetType() == typeof(ToolkitScriptManager))
                {
                    ToolkitScriptManager tsmCont = (ToolkitScriptManager)c;
                    ScriptManager smCont = tsmCont;
                    smCont.AsyncPostBackTimeout = intAsyncPostBackTimeout;
                    break;
                }
            }
        }
        #endregion
        #region "Events"
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {                
                // The working date is read on every request, postbacks included; a null or badly
                // formatted value makes the parse fail and the catch below leaves the rest of the
                // header unset.
                String dCI_Date = (String)this.Application["gstrCI_Date"];//Ngay lam viec
                //Ngay lam viec
                lblCIDate.Text = clsCommon.fcnShortDateExact(dCI_Date).ToString("dd/MM/yyyy");
                clsDAL objDataConnection = new clsDAL();
                // User, menu, log and title are built only on the first request; after that they
                // come from view state.
                if (!Page.IsPostBack)
                {
                    //Freezing page for long progress
                    SetTimeOut();
                    String strUserName = (String)Session["gstrLoginName"];
                    //Thong tin nguoi dang nhap
                    lblUserID.Text = strUserName + "(" + objDataConnection.DataBaseType.ToString() + ")";

                    //Tao Menu
                    loadMenu();

                    //Log hoạt động của user
                    if (Session["HDD_ID"] != null)
                    {
                        long lngMenuID = 0;
                        // Resolves the current URL to one of the user's menu IDs; pages not in the
                        // user's menu give 0 and are not logged.
                        lngMenuID = fcnGetMenuIDByPATH(this.Request.Url.ToString());
                        if (lngMenuID != 0)
                        {
                            // The null check reads "HDD_ID" but the value used is "HDD_id";
                            // session keys are case-insensitive by default, so both name the same
                            // entry.
                            clsCommon.subInsertLog(Session["gstrLoginID"].ToString().ToUpper(), (long)Session["HDD_id"], lngMenuID);
                        }
                    }

                    #region "Program title"
                    //Tieu de man hinh
                    lblFormTitle.Text = Page.Title;

                    String strCI_VERSION = clsCommon.fcnGetENVControl("CI_VERSION");
                    if (strCI_VERSION == "")
                    {
                        strCI_VERSION = "CITAD";
                    }
                    Page.Title = strCI_VERSION + " - 01/01/2017 - " + Page.Title;
                    #endregion
                    // Throws if the session has no language; the catch then logs it and stops
                    // setting the link text.
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        linkLang.Text = "VN";
                    }
                    else
                    {
                        linkLang.Text = "EN";
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Master.Page_Load", ex.Message);
            }
        }

        /// <summary>
        /// The checks run in order: browser, database, application data, then login, and the first
        /// that fails redirects.
        /// </summary>
        private void Page_Init(object sender, EventArgs e)
        {
            try
            {
                //Trinh duyet IE
                if (!Request.Browser.Browser.Equals("IE"))
                {
                    Session[C_strError] = "Website <strong>chỉ chạy trên trình duyệt IE</strong>. Từ phiên bản IE6 trở lên.";
                    // Response.Redirect ends the request with a ThreadAbortException, which the
                    // catch below skips logging.
                    Response.Redirect("~/error.aspx");
                }

                //Database NULL, route to Config screen to create new database
                if ((string)Application["ciConnected"] == "0")
                    Response.Redirect("~/Modules/Config/Config.aspx");

                //Kiem tra Application
                if (!fcnCheckApplication())
                {
                    Session[C_strError] = "Không khởi tạo được 1 số thông tin về ngân hàng. <br />Kết nối Database thất bại hoặc không tồn tại thông tin ngân hàng.";
                    Response.Redirect("~/error.aspx");
                }

                //Neu Session rong
                if (!fcnCheckSession()) //Ket noi that bai, Redirect den form Login
                {
                    Response.Redirect("~/Modules/Login/frmLogin.aspx");
                }
            }
            catch (Exception ex)
            {
                //Ngoai le khi link den trang khac bang HyperLink
                if (ex.GetType() != typeof(System.Threading.ThreadAbortException))// bo qua ThreadAbortException
                {
                    clsCommon.fcnWriteLogFile("Master.Page_Init", ex.Message);
                }
                else
                {
                    // Mono drops the redirect's abort once it is caught here: pass it on, so the request ends.
                    throw;
                }
            }
        }

        /// <summary>
        /// Deletes the login row keyed by session ID and login ID; a row that no longer exists is
        /// skipped so logoff does not fail.
        /// </summary>
        private void subDeleteUserLogIn()
        {
            TBLLOGINModule objTBLLOGINModule = new TBLLOGINModule();
            try
            {
                String strLoginID = (String)Session["gstrLoginID"];
                // The unboxing cast requires the session value to be a boxed Int64; any other
                // numeric type throws InvalidCastException.
                Int64 intHDD_ID = (Int64)Session["HDD_id"];

                TBLLOGIN.DomainObjectID objTBLLOGINPK = new TBLLOGIN.DomainObjectID(intHDD_ID, strLoginID);
                TBLLOGIN objTBLLOGIN = new TBLLOGIN();
                objTBLLOGIN = objTBLLOGINModule.GetById(objTBLLOGINPK);
                if (objTBLLOGIN != null) //Khắc phục tình trạng thường bị "Nguoi su dung da bi DELETE, hoac khong ton tai trong he thong"
                    objTBLLOGINModule.Delete(objTBLLOGIN);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Master.subDeleteUserLogIn", ex.Message);
                // Rethrowing so that subLogoff rolls back the logout record.
                throw ex;
            }
        }

        /// <summary>
        /// Writes a logout record with MENU_ID 3, removes the login row and clears the session in
        /// one transaction; on failure the record is rolled back and the error only logged, and the
        /// session is cleared all the same.
        /// </summary>
        private void subLogoff()
        {
            TBLUSER_LOGModule objTBLUSER_LOGModule = new TBLUSER_LOGModule();
            try
            {
                String strLoginID = (String)Session["gstrLoginID"];
                Int64 intHDD_ID = (Int64)Session["HDD_id"];

                objTBLUSER_LOGModule.BeginTransaction();

                TBLUSER_LOG objTBLUSER_LOG = new TBLUSER_LOG();
                // The timestamp is local time as a 14-digit string, for example 20240105143000.
                objTBLUSER_LOG.ACTION_TIME = System.DateTime.Now.ToString("yyyyMMddHHmmss");
                objTBLUSER_LOG.USER_ID = strLoginID;
                objTBLUSER_LOG.HDD_ID = intHDD_ID;
                objTBLUSER_LOG.MENU_ID = (long)CitadMenuID.Logoff; //log out
                objTBLUSER_LOG.ID = long.Parse(clsCommon.fcnCreateID("TBLUSER_LOG"));
                //Thoi gian dang xuat
                objTBLUSER_LOGModule.Save(objTBLUSER_LOG);

                //Xoa Log
                subDeleteUserLogIn();

                //Xoa Session
                subRemoveSession();

                objTBLUSER_LOGModule.Commit();
            }
            catch (Exception ex)
            {
                objTBLUSER_LOGModule.Rollback();
                clsCommon.fcnWriteLogFile("Master.subLogoff", ex.Message);
            }
            finally
            {
                subRemoveSession();
            }
        }

        private void subRemoveSession()
        {
            Session.Remove("gstrLoginID");
            Session.Remove("arr_citad_menu");
        }

        /// <summary>
        /// Returns the ID of the first permitted menu whose PATH occurs anywhere in the given URL,
        /// or 0 when none match.
        /// </summary>
        private long fcnGetMenuIDByPATH(string i_strPATH)
        {
            try
            {
                long lngMenuID = 0;
                string strMenu = (string)Session["arr_citad_menu"];
                // Turns the comma list into a quoted one, for example 1,5,9 becomes '1','5','9'
                // inside the IN clause.
                strMenu = strMenu.Replace(",", "','");

                //Get danh sach menu user co the truy cap
                TBLMENU_LISTModule objTBLMENU_LISTModule = new TBLMENU_LISTModule();
                IList<TBLMENU_LIST> lstTBLMENU_LIST = objTBLMENU_LISTModule.GetByQueryString("FROM TBLMENU_LIST tblmenu_list WHERE tblmenu_list.ID IN ('" + strMenu + "')");

                //Lay menu hien tai
                foreach (TBLMENU_LIST objTBLMENU_LIST in lstTBLMENU_LIST)
                {
                    if (objTBLMENU_LIST.PATH != null && objTBLMENU_LIST.PATH.Length > 0 && i_strPATH.Contains(objTBLMENU_LIST.PATH))
                    {
                        lngMenuID = objTBLMENU_LIST.ID;
                        break;
                    }
                }
                return lngMenuID;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Kiem tra Session. Tra ve false neu rong
        /// </summary>
        /// <returns></returns>
        private bool fcnCheckSession()
        {
            if (Session["gstrLoginID"] == null)
                return false;

            return true;
        }

        /// <summary>
        /// Kiem tra ung dung
        /// </summary>
        /// <returns></returns>
        private bool fcnCheckApplication()
        {
            if (Application["gstrCI_Date"] == null)
                return false;

            if (Application["gstrTAD_Code"] == null)
                return false;

            if (Application["gstrCI_Code"] == null)
                return false;

            if (Application["gstrCI_ID"] == null)
                return false;

            return true;
        }

        /// <summary>
        /// The user's menu list is fetched once and cached in session as a comma-separated ID
        /// string.
        /// </summary>
        private List<TBLMENU_LIST> fcnGetMenu(string i_strUserID)
        {
            //Kiem tra bien Session
            //chua co thi set
            //1. Kết nối CSDL: Lấy Thông tin Menu và gán vào biến strArrMenu. Đồng thời gán luôn cho biến Session
            //2. Trong session đã tồn tại biến arrMenu: lấy biến arrMenu từ Session
            if (Session["arr_citad_menu"] == null) //Chua ton tai
            {
                Session["arr_citad_menu"] = clsCommon.fcnGetMenuAccess(i_strUserID);
            }

            List<TBLMENU_LIST> lstTBLMENU_LIST;
            string strMenu = ((String)Session["arr_citad_menu"]).Trim();

            //Nếu hệ thống ở bước 2 thì bỏ menu khởi tạo
            String strSTEP = clsCommon.fcnGetSTEP(Application["gstrCI_Date"].ToString());
            // At step 2 the initializing menu (27) is removed from the list and stray commas at
            // either end are trimmed.
            if (strSTEP == "2")
            {
                // Only the exact ID is removed; larger IDs such as 127 or 270 are kept.
                strMenu = String.Join(",", Array.FindAll(strMenu.Split(','), s => s.Trim() != C_lngMenuInitializing.ToString()));
                strMenu = strMenu.Replace(",,", ",");
                if (strMenu.Trim().IndexOf(",") == 0)
                {
                    strMenu = strMenu.Trim().Substring(1);
                }
                if (strMenu.Trim().EndsWith(","))
                {
                    strMenu = strMenu.Trim().Substring(0, strMenu.Trim().Length - 1);
                }
            }

            TBLMENU_LISTModule objTBLMENU_LISTModule = new TBLMENU_LISTModule();
            // Kiem tra quyen hien cau hinh nang cao cho ngan hang
            Boolean fcnDV_VerifyMACBankRight = clsCommon.fcnDV_VerifyMACBankRight(Application["gstrCI_ID"].ToString());
            if (fcnDV_VerifyMACBankRight == true)
            {
                lstTBLMENU_LIST = objTBLMENU_LISTModule.GetByQueryString("FROM TBLMENU_LIST WHERE MENU_ID IN (" + strMenu + ") ORDER BY SQ ASC ");
            }
            else
            {
                lstTBLMENU_LIST = objTBLMENU_LISTModule.GetByQueryString("FROM TBLMENU_LIST WHERE MENU_ID IN (" + strMenu + ") AND MENU_ID NOT IN ('86') ORDER BY SQ ASC ");
            }

            return lstTBLMENU_LIST;
        }

        /// <summary>
        /// Load Menu
        /// </summary>
        private void loadMenu()
        {
            //Clear menu 
            mnuMain.Items.Clear();

            //Get Menu details
            List<TBLMENU_LIST> lstTBLMENU_LIST = fcnGetMenu((string)Session["gstrLoginID"]);
            TBLMENU_LISTModule objTBLMENU_LISTModule = new TBLMENU_LISTModule();

            //Lay menu goc
            IList<TBLMENU_LIST> iList_TBLMENU_LIST = objTBLMENU_LISTModule.GetByQueryString("FROM TBLMENU_LIST WHERE PARENT_ID = 0 ORDER BY SQ ASC ");
            foreach (TBLMENU_LIST itemMenu in iList_TBLMENU_LIST)
            {
                //Kiem tra ngon ngu
                string strMenuName = "";
                switch ((String)Session["gstrLanguage"])
                {
                    case "vi-VN":
                        strMenuName = itemMenu.MENU_NAME_V;
                        break;
                    case "en-US":
                    default:
                        strMenuName = itemMenu.MENU_NAME_E;
                        break;
                }

                //Tao Menu Item
                MenuItem mi = new MenuItem(strMenuName, itemMenu.ID.ToString());
                if ((itemMenu.PATH != null) && (itemMenu.PATH != ""))
                {
                    mi.NavigateUrl = fcnGetBaseURL() + "Modules/" + itemMenu.PATH;
                }
                mnuMain.Items.Add(mi);

                //Tao Menu con
                loadMenu(mi, ref lstTBLMENU_LIST);

                //Remove Link
                mi.NavigateUrl = "javascript:void(0);";

                //Check Menu Item cha co chua Menu Item con hay khong
                if (mi.ChildItems.Count == 0)
                {
                    mnuMain.Items.Remove(mi);
                }
            }
        }

        /// <summary>
        /// Adds the children of the given item from the user's list, recursively; a child with no
        /// path and no kept children is removed.
        /// </summary>
        private void loadMenu(MenuItem i_mnuItem, ref List<TBLMENU_LIST> listMenu)
        {
            //Lay Menu Item con
            List<TBLMENU_LIST> lstTBLMENU_LISTChild = listMenu.FindAll(obj => obj.PARENT_ID == Int64.Parse(i_mnuItem.Value));
            clsDAL objDataBase = new clsDAL();

            foreach (TBLMENU_LIST curChildMenu in lstTBLMENU_LISTChild)
            {
                //Kiem tra ngon ngu
                string strMenuName = "";
                switch ((String)Session["gstrLanguage"])
                {
                    case "vi-VN":
                        strMenuName = curChildMenu.MENU_NAME_V;
                        break;
                    case "en-US":
                    default:
                        strMenuName = curChildMenu.MENU_NAME_E;
                        break;
                }

                String menuHTML1 = "";
                menuHTML1 += "<span class=\"itemIndex\" >";
                // Menu names are expected in the form "index. text"; the part up to the dot fills
                // itemIndex and the text after the dot and one space fills itemMenu. For "1.2.
                // Users" this gives "1." and "2. Users".
                menuHTML1 += strMenuName.Substring(0, strMenuName.IndexOf('.') + 1);
                menuHTML1 += "</span>";
                menuHTML1 += "<span class=\"itemMenu\" >";
                // A name with no dot or with nothing after the dot makes Substring throw.
                menuHTML1 += strMenuName.Substring(strMenuName.IndexOf('.') + 2, strMenuName.Length - strMenuName.IndexOf('.') - 2);
                menuHTML1 += "</span>";

                //Tao menu item con
                MenuItem mi = new MenuItem(strMenuName, curChildMenu.ID.ToString());
                i_mnuItem.ChildItems.Add(mi);

                // Recursion runs before the path check so an item with no path is still kept when
                // it has children.
                loadMenu(mi, ref listMenu);

                if ((curChildMenu.PATH != null) && (curChildMenu.PATH != ""))
                {
                    //Tao path ma xet them Menu Item vao
                    mi.NavigateUrl = "~/Modules/" + curChildMenu.PATH;
                }
                else if (mi.ChildItems.Count == 0)
                {
                    //Xoa Menu Item khi menu item con va path null
                    i_mnuItem.ChildItems.Remove(mi);
                }
            }
        }

        /// <summary>
        /// Lay BaseUrl
        /// </summary>
        /// <returns></returns>
        public String fcnGetBaseURL()
        {
            String strPro = Request.ServerVariables["SERVER_PORT_SECURE"];
            if ((strPro == null) || (strPro == "0"))
                strPro = "http://";
            else
                strPro = "https://";
            String strUrl = Request.Url.Host;
            String strPort = Request.ServerVariables["SERVER_PORT"];
            if ((strPort == null) || (strPort == "80") || (strPort == "443"))
                strPort = "";
            else
                strPort = ":" + strPort;
            String strPath = Request.ApplicationPath;
            // ApplicationPath is "/" for a site root and needs no trailing slash added.
            if (strPath.Length > 1)
                strPath = strPath + "/";
            return strPro + strUrl + strPort + strPath;
        }

        /// <summary>
        /// Click MenuItem
        /// Action -->Navigate Menu sau khi load Menu
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void mnuMain_MenuItemClick(object sender, MenuEventArgs e)
        {
            String strLanguage = "";
            Int64 intMENUID = Int64.Parse(e.Item.Value);
            // Menu IDs 67 and 68 are the language entries, Vietnamese and English; other items do
            // nothing here.
            if (intMENUID <= 68 && intMENUID >= 67)
            {
                switch (intMENUID - 67)
                {
                    case 0: //language = vietnamese
                        strLanguage = "vi-VN";
                        break;
                    case 1: //language = english
                        strLanguage = "en-US";
                        break;
                    default:
                        break;
                }
            }

            if (strLanguage.Length > 0)
            {
                fcnSetLanguage(strLanguage);
            }
        }

        /// <summary>
        /// Logout - Click Logout LinkButton
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void lbtLogout_Click(object sender, EventArgs e)
        {
            if (Session["HDD_ID"] != null)
            {
                subLogoff();
            }
            else
            {
                subRemoveSession();
            }
            // The redirect runs whether or not logoff succeeded.
            Response.Redirect(fcnGetBaseURL() + "Modules/Login/frmLogin.aspx");
        }

        #endregion

        /// <summary>
        /// Cap nhat thong tin ngon ngu su dung vao Cookie
        /// </summary>
        /// <param name="i_Language"></param>
        private void fcnSetLanguage(String i_Language)
        {
            Session["gstrLanguage"] = i_Language;
            System.Web.HttpCookie objLangCookie = new System.Web.HttpCookie("gstrLanguage", i_Language);
            Response.SetCookie(objLangCookie);            
            // Returning to the referring page reloads it under the new culture; a request without
            // a referrer throws here.
            Response.Redirect(Request.UrlReferrer.AbsoluteUri);
        }

        /// <summary>
        /// Swaps between English and Vietnamese; the link shows the other language's code.
        /// </summary>
        protected void lingLang_Click(object sender, EventArgs e)
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string strLang = Session["gstrLanguage"].ToString();
                    if (strLang == "en-US")
                    {
                        Session["gstrLanguage"] = "vi-VN";
                        linkLang.Text = "EN";
                    }
                    else
                    {
                        Session["gstrLanguage"] = "en-US";
                        linkLang.Text = "VN";
                    }
                    System.Web.HttpCookie objLangCookie = new System.Web.HttpCookie("gstrLanguage", Session["gstrLanguage"].ToString());
                    Response.SetCookie(objLangCookie);
                    // The redirect's ThreadAbortException is caught below and written to the log
                    // file.
                    Response.Redirect(Request.UrlReferrer.AbsoluteUri);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Master.lingLang_Click", ex.Message);
            }
        }
    }
}
