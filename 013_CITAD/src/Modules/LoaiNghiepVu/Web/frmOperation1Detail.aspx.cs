/*
 * Adds and edits one operation-type record, a code plus a name, in TBLOPERATION1 through a shared
 * TBLOPERATION1Module. On the first request Page_Load applies the user's save rights and, if a
 * code was left in session under C_OperationID, loads that record into the form and drops the
 * session entry. The hidden field hidOperationID carries the record's key across postbacks. When
 * it is empty, btnSave_Click inserts through fcnSave; when it is filled, it updates through
 * fcnUpdate, in both cases only after fcnValidForm passes. Each write runs in its own transaction,
 * committed on success and rolled back on any exception.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Threading;
using System.Globalization;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;

using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Modules.LoaiNghiepVu.Web
{
    public partial class frmOperation1Detail : System.Web.UI.Page
    {
        /// <summary>
        /// Session key that holds the code of the record to edit; Page_Load reads it once and then
        /// removes it.
        /// </summary>
        private const string C_OperationID = "arrID_frmOperation1List";

        TBLOPERATION1Module mdlTBLOPERATION1 = new TBLOPERATION1Module();

        /// <summary>
        /// Ham thuc hien phan quyen
        /// </summary>
        private void subSetAction()
        {
            // Kiem tra SubSys
            int intSysID = 8;
            string strRetVal = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), intSysID);

            // Without an edit code in session, the NEW right alone decides whether Save is
            // enabled.
            if (strRetVal.IndexOf("NEW") < 0) { this.btnSave.Enabled = false; }
            if (strRetVal.IndexOf("NEW") > -1) { this.btnSave.Enabled = true; }

            // A stored code opens for editing, which takes the EDIT right in place of NEW.
            if (Session[C_OperationID] == null) return;
            // Overrides the NEW result, so a user with NEW but without EDIT cannot save an opened
            // record. Page_Load calls this before removing the session entry; reversing that order
            // would always apply the NEW rule.
            if (strRetVal.IndexOf("EDIT") < 0) { this.btnSave.Enabled = false; }
            if (strRetVal.IndexOf("EDIT") > -1) { this.btnSave.Enabled = true; }
        }

        /// <summary>
        /// Ham luu loai giao dich
        /// </summary>
        /// <returns>Boolean</returns>
        private bool fcnSave()
        {
            // Rejects a code that already exists. Single quotes are doubled so the value stays
            // inside the SQL literal: O'K is sent as 'O''K'.
            IList<TBLOPERATION1> ilstTBLOPERATION1 = mdlTBLOPERATION1.GetByQueryString(" FROM TBLOPERATION1 WHERE OPERT1 ='" + (txtEIS_OP1.Text.Trim().Replace("'", "''")) + "' ");
            if (ilstTBLOPERATION1.Count > 0)
            {
                MessageBox1.Show("MORG103: " + clsCommon.fcnGetMessage("MORG103") + " " + (txtEIS_OP1.Text.Trim()), MessageBoxType.Error);              
                return false;
            }

            TBLOPERATION1 objTBLOPERATION1 = new TBLOPERATION1();
            objTBLOPERATION1.ID = txtEIS_OP1.Text;
            objTBLOPERATION1.NAME = txtName.Text;

            // The transaction opens only after the duplicate check, so the early return leaves
            // nothing to roll back.
            mdlTBLOPERATION1.BeginTransaction();

            try
            {
                mdlTBLOPERATION1.Save(objTBLOPERATION1);
                mdlTBLOPERATION1.Commit();
                // Clearing also empties hidOperationID, so the next Save inserts another new
                // record instead of updating this one.
                subClearForm();
                return true;
            }
            catch(Exception)
            {
                mdlTBLOPERATION1.Rollback();
                MessageBox1.Show("ADmsg2: " + clsCommon.fcnGetMessage("ADmsg2"), MessageBoxType.Warning);
                
                return false;
            }
        }

        /// <summary>
        /// Ham update loai giao dich
        /// </summary>
        private void fcnUpdate()
        {
            // The duplicate check runs only when the code differs from the loaded one; otherwise
            // the lookup would find the record itself and reject it.
            if (txtEIS_OP1.Text != hidOperationID.Value)
            { 
                txtEIS_OP1.ReadOnly = true;
                IList<TBLOPERATION1> ilstTBLOPERATION1 = mdlTBLOPERATION1.GetByQueryString(" FROM TBLOPERATION1 WHERE OPERT1 ='" + (txtEIS_OP1.Text.Trim().Replace("'", "''")) + "' ");
                if (ilstTBLOPERATION1.Count > 0)
                {
                    MessageBox1.Show("MORG103: " + clsCommon.fcnGetMessage("MORG103") + " " + (txtEIS_OP1.Text.Trim()), MessageBoxType.Error);              
                    return;
                }
            }

            // Fetched by the code it had before editing, then given the new code and name.
            TBLOPERATION1 objTBLOPERATION1 = mdlTBLOPERATION1.GetById(hidOperationID.Value);
            objTBLOPERATION1.ID = txtEIS_OP1.Text;
            objTBLOPERATION1.NAME = txtName.Text;

            mdlTBLOPERATION1.BeginTransaction();

            try
            {
                mdlTBLOPERATION1.SaveOrUpdate(objTBLOPERATION1);               
                mdlTBLOPERATION1.Commit();
            }
            catch(Exception)
            {
                mdlTBLOPERATION1.Rollback();
                MessageBox1.Show("MORG104: " + clsCommon.fcnGetMessage("MORG104"), MessageBoxType.Warning);
            }
            finally
            {
                // Runs whether or not the commit succeeded, so the next Save looks the record up
                // by the code now in the textbox.
                hidOperationID.Value = txtEIS_OP1.Text;                
            }
        }

        /// <summary>
        /// Ham xoa du lieu
        /// </summary>
        private void subClearForm()
        {
            txtEIS_OP1.Text = "";
            txtName.Text ="";      
            hidOperationID.Value = ""; 
        }

        /// <summary>
        /// Ham show thong tin chi tiet
        /// </summary>
        /// <param name="i_strOperationID">ID</param>
        private void subShowRecord(string i_strOperationID)
        {
            TBLOPERATION1 objTBLOPERATION1 = mdlTBLOPERATION1.GetById(i_strOperationID);

            // The code box is disabled so an opened record keeps its key, and focus goes to the
            // name.
            txtEIS_OP1.Enabled = false;
            txtEIS_OP1.Text = objTBLOPERATION1.ID;
            txtName.Text = objTBLOPERATION1.NAME;
            ScriptManager1.SetFocus(txtName);
        }

        /// <summary>
        /// Ham validate du lieu
        /// </summary>
        /// <param name="o_arrErr">Danh sach cac thong bao loi</param>
        /// <returns>Boolean</returns>
        private bool fcnValidForm(out ArrayList o_arrErr)
        {
            o_arrErr = new ArrayList();

            // Both fields are checked and every problem is collected, so one message lists them
            // all. For each field, length is only checked when there is text.
            if(txtEIS_OP1.Text.Trim().Length == 0)
                o_arrErr.Add(clsCommon.fcnGetMessage("MORG101"));
            else if(!clsCommon.fcnCheckLength(txtEIS_OP1.Text.Trim(), txtEIS_OP1.MaxLength))
                o_arrErr.Add(lblEIS_OP1.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"));

            if(txtName.Text.Trim().Length == 0)
                o_arrErr.Add(clsCommon.fcnGetMessage("MORG102"));
            else if(!clsCommon.fcnCheckLength(txtName.Text.Trim(), txtName.MaxLength))
                o_arrErr.Add(lblName.Text + ": " + clsCommon.fcnGetMessage("OVER_LEN"));

            return (o_arrErr.Count == 0);
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // First request only; on postbacks, reloading would overwrite the user's edits.
            if (!Page.IsPostBack)
            {
                subSetAction();
                if (Session[C_OperationID] == null == false)
                {
                    // Filling the hidden field puts the page in edit mode for later Save clicks.
                    hidOperationID.Value = (string)Session[C_OperationID];

                    subShowRecord(hidOperationID.Value);

                    // Removed after use, so a later visit without a fresh selection opens as a new
                    // entry.
                    Session.Remove(C_OperationID);
                }
            }
        }

        private void Page_PreLoad(object sender, EventArgs e)
        {
            // Check access
            try
            {
                int iFunctionID = 8;
                // Wrapping the list in commas makes the test match whole entries only: "1,8,12"
                // becomes ",1,8,12,", which contains ",8,", while an entry "18" would not match.
                string strAccessRight = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strAccessRight.Contains("," + iFunctionID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }
        }

        /// <summary>
        /// Ham hien thi thong bao dang danh sach
        /// </summary>
        /// <param name="i_listStr">Danh sach cac thong bao</param>
        private void subShowMessage(ArrayList i_listStr)
        {
            // Builds an HTML bullet list and shows it in the modal popup; items A and B give
            // "<ul><li>A</li><li>B</li></ul>".
            string strList = "";
            strList = "<ul>";
            foreach (String item in i_listStr)
            {
                strList = strList + "<li>" + item + "</li>";
            }
            strList = strList + "</ul>";

            lblMessage.Text = strList;
            ModalPopupExtender1.Show();
        }

        /// <summary>
        /// Ham hien thi thong bao 
        /// </summary>
        /// <param name="i_strMessage">Danh sach cac thong bao</param>
        private void subShowMessage(String i_strMessage)
        {
            lblMessage.Text = i_strMessage;
            ModalPopupExtender1.Show();
        }

        /// <summary>
        /// Ham hien thi thong bao dang danh sach
        /// </summary>
        /// <param name="i_Title">Note</param>
        /// <param name="i_listStr">Danh sach cac thong bao</param>
        private void subShowMessage(String i_Title,ArrayList i_listStr)
        {
            string strList = "<ul>";
            foreach (String item in i_listStr)
            {
                strList = strList + "<li>" + item + "</li>";
            }
            strList = strList + "</ul>";

            lblMessage.Text = i_Title + "<br />" + strList;
            ModalPopupExtender1.Show();
        }

        protected override void InitializeCulture()
        {
            try
            {
                //Kiem tra ngon ngu duoc chon
                if (Session["gstrLanguage"]!= null)
                {
                    string strCurLang =  (string) Session["gstrLanguage"];

                    // The session value must be a culture name that CultureInfo accepts. Both the
                    // formatting and the resource culture are switched, so numbers, dates and
                    // localized text follow it.
                    CultureInfo ci = new CultureInfo(strCurLang);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
			{
				// The new exception carries only the message text, not the original exception.
				throw new Exception(ex.Message);
			}
        }
       
        protected void btnSave_Click(object sender, EventArgs e)
        {
            ArrayList arrErr;
            // Invalid input shows the collected errors and writes nothing; otherwise an empty
            // hidden key means insert and a filled one means update.
            if (!fcnValidForm(out arrErr))
            {
                MessageBox1.Show(arrErr);
            }
            else if(hidOperationID.Value.Length == 0)
            {
                fcnSave();
            }
            else
            {
                fcnUpdate();
            }
        }

        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Passing false lets the request finish instead of ending the response by aborting the
            // thread.
            Response.Redirect("frmOperation1List.aspx",false);
        }
	}
}
