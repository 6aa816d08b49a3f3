/*
 * Shows one environment-control record (ID, value and description) and lets the user save a new
 * value and description. The record key comes from a CITADSession named by C_EnvConTrolList. On
 * first load, when that list has entries, its first item goes into hidType and the record is
 * loaded. Saving from the menu first validates the fields, then re-reads the record by hidType and
 * writes it inside a transaction. Failures are logged and shown, not thrown, except in
 * InitializeCulture.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.SqlClient;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Web.Modules.ThongTinHeThongNganHang
{
    public partial class frmEnv_Control_Detail : System.Web.UI.Page
    {
        /// <summary>
        /// Name of the session list that the list page fills; item 0 is the key of the record to
        /// show.
        /// </summary>
        const string C_EnvConTrolList = "arrTYPE_frmEnvConTrolList";

        private CITADSession m_objCITADSession;

        private TBLENV_CONTROLModule mdlTBLENV_CONTROL = new TBLENV_CONTROLModule();

        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Assigned on every request, before any handler can call MessageBox1.Show.
                MessageBox1.ScriptManager1 = ScriptManager1;

                m_objCITADSession = new CITADSession(C_EnvConTrolList);

                // On postbacks the key comes from hidType, which a HiddenField keeps across
                // postbacks. If the session list is empty, the form stays blank and hidType stays
                // empty.
                if ((!Page.IsPostBack) && (m_objCITADSession.Count > 0))
                {
                    subSetAction();

                    hidType.Value = m_objCITADSession.Item(0);

                    subShowRecord(hidType.Value);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ThongTinHeThongNganHang.frmEnvControlDetail.Page_Load", ex.Message);
            }
        }

        private void subSetAction()
        {
        }

        private void subShowRecord(string i_strType)
        {
            try
            {
                // If the record is missing or a field is null, the exception is caught and logged,
                // and the fields filled so far stay as they are.
                TBLENV_CONTROL temp = mdlTBLENV_CONTROL.GetById(i_strType);

                // The name box holds the record key, so it is read-only and cannot be edited.
                txtTenThamSo.ReadOnly = true;

                txtTenThamSo.Text = temp.ID.ToString();
                txtGiaTri.Text = temp.VALUE.ToString();
                txtMoTa.Text = temp.DESCRIPTION.ToString();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ThongTinHeThongNganHang.frmEnvControlDetail.subShowRecord", ex.Message);
            }
        }

        /// <summary>
        /// Collects every message instead of stopping at the first. An empty value adds only
        /// MORG111 and skips its length check. The description may be empty and is only checked
        /// against MaxLength. The method returns true only when nothing was added.
        /// </summary>
        private bool fcnValidForm(out ArrayList o_arrErr)
        {
            o_arrErr = new ArrayList();
           
            if (txtGiaTri.Text.Trim().Length == 0)
            {
                o_arrErr.Add(clsCommon.fcnGetMessage("MORG111"));
            }
            else if (!clsCommon.fcnCheckLength(txtGiaTri.Text.Trim(), txtGiaTri.MaxLength))
            {
                o_arrErr.Add(lblGiaTri.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"));
            }

            if (!clsCommon.fcnCheckLength(txtMoTa.Text.Trim(), txtMoTa.MaxLength))
            {
                o_arrErr.Add(lblMoTa.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"));
            }

           return (o_arrErr.Count == 0);
        }

        /// <summary>
        /// The record is fetched again by hidType, not by the name text box. Any failure, including
        /// a commit failure, rolls back, shows MORG104 and logs the error.
        /// </summary>
        private void subUpdate()
        {
            try
            {
                TBLENV_CONTROL temp = mdlTBLENV_CONTROL.GetById(hidType.Value);
 
                temp.ID = txtTenThamSo.Text.Trim();
                temp.VALUE = txtGiaTri.Text.Trim();
                temp.DESCRIPTION = txtMoTa.Text.Trim();
                
                mdlTBLENV_CONTROL.BeginTransaction();
                mdlTBLENV_CONTROL.SaveOrUpdate(temp);
                mdlTBLENV_CONTROL.Commit();

                MessageBox1.Show("MORG148: " + clsCommon.fcnGetMessage("MORG148"), MessageBoxType.Info);
            }
            catch (Exception ex)
            {
                mdlTBLENV_CONTROL.Rollback();

                MessageBox1.Show("MORG104: " + clsCommon.fcnGetMessage("MORG104"), MessageBoxType.Error);

                clsCommon.fcnWriteLogFile("ThongTinHeThongNganHang.frmEnvControlDetail.fcnUpdate", ex.Message);
            }
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value)
            {
                case "mnuClose":
                    // With endResponse set to false, the rest of the page lifecycle still runs
                    // after the redirect is issued.
                    Response.Redirect("frmEnv_Control_List.aspx", false);
                    break;
                case "mnuSave":
                    ArrayList aryErr;

                    if (fcnValidForm(out aryErr))
                    {
                        subUpdate();
                    }
                    else
                    {
                        MessageBox1.Show(aryErr);
                    }
                    break;
            }
        }

        protected override void InitializeCulture()
        {
            try
            {
                // Without a session language, the page keeps its default culture.
                if (Session["gstrLanguage"] != null)
                {
                    string strLang;
                    strLang = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(strLang);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }

                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
