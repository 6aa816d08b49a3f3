/*
 * Lists TBLOPERATION2 records in a paged grid and drives create, open and delete from a menu.
 * Page_PreLoad sends users without menu access for business code 9 to the default page. Page_Load
 * then enables or disables menu items from the user's action rights, and on the first request
 * fills the grid from a SQL query built from the two filter boxes. Opening a row stores its ID in
 * Session under C_OperationID and redirects to the detail form. Deleting runs from the OK button:
 * each checked row is deleted in its own transaction, then the grid reloads from page 0.
 */
namespace CITAD.Modules.LoaiNghiepVu.Web
{
    using System;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.HtmlControls;
    using System.Web.UI.WebControls;
    using System.Data;
    using System.Globalization;
    using System.Threading;
    using NHibernate;
    using AjaxControlToolkit;
    using CITAD.Common;
    using CITAD.Core.Domain;
    using CITAD.Data;

    public partial class frmOperation2List : System.Web.UI.Page
    {
        #region "ATTRIBUTE"

        //ENUM MENU ITEM
        private enum MENU_ITEM
        {
            /// <summary>
            /// Each value is cast to int and used as an index into Menu1.Items, so this order has
            /// to match the order of the menu's items.
            /// </summary>
            CLOSE= 0,
            NEW, //= 1,
            OPEN,//= 2,
            DELETE,//= 3,
            QUERY,//= 4,
        }
        //PAGE CONTROL INDEX
        private int m_intGridIndex = 0;
        //METHOD URL
        string _strDetailForm = "frmOperation2Detail.aspx";
        //SESSION
        private const string C_OperationID = "arrID_frmOperation2List";
        #endregion

        #region "PROTECTED METHOD"
        #endregion

        #region "PRIVATE METHOD"
        private static NHibernate.ISession NHibernateSession
        {
            get
            {
                return NHibernateSessionManager.Instance.GetSession();
            }
        }
        /// <summary>
        /// Matches the rights string by substring. For example, "NEW" alone leaves New as set in
        /// the markup and disables Open, Delete and Query. "EDIT,DELETE" disables New and enables
        /// Open, Delete and Query. A string with none of the three disables New, Open and Delete
        /// and leaves Query and Close untouched.
        /// </summary>
        private void subSetAction()
        {

            // Same business code that Page_PreLoad checks; the two values have to stay equal.
            int intMaNghiepVu = 9;//câp nhật đối tác nhận tiền


            string strPermission = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), intMaNghiepVu);


            //KIEM TRA QUYEN THEM MOI
            if (strPermission.IndexOf("NEW") < 0)
            {
                this.Menu1.Items[((int)MENU_ITEM.NEW)].Enabled = false;
            }
            //KIEM TRA QUYEN SUA
            if (strPermission.IndexOf("EDIT") < 0)
            {
                this.Menu1.Items[((int)MENU_ITEM.OPEN)].Enabled = false;
            }
            if (strPermission.IndexOf("EDIT") > -1)
            {
                this.Menu1.Items[((int)MENU_ITEM.OPEN)].Enabled = true;
                this.Menu1.Items[((int)MENU_ITEM.QUERY)].Enabled = true;
            }
            //KIEM TRA QUYEN XOA
            if (strPermission.IndexOf("DELETE") < 0)
            {
                this.Menu1.Items[((int)MENU_ITEM.DELETE)].Enabled = false;
            }
            if (strPermission.IndexOf("DELETE") > -1)
            {
                this.Menu1.Items[((int)MENU_ITEM.DELETE)].Enabled = true;
                this.Menu1.Items[((int)MENU_ITEM.QUERY)].Enabled = true;
            }
            if (strPermission.IndexOf("NEW") > -1)
            {
                if ((strPermission.IndexOf("EDIT") > -1) || (strPermission.IndexOf("DELETE") > -1))
                {
                    this.Menu1.Items[((int)MENU_ITEM.QUERY)].Enabled = true;
                }
            }
            if ((strPermission.IndexOf("NEW") > -1) && (strPermission.IndexOf("EDIT") < 0) && (strPermission.IndexOf("DELETE") < 0))
            {
                this.Menu1.Items[((int)MENU_ITEM.QUERY)].Enabled = false;
            }
        }
        //TICH CHON 1 TRONG DANH SACH
        private void subCheckStatus()
        {
            // Only warns when no row is checked and changes nothing otherwise; both mnuOpen and
            // mnuDelete rely on it.
            try
            {
                bool bolResult = false;
                foreach (GridViewRow grdRow in this.grvOperation.Rows)
                {
                    if (((HtmlInputCheckBox)grdRow.FindControl("chkOne")).Checked)
                    {
                        bolResult = true;
                    }

                }
                if (!bolResult)
                {
                    MessageBox1.Show("IGB00R188: " + clsCommon.fcnGetMessage("IGB00R188"), MessageBoxType.Warning);
                }

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Checks first that at least one row is ticked, so an empty selection gives only the
        /// warning. After that it deletes every ticked row, one transaction per row, so rows
        /// already committed stay deleted if a later one fails.
        /// </summary>
        private void subDelete()
        {
            try
            {
                bool bolResult = false;
                foreach (GridViewRow grdRow in this.grvOperation.Rows)
                {
                    if (((HtmlInputCheckBox)grdRow.FindControl("chkOne")).Checked)
                    {
                        bolResult = true;
                    }

                }
                if (!bolResult)
                {
                    MessageBox1.Show("IGB00R188: " + clsCommon.fcnGetMessage("IGB00R188"), MessageBoxType.Warning);
                }
                else
                {
                    foreach (GridViewRow grdRow in this.grvOperation.Rows)
                    {
                       
                        if (((HtmlInputCheckBox)grdRow.FindControl("chkOne")).Checked)
                        {
                            // Reads the row's "ID" data key, which subLoadOperation2List aliases
                            // from OPERT2.
                            subDeleteOperation2(this.grvOperation.DataKeys[grdRow.RowIndex].Values["ID"].ToString());
                        }

                    }

                }
                // Reloads from the first page with the current filters whether or not anything was
                // deleted.
                subLoadOperation2List(0);
            }
            catch (Exception ex)
            {
                // Errors are logged here and not passed on, so the user sees no message for them.
                clsCommon.fcnWriteLogFile("frmOperation2List.subDelete", ex.Message);
            }
        }
        /// <summary>
        /// Builds the filter from the two text boxes. For example, code "AB" and name "O'Ha" give
        /// "FROM TBLOPERATION2  WHERE OPERT2 LIKE '%AB%'  AND NAME LIKE N'%O''Ha%' ". With both
        /// boxes empty there is no WHERE clause and all rows are listed.
        /// </summary>
        private void subLoadOperation2List(int i_intPageIndex)
        {
            TBLOPERATION2Module clsModule = new TBLOPERATION2Module();
            clsDAL clsDAL = new clsDAL();
            string strQueryFrom = "FROM TBLOPERATION2 ";
            string strQueryWhere = "";

            if (this.txtEIS_OP2.Text.Trim().Length > 0)
            {
                // Single quotes in the input are doubled so the text stays inside the SQL literal.
                strQueryWhere = " WHERE OPERT2 LIKE '%" + this.txtEIS_OP2.Text.Trim().Replace("'", "''") + "%' ";
            }
            if(this.txtName.Text.Trim().Length > 0)
            {
                if (strQueryWhere.Length > 0)
                {
                    strQueryWhere = strQueryWhere + " AND NAME LIKE N'%" + this.txtName.Text.Trim().Replace("'", "''") + "%' ";
                }
                else
                {
                    strQueryWhere = " WHERE NAME LIKE N'%" + this.txtName.Text.Trim().Replace("'", "''") + "%' ";
                }

            }
            strQueryFrom = strQueryFrom + strQueryWhere;
            if (clsDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                // Drops the N prefix on Oracle. Doubled user quotes turn "N'%" into "N''%", so
                // only the prefix itself matches here.
                strQueryFrom = strQueryFrom.Replace("N'%", "'%");
            }

            // OPERT2 is aliased to ID because DataKeys and SelectedDataKey read the key by that
            // name.
            DataSet ds = clsDAL.fcnExecQuery("SELECT OPERT2 AS ID, NAME " + strQueryFrom);

            this.grvOperation.DataSource = ds;


            // An empty GRID_SIZE setting falls back to 10 rows per page; a non-numeric value makes
            // int.Parse throw.
            string strSize = clsCommon.fcnGetENVControl("GRID_SIZE");

            if (strSize == "")
            {
                grvOperation.PageSize = 10;
            }
            else
            {
                grvOperation.PageSize = int.Parse(strSize);
            }
            // The whole result set is bound and the grid itself pages it, so the page index must
            // be set before DataBind.
            grvOperation.PageIndex = i_intPageIndex;
            grvOperation.DataBind();


            lblCount.Visible = true;
            lblTongSo.Visible = true;
            // Shows the total count of matching rows across all pages, not the count on the
            // current page.
            this.lblCount.Text = ds.Tables[0].Rows.Count.ToString();
            this.ScriptManager1.SetFocus(this.txtEIS_OP2);
        }

        private void subDeleteOperation2(string i_strID)
        {
            TBLOPERATION2Module clsModule = new TBLOPERATION2Module();

            clsModule.BeginTransaction();//Thuc hien BeginTransaction

            try
            {
                // Builds the entity from its ID alone and hands it to Delete.
                TBLOPERATION2 clsOperat = new TBLOPERATION2(i_strID);
                clsModule.Delete(clsOperat);
                clsModule.Commit();
            }
            catch (Exception ex)
            {
                // The rollback ends the failed row's transaction and the exception goes no
                // further, so subDelete moves on to the next row.
                clsModule.Rollback();
   
            }



        }

        #endregion

        #region "PUBLIC METHOD"
        #endregion

        #region "EVENT HANDLER"

        /// <summary>
        /// HAM KHOI TAO TRANG WEB
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Page_Load(object sender, EventArgs e)
        {
            // Runs on every request, postbacks included; the grid itself is filled only on the
            // first request, and later requests reload it through the event handlers.
            subSetAction();
            if (!this.Page.IsPostBack)
            {

                subLoadOperation2List(0);
            }



        }
        /// <summary>
        /// KIEM TRA QUYEN SU DUNG CHUC NANG CUA NGUOI SU DUNG
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                int intMaNghiepVu = 9;//câp nhật đối tác nhận tiền
                // Commas are added at both ends so only a whole entry matches: a list "19,29"
                // becomes ",19,29," and does not contain ",9,".
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";

                if (!strMenuAccess.Contains("," + intMaNghiepVu + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception ex)
            {
                // Any failure in the check, such as a missing login in Session, also sends the
                // user to the default page.
                Response.Redirect("~/Default.aspx");
            }
        }
        /// <summary>
        /// SU KIEN CHUYEN TRANG TRONG GRIDVIEW
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void grvOperation_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {

            subLoadOperation2List(e.NewPageIndex);
        }
        /// <summary>
        /// SU KIEN RENDER DU LIEU TRONG GRIDVIEW
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void grvOperation_RowDataBound(object sender, GridViewRowEventArgs e)
        {

            if (e.Row.RowType == DataControlRowType.DataRow)
            {

                // Row number is PageIndex*PageSize plus a running counter. On page index 2 with
                // size 10, the first data row shows 21. The counter starts at 0 on each request
                // because ASP.NET creates a new page object for every request.
                e.Row.Cells[0].Text = (((this.grvOperation.PageIndex * this.grvOperation.PageSize) + (this.m_intGridIndex += 1))).ToString();

                //ROW CLICK
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");



            }

        }
        /// <summary>
        /// SU KIEN SELECT MOT DONG TRONG GRIDVIEW
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void grvOperation_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
              
                // Passes the selected ID to the detail form through Session. Redirect with false
                // does not end the response, so the code after it still runs.
                Session[C_OperationID] = grvOperation.SelectedDataKey["ID"].ToString();
                Response.Redirect(_strDetailForm,false);
            }
            catch (Exception ex)
            {

                clsCommon.fcnWriteLogFile("LoaiNghiepVu.frmOperation2List.grvOperation_SelectedIndexChanged", ex.Message);
                // Also shown when no row is selected and SelectedDataKey cannot be read.
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }

        }


        /// <summary>
        /// SU KIEN MENU ITEM CLICK
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {

            switch (e.Item.Value)
            {
                case "mnuClose":
                    // Clears the stored ID before leaving so it is not left in the session.
                    Session.Remove(C_OperationID);
                    Response.Redirect("../../",false);
                    break;
                case "mnuQuery":
                    subLoadOperation2List(0);
                    break;
                case "mnuExport":
                 
                    break;
                case "mnuNew":
                    // Removes any stored ID so the detail form opens with no record chosen.
                    Session.Remove(C_OperationID);
                    Response.Redirect(_strDetailForm, false);
                    break;
                //SUA: DONG DUOC TICH CHON MO NHU LINK CUA NO
                case "mnuOpen":
                    // Opens only the first ticked row; the return stops the loop so later ticks
                    // are ignored.
                    foreach (GridViewRow grdRow in this.grvOperation.Rows)
                    {
                        if (((HtmlInputCheckBox)grdRow.FindControl("chkOne")).Checked)
                        {
                            this.grvOperation.SelectedIndex = grdRow.RowIndex;
                            grvOperation_SelectedIndexChanged(sender, e);
                            return;
                        }
                    }
                    // Reached only when no row is ticked, so this always shows the warning.
                    subCheckStatus();
                    break;
                case "mnuDelete":
                    // Only warns about an empty selection; rows are deleted from
                    // btnOKDelete_Click.
                    subCheckStatus();
                    break;

            }
        }
        /// <summary>
        /// SU KIEN NUT OK XOA
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void btnOKDelete_Click(object sender, EventArgs e)
        {
            // subDelete repeats the empty-selection check itself, so this handler needs no check
            // of its own.
            subDelete();
        }
        /// <summary>
        /// SU KIEN KHOI TAO COMBO CULTURE
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {


                // The culture comes from the session language, and without one the default culture
                // stays. An unknown culture name throws, and the error is raised again carrying
                // only its message.
                if (Session["gstrLanguage"] != null)
                {
                    string strCulture = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(strCulture);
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

        #endregion






    }
}
