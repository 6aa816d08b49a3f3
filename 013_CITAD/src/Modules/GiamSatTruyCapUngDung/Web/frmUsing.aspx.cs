/*
 * Lists login records in a paged grid and deletes the rows the user ticks. Each record is read
 * from TBLLOGIN and left-joined to TBLHDD_SERIAL to get a computer name. Page_PreLoad sends the
 * user to Default.aspx unless this screen's menu ID is in their menu access list. Page_Load then
 * enables the Query and Delete menu items from the user's action rights for module 20, and binds
 * page 0 only on the first request. Deleting scans the grid for checked "chkOne" boxes, removes
 * each matching login through TBLLOGINModule, then rebinds page 0. Session keys gstrLoginID and
 * gstrLanguage drive rights and culture.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Modules.GiamSatTruyCapUngDung.Web
{
	public partial class frmUsing : System.Web.UI.Page
	{
		#region "Declaration"

		/// <summary>
		/// Data-access object created with each page instance; only the grid loader uses it, to run
		/// the login query.
		/// </summary>
		private clsDAL v_objDAL = new clsDAL();
		/// <summary>
		/// Values are positional indexes into Menu1.Items (CLOSE 0, DELETE 1, QUERY 2), so the
		/// menu's item order must match or the wrong item gets enabled or disabled.
		/// </summary>
		private enum MENU_ITEM : int
		{
			CLOSE = 0,
			DELETE,
			QUERY
		};
		
		#endregion

		#region "Methods"
		protected override void InitializeCulture()
		{
			// With no session language the page falls back to en-US. Any other name is turned into
			// a CultureInfo, and a name the runtime does not know throws.
			string strLanguage = "en-US";
			if (Session["gstrLanguage"] != null)
			{
				strLanguage = (String)Session["gstrLanguage"];
			}
			if (strLanguage == "en-US") 
			{
				this.Culture = strLanguage;
				this.UICulture = strLanguage;
			}
			else
			{
				System.Globalization.CultureInfo culture = new System.Globalization.CultureInfo(strLanguage);
				System.Threading.Thread.CurrentThread.CurrentCulture = culture;
				System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
			}
			base.InitializeCulture();
		}
		private void subSetButtons()
		{
			string strLoginID;
			// Throws NullReferenceException if the session has no gstrLoginID.
			strLoginID = Session["gstrLoginID"].ToString();
			int intModuleID = 20;

			string strAction = clsCommon.fcnGetActionRight(strLoginID, intModuleID);

			// The rights string is searched by substring, so a result such as "QUERY,DELETE"
			// enables both items, and any right whose text contains "DELETE" enables Delete.
			if (strAction.IndexOf("QUERY") > -1)
				Menu1.Items[(int)MENU_ITEM.QUERY].Enabled = true;
			else
				Menu1.Items[(int)MENU_ITEM.QUERY].Enabled = false;
            
            if (strAction.IndexOf("DELETE") > -1)
				Menu1.Items[(int)MENU_ITEM.DELETE].Enabled = true;
			else
				Menu1.Items[(int)MENU_ITEM.DELETE].Enabled = false;
		}

		private void subLoad_Using_Gridview(int iPageNumber)
		{
			try
			{
				
				// There is no WHERE clause, so every login row is loaded on each bind. The LEFT
				// JOIN keeps logins with no matching HDD_ID, leaving COMPUTER_NAME null.
				String strQuery = "SELECT TBLLOGIN.HDD_ID AS ID, ";
				strQuery += "TBLLOGIN.USERID AS USER_ID, ";
				strQuery += "TBLHDD_SERIAL.COMPUTER_NAME AS COMPUTER_NAME, ";
				strQuery += "TBLLOGIN.LOGINAT AS LOGIN_AT ";
				strQuery += "FROM TBLLOGIN LEFT JOIN TBLHDD_SERIAL ";
				strQuery += "ON TBLLOGIN.HDD_ID = TBLHDD_SERIAL.HDD_ID";
				
				DataSet ds = v_objDAL.fcnExecQuery(strQuery);
				String strGridSize;
				strGridSize = CITAD.Common.clsCommon.fcnGetENVControl("GRID_SIZE");
				// An empty GRID_SIZE setting falls back to 10 rows per page. A non-numeric value
				// makes int.Parse throw, and the catch below rewraps that error.
				if (strGridSize == "")
				{
					grvUsing.PageSize = 10;
				}
				else
				{
					grvUsing.PageSize = int.Parse(strGridSize);
				}
				grvUsing.DataSource = ds.Tables[0];
				grvUsing.PageIndex = iPageNumber;
				grvUsing.DataBind();
			}
			catch (Exception exp)
			{
				throw new Exception(exp.Message);
			}
		
		}
		
		#endregion

		#region "Events"

		protected void Page_Load(object sender, EventArgs e)
		{
            // The message box is given the script manager before any Show call in this request can
            // use it.
            MessageBox1.ScriptManager1 = ScriptManager1;
            subSetButtons();
			if(!Page.IsPostBack)
			{
				// On the first request the Delete item becomes a client-side confirm link that
				// shows message Vmsg30.
				Menu1.Items[(int)MENU_ITEM.DELETE].NavigateUrl = "javascript:fcnMenuConfirmDelete('" + clsCommon.fcnGetMessage("Vmsg30") +"');";
				
				subLoad_Using_Gridview(0);
			}
		}

        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int n_MenuID = (int)CitadMenuID.GiamSatTruyCapUngDung;
                String strUserID = (String)Session["gstrLoginID"];
                String strMenuAccess = CITAD.Common.clsCommon.fcnGetMenuAccess(strUserID);
                strMenuAccess = "," + strMenuAccess + ",";

                // The list is wrapped in commas so only whole IDs match. For example, access
                // "5,12" becomes ",5,12,", so searching ",2," fails, while a bare "2" would have
                // matched inside "12".
                if (!strMenuAccess.Contains("," + n_MenuID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any failure, such as a missing session login, also leads back to Default.aspx.
                Response.Redirect("~/Default.aspx");
            }
        }
		protected void grvUsing_PageIndexChanging(object sender, GridViewPageEventArgs e)
		{
			// Each page change queries the database again and rebinds at the new index.
			subLoad_Using_Gridview(e.NewPageIndex);
		}

		protected void grvUsing_RowDataBound(object sender, GridViewRowEventArgs e)
		{
			try
			{
				if(e.Row.RowType == DataControlRowType.DataRow)
				{
					
					// Cell 1 gets a 1-based number that restarts on each page, because RowIndex
					// counts rows within the current page only.
					int iRowIndex = e.Row.RowIndex + 1;
					e.Row.Cells[1].Text = iRowIndex.ToString();
					e.Row.Attributes.Add("onmouseover","row_ChangeBackColor(this,true);");
					e.Row.Attributes.Add("onmouseout","row_ChangeBackColor(this,false);");

					// Puts the row's ID value on the rendered row as an ID attribute, where client
					// script can read it.
					e.Row.Attributes.Add("ID", DataBinder.Eval(e.Row.DataItem, "ID").ToString());

					// A null LOGIN_AT turns into an empty string and leaves cell 4 blank.
					// Otherwise fcnDateExact parses the value and cell 4 shows it as dd/MM/yyyy
					// HH:mm:ss.
					if (DataBinder.Eval(e.Row.DataItem, "LOGIN_AT").ToString() != "")
					{
						DateTime dttLogin_At = CITAD.Common.clsCommon.fcnDateExact(DataBinder.Eval(e.Row.DataItem, "LOGIN_AT").ToString());
						e.Row.Cells[4].Text = dttLogin_At.ToString("dd/MM/yyyy HH:mm:ss");
					}
					else
					{
						e.Row.Cells[4].Text = "";
					}
				}
			}
			catch (Exception exp)
			{
				throw new Exception(exp.Message);
			}
		}

		protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
		{
			// Switches on the item's Value strings rather than its index; after Delete or Inquiry
			// the rights are applied again.
			switch (e.Item.Value.ToString())
			{
				case "mnuClose":	//Close
					Response.Redirect("~/Default.aspx");
					break;
				case "mnuDelete":	//Delete
					subDelete();
                    subSetButtons();
					break;
				case "mnuInquiry":	//Inquiry
					subLoad_Using_Gridview(0);
                    subSetButtons();
					break;
			}
		}

		protected void btnOKDelete_Click(object sender, EventArgs e)
		{
		}

        /// <summary>
        /// Makes the same checked-row test as subDelete, but on success it shows the server-side
        /// confirm popup with Vmsg30 instead of deleting.
        /// </summary>
        private void subCheckStatus()
        {
            try
            {
                bool bCheck = false;
                foreach (GridViewRow iRow in grvUsing.Rows)
                {
                    HtmlInputCheckBox chkOne = (HtmlInputCheckBox)iRow.FindControl("chkOne");

                    if (chkOne.Checked)
                    {
                        bCheck = true;
                    }
                }

                if (!bCheck)
                {
                    MessageBox1.Show("IGB00R4: " + clsCommon.fcnGetMessage("IGB00R4"), MessageBoxType.Warning);
                }
                else
                {
                    lblConfirmDelete.Text = clsCommon.fcnGetMessage("Vmsg30"); 
                    ModalPopupExtenderConfirm.Show();
                }
            }
            catch (Exception exp)
            {
                throw (new Exception(exp.Message));
            }
        }

        private void subDeleteUserLogIn()
        {
            TBLLOGINModule objTBLLOGINModule = new TBLLOGINModule();
            try
            {
                foreach (GridViewRow iRow in grvUsing.Rows)
                {
                    HtmlInputCheckBox chkOne = (HtmlInputCheckBox)iRow.FindControl("chkOne");

                    if (chkOne.Checked)
                    {
                        // The HDD ID comes from the grid's data key for the row, and the user ID
                        // comes from the text of cell 2. Together they form the composite key
                        // passed to GetById.
                        Int64 iHDD_ID = Convert.ToInt64(grvUsing.DataKeys[iRow.RowIndex].Value.ToString());
                        String strUserId = iRow.Cells[2].Text;

                        TBLLOGIN.DomainObjectID objDomainObjectID = new TBLLOGIN.DomainObjectID(iHDD_ID, strUserId);
                        TBLLOGIN objTBLLOGIN = objTBLLOGINModule.GetById(objDomainObjectID);

                        // Each checked row gets its own transaction, committed at once. A failure
                        // partway through keeps the rows already deleted, and only the open
                        // transaction is rolled back.
                        objTBLLOGINModule.BeginTransaction();
                        objTBLLOGINModule.Delete(objTBLLOGIN);
                        objTBLLOGINModule.Commit();
                    }
                }
            }
            catch (Exception ex)
            {
                // A transaction is open only if the failure came after BeginTransaction. An error
                // in GetById, for instance, leaves nothing to roll back.
                if (objTBLLOGINModule.HaveTransaction())
                {
                    objTBLLOGINModule.Rollback();
                }
                throw new Exception(ex.Message);
            }
        }

        private void subDelete()
        {
            try
            {
                bool bCheck = false;
                foreach (GridViewRow iRow in grvUsing.Rows)
                {
                    HtmlInputCheckBox chkOne = (HtmlInputCheckBox)iRow.FindControl("chkOne");

                    if (chkOne.Checked)
                    {
                        bCheck = true;
                    }
                }

                // With no row ticked, warning IGB00R4 is shown and nothing is deleted.
                if (!bCheck)
                {
                    MessageBox1.Show("IGB00R4: " + clsCommon.fcnGetMessage("IGB00R4"), MessageBoxType.Warning);
                }
                else
                {
                    subDeleteUserLogIn();
                    // Rebinding from page 0 drops the deleted rows from the grid and resets
                    // paging.
                    subLoad_Using_Gridview(0);
                }
            }
            catch (Exception exp)
            {
                throw (new Exception(exp.Message));
            }
           
        }
		#endregion
	}
}
