/*
 * Lists the entries of TBLSTATUS_LIST in a paged grid and opens the detail page for a chosen row,
 * handing over its ID through the session key below. The first request binds page 0, and each
 * paging event rebinds the requested page. Choosing the Edit menu item with a row checked, or
 * selecting a row, stores that row's ID and redirects. Close removes the key and leaves. When Edit
 * finds no checked row, a message is shown in a modal popup.
 */
using System;
using CITAD.Common;

namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
    public partial class frmMsgStatus : System.Web.UI.Page
    {
        #region Declaration
        private const string c_strMsgStatus_id = "frmMsgStatus_id";
        /// <summary>
        /// Counts the data rows bound in this request and starts at 0, so numbering restarts with
        /// each bind. Example: page index 1, page size 10, third row gives 1*10+3 = 13.
        /// </summary>
        int m_intGridIndex;
        #endregion

        

        #region Subs

        /// <summary>
        /// Hiển thị thông báo lỗi
        /// </summary>
        /// <param name="strMessage"></param>
        private void subShowMessage(string strMessage)
        {
            lblMessage.Text = strMessage;
            ModalPopupExtender1.Show();
        }

        /// <summary>
        /// Hàm thực hiện sửa
        /// </summary>
        private void subUpdate()
        {
            bool bolHasChecked = false;
            foreach (System.Web.UI.WebControls.GridViewRow grdViewRow in dgvList.Rows)
            {
                if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)grdViewRow.FindControl("chkOne")).Checked)
                {
                    // The first checked row found is the one stored, because the redirect ends the
                    // request. A non-numeric ID makes long.Parse throw.
                    Session[c_strMsgStatus_id] = long.Parse(dgvList.DataKeys[grdViewRow.RowIndex]["ID"].ToString());
                    Response.Redirect("frmDetailMsgStatus.aspx");
                    bolHasChecked = true;
                }
            }
            if (!bolHasChecked)
            {
                // Reached only when no row on the current page was checked.
                subShowMessage(clsCommon.fcnGetMessage("IGB00R4"));
            }
        }

        /// <summary>
        /// Hàm load giá trị cho lưới
        /// </summary>
        /// <param name="i_intPageIndex"></param>
        private void subLoadGridView(int i_intPageIndex)
        {
            string strQuery = "SELECT ID, NAME_E, NAME_V FROM TBLSTATUS_LIST ";
            CITAD.Data.clsDAL dataAccess = new CITAD.Data.clsDAL();
            System.Data.DataSet dataSet = new System.Data.DataSet();
            dataSet = dataAccess.fcnExecQuery(strQuery);
            string strGrid_size = clsCommon.fcnGetENVControl("GRID_SIZE");
            // An empty GRID_SIZE falls back to 10 rows. Any other value goes through int.Parse,
            // which throws if it is not a number.
            if (strGrid_size == "")
            {
                dgvList.PageSize = 10;
            }
            else
            {
                dgvList.PageSize = int.Parse(strGrid_size);
            }
            dgvList.DataSource = dataSet;
            // The grid is given its page size, data and page index before DataBind, so it slices
            // the right rows.
            dgvList.PageIndex = i_intPageIndex;
            dgvList.DataBind();
        }
        #endregion Subs

        #region Events
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!this.Page.IsPostBack)
            {
                subLoadGridView(0);
            }
        }


        protected void dgvList_PageIndexChanging(object sender, System.Web.UI.WebControls.GridViewPageEventArgs e)
        {
            subLoadGridView(e.NewPageIndex);
        }

        protected void dgvList_RowDataBound(object sender, System.Web.UI.WebControls.GridViewRowEventArgs e)
        {
            if (e.Row.RowType == System.Web.UI.WebControls.DataControlRowType.DataRow)
            {
                // Column 1 shows the row's overall position across pages, not its position within
                // the page.
                e.Row.Cells[1].Text = ((dgvList.PageIndex * dgvList.PageSize) + (++m_intGridIndex)).ToString();
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }
        }

        #endregion

        #region xử lý sử kiện cung cấp bởi các điều khiển trên trang

        /// <summary>
        /// hàm xử lý sự kiện khi click vào menu.
        /// Menu này là menu tĩnh, được General bằng tay và gán giá trị mặc định cho các menu con.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, System.Web.UI.WebControls.MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "mnuEdit":
                    subUpdate();
                    break;
                case "mnuClose":
                    // The stored ID is cleared before leaving, so it does not outlive this screen.
                    Session.Remove(c_strMsgStatus_id);
                    Response.Redirect("../../");
                    break;
            }
        }

        #endregion

        protected override void InitializeCulture()
        {
            try
            {
                // With no language in the session, the thread keeps its current culture. An
                // unknown culture name throws, and only its message is rethrown.
                if (Session["gstrLanguage"] != null)
                {
                    // Lấy ngôn ngữ từ session.
                    string str = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo culture = new System.Globalization.CultureInfo(str);
                    System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        protected void dgvList_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedIndex is a row index within the current page, which is the index DataKeys
            // uses for the page just bound.
            Session[c_strMsgStatus_id] = long.Parse(dgvList.DataKeys[dgvList.SelectedIndex]["ID"].ToString());
            Response.Redirect("frmDetailMsgStatus.aspx");
        }
}
}
