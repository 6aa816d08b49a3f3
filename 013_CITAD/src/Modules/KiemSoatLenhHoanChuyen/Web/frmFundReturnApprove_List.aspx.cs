/*
 * Lists this bank's fund returns awaiting approval and sends the chosen keys on for approval.
 * Page_PreLoad turns away users without menu access. The first load fills the date filter with the
 * application's current date and loads page 0. Menu, paging and sorting events rebuild the query
 * through prcLoadFund_Return, which reads the filters and the sort kept in ViewState. Opening a
 * row or the checked rows stores their MSG_KEY values in Session and redirects.
 */
using System;
using System.Collections;
using System.Data;
using System.Globalization;
using System.Threading;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;

namespace CITAD.Modules.KiemSoatLenhHoanChuyen.Web
{
    /// <summary>
    /// The fund returns of this bank that wait for approval (PROCESS 3): search them, and open the
    /// checked or chosen ones in frmFundReturnApprove.aspx, which reads their keys from
    /// Session["arr_ID"] as TaoLenhHoanChuyen's list hands them to frmFundReturnCreate.aspx.
    /// </summary>
    public partial class frmFundReturnApprove_List : System.Web.UI.Page
    {
        /// <summary>Position of Open (detail) in Menu1.Items.</summary>
        const int MENUITEM_DETAIL = 1;
        /// <summary>
        /// Numbers data rows bound in this request; a new page object starts it at 0, so numbering
        /// restarts on every bind.
        /// </summary>
        private int m_intGridIndex = 0;
        private string _strDetailForm = "frmFundReturnApprove.aspx";

        private NHibernate.ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }

        //Function Load Fund Return waiting for approval
        private void prcLoadFund_Return(int intPageIndex)
        {
            try
            {
                DateTime date_Test;
                // An empty box passes here; any text must match dd/MM/yyyy exactly, or nothing is
                // loaded.
                if (txtTRX_Date.Text.Trim() != "" && !DateTime.TryParseExact(txtTRX_Date.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out date_Test))
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                    return;
                }
                // Joins each return to its original message on serial, date, type and originating
                // bank, and to the receiving bank's code. Only returns this bank originated, of
                // types the user may access, are kept.
                string l_Condition = "SELECT FR.MSG_KEY, FR.SERIAL_NO, FR.AMOUNT_ORG, ORG.MSG_KEY AS KHOA, ORG.RELATION_NO AS RELATION_NO, CI.CI_CODE AS R_CI_CODE"
                    + " FROM TBLFUND_RETURN FR INNER JOIN TBLTRANSACTIONMSG_ORG ORG ON FR.SERIAL_NO_ORG = ORG.SERIAL_NO and FR.TRX_DATE_ORG = ORG.TRX_DATE and FR.TRX_TYPE_ORG = ORG.TRX_TYPE and FR.O_CI_ID_ORG = ORG.O_CI_ID"
                    + " INNER JOIN TBLCI_LIST CI ON FR.R_CI_ID = CI.CI_ID WHERE FR.PROCESS = 3 AND FR.O_CI_ID = :ciId AND FR.TRX_TYPE IN (:trxTypes)";
                // Optional filters gather named parameters here, so user text is bound through
                // SetParameter rather than spliced into the SQL.
                Hashtable htbValues = new Hashtable();
                if (txtRelation_No.Text.Trim() != string.Empty)
                {
                    l_Condition += " AND ORG.RELATION_NO LIKE :relationNo";
                    htbValues["relationNo"] = "%" + txtRelation_No.Text.Trim() + "%";
                }
                if (txtReceivingBank.Text.Trim() != string.Empty)
                {
                    l_Condition += " AND CI.CI_CODE = :ciCode";
                    htbValues["ciCode"] = txtReceivingBank.Text.Trim();
                }
                if (chTRX_Date.Checked && txtTRX_Date.Text.Trim() != string.Empty)
                {
                    string myDay = txtTRX_Date.Text.Trim();
                    l_Condition += " AND FR.TRX_DATE = :trxDate";
                    // Rebuilds dd/MM/yyyy as yyyyMMdd: characters 6-9 give the year, 3-4 the month
                    // and 0-1 the day.
                    htbValues["trxDate"] = myDay.Substring(6, 4) + myDay.Substring(3, 2) + myDay.Substring(0, 2);
                }
                if (rdbHV.Checked || rdbLV.Checked)
                {
                    l_Condition += " AND FR.TRX_TYPE = :trxType";
                    // HV maps to service code HR and LV to LR, then to that service's ID; with
                    // neither checked, only the access list limits the type.
                    htbValues["trxType"] = new TBLSERVICE_LISTModule().GetByUniqueField("SERV_CODE", rdbHV.Checked ? "HR" : "LR").ID;
                }
                // The ORDER BY comes from the state grvListTrx_Sorting saves, and must be appended
                // after every WHERE condition.
                string l_Write_Sort_Expression = CitadSortGrid.OrderString(new clsDAL().DataBaseType, this.ViewState);
                if (l_Write_Sort_Expression != "")
                {
                    l_Condition += " ORDER BY " + l_Write_Sort_Expression;
                }
                NHibernate.ISQLQuery objQuery = NHibernateSession.CreateSQLQuery(l_Condition);
                objQuery.SetParameter("ciId", long.Parse(Application["gstrCI_ID"].ToString()));
                objQuery.SetParameterList("trxTypes", clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.KiemSoatLenhHoanChuyen).Split(','));
                foreach (DictionaryEntry objValue in htbValues)
                {
                    objQuery.SetParameter((string)objValue.Key, objValue.Value);
                }
                DataTable dtbList = new DataTable();
                // Scalars are declared in the same order as the first six table columns, so
                // Rows.Add(arrRow) can fill them by position.
                foreach (string strColumn in new string[] { "MSG_KEY", "SERIAL_NO", "AMOUNT_ORG", "KHOA", "RELATION_NO", "R_CI_CODE" })
                {
                    dtbList.Columns.Add(strColumn);
                    objQuery.AddScalar(strColumn, NHibernate.NHibernateUtil.String);
                }
                // These three display columns come after the query columns, so the row arrays
                // leave them empty to be filled below.
                dtbList.Columns.Add("LOAIGIAODICH");
                dtbList.Columns.Add("NOCO");
                dtbList.Columns.Add("TINHTRANG");
                foreach (object[] arrRow in objQuery.List())
                {
                    DataRow dr = dtbList.Rows.Add(arrRow);
                    // The first two characters of the original message key choose both labels. For
                    // example, key LF gives Trxmsg47 and Trxmsg57, while HP gives Trxmsg48 and
                    // Trxmsg56.
                    string l_strKey = dr["KHOA"].ToString().Substring(0, 2);
                    dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("PA,LF,LN".IndexOf(l_strKey) > -1 ? "Trxmsg47" : "Trxmsg48");
                    dr["NOCO"] = clsCommon.fcnGetMessage("PA,HP,PN".Contains(l_strKey) ? "Trxmsg56" : "Trxmsg57");
                    dr["TINHTRANG"] = clsCommon.fcnGetStatus_S_Trx(dr["MSG_KEY"].ToString(), "TBLFUND_RETURN");
                    // The amount is formatted last, replacing the raw string in the row.
                    dr["AMOUNT_ORG"] = clsCommon.fcnFomatAmount(dr["AMOUNT_ORG"]);
                }
                // A non-empty GRID_SIZE setting overrides the page size, and it must be set before
                // PageIndex and DataBind.
                string l_strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (l_strGridSize != "")
                {
                    grvListTrx.PageSize = int.Parse(l_strGridSize);
                }
                grvListTrx.DataSource = dtbList;
                grvListTrx.PageIndex = intPageIndex;
                grvListTrx.DataBind();
                // The count covers every matching row, not just the current page, and Open is
                // enabled only when something matched.
                Menu1.Items[MENUITEM_DETAIL].Enabled = dtbList.Rows.Count > 0;
                lblCount.Text = dtbList.Rows.Count.ToString();
                ScriptManager1.SetFocus(txtRelation_No);
            }
            catch (Exception ex)
            {
                // Errors are only logged, and the grid keeps whatever it showed before.
                clsCommon.fcnWriteLogFile("KiemSoatLenhHoanChuyen.frmFundReturnApprove_List.prcLoadFund_Return", ex.Message);
            }
        }
        //Function Open Fund Return: the checked rows go to the approve page
        private void prcOpenFund_Return()
        {
            // Rows holds only the current page, so checks on other pages are not collected.
            ArrayList arlID = new ArrayList();
            foreach (GridViewRow row in grvListTrx.Rows)
            {
                if (((HtmlInputCheckBox)row.FindControl("chkOne")).Checked)
                {
                    arlID.Add(grvListTrx.DataKeys[row.RowIndex].Value.ToString());
                }
            }
            if (arlID.Count == 0)
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);
                return;
            }
            Session["arr_ID"] = arlID;
            // Passing false redirects without ending the response at once.
            Response.Redirect(_strDetailForm, false);
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;
            // Only the first request sets defaults and loads; postbacks reload through the event
            // handlers.
            if (!this.Page.IsPostBack)
            {
                chTRX_Date.Checked = true;
                string l_Date = Application["gstrCI_Date"].ToString();
                // The application date is held as yyyyMMdd and shown as dd/MM/yyyy.
                txtTRX_Date.Text = l_Date.Substring(6, 2) + "/" + l_Date.Substring(4, 2) + "/" + l_Date.Substring(0, 4);
                prcLoadFund_Return(0);
            }
        }
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intScreenID = (int)CitadMenuID.KiemSoatLenhHoanChuyen;
                // Wrapping the list and the ID in commas makes only whole IDs match, so 5 does not
                // match 15.
                String strList = "," + clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";
                if (!strList.Contains("," + intScreenID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any failure, such as a missing login in Session, also sends the user to the
                // start page.
                Response.Redirect("~/Default.aspx");
            }
        }
        protected override void InitializeCulture()
        {
            // Without a language in Session, the default culture stays.
            if (Session["gstrLanguage"] != null)
            {
                CultureInfo ci = new CultureInfo((String)Session["gstrLanguage"]);
                Thread.CurrentThread.CurrentCulture = ci;
                Thread.CurrentThread.CurrentUICulture = ci;
            }
            base.InitializeCulture();
        }
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "mnuOpen":
                    prcOpenFund_Return();
                    break;
                case "mnuIquiry":
                    prcLoadFund_Return(0);
                    break;
            }
        }
        protected void grvListTrx_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            prcLoadFund_Return(e.NewPageIndex);
        }
        protected void grvListTrx_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // The shown number is offset by earlier pages: on page index 1 with size 10, the
                // third row shows 1*10+3 = 13.
                e.Row.Cells[1].Text = (grvListTrx.PageIndex * grvListTrx.PageSize + (++m_intGridIndex)).ToString();
            }
        }
        protected void chTRX_Date_CheckedChanged(object sender, EventArgs e)
        {
            // Turning the filter off clears the text, so both the validation and the date
            // condition are skipped.
            txtTRX_Date.Enabled = chTRX_Date.Checked;
            CalendarExtender1.Enabled = chTRX_Date.Checked;
            string l_Date = Application["gstrCI_Date"].ToString();
            txtTRX_Date.Text = chTRX_Date.Checked ? l_Date.Substring(6, 2) + "/" + l_Date.Substring(4, 2) + "/" + l_Date.Substring(0, 4) : "";
        }
        //Event Grid View selected: the chosen row alone goes to the approve page
        protected void grvListTrx_SelectedIndexChanged(object sender, EventArgs e)
        {
            ArrayList arlID = new ArrayList();
            // Clicking a row's select opens that row alone, whatever boxes are checked.
            arlID.Add(grvListTrx.SelectedDataKey["MSG_KEY"].ToString());
            Session["arr_ID"] = arlID;
            Response.Redirect(_strDetailForm, false);
        }
        protected void grvListTrx_Sorting(object sender, GridViewSortEventArgs e)
        {
            // Clicking the column already sorted ascending flips it to descending. On the first
            // sort the saved expression is null, so the direction cast is not reached.
            if (e.SortExpression == (string)this.ViewState["_SortExpression"]
                && ((SortDirection)this.ViewState["_SortDirection"] == SortDirection.Ascending))
            {
                e.SortDirection = SortDirection.Descending;
            }
            // Only the amount column is flagged for numeric ordering, and
            // CitadSortGrid.OrderString reads the flag from ViewState.
            this.ViewState["_ConvertToNumber"] = e.SortExpression == "AMOUNT_ORG";
            this.ViewState["_SortDirection"] = e.SortDirection;
            this.ViewState["_SortExpression"] = e.SortExpression;
            // Reloads at the current page index, so sorting keeps the user on the same page.
            prcLoadFund_Return(grvListTrx.PageIndex);
        }
    }
}
