/*
 * Handles application and session lifetime events for the site. At start-up it checks the database
 * using settings from web.config and records the result in Application["ciConnected"]. If the
 * check succeeds, it caches the working date, the TAD, bank IDs, a version date and the log switch
 * in application state. Each session starts in Vietnamese with a timeout read from the environment
 * table, and its login row is deleted when the session ends. Before each handler runs, the session
 * culture is applied to the thread. After each request, the NHibernate session is rolled back or
 * flushed and then closed.
 */
using System;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using CITAD.Data;
using System.Globalization;
using System.Threading;
using CITAD.Common;
using CITAD.MaHoa;
using CITAD.Core.Domain;
using System.Web.Configuration;


namespace CITAD.Web
{
    public class Global : System.Web.HttpApplication
    {
        #region "Event Handler"
        protected void Application_Start(object sender, EventArgs e)
        {
            try
            {
                // 3600 seconds, so long-running pages are not cut off by the default script
                // timeout.
                Server.ScriptTimeout = 3600; // 1 gio
            }
            catch (Exception ex) { }

            try
            {
                // When the check fails, none of the application values below are set, so pages
                // reading them get null.
                if (CheckDBConnection())
                {
                    TBLENV_CONTROLModule mdlENV_CONTROL = new TBLENV_CONTROLModule();

                    // lay ngay lam viec cua CITAD
                    Application["gstrCI_Date"] = mdlENV_CONTROL.GetById("GLOBAL_DATE").VALUE;
                    // Each GetById assumes its row exists. A missing row throws here and is logged
                    // by the catch below, leaving later keys unset.
                    Application["gstrTAD_Code"] = mdlENV_CONTROL.GetById("TAD_ID").VALUE;
                    Application["gstrCI_ID"] = mdlENV_CONTROL.GetById("BANK_ID").VALUE;
                    Application["gstrCI_Code"] = mdlENV_CONTROL.GetById("BANK_CODE").VALUE;
                    Application["gstrVer_Date"] = GetVerDateFromDB();
                    TBLENV_CONTROL objWriteLog = new TBLENV_CONTROL();
                    objWriteLog = mdlENV_CONTROL.GetById("WRITE_LOG");
                    // A missing WRITE_LOG row defaults to "0". Any present value is copied as
                    // stored.
                    if (objWriteLog == null)
                    {
                        Application["WRITE_LOG"] = "0";
                    }
                    else
                    {
                        Application["WRITE_LOG"] = objWriteLog.VALUE;
                    }
                }
            }
            catch (Exception ex)
            {
                // Unwraps to the innermost exception so the log shows the root cause rather than
                // an ORM or type-initializer wrapper.
                while (ex.InnerException != null)
                    ex = ex.InnerException;
                clsCommon.fcnWriteLogFile("Global.Application_Start", ex.Message);
            }
        }

        public bool CheckDBConnection()
        {
            string strDialecct = "";
            string strConnectionString = "";
            string strServer = "";
            string strPass = "";
            string strUser = "";
            string strDatabase = "";
            bool b;
            try
            {
                // The flag starts at "0" so that any failure or exception below leaves it marking
                // the database as unreachable.
                Application["ciConnected"] = "0";
                System.Configuration.Configuration webConfig = WebConfigurationManager.OpenWebConfiguration("~");
                AppSettingsSection appSettings = ((AppSettingsSection)webConfig.GetSection("appSettings"));
                strDialecct = appSettings.Settings["dialect"].Value;
                strConnectionString = "";
                strServer = appSettings.Settings["server"].Value;
                // The stored password is decrypted with clsMaHoa.Decrypt before it goes into the
                // connection string.
                strPass = clsMaHoa.Decrypt(appSettings.Settings["password"].Value, true);
                strUser = appSettings.Settings["user_id"].Value;
                strDatabase = appSettings.Settings["initial_catalog"].Value;
                // For the ORACLE dialect the Data Source is the initial_catalog value and the
                // server setting is not used. Other dialects get server, catalog, user and
                // password as separate keys.
                if (strDialecct == "ORACLE")
                {
                    strConnectionString = "Data Source =" + strDatabase + ";Password=" + strPass + ";Persist Security Info=True;User ID=" + strUser;
                }
                else
                {
                    strConnectionString = strConnectionString + "Data Source=" + strServer + ";";
                    strConnectionString = strConnectionString + "Initial Catalog=" + strDatabase + ";";
                    strConnectionString = strConnectionString + "User ID=" + strUser + ";";
                    strConnectionString = strConnectionString + "Password = " + strPass;                    
                }
                b = clsCommon.fcnCheckConnection(strConnectionString, strDialecct);
                if (b == true)
                {
                    Application["ciConnected"] = "1";                    
                }
                // A missing appSettings key throws before this point and ends in the catch, which
                // returns false.
                return b;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Global.CheckDBConnection", ex.Message);
                return false;
            }
        }

        protected void Session_Start(object sender, EventArgs e)
        {
            try
            {
                // Default culture
                Session["gstrLanguage"] = "vi-VN";
                // PERIOD_LOGOFF is used as the timeout in minutes only when it parses as an
                // integer. Otherwise the configured timeout stays.
                string strPeriod = clsCommon.fcnGetENVControl("PERIOD_LOGOFF");
                int intPeriod;
                if (strPeriod.Trim().Length != 0 && int.TryParse(strPeriod, out intPeriod))
                {
                    Session.Timeout = intPeriod;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Global.Session_Start", ex.Message);
            }

        }

        protected void Session_End(object sender, EventArgs e)
        {
            try
            {
                // Both the login ID and HDD_id must be present and non-empty. Session_End is
                // raised only with in-process session state.
                if (Session["gstrLoginID"] != null && Session["HDD_id"] != null && Session["gstrLoginID"].ToString().Length > 0 && Session["HDD_id"].ToString().Length > 0)
                {
                    string loginUser = (string)Session["gstrLoginID"];
                    long HDD_id = (long)Session["HDD_id"];
                    TBLLOGINModule mdlLogin = new TBLLOGINModule();
                    // The login row is keyed by the pair of hardware-session ID and user ID, and
                    // it is deleted only if it is found.
                    TBLLOGIN.DomainObjectID domainObjLogin = new TBLLOGIN.DomainObjectID(HDD_id, loginUser);
                    TBLLOGIN objLogin = new TBLLOGIN();
                    objLogin = mdlLogin.GetById(domainObjLogin);
                    if (objLogin != null)
                    {
                        mdlLogin.BeginTransaction();
                        mdlLogin.Delete(objLogin);
                        mdlLogin.Commit();
                    }

                }



            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Global.Session_End", ex.Message);
            }
        }
        #endregion
        /// <summary>
        /// Cai dat ngon ngu.
        /// </summary>
        protected void Application_PreRequestHandlerExecute(object sender, EventArgs args)
        {
            try
            {
                // The page's encoding (Web.Config's responseEncoding) named in its Content-Type, as IIS
                // does; Mono names it only once it has been read.
                Response.Charset = Response.ContentEncoding.WebName;
                // Handlers that do not use session state run with a null Session, so the culture
                // is left unchanged for them.
                if (System.Web.HttpContext.Current.Session != null)
                {
                    if (Session["gstrLanguage"] != null)
                    {
                        string sCulture = (string)Session["gstrLanguage"];
                        CultureInfo ci = new CultureInfo(sCulture);
                        Thread.CurrentThread.CurrentCulture = ci;
                        Thread.CurrentThread.CurrentUICulture = ci;
                    }
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Global.Application_PreRequestHandlerExecute", ex.Message);
            }
        }
        protected void Application_EndRequest(Object sender, EventArgs e)
        {
            NHibernate.ISession session;
            try
            {
                // GetSession is called for every request, so the manager's session for this
                // request is ended here.
                session = global::CITAD.Data.NHibernateSessionManager.Instance.GetSession();
            }
            catch (TypeInitializationException)
            {
                // NHibernate could not start (no database: a start that sends every page to
                // Config.aspx; InitSessionFactory logged why), so there is no session to end.
                return;
            }
            if(session != null)
            {
                // An active transaction left open at the end of a request is rolled back.
                // Otherwise pending changes are flushed before the session is closed.
                if (session.Transaction != null && session.Transaction.IsActive)
                {
                    session.Transaction.Rollback();
                }
                else
                {
                    session.Flush();
                }
                session.Close();
            }

        }

        private string GetVerDateFromDB()
        {
            try
            {
                string strCommentOfTrxType901 = "";
                TBLTRX_TYPEModule mdlTBLTRX_TYPE = new TBLTRX_TYPEModule();
                // Transaction type 901's COMMENTS field holds the version date. The lookup runs
                // twice, once to test for a row and once to read it.
                if (mdlTBLTRX_TYPE.GetById("901") != null)
                {
                    strCommentOfTrxType901 = mdlTBLTRX_TYPE.GetById("901").COMMENTS;
                }

                // An empty or missing comment yields the fixed default string.
                if (string.IsNullOrEmpty(strCommentOfTrxType901))
                    return "20160701";

                // The result is discarded. The call only checks that the text parses as a date,
                // and if it does not, the exception leads to the same default.
                clsCommon.fcnShortDateExact(strCommentOfTrxType901);
                return strCommentOfTrxType901;
            }
            catch (Exception e )
            {
                return "20160701";
            }
        }

    }
}
