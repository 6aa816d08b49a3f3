/*
 * Lists the TBLENV_CONTROL rows marked DISPLAY = '1' in a paged grid, optionally narrowed to types
 * containing the search text, and hands the chosen rows' TYPE keys to frmEnv_Control_Detail.aspx.
 * The selection travels in a CITADSession list keyed C_EnvConTrolList, which Page_Load rebuilds on
 * every request before the menu and grid events use it. The Edit menu item and the grid's select
 * action fill that list and redirect, while Query and paging rerun the same query through
 * subLoadEnvControlList.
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
using CITAD.Core.Domain;
using NHibernate;
using CITAD.Controls;
using CITAD.Data;

namespace CITAD.Web.Modules.ThongTinHeThongNganHang
{
    public partial class frmEnv_Control_List : System.Web.UI.Page
    {
        #region Variable Declaration
        private string _strDetailForm = "frmEnv_Control_Detail.aspx";
        private const string C_EnvConTrolList = "arrTYPE_frmEnvConTrolList";
        /// <summary>
        /// Counts the data rows bound in this request so that RowDataBound can number them; it
        /// starts at 0 with each new page instance.
        /// </summary>
        int m_intGridIndex = 0;
        CITADSession m_objCITADSession;
        #endregion

        #region Method(s)

        /// <summary>
        /// Builds and runs the listing query for the current filter, then binds the requested page.
        /// The grid is bound to null first, so if a later step throws, the catch only logs the
        /// error and the grid is left empty rather than showing stale rows.
        /// </summary>
        private void subLoadEnvControlList(int i_intPageIndex)
        {
            try
            {
                grvEnvControlList.DataSource = null;
                grvEnvControlList.DataBind();
                TBLENV_CONTROLModule l_objModule = new TBLENV_CONTROLModule();

                clsDAL l_objDAL = new clsDAL();

                string l_strSQL = " SELECT TYPE, VALUE, DESCRIPTION FROM TBLENV_CONTROL ";
                string l_strCondition = "";

                //txtTenThamSo
                if (txtTenThamSo.Text.Trim().Length > 0)
                {
                    // Single quotes are doubled for the SQL literal: typing A'B gives WHERE TYPE
                    // LIKE N'%A''B%'.
                    l_strCondition = " WHERE TYPE LIKE N'%" + txtTenThamSo.Text.Trim().Replace("'", "''") + "%' ";
                }

                // The DISPLAY filter is always applied, joined with AND when a type filter already
                // exists.
                if (l_strCondition.Length > 0)
                {
                    l_strCondition = l_strCondition + " AND DISPLAY = '1' ";
                }
                else
                {
                    l_strCondition = " WHERE DISPLAY = '1' ";
                }

                l_strSQL = l_strSQL + l_strCondition;
                // For Oracle the N prefix is removed, turning N'%A%' into '%A%'; the DISPLAY
                // literal contains no N'% and is left untouched.
                if (l_objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    l_strSQL = l_strSQL.Replace("N'%", "'%");
                }
                grvEnvControlList.DataSource = l_objDAL.fcnExecQuery(l_strSQL);

                // An empty GRID_SIZE setting gives 10 rows a page; a non-numeric value makes
                // int.Parse throw, which lands in the catch below.
                String sValue = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (sValue == "")
                {
                    grvEnvControlList.PageSize = 10;
                }
                else
                {
                    grvEnvControlList.PageSize = int.Parse(sValue);
                }

                // The page index is set before DataBind so that the grid shows that page of the
                // fresh result.
                grvEnvControlList.PageIndex = i_intPageIndex;

                grvEnvControlList.DataBind();

                subSetAction();
            }
            catch (Exception ex)
            {
                // Errors are only written to the log file, and no message is shown to the user.
                clsCommon.fcnWriteLogFile("ThongTinHeThongNganHang.frmEnvControlList.subLoadEnvControlList", ex.Message);
            }

        }
        private void subSetAction()
        {
        }
        #endregion

        #region Event Handler(s)

        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Recreated on each request because the page instance is new each time; the menu
                // and grid handlers rely on it being set here.
                m_objCITADSession = new CITADSession(C_EnvConTrolList);

                #region Subscribe On Save Event
                // The message box is given the page's script manager before any handler calls
                // Show.
                this.MessageBox1.ScriptManager1 = this.ScriptManager1;
                #endregion
                if (!Page.IsPostBack)
                {

                    subLoadEnvControlList(0);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ThongTinHeThongNganHang.frmEnvControlList.Page_Load", ex.Message);
            }

        }

        #region Overridden Method(s)

        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string l_strReferLang = Session["gstrLanguage"].ToString();
                    System.Globalization.CultureInfo uiCfg = new System.Globalization.CultureInfo(l_strReferLang);
                    System.Threading.Thread.CurrentThread.CurrentCulture = uiCfg;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = uiCfg;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            int iCountSelected;
            switch (e.Item.Value)
            {
                case "mnuClose":
                    Session.Remove(C_EnvConTrolList);
                    // Passing false ends the response without aborting the thread, so execution
                    // continues to the break.
                    Response.Redirect("../../", false);
                    break;
                case "mnuEdit":
                    iCountSelected = 0;
                    m_objCITADSession.Clear();
                    // Counts the checked rows and keeps their TYPE keys in the list the detail page
                    // reads. The count then tells apart none, one and several selections.
                    foreach (GridViewRow gr in grvEnvControlList.Rows)
                    {
                        if (((HtmlInputCheckBox)gr.FindControl("chkOne")).Checked)
                        {
                            iCountSelected = iCountSelected + 1;
                            m_objCITADSession.Add(grvEnvControlList.DataKeys[gr.RowIndex]["TYPE"].ToString());
                        }
                    }
                    if (iCountSelected > 1) // chỉ chọn 1 record
                    {
                        MessageBox1.Show("IGB00C11: " + clsCommon.fcnGetMessage("IGB00C11"), MessageBoxType.Warning);
                        return;
                    }
                    // With exactly one row selected, the list now holds that row's TYPE key for
                    // the detail page to read.
                    if (iCountSelected == 1)
                    {
                        Response.Redirect(_strDetailForm, false);
                    }
                    MessageBox1.Show("IGB00R4: " + clsCommon.fcnGetMessage("IGB00R4"), MessageBoxType.Warning);
                    break;
                // A query restarts at page 0 for the new filter.
                case "mnuQuery"://btntim
                    subLoadEnvControlList(0);
                    break;
            }

        }


        /// <summary>
        /// The grid's select action replaces the list with this one row's TYPE, so the detail page
        /// receives a single key.
        /// </summary>
        protected void grvEnvControlList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                m_objCITADSession.Clear();
                m_objCITADSession.Add(grvEnvControlList.SelectedDataKey["TYPE"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ThongTinHeThongNganHang.frmEnvControlList.grvEnvControlList_SelectedIndexChanged", ex.Message);
            }
        }

        protected void grvEnvControlList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Rows are numbered across pages: on page index 2 with 10 rows a page, the third
                // row gets 2 * 10 + 2 + 1 = 23.
                e.Row.Cells[0].Text = (grvEnvControlList.PageIndex * grvEnvControlList.PageSize + (m_intGridIndex++) + 1).ToString();
                // The attributes call the client-side row_ChangeBackColor with true when the
                // pointer enters the row and false when it leaves.
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }
        }      


        protected void grvEnvControlList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // Paging reruns the query with the filter text now in the box, which may differ from
            // the text used by the earlier query.
            subLoadEnvControlList(e.NewPageIndex);
        }      
       
        protected void txtTenThamSo_TextChanged(object sender, EventArgs e)
        {
            // Change events fire before the menu click in the same postback, so a Query then
            // searches with the upper-cased text.
            txtTenThamSo.Text = txtTenThamSo.Text.ToUpper();
        }
        #endregion
    }
}
