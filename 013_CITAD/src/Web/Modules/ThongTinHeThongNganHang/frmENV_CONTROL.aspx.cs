/*
 * Edits three environment settings, GRID_SIZE, IKEY_PROVIDER and LANGUAGE, each stored as a
 * TBLENV_CONTROL record keyed by that name. Page_Load prepares the message box and the digits-only
 * regex on every request, so both exist before btnSave_Click reaches subSave. subSave opens one
 * transaction, validates, then loads, changes and updates each record and commits them together.
 * Invalid input or an exception rolls everything back.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Text.RegularExpressions;

using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Web.Modules.ThongTinHeThongNganHang
{
    public partial class frmENV_CONTROL : System.Web.UI.Page
    {
        /// <summary>
        /// Rebuilt in Page_Load on each request; subIsValidForm needs it set first.
        /// </summary>
        private Regex v_objRegex;

        private bool subIsValidForm()
        {
            // Grid size must be one or two digits: "15" passes, while "150", "1a" and "-1" fail.
            // The regex alone accepts an empty string, hence the separate empty test.
            if (txtGRID_SIZE.Text.Trim() == "" || !v_objRegex.IsMatch(txtGRID_SIZE.Text.Trim()) || int.Parse(txtGRID_SIZE.Text.Trim()) < 0 || txtGRID_SIZE.Text.Trim().Length > 2)
            {
                MessageBox1.Show("MORG145: " + clsCommon.fcnGetMessage("MORG145"), MessageBoxType.Error);
                return false;
            }

            if (txtIKEY_PROVIDER.Text.Trim() == "")
            {
                MessageBox1.Show("MORG146: " + clsCommon.fcnGetMessage("MORG146"), MessageBoxType.Error);
                return false;
            }

            // Checks stop at the first failure, so only one message shows. Language is accepted as
            // VN or EN in any letter case.
            if (txtLANGUAGE.Text.Trim() == "" || (txtLANGUAGE.Text.Trim().ToUpper() != "VN" && txtLANGUAGE.Text.Trim().ToUpper() != "EN"))
            {
                MessageBox1.Show("MORG147: " + clsCommon.fcnGetMessage("MORG147"), MessageBoxType.Error);
                return false;
            }

            return true;
        }

        private void subSave()
        {
            TBLENV_CONTROLModule objENV_CONTROLModule = new TBLENV_CONTROLModule();

            objENV_CONTROLModule.BeginTransaction();

            try
            {
                // Validation runs inside the open transaction, so the invalid branch rolls back a
                // transaction that changed nothing.
                if (subIsValidForm())
                {
                    // Each record is matched below by its ID, so it takes the value of its own
                    // textbox.
                    foreach (string strID in new string[] { "GRID_SIZE", "IKEY_PROVIDER", "LANGUAGE" })
                    {
                        TBLENV_CONTROL objENV_CONTROL = objENV_CONTROLModule.GetById(strID);

                        if (objENV_CONTROL.ID == "BANK_ID")
                        {
                            objENV_CONTROL.VALUE = "0";

                            switch (objENV_CONTROL.VALUE.Substring(2, 3))
                            {
                                case "614":
                                case "903":
                                    break;
                                default:
                                    switch (objENV_CONTROL.ID == "APPR_AUTO")
                                    {
                                        case true:
                                            objENV_CONTROL.VALUE = "0";
                                            break;
                                    }
                                    break;
                            }
                        }

                        switch (objENV_CONTROL.ID == "GRID_SIZE")
                        {
                            case true:
                                objENV_CONTROL.VALUE = txtGRID_SIZE.Text.Trim();
                                break;
                        }

                        switch (objENV_CONTROL.ID == "IKEY_PROVIDER")
                        {
                            case true:
                                objENV_CONTROL.VALUE = txtIKEY_PROVIDER.Text.Trim();
                                break;
                        }

                        switch (objENV_CONTROL.ID == "LANGUAGE")
                        {
                            case true:
                                // Stored upper-cased, so "en" is saved as "EN".
                                objENV_CONTROL.VALUE = txtLANGUAGE.Text.Trim().ToUpper();
                                break;
                        }

                        objENV_CONTROLModule.Update(objENV_CONTROL);
                    }
                    // One commit covers all three updates: every setting changes or none does.
                    objENV_CONTROLModule.Commit();
                }
                else
                {
                    objENV_CONTROLModule.Rollback();
                }
            }
            catch (Exception ex)
            {
                objENV_CONTROLModule.Rollback();
                // Errors are logged under the method name and not shown to the user.
                clsCommon.fcnWriteLogFile("CITAD.Web.Modules.ThongTinHeThongNganHang.frmENV_CONTROL.subSave()", ex.Message);
            }
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // Hands the page's script manager to the message box on every request, before the save
            // path can call Show.
            MessageBox1.ScriptManager1 = ScriptManager1;

            v_objRegex = new Regex(@"^\d*$");
        }

        protected void btnSave_Click(object sender, EventArgs e)
        {
            subSave();
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            Response.Redirect("~/Default.aspx", false);
        }
    }
}
