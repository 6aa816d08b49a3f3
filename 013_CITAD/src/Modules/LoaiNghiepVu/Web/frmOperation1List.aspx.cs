/*
 * Lists operation codes from TBLOPERATION1 in a paged grid, filtered by code and name, and lets
 * the user open one in the detail form, start a new one, or delete checked rows. Page_PreLoad
 * sends users without menu access to function 8 back to the home page, and Page_Load sets which
 * menu items are enabled from the user's action rights. Every list refresh goes through
 * subLoadOperation1List, which runs on the first request, after paging, after the query menu item
 * and after a delete. The chosen code reaches the detail form through the session key named by
 * C_OperationID; Close and New remove that key first.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Globalization;
using System.Threading;
using CITAD.Data;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Controls;
using NHibernate;

namespace CITAD.Modules.LoaiNghiepVu.Web
{
    public partial class frmOperation1List : System.Web.UI.Page
    {
        #region "Private members variables"

        // Operation list
        private const string C_OperationID = "arrID_frmOperation1List";
        // Operation1 members
        private string _strDetailForm = "frmOperation1Detail.aspx";
        /// <summary>
        /// Shared by the subDeleteOperation1 calls made during one delete request;
        /// subLoadOperation1List declares its own local of the same name and does not touch this
        /// one.
        /// </summary>
        private TBLOPERATION1Module mdlTBLOPERATION1Module = new TBLOPERATION1Module();
        /// <summary>
        /// Running count of data rows bound in this request, which grvOperation_RowDataBound adds
        /// to the page offset to number each row.
        /// </summary>
        private int m_intGridIndex;

        /// <summary>
        /// Each value is used as an index into Menu1.Items, so the order of the menu items in the
        /// markup must match these positions.
        /// </summary>
        private enum MENU_ITEM : int
        {
            CLOSE = 0,
            NEW = 1,
            OPEN = 2,
            DELETE = 3,
            QUERY = 4,
        }
        #endregion
        #region "Private methods"
        private static ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }
        /// <summary>
        /// Enables or disables menu items by substring tests on the user's rights string for
        /// function 8. NEW and QUERY are only changed where a rule below applies; otherwise they
        /// keep their state from the markup. For example, rights containing only "NEW" leave NEW
        /// alone and disable OPEN, DELETE and QUERY. Rights containing "EDIT" enable OPEN and QUERY
        /// and disable NEW.
        /// </summary>
        private void subSetAction()
        {
            // Same function number that Page_PreLoad checks for menu access.
            int iFunctionID = 8;
            //INPUT,EDIT,CONFIRM,REJECT ,APPROVAL,CLOSE
            string strActionID = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), iFunctionID);

            if (strActionID.IndexOf("NEW") < 0)  // Enable NEW botton 
            {
                Menu1.Items[(int)MENU_ITEM.NEW].Enabled = false;
            }
            if (strActionID.IndexOf("EDIT") < 0) //Edit button
            {
                Menu1.Items[(int)MENU_ITEM.OPEN].Enabled = false;
            }
            if (strActionID.IndexOf("EDIT") > -1) //Edit button
            {
                Menu1.Items[(int)MENU_ITEM.OPEN].Enabled = true;
                Menu1.Items[(int)MENU_ITEM.QUERY].Enabled = true;
            }
            if (strActionID.IndexOf("DELETE") < 0)  //Delete Button
            {
                Menu1.Items[(int)MENU_ITEM.DELETE].Enabled = false;
            }
            if (strActionID.IndexOf("DELETE") > -1)  //Delete Button
            {
                Menu1.Items[(int)MENU_ITEM.DELETE].Enabled = true;
                Menu1.Items[(int)MENU_ITEM.QUERY].Enabled = true;
            }
            if (strActionID.IndexOf("NEW") > -1)
            {
                if (strActionID.IndexOf("EDIT") > -1 || strActionID.IndexOf("DELETE") > -1)
                {
                    Menu1.Items[(int)MENU_ITEM.QUERY].Enabled = true;
                }
            }
            // A user who may only add gets no query item and can only create new codes.
            if (strActionID.IndexOf("NEW") > -1 && strActionID.IndexOf("EDIT") < 0 && strActionID.IndexOf("DELETE") < 0)
            {
                Menu1.Items[(int)MENU_ITEM.QUERY].Enabled = false;
            }

        }

        /// <summary>
        /// Rebuilds the grid for the given page. The two trimmed filters become LIKE conditions
        /// joined with AND. For example, code "A1" and an empty name give "SELECT OPERT1 AS ID,
        /// NAME FROM TBLOPERATION1  WHERE OPERT1 LIKE '%A1%' ".
        /// </summary>
        private void subLoadOperation1List(int i_intPageIndex)
        {
            // clean datagrid
            grvOperation.DataSource = null;
            // Binding null first empties the grid before the new data is bound.
            grvOperation.DataBind();

            TBLOPERATION1Module mdlTBLOPERATION1Module = new TBLOPERATION1Module();
            clsDAL m_objDAL = new clsDAL();

            //Load new data
            string strCommandText = "FROM TBLOPERATION1 ";
            string strCondition = "";
            if (txtEIS_OP1.Text.Trim().Length > 0)
            {
                // Doubling each single quote keeps a quote typed by the user inside the string
                // literal.
                strCondition = " WHERE OPERT1 LIKE '%" + txtEIS_OP1.Text.Trim().Replace("'", "''") + "%' ";
            }
            if (txtName.Text.Trim().Length > 0)
            {
                if (strCondition.Length > 0)
                {
                    strCondition = strCondition + " AND NAME LIKE N'%" + txtName.Text.Trim().Replace("'", "''") + "%' ";
                }
                else
                {
                    strCondition = " WHERE NAME LIKE N'%" + txtName.Text.Trim().Replace("'", "''") + "%' ";
                }
            }

            strCommandText = strCommandText + strCondition;
            if (m_objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                strCommandText = strCommandText.Replace("N'%", "'%");
            }

            // OPERT1 is aliased to ID because the selection and delete handlers read the grid's
            // data key "ID".
            DataSet dsCommon = m_objDAL.fcnExecQuery("SELECT OPERT1 AS ID, NAME " + strCommandText);

            grvOperation.DataSource = dsCommon;

            string strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");
            if (strGridSize == "")
            {
                grvOperation.PageSize = 10;
            }
            else
            {
                // GRID_SIZE must be numeric when set, because int.Parse throws on any other text;
                // an empty value falls back to 10 rows.
                grvOperation.PageSize = int.Parse(strGridSize);
            }

            grvOperation.PageIndex = i_intPageIndex;
            grvOperation.DataBind();
            lblCount.Visible = true;
            lblTongSo.Visible = true;
            // Shows the total number of matching rows, not the number on the current page.
            lblCount.Text = dsCommon.Tables[0].Rows.Count.ToString();
            ScriptManager1.SetFocus(txtEIS_OP1);
        }

        /// <summary>
        /// Deletes one code in its own transaction, using an entity built from the ID alone. On
        /// failure it rolls back and shows MSG001 without rethrowing, so subDelete continues with
        /// the remaining checked rows.
        /// </summary>
        private void subDeleteOperation1(string i_strID)
        {
            mdlTBLOPERATION1Module.BeginTransaction();

            try
            {
                TBLOPERATION1 objTBLOPERATION1 = new TBLOPERATION1(i_strID);
                mdlTBLOPERATION1Module.Delete(objTBLOPERATION1);
                mdlTBLOPERATION1Module.Commit();
            }
            catch (Exception)
            {
                mdlTBLOPERATION1Module.Rollback();
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Only warns with IGB00R188 when no row is checked and shows nothing otherwise. Deletion
        /// itself runs only from btnOKDelete_Click.
        /// </summary>
        private void subCheckStatus()
        {
            try
            {
                bool blnCheckStatus = false;
                foreach (GridViewRow rowItem in grvOperation.Rows)
                {
                    if (((HtmlInputCheckBox)rowItem.FindControl("chkOne")).Checked)
                    {
                        blnCheckStatus = true;
                    }
                }
                if (!blnCheckStatus)
                {
                    MessageBox1.Show("IGB00R188: " + clsCommon.fcnGetMessage("IGB00R188"), MessageBoxType.Warning);
                }
            }
            catch (Exception ex)
            {
                // Only the message is carried into the new exception; the original stack trace is
                // not kept.
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region "Event handles"



        /// <summary>
        /// Menu rights are applied on every request. The list loads here only on the first request;
        /// later refreshes come from the handlers below.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            subSetAction();
            if (!this.IsPostBack)
            {
                subLoadOperation1List(0);
            }
        }



        /// <summary>
        /// The access list is wrapped in commas so that only a whole entry matches. For example,
        /// ",18,28," does not contain ",8,". Any exception during the check also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            // Check access
            try
            {
                int iFunctionID = 8;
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
        /// The grid is bound manually, so a page change has to reload the data with the new index.
        /// </summary>
        protected void grvOperation_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            subLoadOperation1List(e.NewPageIndex);

        }

        protected void grvOperation_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // The number is the page offset plus the running count; the assignment inside the
                // expression advances the counter. For example, with page index 1 and size 10, the
                // third row shows 13.
                e.Row.Cells[0].Text = (grvOperation.PageIndex * grvOperation.PageSize + ((m_intGridIndex = m_intGridIndex + 1))).ToString();

                //Change mouse cursor
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }

        }



        protected void grvOperation_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // The selected code is handed to the detail form, which opens it for editing.
                Session[C_OperationID] = grvOperation.SelectedDataKey["ID"].ToString();
                // Passing false lets the current request finish instead of aborting the thread
                // inside the try block.
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("LoaiNghiepVu.frmOperation1List.grvOperation_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }

        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value)
            {
                //Close
                case "mnuClose":
                    // Clears the handoff key before leaving so that no selected code stays in the
                    // session.
                    Session.Remove(C_OperationID);
                    Response.Redirect("../../", false);
                    break;

                //Query                  
                case "mnuQuery":
                    subLoadOperation1List(0);
                    break;

                case "mnuNew":
                    // Without the key, the detail form gets no code to open.
                    Session.Remove(C_OperationID);
                    Response.Redirect(_strDetailForm, false);
                    break;

                //Edit: the checked code opens as its link does
                case "mnuOpen":
                    // Only the first checked row is opened; any other checked rows are ignored. If
                    // none is checked, subCheckStatus shows the warning.
                    foreach (GridViewRow rowItem in grvOperation.Rows)
                    {
                        if (((HtmlInputCheckBox)rowItem.FindControl("chkOne")).Checked)
                        {
                            grvOperation.SelectedIndex = rowItem.RowIndex;
                            grvOperation_SelectedIndexChanged(sender, e);
                            return;
                        }
                    }
                    subCheckStatus();
                    break;

                case "mnuDelete":
                    // Only checks that something is selected; the confirmed delete runs through
                    // btnOKDelete_Click.
                    subCheckStatus();
                    break;
            }
        }

        protected void btnOKDelete_Click(object sender, EventArgs e)
        {
            subDelete();
        }

        /// <summary>
        /// Deletes each checked row by its "ID" data key, one transaction per row, then commits the
        /// shared session and reloads page 0. The commit and reload also run when nothing is
        /// checked, after the warning.
        /// </summary>
        private void subDelete()
        {

            try
            {
                bool blnCheckStatus = false;
                foreach (GridViewRow rowItem in grvOperation.Rows)
                {
                    if (((HtmlInputCheckBox)rowItem.FindControl("chkOne")).Checked)
                    {
                        blnCheckStatus = true;
                    }
                }
                if (!blnCheckStatus)
                {
                    MessageBox1.Show("IGB00R188: " + clsCommon.fcnGetMessage("IGB00R188"), MessageBoxType.Warning);
                }
                else
                {
                    foreach (GridViewRow rowItem in grvOperation.Rows)
                    {
                        if (((HtmlInputCheckBox)rowItem.FindControl("chkOne")).Checked)
                        {
                            //Delete here
                            subDeleteOperation1(grvOperation.DataKeys[rowItem.RowIndex]["ID"].ToString());


                        }

                    }
                }             

                NHibernateSessionManager.Instance.Commit();

                //Load Query
                subLoadOperation1List(0);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("LoaiNghiepVu.frmOperation1List.subDelete", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }

        }

        /// <summary>
        /// Applies the culture stored in the session before the page's controls are processed. An
        /// unknown culture name throws, and the exception is rethrown with only its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string sel = (string)Session["gstrLanguage"];
                    CultureInfo initCulture = new CultureInfo(sel);
                    Thread.CurrentThread.CurrentCulture = initCulture;
                    Thread.CurrentThread.CurrentUICulture = initCulture;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion
    }
}
