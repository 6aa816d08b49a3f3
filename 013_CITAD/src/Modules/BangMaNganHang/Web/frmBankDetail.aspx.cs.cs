/*
 * Edits one row of TBLCI_LIST through a web form. On first load it fills the four drop-downs. If
 * the list page left an ID in session under C_CIID, it then loads that record and locks the ID
 * box. The Save menu item validates the fields, and hidCIID then picks the path: an empty value
 * inserts through fcnSave, which refuses an existing CI_ID and clears the form on success, and any
 * other value updates through fcnUpdate. The drop-downs must be bound before subShowRecord selects
 * values in them, which is why Page_Load calls the loaders first.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Collections;
using System.Globalization;
using System.Data;
using System.Threading;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Modules.BangMaNganHang.Web
{
    public class frmBankDetail : System.Web.UI.Page
    {
        /// <summary>
        /// Session key under which the list page passes the ID of the record to open; Page_Load
        /// reads it once and then removes it.
        /// </summary>
        private const string C_CIID = "arrID_frmCIList";

        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.WebControls.Menu Menu1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Label lblCI_ID;
        protected System.Web.UI.WebControls.TextBox txtCi_ID;
        protected System.Web.UI.WebControls.Label lblCI_SYSTEM_ID;
        protected System.Web.UI.WebControls.DropDownList cboCI_SYSTEM_ID;
        protected System.Web.UI.WebControls.Label lblCI_CODE;
        protected System.Web.UI.WebControls.TextBox txtCi_Code;
        protected System.Web.UI.WebControls.Label lblBRANCH_NAME;
        protected System.Web.UI.WebControls.TextBox txtBRANCH_NAME;
        protected System.Web.UI.WebControls.Label lblBank_Name;
        protected System.Web.UI.WebControls.TextBox txtBank_Name;
        protected System.Web.UI.WebControls.Label lblCI_Class;
        protected System.Web.UI.WebControls.DropDownList cboCI_Class;
        protected System.Web.UI.WebControls.CheckBox chkCI_TYPE;
        protected System.Web.UI.WebControls.Label lblLoaiTV;
        protected System.Web.UI.WebControls.TextBox txtLoaiTV;
        protected System.Web.UI.WebControls.Label lblSERVER_ID;
        protected System.Web.UI.WebControls.DropDownList cboSERVER_ID;
        protected System.Web.UI.WebControls.Label lblStatus;
        protected System.Web.UI.WebControls.RadioButton rdbUsing;
        protected System.Web.UI.WebControls.RadioButton rdbNotUse;
        protected System.Web.UI.WebControls.Label lblPROVINCE_ID;
        protected System.Web.UI.WebControls.DropDownList cboPROVINCE_ID;
        protected System.Web.UI.WebControls.Label lblADDRESS;
        protected System.Web.UI.WebControls.TextBox txtADDRESS;
        protected System.Web.UI.WebControls.Label lblPHONE_NUMBER;
        protected System.Web.UI.WebControls.TextBox txtPHONE_NUMBER;
        /// <summary>
        /// Holds the ID of the record being edited and survives postbacks; an empty value means the
        /// form describes a new record, so Save inserts instead of updating.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidCIID;
        protected CITAD.Controls.MessageBox MessageBox1;

        #region SUBROUTINE

        /// <summary>
        /// Shows CI_SYSTEM_NAME and posts ID; fcnSave and fcnUpdate parse the posted value with
        /// long.Parse, so it must stay numeric.
        /// </summary>
        private void subLoadCboCI_SYSTEM_ID()
        {
            try
            {
                TBLCI_SYSTEMModule l_mdlTBLCI_SYSTEMModule = new TBLCI_SYSTEMModule();
                List<TBLCI_SYSTEM> l_lstTBLCI_SYSTEMs = l_mdlTBLCI_SYSTEMModule.GetAll();

                cboCI_SYSTEM_ID.DataSource = l_lstTBLCI_SYSTEMs;
                cboCI_SYSTEM_ID.DataTextField = "CI_SYSTEM_NAME";
                cboCI_SYSTEM_ID.DataValueField = "ID";
                cboCI_SYSTEM_ID.DataBind();
            }
            catch (Exception ex)
            {
                // Any data-access error is passed up to the page unchanged in kind.
                throw ex;
            }
        }
        /// <summary>
        /// A fixed two-entry list whose values "C" and "S" are what is stored in CI_CLASS and what
        /// subShowRecord later selects; clearing first keeps repeated calls from adding duplicates.
        /// </summary>
        private void subLoadCboCI_CLASS()
        {
            try
            {
                cboCI_Class.Items.Clear();
                cboCI_Class.Items.Add(new ListItem("C", "C"));
                cboCI_Class.Items.Add(new ListItem("S-SBVBr", "S"));
                cboCI_Class.SelectedIndex = 0;
                
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Server IDs serve as both text and value; fcnValidForm rejects an empty selection and the
        /// save paths parse it as long.
        /// </summary>
        private void subLoadCboSERVER_ID()
        {
            try
            {
                TBLSERVER_LISTModule l_mdlTBLSERVER_LISTModule = new TBLSERVER_LISTModule();
                List<TBLSERVER_LIST> l_lstTBLSERVER_LIST = l_mdlTBLSERVER_LISTModule.GetAll();

                cboSERVER_ID.DataSource = l_lstTBLSERVER_LIST;
                cboSERVER_ID.DataTextField = "ID";
                cboSERVER_ID.DataValueField = "ID";
                cboSERVER_ID.DataBind();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        //WORK 38201 START
        private void subLoadCboPROVINCE_ID()
        {
            try
            {
                clsDAL l_clsDAL = new clsDAL();

                string strSQL="";
                // String concatenation differs by database type, + for SQL Server and ||
                // otherwise, so each option reads as the ID, " : ", then the name, while the
                // posted value stays the bare PROVINCE_ID.
                if (l_clsDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    strSQL = @" SELECT PROVINCE_ID, PROVINCE_ID + ' : ' + PROVINCE_NAME AS PROVINCE_NAME ";
                }
                else
                {
                    strSQL = @" SELECT PROVINCE_ID, PROVINCE_ID || ' : ' || PROVINCE_NAME AS PROVINCE_NAME ";
                }
                strSQL += @" FROM TBLPROVINCE_LIST ";

                DataSet dsProvince = l_clsDAL.fcnExecQuery(strSQL);
                
                // Emptied before binding so no stale entries remain next to the query result.
                cboPROVINCE_ID.Items.Clear();

                cboPROVINCE_ID.DataSource = dsProvince;
                cboPROVINCE_ID.DataValueField = "PROVINCE_ID";
                cboPROVINCE_ID.DataTextField = "PROVINCE_NAME";
                cboPROVINCE_ID.DataBind();
                
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        //WORK 38201 END

        private bool fcnSave()
        {
            // Insert path; returns true only when the row was saved, which tells the menu handler
            // to clear the form.
            TBLCI_LISTModule l_mdlTBLCI_LISTModule = new TBLCI_LISTModule();
            TBLCI_LIST l_tblCI_LIST = new TBLCI_LIST();
            
            // Check trung Ci_ID
            List<TBLCI_LIST> l_lstTBLCI_LIST;
            // Doubling apostrophes keeps the typed ID inside the SQL literal; any existing row
            // with the same CI_ID stops the insert with warning DSCI01.
            l_lstTBLCI_LIST = l_mdlTBLCI_LISTModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_ID ='" + txtCi_ID.Text.Trim().Replace("'", "''") + "'");
            if (l_lstTBLCI_LIST.Count > 0)
            {
                MessageBox1.Show("DSCI01: " + clsCommon.fcnGetMessage("DSCI01"), MessageBoxType.Warning);
                return false;
            }
            
            // Safe to parse because fcnValidForm already required a long; long.Parse also accepts
            // the surrounding spaces that the validation trimmed away.
            l_tblCI_LIST.ID = long.Parse(txtCi_ID.Text);
            l_tblCI_LIST.CI_CODE = txtCi_Code.Text;
            l_tblCI_LIST.CI_SYSTEM_ID = long.Parse(cboCI_SYSTEM_ID.SelectedValue);
            l_tblCI_LIST.CI_NAME = txtBank_Name.Text;
            l_tblCI_LIST.BRANCH_NAME = txtBRANCH_NAME.Text;
            // Checked maps to "H" and unchecked to "B"; subShowRecord reverses this by testing for
            // "H".
            if (chkCI_TYPE.Checked)
            {
                l_tblCI_LIST.CI_TYPE = "H";
            }
            else
            {
                l_tblCI_LIST.CI_TYPE = "B";
            }

            l_tblCI_LIST.CI_CLASS = cboCI_Class.SelectedValue;
            l_tblCI_LIST.SERVER_ID = long.Parse(cboSERVER_ID.SelectedValue);
            l_tblCI_LIST.PROVINCE_ID = cboPROVINCE_ID.SelectedValue;
            // rdbUsing maps to "U" and anything else to "D"; subShowRecord reads "U" back as
            // rdbUsing.
            if (rdbUsing.Checked)
            {
                l_tblCI_LIST.USED = "U";
            }
            else
            {
                l_tblCI_LIST.USED = "D";
            }

            l_tblCI_LIST.ADDRESS = txtADDRESS.Text;
            l_tblCI_LIST.PHONE_NUMBER = txtPHONE_NUMBER.Text;
            

            try
            {
                // On failure the generic bMsg02 error is shown and false is returned, so the
                // entered values stay on the form.
                l_mdlTBLCI_LISTModule.Save(l_tblCI_LIST);
                MessageBox1.Show("IGB00R7: " + clsCommon.fcnGetMessage("IGB00R7"), MessageBoxType.Info);
                return true;
            }
            catch (Exception)
            {
                MessageBox1.Show("bMsg02: " + clsCommon.fcnGetMessage("bMsg02"), MessageBoxType.Error);
                return false;
            }
            
        }

        /// <summary>
        /// Update path: loads the stored row first so columns not on the form keep their values,
        /// overwrites the form-backed fields, then calls SaveOrUpdate.
        /// </summary>
        private void fcnUpdate()
        {
            TBLCI_LISTModule l_mdlTBLCI_LISTModule = new TBLCI_LISTModule();

            TBLCI_LIST l_tblCI_LIST = new TBLCI_LIST();
            l_tblCI_LIST = l_mdlTBLCI_LISTModule.GetById(long.Parse(txtCi_ID.Text));

            l_tblCI_LIST.ID = long.Parse(txtCi_ID.Text);
            l_tblCI_LIST.CI_CODE = txtCi_Code.Text;
            l_tblCI_LIST.CI_SYSTEM_ID = long.Parse(cboCI_SYSTEM_ID.SelectedValue);
            l_tblCI_LIST.CI_NAME = txtBank_Name.Text;
            l_tblCI_LIST.BRANCH_NAME = txtBRANCH_NAME.Text;
            // Derives DIRECT_TYPE from the display text: the "Trực tiếp" written by subShowRecord
            // matches in upper case and gives "1"; any other text, including an empty box, gives
            // "0".
            if (txtLoaiTV.Text.ToUpper().Equals("TRỰC TIẾP"))
            {
                l_tblCI_LIST.DIRECT_TYPE = "1";
            }
            else
            {
                l_tblCI_LIST.DIRECT_TYPE = "0";
            }
            if (chkCI_TYPE.Checked)
            {
                l_tblCI_LIST.CI_TYPE = "H";
            }
            else
            {
                l_tblCI_LIST.CI_TYPE = "B";
            }

            l_tblCI_LIST.CI_CLASS = cboCI_Class.SelectedValue;
            l_tblCI_LIST.SERVER_ID = long.Parse(cboSERVER_ID.SelectedValue);
            l_tblCI_LIST.PROVINCE_ID = cboPROVINCE_ID.SelectedValue;
            if (rdbUsing.Checked)
            {
                l_tblCI_LIST.USED = "U";
            }
            else
            {
                l_tblCI_LIST.USED = "D";
            }

            l_tblCI_LIST.ADDRESS = txtADDRESS.Text;
            l_tblCI_LIST.PHONE_NUMBER = txtPHONE_NUMBER.Text;

            try
            {
                l_mdlTBLCI_LISTModule.SaveOrUpdate(l_tblCI_LIST);
                // Keeps hidCIID set to this ID so the next Save stays on the update path.
                hidCIID.Value = txtCi_ID.Text;
                this.MessageBox1.Show("IGB00R5: " + clsCommon.fcnGetMessage("IGB00R5"), MessageBoxType.Info);
            }
            catch (Exception)
            {
                MessageBox1.Show("bMsg02: " + clsCommon.fcnGetMessage("bMsg02"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Fills the form from the row with the given ID; each drop-down must already contain the
        /// stored value before SelectedValue is assigned.
        /// </summary>
        private void subShowRecord(string i_strCIID)
        {
            TBLCI_LIST l_tblCI_LIST = new TBLCI_LIST();

            TBLCI_LISTModule l_mdlTBLCI_LISTModule = new TBLCI_LISTModule();
            l_tblCI_LIST = l_mdlTBLCI_LISTModule.GetById(long.Parse(i_strCIID));

            // Sets both the hidden key and the visible ID; the non-empty hidCIID is what routes
            // the next Save to fcnUpdate.
            hidCIID.Value = txtCi_ID.Text = l_tblCI_LIST.ID.ToString();
            txtCi_Code.Text = l_tblCI_LIST.CI_CODE;
            cboCI_SYSTEM_ID.SelectedValue = l_tblCI_LIST.CI_SYSTEM_ID.ToString();
            txtBank_Name.Text = l_tblCI_LIST.CI_NAME;
            txtBRANCH_NAME.Text = l_tblCI_LIST.BRANCH_NAME;
            chkCI_TYPE.Checked = (l_tblCI_LIST.CI_TYPE == "H");
            cboCI_Class.SelectedValue = l_tblCI_LIST.CI_CLASS;
            cboSERVER_ID.SelectedValue = l_tblCI_LIST.SERVER_ID.ToString();
            cboPROVINCE_ID.SelectedValue = l_tblCI_LIST.PROVINCE_ID;
            if (l_tblCI_LIST.USED == "U")
            {
                rdbUsing.Checked = true;
            }
            else
            {
                rdbNotUse.Checked = true;
            }
            // Only "0" shows "Gián tiếp"; every other value, including null, shows "Trực tiếp".
            if (l_tblCI_LIST.DIRECT_TYPE == "0")
            {
                txtLoaiTV.Text = "Gián tiếp";
            }
            else
            {
                txtLoaiTV.Text = "Trực tiếp";
            }

            txtADDRESS.Text = l_tblCI_LIST.ADDRESS;
            txtPHONE_NUMBER.Text = l_tblCI_LIST.PHONE_NUMBER;

            // Locked because the ID is the key fcnUpdate passes to GetById, so it must match the
            // loaded row.
            txtCi_ID.ReadOnly = true;
        }

		// -----------------------------------------------------------------------------------
        private bool fcnValidForm(out ArrayList o_arrErr)
        {
			string l_strLanguage = (string)Session["gstrLanguage"];
            // Collects every error instead of stopping at the first and returns true only when
            // none were found; for example, an empty ID and an empty code add DSCI02 and DSCI04
            // and return false.
            o_arrErr = new ArrayList();
            // check trống
            if (txtCi_ID.Text.Trim().Length == 0)
            {
                o_arrErr.Add(clsCommon.fcnGetMessage("DSCI02"));
            }
            else
            {
                // kiểm tra có phải kiểu Long không
                long l_intCI_ID;
                // The parse check runs only for non-empty input, so an empty ID reports DSCI02
                // alone and not DSCI03 too.
                if (!long.TryParse(txtCi_ID.Text.Trim(), out l_intCI_ID))
                {
                    o_arrErr.Add(clsCommon.fcnGetMessage("DSCI03"));
                }
            }
            if (txtCi_Code.Text.Trim().Length == 0)
            {
                o_arrErr.Add(clsCommon.fcnGetMessage("DSCI04"));
            }
            if (txtBank_Name.Text.Trim().Length == 0)
            {
                o_arrErr.Add(clsCommon.fcnGetMessage("DSCI05"));
            }
            if (txtBRANCH_NAME.Text.Trim().Length == 0)
            {
                o_arrErr.Add(clsCommon.fcnGetMessage("DSCI06"));
            }
            if (cboSERVER_ID.SelectedValue.Trim().Length == 0)
            {
                o_arrErr.Add(clsCommon.fcnGetMessage("DSCI07"));
            }
            // Length checks compare text against each box's MaxLength through
            // clsCommon.fcnCheckLength, and prefix the OVER_LEN message with that field's label
            // text.
            if (txtADDRESS.Text != "")
            {
                if (!clsCommon.fcnCheckLength(txtADDRESS.Text.Trim(), txtADDRESS.MaxLength))
                {
                    o_arrErr.Add(lblADDRESS.Text + " " + clsCommon.fcnGetMessage("OVER_LEN"));
                }
            }
            if (!clsCommon.fcnCheckLength(txtCi_Code.Text, txtCi_Code.MaxLength))
            {
                o_arrErr.Add(lblCI_CODE.Text + " " + clsCommon.fcnGetMessage("OVER_LEN"));
            }
            if (txtBRANCH_NAME.Text.Trim() != "")
            {
                if (!clsCommon.fcnCheckLength(txtBRANCH_NAME.Text, txtBRANCH_NAME.MaxLength))
                {
                    o_arrErr.Add(lblBRANCH_NAME.Text + " " + clsCommon.fcnGetMessage("OVER_LEN"));
                }
            }
            if (!clsCommon.fcnCheckLength(txtBank_Name.Text.Trim(), txtBank_Name.MaxLength))
            {
                o_arrErr.Add(lblBank_Name.Text + " " + clsCommon.fcnGetMessage("OVER_LEN"));
            }
            
            return (o_arrErr.Count == 0);
        }
        /// <summary>
        /// Returns the form to new-record state: unlocks the ID box and empties hidCIID so the next
        /// Save inserts; drop-downs and radio buttons keep their current selections.
        /// </summary>
        private void subClearForm()
        {
            txtCi_ID.ReadOnly = false;
            txtCi_ID.Text = "";
            txtCi_Code.Text = "";
            txtBRANCH_NAME.Text = "";
            txtBank_Name.Text = "";
            chkCI_TYPE.Checked = false;
            txtADDRESS.Text = "";
            txtPHONE_NUMBER.Text = "";
            hidCIID.Value = "";
            txtLoaiTV.Text = "";
        }
        #endregion

        #region <<EVENTS>>
        protected void Page_Load(object sender, EventArgs e)
        {
            // The message box is handed the script manager on every request, postbacks included.
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (this.Page.IsPostBack == false)
            {
                subLoadCboCI_SYSTEM_ID();
                subLoadCboCI_CLASS();
                subLoadCboSERVER_ID();
                subLoadCboPROVINCE_ID();
                //WORK 38201 START
                if (Session[C_CIID] != null)
                {
                    // The session entry is consumed once and removed right after loading, so a
                    // later visit to the page opens blank.
                    hidCIID.Value = (string)Session[C_CIID];
                    subShowRecord(hidCIID.Value);
                    Session.Remove(C_CIID);
                }
                //WORK 38201 END
            }
        }


        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // Menu item values drive the actions: "mnuClose" returns to the list and "mnuSave"
            // validates and saves.
            switch (e.Item.Value)
            {
                case "mnuClose":
                    Response.Redirect("frmCIList.aspx");
                    break;
                case "mnuSave":
                    ArrayList arrErr;
                    // Kiểm tra dữ liệu nhập vào
                    if (fcnValidForm(out arrErr))
                    {
                        // An empty hidCIID means insert, otherwise update; the form is cleared
                        // only after a successful insert, so a failed or duplicate insert leaves
                        // the input in place.
                        if (hidCIID.Value.Length == 0)
                        {
                            // Save
                            if (fcnSave())
                            {
                                subClearForm();
                            }
                        }
                        else
                        {
                            // Update
                            fcnUpdate();
                        }
                    }
                    else
                    {
                        // show error message
                        MessageBox1.Show(arrErr);
                    }
                    break;
            }
        }
        /// <summary>
        /// Applies the session language to the thread's culture and UI culture before controls
        /// load; any failure is rethrown as a new exception carrying only the message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string culture = (string)Session["gstrLanguage"];
                    //  Give the thread the same Culture as the user
                    CultureInfo ci = new System.Globalization.CultureInfo(culture);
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

        protected void OkButton_Click(object sender, EventArgs e)
        {
            // Passing false redirects without ending the response at this point.
            Response.Redirect("frmCIList.aspx", false);
        }

        #endregion
    }
}
