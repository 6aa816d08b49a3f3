/*
 * Lists every row of TBLFILE_INFO in a paged grid. The first load takes the page size from
 * clsCommon and binds page 0. Each page change runs the full query again and binds the requested
 * page, while RowDataBound numbers the rows across pages and adds hover script.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Threading;
using System.Globalization;

using CITAD.Common;
using CITAD.Data;
using CITAD.Core;

namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
	public partial class frmFileTrx : System.Web.UI.Page
	{
		#region Variations
		/// <summary>
		/// Counts the data rows bound in this request. A new page object starts it at 0, so the
		/// numbering restarts with each bind.
		/// </summary>
		private int m_intGridIndex;
		#endregion

		#region Methods

		private void subLoadGridView(int i_intPageIndex)
		{
			string l_strSQLQuery;
			clsDAL l_objResult = new clsDAL();
			l_strSQLQuery = "SELECT FILE_NAME, DESCRIPTION_E, DESCRIPTION_V, FILE_TYPE, TRX_TYPE, SR, TABLE_NAME " +
				" FROM TBLFILE_INFO ";
			DataSet l_dstFile = l_objResult.fcnExecQuery(l_strSQLQuery);
			dgvList.DataSource = l_dstFile;
			dgvList.PageIndex = i_intPageIndex;
			dgvList.DataBind();
			// The query returns all rows and the GridView does the paging, so this label gets the
			// total row count, not a page count.
			lblCountTrang.Text = l_dstFile.Tables[0].Rows.Count.ToString();
		}
		#endregion

		#region Events
		protected void Page_Load(object sender, EventArgs e)
		{
			try
			{
				if (!Page.IsPostBack)
				{
					// Set only on first load, because the GridView keeps PageSize in view state
					// across postbacks.
					dgvList.PageSize = clsCommon.fcnGetGRID_SIZE();
					subLoadGridView(0);
				}
			}
			catch (Exception ex)
			{
				// Failures here are only logged, so the page still renders.
				clsCommon.fcnWriteLogFile("frmFileTrx.Page_Load", ex.Message);
			}
		}
		protected void dgvList_PageIndexChanging(object sender, GridViewPageEventArgs e)
		{
			subLoadGridView(e.NewPageIndex);
		}
		protected void dgvList_RowDataBound(object sender, GridViewRowEventArgs e)
		{
			if (e.Row.RowType == DataControlRowType.DataRow)
			{
				// The prefix increment gives the first row 1. With page size 10 on page index 2,
				// the third row shows 2*10+3 = 23. This text replaces whatever column 0 was bound
				// to.
				e.Row.Cells[0].Text = Convert.ToString((dgvList.PageIndex * dgvList.PageSize) + ++m_intGridIndex);
				e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
				e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
			}
		}
		protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
		{
			switch (e.Item.Value.ToString())
			{
				case "mnuClose":
					{
						Response.Redirect("../../");
						break;
					}
			}
		}
		#endregion
		protected override void InitializeCulture()
		{
			try
			{
				if (Session["gstrLanguage"] != null)
				{
					string language = (string)Session["gstrLanguage"];
					CultureInfo ci = new CultureInfo(language);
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
	}
}
