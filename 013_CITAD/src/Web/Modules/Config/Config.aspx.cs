/*
 * A settings page where an operator views and edits two database connections, the main one and a
 * gateway one, kept as keys in the site's appSettings. On first load it fills the two dialect
 * lists, shows the stored values with passwords decrypted, and enables the save buttons from the
 * user's action right. Each save handler checks that right again and requires a server name for
 * SQL Server. It then calls prcUpdateAppSetting, which builds a connection string, tests it,
 * writes the keys with the password encrypted, saves Web.Config and unloads the app domain. Across
 * the page, index 0 of a dialect list means SQL Server and index 1 means Oracle.
 */
using System;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using CITAD.Common;
using System.IO;

namespace CITAD.Web.Modules.Config
{
    public partial class Config : System.Web.UI.Page
    {
        String cofgname = "";

        /// <summary>
        /// The order of adding items fixes the indexes the rest of the page tests: 0 is SQL Server
        /// with value MsSql2000, and 1 is ORACLE.
        /// </summary>
        private void fcnInitForm()
        {
            cboDbType.Items.Add(new ListItem("SQL SERVER", "MsSql2000"));
            cboDbType.Items.Add(new ListItem("ORACLE", "ORACLE"));
            cboDbTypeGTW.Items.Add(new ListItem("SQL SERVER", "MsSql2000"));
            cboDbTypeGTW.Items.Add(new ListItem("ORACLE", "ORACLE"));
        }

        /// <summary>
        /// Writes the main connection when s2DB is "" and the gateway connection for any other
        /// value. Nothing is written unless the built connection string passes fcnCheckConnection.
        /// Every key it sets must already exist in appSettings, since a missing key makes the
        /// indexer return null; the resulting exception is only logged by the outer catch.
        /// </summary>
        private void prcUpdateAppSetting(string s2DB)
        {
            try
            {
                //' Update Web.Config
                string p_dialect, p_server, p_password, p_user_id, p_initial_catalog;
                // The read-only attribute is cleared on the physical file so that oConfig.Save
                // further down can write it.
                string strFilePath = AppDomain.CurrentDomain.BaseDirectory.ToString() + "\\Web.Config";
                System.IO.FileInfo stafileInfo = new System.IO.FileInfo(strFilePath);
                if (stafileInfo.IsReadOnly)
                {
                    stafileInfo.IsReadOnly = false;
                }
                System.Configuration.Configuration oConfig = System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration("~");
                AppSettingsSection oAppSettings = (AppSettingsSection)oConfig.GetSection("appSettings");
                // If the section is missing, the method ends with no change and no message.
                if (oAppSettings != null)
                {
                    //' Thay doi nguon CSDL
                    //'/' CHU Y  Default_schema la UserID nhung trong tai khoan SQL Server la {TENDB}.dbo
                    if (cboDbType.SelectedValue == "ORACLE")
                    {
                        oAppSettings.Settings["default_schema"].Value = txtUserID.Text.Trim();
                    }
                    else
                    {
                        oAppSettings.Settings["default_schema"].Value = txtDataBase.Text.Trim() + ".dbo";
                    }

                    string _connect = "";
                    // The main branch reads the left-hand controls and the gateway branch reads
                    // the GTW controls, so the same string-building and test code serves both.
                    if (s2DB == "")
                    {
                        if (cboDbType.SelectedValue == "ORACLE")
                        {
                            oAppSettings.Settings["default_schema"].Value = txtUserID.Text.Trim();
                        }
                        else
                        {
                            oAppSettings.Settings["default_schema"].Value = txtDataBase.Text.Trim() + ".dbo";
                        }

                        p_dialect = cboDbType.SelectedValue;
                        p_server = txtServer.Text.Trim();
                        p_password = txtPassword.Text.Trim();
                        p_user_id = txtUserID.Text.Trim();
                        p_initial_catalog = txtDataBase.Text.Trim();
                    }
                    else
                    {
                        p_dialect = cboDbTypeGTW.SelectedValue;
                        p_server = txtServerGTW.Text.Trim();
                        p_password = txtPasswordGTW.Text.Trim();
                        p_user_id = txtUserIDGTW.Text.Trim();
                        p_initial_catalog = txtDatabaseGTW.Text.Trim();
                    }
                    if (p_dialect == "ORACLE")
                    {
                        // For Oracle the database box is used as the data source and the server
                        // box is ignored, which matches the page clearing and disabling the server
                        // box for Oracle.
                        _connect = "Data Source =" + p_initial_catalog + ";Password=" + p_password + ";Persist Security Info=True;User ID=" + p_user_id;
                    }
                    else
                    {
                        // For example, server db01, catalog CITAD, user sa and password x give
                        // "Data Source=db01;Initial Catalog=CITAD;User ID=sa; pwd = x".
                        _connect = "Data Source=" + p_server + ";Initial Catalog=" + p_initial_catalog + ";User ID=" + p_user_id + "; pwd = " + p_password;
                    }
                    //' Kiem tra ket noi CSDL
                    bool bln_isConnect = clsCommon.fcnCheckConnection(_connect, p_dialect);
                    // The method returns here before Save, so the default_schema values set above
                    // stay in memory only and the file is unchanged.
                    if (!bln_isConnect)
                    {
                        MessageBox1.Show("MORG130: " + clsCommon.fcnGetMessage("MORG130"), global::CITAD.Common.MessageBoxType.Error);
                        return;
                    }

                    if (s2DB == "")
                    {
                        // The dialect key is written only for the main connection. The gateway
                        // dialect is used just to build and test its string.
                        oAppSettings.Settings["dialect"].Value = p_dialect;

                        oAppSettings.Settings["server"].Value = p_server;
                        oAppSettings.Settings["initial_catalog"].Value = p_initial_catalog;
                        oAppSettings.Settings["user_id"].Value = p_user_id;
                        // Encrypt(…, true) must pair with the Decrypt(…, true) in
                        // prcShowAppSetting, or the page will show a wrong password on the next
                        // load.
                        oAppSettings.Settings["password"].Value = global::CITAD.MaHoa.clsMaHoa.Encrypt(p_password, true);
                    }
                    else
                    {
                        //' Update CSDL GTW
                        oAppSettings.Settings["server_gtw"].Value = p_server;
                        oAppSettings.Settings["initial_catalog_gtw"].Value = p_initial_catalog;
                        oAppSettings.Settings["user_id_gtw"].Value = p_user_id;
                        oAppSettings.Settings["password_gtw"].Value = global::CITAD.MaHoa.clsMaHoa.Encrypt(p_password, true);
                    }
                    //' Save the changes in all external configuration files
                    try
                    {
                        oConfig.Save();
                        // The site restarts on the saved settings, as IIS does when Web.Config
                        // changes (Mono does not for a change the site saves itself).
                        HttpRuntime.UnloadAppDomain();
                        // Once this flag is "1", subLoadButtons checks the user's SAVE right
                        // instead of leaving the buttons as they are.
                        Application["ciConnected"] = "1";
                    }
                    catch (Exception _ex)
                    {
                        MessageBox1.Show("MORG129: " + clsCommon.fcnGetMessage("MORG129"), global::CITAD.Common.MessageBoxType.Error);
                        clsCommon.fcnWriteLogFile("Config.Config.prcUpdateAppSetting", _ex.Message);
                        return;
                    }

                    // The success message is shown only when Save succeeds, since the catch above
                    // returns first.
                    MessageBox1.Show("MORG96: " + clsCommon.fcnGetMessage("MORG96"), global::CITAD.Common.MessageBoxType.Info);
                }
            }
            catch (Exception _innerEx)
            {
                // Errors from this outer path are logged with the innermost exception's message
                // and no message is shown to the user.
                Exception ex = _innerEx;
                while (ex.InnerException != null)
                {
                    ex = ex.InnerException;
                }

                clsCommon.fcnWriteLogFile("Config.Config.prcUpdateAppSetting", ex.Message);
            }
        }

        /// <summary>
        /// Copies each appSettings key that is present into its control, leaving the control
        /// unchanged for an absent key. It then enables or clears the server boxes to match the
        /// dialect. Setting SelectedValue to a value that is not in the list throws, so the catch
        /// skips every later field.
        /// </summary>
        private void prcShowAppSetting()
        {
            try
            {
                if (System.Configuration.ConfigurationManager.AppSettings["dialect"] != null)
                {
                    cboDbType.SelectedValue = System.Configuration.ConfigurationManager.AppSettings["dialect"];
                    // No gateway dialect key is read, so the gateway list always shows the main
                    // dialect on load.
                    cboDbTypeGTW.SelectedIndex = cboDbType.SelectedIndex;
                }
                if (System.Configuration.ConfigurationManager.AppSettings["server"] != null)
                {
                    txtServer.Text = System.Configuration.ConfigurationManager.AppSettings["server"];
                }
                if (System.Configuration.ConfigurationManager.AppSettings["initial_catalog"] != null)
                {
                    txtDataBase.Text = System.Configuration.ConfigurationManager.AppSettings["initial_catalog"];
                }
                if (System.Configuration.ConfigurationManager.AppSettings["user_id"] != null)
                {
                    txtUserID.Text = System.Configuration.ConfigurationManager.AppSettings["user_id"];
                }
                if (System.Configuration.ConfigurationManager.AppSettings["password"] != null)
                {
                    // Decrypt must use the same flag as the Encrypt call in prcUpdateAppSetting.
                    txtPassword.Text = global::CITAD.MaHoa.clsMaHoa.Decrypt(System.Configuration.ConfigurationManager.AppSettings["password"],true);
                }

                //' Show Update CSDL GTW
                if (System.Configuration.ConfigurationManager.AppSettings["server_gtw"] != null)
                {
                    txtServerGTW.Text = System.Configuration.ConfigurationManager.AppSettings["server_gtw"];
                }
                if (System.Configuration.ConfigurationManager.AppSettings["initial_catalog_gtw"] != null)
                {
                    txtDatabaseGTW.Text = System.Configuration.ConfigurationManager.AppSettings["initial_catalog_gtw"];
                }
                if (System.Configuration.ConfigurationManager.AppSettings["user_id_gtw"] != null)
                {
                    txtUserIDGTW.Text = System.Configuration.ConfigurationManager.AppSettings["user_id_gtw"];
                }
                if (System.Configuration.ConfigurationManager.AppSettings["password_gtw"] != null)
                {
                    txtPasswordGTW.Text = global::CITAD.MaHoa.clsMaHoa.Decrypt(System.Configuration.ConfigurationManager.AppSettings["password_gtw"], true);
                }

                //' Mac pelroro
                if (cboDbType.SelectedIndex == 0)
                {
                    lblServer.Enabled = true;
                    txtServer.Enabled = true;
                }
                else
                {
                    lblServer.Enabled = false;
                    txtServer.Enabled = false;
                    txtServer.Text = "";
                }

                // The same rule is applied to the gateway controls, and focus goes to the first
                // box that can be filled.
                bool bln_oracle = (cboDbType.SelectedIndex == 1);
                cboDbTypeGTW.SelectedIndex = cboDbType.SelectedIndex;
                lblServer_GW.Enabled = !bln_oracle;
                txtServerGTW.Enabled = !bln_oracle;
                if (bln_oracle == true)
                {
                    txtServer.Text = "";
                    txtServerGTW.Text = "";
                    ScriptManager1.SetFocus(txtDataBase);
                }
                else
                {
                    ScriptManager1.SetFocus(txtServer);
                }
            }
            catch (Exception _innerEx)
            {
                clsCommon.fcnWriteLogFile("Config.Config.prcShowAppSetting", _innerEx.Message);
            }
        }

        /// <summary>
        /// Enables both save buttons only when the right string for the login in Session contains
        /// "SAVE". This check runs only after the site has been marked connected; before that, the
        /// buttons keep whatever state they already have.
        /// </summary>
        private void subLoadButtons()
        {
            string right = "";
            const int MODID = 80;

            if ((string)(Application["ciConnected"]) == "1")
            {
                right = clsCommon.fcnGetActionRight(Convert.ToString(Session["gstrLoginID"]), MODID);
                // Any occurrence of SAVE in the returned string counts, wherever it appears.
                if (right.IndexOf("SAVE") < 0)   //Không có quyền
                    btnSave.Enabled = false;
                else
                    btnSave.Enabled = true;
                btnSaveGTW.Enabled = btnSave.Enabled;
            }
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // MessageBox1 needs the script manager on every request, including postbacks, before
            // any Show call.
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (!this.Page.IsPostBack)
            {
                if ((string)Session["configname"] == "gtw")
                    cofgname = "_gtw";

                // The lists must be filled before prcShowAppSetting selects a dialect, and the
                // buttons are set last.
                fcnInitForm();
                prcShowAppSetting();
                subLoadButtons();
            }
        }

        protected void btnSave_Click(object sender, EventArgs e)
        {
            // The right is read again on the click, which reaches the server even from a
            // disabled button.
            subLoadButtons();
            if (!btnSave.Enabled) return;
            // A server name is required only when the dialect is not Oracle. The test is for an
            // exact "", so a box holding only spaces passes here and is trimmed to empty later.
            if (cboDbType.SelectedIndex != 1)
            {
                if (txtServer.Text == "")
                {
                    MessageBox1.Show("MSGSVNULL: " + clsCommon.fcnGetMessage("MSGSVNULL"), MessageBoxType.Error);
                    txtServer.Focus();
                    return;
                }
            }
            prcUpdateAppSetting("");
        }

        protected void btnSaveGTW_Click(object sender, EventArgs e)
        {
            subLoadButtons();
            if (!btnSaveGTW.Enabled) return;
            // Same check as btnSave_Click, but it reads the gateway dialect and server box.
            if (cboDbTypeGTW.SelectedIndex != 1)
            {
                if (txtServerGTW.Text == "")
                {
                    MessageBox1.Show("MSGSVNULL: " + clsCommon.fcnGetMessage("MSGSVNULL"), MessageBoxType.Error);
                    txtServerGTW.Focus();
                    return;
                }
            }
            prcUpdateAppSetting("gtw");
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Passing false does not end the response, so the rest of the page lifecycle still
            // runs after the redirect is set.
            Response.Redirect("~/Default.aspx", false);
        }

        protected void btnCloseGTW_Click(object sender, EventArgs e)
        {
            Response.Redirect("~/Default.aspx", false);
        }

        /// <summary>
        /// Changing the main dialect also sets the gateway dialect to match. For Oracle it clears
        /// and disables both server boxes.
        /// </summary>
        protected void cboDbType_SelectedIndexChanged(object sender, EventArgs e)
        {
            cboDbTypeGTW.SelectedIndex = cboDbType.SelectedIndex;
            bool bln_oracle = (cboDbType.SelectedIndex == 1);
            lblServer.Enabled = !bln_oracle;
            txtServer.Enabled = !bln_oracle;
            lblServer_GW.Enabled = !bln_oracle;
            txtServerGTW.Enabled = !bln_oracle;

            if (bln_oracle == true)
            {
                txtServer.Text = "";
                txtServerGTW.Text = "";
                ScriptManager1.SetFocus(txtDataBase);
            }
            else
            {
                ScriptManager1.SetFocus(txtServer);
            }
        }

        /// <summary>
        /// Only the gateway controls change here, so the two lists can differ until the next first
        /// load resets the gateway list to the main one.
        /// </summary>
        protected void cboDbTypeGTW_SelectedIndexChanged(object sender, EventArgs e)
        {
            bool bln_oracle = (cboDbTypeGTW.SelectedIndex == 1);
            txtServerGTW.Enabled = !bln_oracle;
            lblServer_GW.Enabled = !bln_oracle;
            if (bln_oracle == true)
            {
                txtServerGTW.Text = "";
                ScriptManager1.SetFocus(txtDatabaseGTW);
            }
            else
            {
                ScriptManager1.SetFocus(txtServerGTW);
            }
        }

        protected void txtUserIDGTW_TextChanged(object sender, EventArgs e)
        {
        }

        protected void cboOracleHome_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
    }
}
