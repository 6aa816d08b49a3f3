/*
 * Lists every service with its category names in a paged grid and lets the user pick one to edit.
 * A row can be chosen by a ticked checkbox plus the edit menu item, or by the grid's select
 * command. Either way, the row's TRX_TYPE data key is stored in Session["frmService_id"] and the
 * user is redirected to frmDetailService.aspx, which reads the same key.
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

namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
    public partial class frmService : System.Web.UI.Page
    {
        private const string c_frmService_id = "frmService_id";
        /// <summary>
        /// Running row counter for the number column. It starts at 0 for each request and relies on
        /// a single DataBind per request.
        /// </summary>
        private int m_intGridIndex = 0;

        /// <summary>
        /// Queries all services on each call and binds the grid at the given page. For databases
        /// other than MSSQL, the category ID is converted with TO_CHAR before it is compared with
        /// CAT_ID. The count label shows the total number of rows, not the rows on the current
        /// page.
        /// </summary>
        private void subLoadGridView(int i_intPageIndex)
        {
            string strSQL = "";
            clsDAL cl = new clsDAL();
            if (cl.DataBaseType == eDataBaseType.MSSQL)
            {
                strSQL = "SELECT  tblSer.SERV_CODE, tblSer.NAME_E, tblSer.NAME_V, tblSer.TRX_TYPE, " +
                        "tblSer.TUX_SERV, tblCat.NAME_E as TypeSer_E, tblCat.NAME_V as TypeSer_V " +
                        "FROM TBLSERVICE_LIST tblSer  LEFT OUTER JOIN TBLCATEGORISE_LIST tblCat " +
                        "ON tblSer.CAT_ID = tblCat.ID";
            }
            else
            {
                strSQL = "SELECT  tblSer.SERV_CODE, tblSer.NAME_E, tblSer.NAME_V, tblSer.TRX_TYPE, " +
                        "tblSer.TUX_SERV, tblCat.NAME_E as TypeSer_E, tblCat.NAME_V as TypeSer_V " +
                        "FROM TBLSERVICE_LIST tblSer  LEFT OUTER JOIN TBLCATEGORISE_LIST tblCat " +
                        "ON tblSer.CAT_ID = TO_CHAR(tblCat.ID) ";
            }
            
            DataSet ds = cl.fcnExecQuery(strSQL);
            dgvList.DataSource = ds;
            dgvList.PageIndex = i_intPageIndex;
            dgvList.DataBind();
            lblCountRecord.Text = ds.Tables[0].Rows.Count.ToString();
        }

        /// <summary>
        /// The first ticked row wins: Response.Redirect ends the request, so the loop stops there.
        /// The IGB00R4 message is reached only when no row is ticked.
        /// </summary>
        private void subUpdate()
        {
            bool blnIsSelected = false;
            foreach (GridViewRow rowItem in dgvList.Rows)
            {
                HtmlInputCheckBox chkOne = ((HtmlInputCheckBox)rowItem.FindControl("chkOne"));
                if (chkOne.Checked)
                {
                    Session[c_frmService_id] = dgvList.DataKeys[rowItem.RowIndex]["TRX_TYPE"].ToString();
                    Response.Redirect("frmDetailService.aspx");
                }
            }
            if (!blnIsSelected)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("IGB00R4"));
            }
        }

        /// <summary>
        /// Page size comes from clsCommon.fcnGetGRID_SIZE and is set before the first bind. Later
        /// postbacks rebind only when paging.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                dgvList.PageSize = clsCommon.fcnGetGRID_SIZE();
                subLoadGridView(0);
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
                // The number continues across pages: page index 2 with page size 10 makes the
                // first row 2 × 10 + 1 = 21.
                e.Row.Cells[1].Text = ((dgvList.PageIndex * dgvList.PageSize) + ++m_intGridIndex).ToString();
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // mnuClose goes two folder levels up from this page; mnuEdit opens the ticked row
            // through subUpdate.
            switch (e.Item.Value.ToString())
            {
                case "mnuClose":
                    Response.Redirect("../../");
                    break;
                case "mnuEdit":
                    subUpdate();
                    break;
            }
        }

        /// <summary>
        /// Applies the session language to the thread culture before controls load. Failures are
        /// rethrown with only the original message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string m_strLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo cul = new System.Globalization.CultureInfo(m_strLanguage);

                    System.Threading.Thread.CurrentThread.CurrentCulture = cul;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = cul;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Same hand-off as subUpdate, using the row picked by the grid's select command.
        /// </summary>
        protected void dgvList_SelectedIndexChanged(object sender, EventArgs e)
        {
            Session[c_frmService_id] = dgvList.DataKeys[dgvList.SelectedIndex]["TRX_TYPE"].ToString();
            Response.Redirect("frmDetailService.aspx");
        }

    }
}
