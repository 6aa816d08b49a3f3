/*
 * Backs a form that creates or edits one TBLOPERATION2 record, keyed by the code typed in
 * txtEIS_OP2. A record ID arrives through the session key named by C_OperationID. On the first
 * load the form copies it into hidOperationID, shows that record and removes the key. From then
 * on, an empty hidden field means insert and a filled one means update. Page_PreLoad checks menu
 * access, subSetAction sets the save button from the user's rights for operation 9, and
 * btnSave_Click validates lengths before calling fcnSave or fcnUpdate. Each of those checks that
 * the code is not already used and writes inside a transaction on mdlTBLOPERATION2.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Threading;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;

namespace CITAD.Modules.LoaiNghiepVu.Web
{
    public partial class frmOperation2Detail : System.Web.UI.Page
    {
        /// <summary>
        /// Session key that carries the record ID into this page; it is read once and removed on
        /// the first load.
        /// </summary>
        private const string C_OperationID = "arrID_frmOperation2List";

        /// <summary>
        /// One module instance per request, used for the lookups and for the transaction around
        /// each write.
        /// </summary>
        private TBLOPERATION2Module mdlTBLOPERATION2 = new TBLOPERATION2Module();

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                // subSetAction must run before the key is removed, because it reads the same
                // session entry to choose between the NEW and EDIT rights.
                subSetAction();
                if (Session[C_OperationID] != null)
                {
                    // Direct cast, so the stored session value must be a string.
                    hidOperationID.Value = (string)Session[C_OperationID];
                    subShowRecord(hidOperationID.Value);
                    // Removing the key means a later visit without a chosen record opens in insert
                    // mode.
                    Session.Remove(C_OperationID);
                }
            }
        }

        private void Page_PreLoad(object sender, EventArgs e)
        {
            // Check access
            try
            {
                int intMaNghiepVu = 9;
                // Commas at both ends make the match work on whole entries. For example, access
                // "19,9" becomes ",19,9," and contains ",9,", while access "19" gives ",19," and
                // does not.
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strMenuAccess.Contains("," + intMaNghiepVu + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any exception during the access lookup also sends the user to the home page.
                Response.Redirect("~/Default.aspx");
            }
        }

        private void subSetAction()
        {
            int intOperationID;
            string strAction;

            intOperationID = 9;
            // Membership is tested with IndexOf, so any right name that contains NEW or EDIT as a
            // substring counts.
            strAction = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), intOperationID);

            // Lacking NEW disables the button; in edit mode the EDIT check below decides alone.
            if (strAction.IndexOf("NEW") < 0)
            {
                this.btnSave.Enabled = false;
            }

            // A stored code opens for editing, which takes the EDIT right in place of NEW.
            if (Session[C_OperationID] == null)
            {
                return;
            }

            if (strAction.IndexOf("EDIT") < 0)
            {
                this.btnSave.Enabled = false;
            }
            else
            {
                this.btnSave.Enabled = true;
            }
        }

        #region Save

        private bool fcnSave()
        {
            // Quotes are doubled so that a code such as O'1 stays inside the SQL string literal.
            List<TBLOPERATION2> lstTBLOPERATION2 = mdlTBLOPERATION2.GetByQueryString(" FROM TBLOPERATION2 WHERE OPERT2 ='" + txtEIS_OP2.Text.Trim().Replace("'", "''") + "' ");
            // Any existing row with this code blocks the insert and shows warning MORG103.
            if (lstTBLOPERATION2.Count > 0)
            {
                MessageBox1.Show("MORG103: " + clsCommon.fcnGetMessage("MORG103") + Server.HtmlEncode(txtEIS_OP2.Text.Trim()), CITAD.Common.MessageBoxType.Warning);
                return false;
            }           

            TBLOPERATION2 TBLOPERATION2Item = new TBLOPERATION2();
            // The ID is the trimmed code, the same value the duplicate check just queried.
            TBLOPERATION2Item.ID = txtEIS_OP2.Text.Trim();
            TBLOPERATION2Item.NAME = this.txtName.Text.Trim();
            mdlTBLOPERATION2.BeginTransaction();
            try
            {
                mdlTBLOPERATION2.Save(TBLOPERATION2Item);
                mdlTBLOPERATION2.Commit();
                // Clearing happens only after a successful commit and empties hidOperationID, so
                // the next save inserts again.
                subClearForm();
                return true;
            }
            catch (Exception)
            {
                mdlTBLOPERATION2.Rollback();
                // Any exception during save or commit rolls back and shows ADmsg2; the typed input
                // stays in the form.
                this.MessageBox1.Show("ADmsg2: " + clsCommon.fcnGetMessage("ADmsg2"), CITAD.Common.MessageBoxType.Warning);
                return false;
            }
        }

        private void fcnUpdate()
        {
            // The duplicate check runs only when the code differs from the loaded ID. Stored "A1"
            // with typed "A1" skips it; typed "A2" runs it.
            if (txtEIS_OP2.Text != hidOperationID.Value)
            {
                List<TBLOPERATION2> lstTBLOPERATION2 = mdlTBLOPERATION2.GetByQueryString(" FROM TBLOPERATION2 WHERE OPERT2 ='" + txtEIS_OP2.Text.Trim().Replace("'", "''") + "' ");
                if (lstTBLOPERATION2.Count > 0)
                {
                    MessageBox1.Show("MORG103: " + clsCommon.fcnGetMessage("MORG103") + " " + Server.HtmlEncode(txtEIS_OP2.Text.Trim()), CITAD.Common.MessageBoxType.Warning);
                    return;
                }
            }

            // Loads the record by the original ID in the hidden field, then overwrites its ID and
            // name with the untrimmed text.
            TBLOPERATION2 TBLOPERATION2Item = mdlTBLOPERATION2.GetById(hidOperationID.Value);
            TBLOPERATION2Item.ID = txtEIS_OP2.Text;
            TBLOPERATION2Item.NAME = txtName.Text;
            mdlTBLOPERATION2.BeginTransaction();
            try
            {
                mdlTBLOPERATION2.SaveOrUpdate(TBLOPERATION2Item);
                mdlTBLOPERATION2.Commit();
            }
            catch (Exception)
            {
                mdlTBLOPERATION2.Rollback();
                MessageBox1.Show("MORG104: " + clsCommon.fcnGetMessage("MORG104"), CITAD.Common.MessageBoxType.Error);
            }
            finally
            {
                // Runs whether or not the write succeeded, so the hidden field follows the code
                // now in the text box.
                hidOperationID.Value = txtEIS_OP2.Text;
            }
        }
        #endregion
        #region  Form Action
        /// <summary>
        /// Emptying hidOperationID returns the form to insert mode.
        /// </summary>
        private void subClearForm()
        {
            this.txtEIS_OP2.Text = "";
            this.txtName.Text = "";
            hidOperationID.Value = "";
        }

        private void subShowRecord(string i_strOperationID)
        {
            TBLOPERATION2 TBLOPERATION2Item = mdlTBLOPERATION2.GetById(i_strOperationID);
            // The code box is disabled when a record is loaded, and focus goes to the name box.
            this.txtEIS_OP2.Enabled = false;
            this.txtEIS_OP2.Text = TBLOPERATION2Item.ID;
            this.txtName.Text = TBLOPERATION2Item.NAME;

            ScriptManager1.SetFocus(txtName);
        }

        /// <summary>
        /// Only non-empty fields are checked against their MaxLength; blank fields pass. Each
        /// failure adds a line made of the field label and the OVER_LEN message, and the method
        /// returns true when no line was added.
        /// </summary>
        private bool fcnValidForm(out ArrayList o_arrErr)
        {
            o_arrErr = new ArrayList();
            if (this.txtEIS_OP2.Text.Trim().Length != 0 && clsCommon.fcnCheckLength(this.txtEIS_OP2.Text.Trim(), this.txtEIS_OP2.MaxLength) == false)
            {
                o_arrErr.Add(lblEIS_OP2.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"));
            }
            if (this.txtName.Text.Trim().Length != 0 && clsCommon.fcnCheckLength(this.txtName.Text.Trim(), this.txtName.MaxLength) == false)
            {
                o_arrErr.Add(lblName.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"));
            }
            return o_arrErr.Count == 0;
        }

        #endregion
        #region Message Box

        /// <summary>
        /// These helpers write to this page's own lblMessage and ModalPopupExtender1, separate from
        /// MessageBox1.
        /// </summary>
        private void subShowMessage(ArrayList i_listStr)
        {
            string _strHtml = "";
            _strHtml = "<ul>";
            foreach (string strTemp in i_listStr)
            {
                _strHtml += "<li>" + strTemp + "</li>";
            }

            _strHtml += "</ul>";
            this.lblMessage.Text = _strHtml;
            ModalPopupExtender1.Show();
        }

        private void subShowMessage(string i_strMessage)
        {
            this.lblMessage.Text = i_strMessage;
            ModalPopupExtender1.Show();
        }

        private void subShowMessage(string i_Title, ArrayList i_listStr)
        {
            string _strHtml;

            _strHtml = "<ul>";
            foreach (string strTemp in i_listStr)
            {
                _strHtml += "<li>" + strTemp + "</li>";
            }

            _strHtml += "</ul>";
            this.lblMessage.Text = i_Title + "<br />" + _strHtml;
            ModalPopupExtender1.Show();
        }
        #endregion

        /// <summary>
        /// Applies the session language to both formatting and resource lookup for this request,
        /// early in the page lifecycle. An unknown culture name makes CultureInfo throw, and the
        /// error is rethrown as a plain Exception carrying only its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    //Getting the Language Set
                    String selectedLanguage = (String)Session["gstrLanguage"];

                    //Set the current UI Culture
                    CultureInfo ci = new CultureInfo(selectedLanguage);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;
                }                
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        protected void btnSave_Click(object sender, EventArgs e)
        {
            ArrayList arrErr;
            if (fcnValidForm(out arrErr))
            {
                // An empty hidden field means no record is loaded, so the form inserts; otherwise
                // it updates.
                if (hidOperationID.Value.Length == 0)
                {
                    fcnSave();
                }
                else
                {
                    fcnUpdate();
                }
            }
            else
            {
                // Validation errors go to MessageBox1 as a bulleted list, which keeps the icon and
                // title from its last typed call.
                MessageBox1.Show(arrErr);
            }
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Passing false lets the current request finish instead of ending the response at
            // once.
            Response.Redirect("frmOperation2List.aspx", false);            
        }
    }
}
