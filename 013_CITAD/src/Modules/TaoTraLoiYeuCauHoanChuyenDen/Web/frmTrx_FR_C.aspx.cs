/*
 * Lists incoming fund-return records for the institution in Application["gstrCI_ID"], filtered by
 * serial number, sending bank, date, high/low-value type and status, and lets the user open chosen
 * rows on frmFR_Create.aspx. Page_PreLoad checks menu access, then Page_Load sets the default
 * date, fills the status list and runs the first query. The menu, paging and sorting handlers all
 * rerun prcLoadFund_Return, which builds one SQL string from the filter controls and from the type
 * IDs returned by fcnGetTrx_TypeIsAccess. Sort state lives in ViewState keys that
 * grvListTrx_Sorting writes and CitadSortGrid.OrderString reads, and chosen keys are handed to the
 * next page through Session["arrFR_ID"].
 */
using System;
using System.Data;
using System.Globalization;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

using CITAD.Common;
using CITAD.Controls;

using CITAD.Core.Domain;
using CITAD.Data;

namespace CITAD.Modules.TaoTraLoiYeuCauHoanChuyenDen.Web
{
    public partial class frmTrx_FR_C : System.Web.UI.Page
    {
        /// <summary>
        /// Lấy danh sách code mã giao dịch người dùng được phép truy cập
        /// </summary>
        private string fcnGetTrx_TypeIsAccess()
        {
            // A null or empty access string returns "''", so the caller's IN clause still parses
            // but matches no row.
            string str = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoTraLoiYeuCauHoanChuyenDen);
            if (str == null || str == "")
            {
                return "''";
            }

            TBLSERVICE_LISTModule serviceListDAO = new TBLSERVICE_LISTModule();
            System.Collections.Generic.List<TBLSERVICE_LIST> lstService = serviceListDAO.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE IN ('HE','HT','LE','LT')");
            string strTemp = "";
            
            // Each of the HE, HT, LE and LT services whose ID occurs as a substring of str maps to
            // a return code made of its first letter plus "R": HE and HT both give 'HR' and LE
            // gives 'LR', so duplicates are skipped and strTemp holds at most "'HR','LR'".
            foreach (TBLSERVICE_LIST item in lstService)
            {
                if (str.IndexOf(item.ID) > -1)
                {
                    if (strTemp == "")
                    {
                        strTemp = "'" + item.SERV_CODE.Substring(0, 1).ToUpper() + "R'";
                    }
                    else
                    {
                        if (strTemp.IndexOf("'" + item.SERV_CODE.Substring(0, 1).ToUpper() + "R'") < 0)
                        {
                            strTemp += "," + "'" + item.SERV_CODE.Substring(0, 1).ToUpper() + "R'";
                        }
                    }
                }
            }

            if (strTemp == "")
            {
                return "''";
            }
            else
            {
                // The return codes are looked up again to get their IDs, which are joined as
                // ",'id1','id2'"; the leading comma is cut off at the return below.
                lstService = serviceListDAO.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE IN(" + strTemp + ")");
                string strTRX_TYPE = "";
                foreach (TBLSERVICE_LIST item in lstService)
                {
                    strTRX_TYPE = strTRX_TYPE + ",'" + item.ID + "'";
                }
                if (strTRX_TYPE != "") {
                    return strTRX_TYPE.Substring(1);        
                }
                else {
                    return "''";
                }
                
            }
        }
        
        /// <summary>
        /// The item values are the status codes that the switch in prcLoadFund_Return matches; "15"
        /// has no case there, so it adds no status filter, and "12" is selected by default.
        /// </summary>
        private void subLoadCboTrx_Satus()
        {
            cboTrx_Status.Items.Clear();
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG12"), "12"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG11"), "11"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "2"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "4"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "5"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG14"), "14"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));
            cboTrx_Status.SelectedIndex = 0;
        }
      
        private void prcLoadFund_Return(int intPageIndex)
        {
            try
            {
                // The grid is emptied first, so an invalid date, an empty result or a caught
                // exception leaves no stale rows.
                grvListTrx.DataSource = null;
                grvListTrx.DataBind();

                DateTime dtTest;
                // The date format is checked whenever text is present, even if chTRX_Date is
                // unchecked, and a bad date stops the search with a warning.
                if (!string.IsNullOrEmpty(txtTRX_Date.Text.Trim()) && !DateTime.TryParseExact(txtTRX_Date.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out dtTest))
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                    return;
                }
                string strSql = "";
                // The opening quote is closed at the start of the next concatenation, which also
                // limits rows to the type IDs the user may access.
                string strWhere = " where FR.R_CI_ID ='" + Application["gstrCI_ID"].ToString();
                string strTrxTypeIsAccess = fcnGetTrx_TypeIsAccess();
                strWhere = strWhere + "' and FR.TRX_TYPE IN (" + strTrxTypeIsAccess + ") ";

                string strAdd = "";
                CITAD.Data.clsDAL _Dal = new CITAD.Data.clsDAL();
                DataSet ds = new DataSet();
                // Holds the name of the substring function used in the status filter: SUBSTRING
                // for MSSQL and SUBSTR otherwise.
                string strSubException = "SUBSTR";
                if (_Dal.DataBaseType == eDataBaseType.MSSQL)
                {
                    strSubException = "SUBSTRING";
                }
                else if (_Dal.DataBaseType == eDataBaseType.ORACLE)
                {
                    strSubException = "SUBSTR";
                }

                strSql = "";
                // No, LOAIGIAODICH and TINHTRANG are placeholder columns that the row loop fills
                // after the query.
                strSql += " SELECT FR.SD_TIME, '0' as No,'' as LOAIGIAODICH ";
                strSql += " , '' as TINHTRANG, FR.*, CI.CI_CODE, FRX.MSG_KEY as MSG_KEY_X  ";
                strSql += " FROM TBLFUND_RETURN FR INNER JOIN TBLCI_LIST CI ON FR.O_CI_ID = CI.CI_ID ";
                // The left join on return type, date, serial and originating institution leaves
                // MSG_KEY_X null when no TBLFUND_RETURNX row matches; the row loop and status "14"
                // rely on this.
                strSql += " LEFT OUTER JOIN TBLFUND_RETURNX FRX ON FR.TRX_TYPE = FRX.RET_TRX_TYPE ";
                strSql += "     AND FR.TRX_DATE = FRX.RET_TRX_DATE ";
                strSql += "     AND FR.SERIAL_NO = FRX.RET_SERIAL_NO ";
                strSql += "     AND FR.O_CI_ID = FRX.RET_O_CI_ID ";
                if (txtSerial_No.Text.Trim() != string.Empty)
                {
                    strAdd = strAdd + " AND FR.Serial_No LIKE '%" + clsCommon.fcnFomatString(txtSerial_No.Text.Trim()) + "%'";
                }
                if (txtSendingBank.Text.Trim() != "")
                {
                    strAdd = strAdd + " AND CI.CI_CODE ='" + clsCommon.fcnFomatString(txtSendingBank.Text.Trim()) + "'";
                }
                if (chTRX_Date.Checked && txtTRX_Date.Text.Trim() != string.Empty)
                {
                    string strTrxDate = txtTRX_Date.Text.Trim();
                    // Turns dd/MM/yyyy into yyyyMMdd by fixed positions, so day 07 and month 09
                    // become year + "09" + "07" for comparison with TRX_DATE.
                    string strTrxDateTempt = strTrxDate.Substring(6, 4) + strTrxDate.Substring(3, 2) + strTrxDate.Substring(0, 2);
                    strAdd = strAdd + "and FR.TRX_DATE = '" + strTrxDateTempt + "'";
                    
                }
                // rdbHV and rdbLV narrow the type to the single HR or LR service ID; with rdbAll
                // nothing is added and the access list alone applies.
                if (rdbHV.Checked)
                {
                    TBLSERVICE_LIST objService = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule ServiceList = new TBLSERVICE_LISTModule();
                    objService = ServiceList.GetByUniqueField("SERV_CODE", "HR");
                    strAdd = strAdd + "and FR.TRX_TYPE ='" + objService.ID + "'";
                }
                if (rdbLV.Checked)
                {
                    TBLSERVICE_LIST objService = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule ServiceList = new TBLSERVICE_LISTModule();
                    objService = ServiceList.GetByUniqueField("SERV_CODE", "LR");
                    strAdd = strAdd + "and FR.TRX_TYPE ='" + objService.ID + "'";
                }

                // Codes "11" and "12" test the sixth character of TRX_STATUS (1-based position 6,
                // length 1) together with a PROCESS value; "14" also requires FRX.PROCESS, so it
                // matches only rows that have a joined TBLFUND_RETURNX row.
                if (cboTrx_Status.SelectedItem != null)
                {
                    switch (cboTrx_Status.SelectedValue.ToString())
                    {
                        case "11":
                            strAdd = strAdd + "and " + strSubException + "(FR.TRX_STATUS,6,1)='" + "0" + "' and FR.PROCESS ='8' ";
                            break;
                        case "12":
                            strAdd = strAdd + "and " + strSubException + "(FR.TRX_STATUS,6,1)='" + "1" + "' and FR.PROCESS ='7' ";
                            break;
                        case "2":
                            strAdd = strAdd + "and FR.PROCESS ='10'";
                            break;

                        case "4":
                            strAdd = strAdd + "and FR.PROCESS ='11'";
                            break;
                        case "5":
                            strAdd = strAdd + "and FR.PROCESS ='12'";
                            break;
                        case "14":
                            strAdd = strAdd + "and FR.PROCESS ='11' and FRX.PROCESS='9'";
                            break;
                    }
                }


                strSql = strSql + strWhere;
                if (strAdd != string.Empty)
                {
                    strSql = strSql + strAdd;
                }

                // The ORDER BY comes from the ViewState sort keys, and it is left out when no sort
                // has been chosen.
                string sortExpression = CitadSortGrid.OrderString(_Dal.DataBaseType, this.ViewState);
                if (sortExpression != "") 
                {
                    strSql = strSql + " ORDER BY " + sortExpression;
                }

                ds = _Dal.fcnExecQuery(strSql);

                // GRID_SIZE falls back to 10 when empty; a non-numeric value makes int.Parse
                // throw, which the catch below logs.
                string strGrid_Size = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (strGrid_Size == "")
                {
                    grvListTrx.PageSize = 10;
                }
                else
                {
                    grvListTrx.PageSize = int.Parse(strGrid_Size);
                }
                if (ds.Tables[0] != null)
                {
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        // The DataSet is stored in session only when rows exist, so an empty
                        // search leaves the previous value in place.
                        Session["TBLFUND_RETURN"] = null;
                        Session["TBLFUND_RETURN"] = ds;
                       
                        
                        // Numbering is 1-based across the whole result, not per page: the first
                        // row of page two with size 10 shows 11.
                        int count = 0;
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            row["No"] = count + 1;
                            // The type label depends only on whether MSG_KEY contains "HR".
                            row["LOAIGIAODICH"] = clsCommon.fcnGetMessage(row["MSG_KEY"].ToString().IndexOf("HR") > -1 ? "Trxmsg48" : "Trxmsg47");
                            // When a TBLFUND_RETURNX row is joined, the status is read from that
                            // table's message instead of the original one.
                            if (row["MSG_KEY_X"] == DBNull.Value)
                            {
                                row["TINHTRANG"] = clsCommon.fcnGetStatus_S_Trx(row["MSG_KEY"].ToString(), "TBLFUND_RETURN");
                            }
                            else
                            {
                                row["TINHTRANG"] = clsCommon.fcnGetStatus_S_Trx(row["MSG_KEY_X"].ToString(), "TBLFUND_RETURNX");
                            }
                            // AMOUNT_ORG is overwritten in place with the formatted amount, so the
                            // grid shows the formatted value.
                            row["AMOUNT_ORG"] = clsCommon.fcnFomatAmount(row["AMOUNT_ORG"]);
                            count = count + 1;
                        }
                        // The open command is enabled only when there are rows to choose from.
                        Menu1.Items[1].Enabled = true;
                        ds.Tables[0].AcceptChanges();
                        string strPrint_Size = clsCommon.fcnGetENVControl("GRID_SIZE");
                        if (strPrint_Size != "")
                        {
                            grvListTrx.PageSize = int.Parse(strPrint_Size);
                        }
                        grvListTrx.DataSource = ds;
                        // The page index is set before DataBind so that the requested page is the
                        // one rendered.
                        grvListTrx.PageIndex = intPageIndex;
                        grvListTrx.DataBind();
                        lblCount.Visible = true;
                        lblTongSo.Visible = true;
                        lblCount.Text = ds.Tables[0].Rows.Count.ToString();
                    }
                    else
                    {
                        lblCount.Visible = false;
                        lblTongSo.Visible = false;
                        Menu1.Items[1].Enabled = false;
                    }
                }
            }
            catch (Exception e)
            {
                // Only the message is logged and nothing is shown to the user, so a failure looks
                // like an empty result.
                clsCommon.fcnWriteLogFile("TaoTraLoiYeuCauHoanChuyen.frmTrx_FR_C.prcLoadFund_Return", e.Message);
            }
        }

        /// <summary>
        /// Only rows on the current grid page are scanned, so checks on other pages are not
        /// collected.
        /// </summary>
        private void prcOpenFund_Return()
        {
            var selectedValues = new System.Collections.ArrayList();
            for (int i = 0; i < grvListTrx.Rows.Count; i++)
            {
                GridViewRow row = this.grvListTrx.Rows[i];
                HtmlInputCheckBox chk = (HtmlInputCheckBox)row.FindControl("chkOne");
                if (chk.Checked)
                {
                    string key_ID = grvListTrx.DataKeys[i].Value.ToString();
                    selectedValues.Add(key_ID);
                }
            }
            if (selectedValues.Count > 0)
            {
                Session["arrFR_ID"] = selectedValues;
                // Passing false lets the request finish instead of aborting the thread, and the
                // session list is already set for the next page.
                Response.Redirect("frmFR_Create.aspx", false);
            }
            else
            {
                this.MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);
            }
        }
        #region "Event"
        protected void Page_Load(object sender, EventArgs e)
        {
            // The message box is given the page's script manager on every request, postbacks
            // included.
            MessageBox1.ScriptManager1 = ScriptManager1;
            txtSendingBank.Attributes.Add("onkeydown", "javascript:fcnShowO_CI_List('" + txtSendingBank.ClientID + "');");
            if (!Page.IsPostBack)
            {
                chTRX_Date.Checked=true;
                string strCI_Date = Application["gstrCI_Date"].ToString();
                // gstrCI_Date is read as yyyyMMdd and shown as dd/MM/yyyy, the reverse of the
                // conversion used in the date filter.
                txtTRX_Date.Text = strCI_Date.Substring(6, 2) + "/" + strCI_Date.Substring(4,2)+"/" + strCI_Date.Substring(0,4);

                Menu1.Items[1].Enabled = false;
                subLoadCboTrx_Satus();
                prcLoadFund_Return(0);
                txtSerial_No.Focus();
            }
        }

        /// <summary>
        /// Wrapping the access list in commas makes the check match only a whole entry, so ",148,"
        /// does not satisfy page 48; any exception, such as a missing login, also sends the user to
        /// the default page.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int pageID = 48;
                string Ids = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!Ids.Contains("," + pageID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }
        }

        protected void grvListTrx_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // The msg_key attribute puts each row's key into the markup, alongside the
                // row_ondblclick handler set below.
                e.Row.Attributes.Add("msg_key", DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString());
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                e.Row.Attributes.Add("ondblclick", "row_ondblclick(this);");
            }
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // mnuOpen opens the checked rows, and mnuIquiry reruns the search from the first page.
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

        protected void chTRX_Date_CheckedChanged(object sender, EventArgs e)
        {
            // Checking the box again resets the date to the business date rather than restoring
            // earlier text.
            if (chTRX_Date.Checked == true)
            {
                txtTRX_Date.Enabled = true;
                CalendarExtender1.Enabled = true;
                MaskedEditExtender1.Enabled = true;
                string strCI_Date = Application["gstrCI_Date"].ToString();
                txtTRX_Date.Text = strCI_Date.Substring(6, 2) + "/" + strCI_Date.Substring(4, 2) + "/" + strCI_Date.Substring(0, 4);
            }
            else
            {
                txtTRX_Date.Text = "";
                txtTRX_Date.Enabled = false;
                CalendarExtender1.Enabled = false;
                MaskedEditExtender1.Enabled = false;
            }
        }


        protected void grvListTrx_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            grvListTrx.PageIndex = e.NewPageIndex;
            // The query is rerun for the new page, since the grid keeps no data source between
            // postbacks.
            prcLoadFund_Return(e.NewPageIndex);
        }

        protected void grvListTrx_SelectedIndexChanged(object sender, EventArgs e)
        {
            System.Collections.ArrayList xArray = new System.Collections.ArrayList();
            // SelectedDataKey["MSG_KEY"] requires MSG_KEY among the grid's data key names; the
            // single key is wrapped in a list so frmFR_Create.aspx gets the same shape as a
            // multi-row open.
            xArray.Add(grvListTrx.SelectedDataKey["MSG_KEY"].ToString());
            Session["arrFR_ID"] = xArray;
            Response.Redirect("frmFR_Create.aspx", false);
        }
        #endregion

        #region "override"
        protected override void InitializeCulture()
        {
            try
            {
                // Without a session language the thread keeps its current culture.
                if (Session["gstrLanguage"] != null)
                {
                    string culture = (string)Session["gstrLanguage"];

                    CultureInfo ci = new CultureInfo(culture);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                // The rethrow keeps only the message, so the original exception type and stack
                // trace are lost.
                throw new Exception(ex.Message);
            }
        }
        #endregion

        protected void grvListTrx_Sorting(object sender, GridViewSortEventArgs e)
        {
            // Clicking the same column while it is ascending flips it to descending; in every
            // other case the direction from the event is kept.
            if (e.SortExpression == (string)ViewState["_SortExpression"] && (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
            {
                e.SortDirection = SortDirection.Descending;
            }
            ViewState["_ConvertToNumber"] = false;
            // Amount columns set _ConvertToNumber, which is stored in ViewState alongside the sort
            // column and direction.
            if (e.SortExpression == "AMOUNT" || e.SortExpression == "AMOUNT_ORG")
            {
                ViewState["_ConvertToNumber"] = true;
            }
            ViewState["_SortDirection"] = e.SortDirection;
            ViewState["_SortExpression"] = e.SortExpression;

            // The search reruns on the current page index, so sorting does not return to the first
            // page.
            prcLoadFund_Return(grvListTrx.PageIndex);
        }
    }
}
