using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using NHibernate.Criterion;

namespace CITAD.Web
{
    /// <summary>
    /// Dang nhap: checks the user (TBLUSER), finds the client PC among the registered ones
    /// (TBLHDD_SERIAL), records the login (TBLLOGIN, TBLUSER_LOG) and sets the session keys that
    /// the master and the pages read, then opens Default.aspx.
    /// </summary>
    public partial class frmLogin : System.Web.UI.Page
    {
        private const string C_strWrongLogin = "Tên đăng nhập hoặc mật khẩu không đúng.";
        private const string C_strUserLocked = "Người sử dụng đã bị khóa.";
        private const string C_strPCNotRegistered = "Máy tính này chưa được đăng ký hoặc đã bị khóa.";
        private const string C_strEmpty = "Hãy nhập tên đăng nhập và mật khẩu.";
        // Read by frmChangePass.aspx (PASSWORD_CHANGE) for a user who must change the password.
        private const string C_strLoginIDForChangePass = "gstrLoginID_ForChangePass";

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                txtUserID.Focus();
            }
        }

        protected override void InitializeCulture()
        {
            if (Session["gstrLanguage"] != null)
            {
                CultureInfo ci = new CultureInfo((string)Session["gstrLanguage"]);
                Thread.CurrentThread.CurrentCulture = ci;
                Thread.CurrentThread.CurrentUICulture = ci;
            }
            base.InitializeCulture();
        }

        protected void btnLogin_Click(object sender, EventArgs e)
        {
            string strUserID = txtUserID.Text.Trim();
            if (strUserID == "" || txtPassword.Text.Trim() == "")
            {
                lblMessage.Text = C_strEmpty;
                return;
            }
            try
            {
                TBLUSER objUser = new TBLUSERModule().GetById(strUserID);
                if (objUser == null || fcnMD5Hash(txtPassword.Text.Trim()) != (objUser.PASSWORDS + "").ToUpper())
                {
                    lblMessage.Text = C_strWrongLogin;
                    return;
                }
                if (objUser.IS_LOCKED == "1")
                {
                    lblMessage.Text = C_strUserLocked;
                    return;
                }
                TBLHDD_SERIAL objPC = fcnGetPC();
                if (objPC == null || objPC.IS_LOCKED == "1")
                {
                    lblMessage.Text = C_strPCNotRegistered;
                    return;
                }
                if ((objUser.CHANGE_PASSWORD_AT_NEXT_LOGIN + "").Trim() == "T")
                {
                    Session[C_strLoginIDForChangePass] = objUser.ID;
                    Response.Redirect("frmChangePass.aspx", false);
                    return;
                }

                subSaveLogin(objUser.ID, objPC.ID);

                Session.Remove("arr_citad_menu");
                Session["gstrLoginID"] = objUser.ID;
                Session["gstrLoginName"] = string.IsNullOrEmpty(objUser.USER_NAME) ? objUser.ID : objUser.USER_NAME;
                Session["HDD_id"] = (Int64)objPC.ID;
                Session["IKEY_SERIAL_NUMBER"] = fcnGetIKEY_SERIAL_NUMBER(objUser.ID);
                Response.Redirect("~/Default.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("frmLogin.btnLogin_Click", ex.Message);
                lblMessage.Text = clsCommon.fcnGetMessage("MSG001");
            }
        }

        /// <summary>
        /// The registered PC of this client: by the address the page's script reads on the client
        /// (as RegisterPC registers it), else, when the browser gives none, by the client's host
        /// name as the computer name.
        /// </summary>
        private TBLHDD_SERIAL fcnGetPC()
        {
            TBLHDD_SERIALModule objModule = new TBLHDD_SERIALModule();
            List<TBLHDD_SERIAL> lstPC;
            if (hidMAC.Value.Trim() != "")
            {
                lstPC = objModule.GetByCriteria(Restrictions.Eq("HDD_SERIAL", hidMAC.Value.Trim()));
            }
            else
            {
                lstPC = objModule.GetByCriteria(Restrictions.Eq("COMPUTER_NAME", fcnGetClientName()));
            }
            return lstPC.Count > 0 ? lstPC[0] : null;
        }

        private string fcnGetClientName()
        {
            try
            {
                return Dns.GetHostEntry(Request.UserHostAddress).HostName;
            }
            catch (Exception)
            {
                return Request.UserHostAddress;
            }
        }

        /// <summary>
        /// TBLLOGIN row of this user on this PC (frmUsing lists them; logout and Session_End
        /// delete it) and the log-in entry of TBLUSER_LOG.
        /// </summary>
        private void subSaveLogin(string i_strUserID, long i_lngHDD_ID)
        {
            TBLLOGINModule objLoginModule = new TBLLOGINModule();
            try
            {
                objLoginModule.BeginTransaction();
                TBLLOGIN objLogin = objLoginModule.GetById(new TBLLOGIN.DomainObjectID(i_lngHDD_ID, i_strUserID));
                if (objLogin == null)
                {
                    objLogin = new TBLLOGIN(new TBLLOGIN.DomainObjectID(i_lngHDD_ID, i_strUserID));
                    objLogin.LOGINAT = DateTime.Now.ToString(clsCommon.CitadDateFormat);
                    objLoginModule.Save(objLogin);
                }
                else
                {
                    objLogin.LOGINAT = DateTime.Now.ToString(clsCommon.CitadDateFormat);
                }
                clsCommon.subInsertLog(i_strUserID, i_lngHDD_ID, (long)CitadMenuID.LogIn);
                objLoginModule.Commit();
            }
            catch (Exception)
            {
                if (objLoginModule.HaveTransaction())
                    objLoginModule.Rollback();
                throw;
            }
        }

        /// <summary>
        /// Serial number of the user's signing certificate (the one on the iKey), which the
        /// approve pages add to the signed content; "" for a user who has none.
        /// </summary>
        private string fcnGetIKEY_SERIAL_NUMBER(string i_strUserID)
        {
            try
            {
                return clsCommon.fcnGetUSER_CERT(i_strUserID, (string)Application["gstrCI_ID"]).ID;
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>
        /// MD5 of the password as upper-case hex, as TBLUSER.PASSWORDS holds it.
        /// </summary>
        private static string fcnMD5Hash(string i_strPassword)
        {
            byte[] bytHash = MD5.Create().ComputeHash(Encoding.ASCII.GetBytes(i_strPassword));
            StringBuilder sbHash = new StringBuilder();
            foreach (byte b in bytHash)
            {
                sbHash.Append(b.ToString("X2"));
            }
            return sbHash.ToString();
        }
    }
}
