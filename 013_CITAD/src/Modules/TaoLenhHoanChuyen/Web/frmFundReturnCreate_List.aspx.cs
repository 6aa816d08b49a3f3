/*
 * Lists fund-return records from TBLFUND_RETURN, joined to their original transaction messages and
 * receiving banks, and lets the user open selected rows in frmFundReturnCreate.aspx. The list can
 * be filtered by relation number, receiving bank code, transaction date, type radio and status. On
 * first load, Page_Load checks service access, defaults the date from Application["gstrCI_Date"],
 * fills the status list and calls prcLoadFund_Return, which builds the SQL text, fills the
 * display-only columns row by row and binds grvListTrx. Paging, sorting and the Inquiry menu item
 * all rerun that query. Sorting keeps its column and direction in ViewState, where
 * CitadSortGrid.OrderString reads them, and opening passes the chosen MSG_KEY values to the create
 * form through Session["arr_ID"].
 */
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using CITAD.Common;
using CITAD.Controls;
using CITAD.Core.Domain;
using CITAD.Data;
using System.Collections.Generic;
namespace CITAD.Modules.TaoLenhHoanChuyen.Web
{
    public class frmFundReturnCreate_List : System.Web.UI.Page
    {
        //Variable declarations
        private int m_intGridIndex = 0;
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Menu Menu1;
        protected Label grbTrxType;
        protected Label lblRelation_No;
        protected TextBox txtRelation_No;
        protected Label lblReceivingBank;
        protected TextBox txtReceivingBank;
        protected CheckBox chTRX_Date;
        protected TextBox txtTRX_Date;
        protected ImageButton imgCalendar;
        protected Label Label1;
        protected RadioButton rdbLV;
        protected RadioButton rdbHV;
        protected RadioButton rdbAll;
        protected Label lblTrxStatus;
        protected DropDownList cboTrx_Status;
        protected Label lblTongSo;
        protected Label lblCount;
        protected GridView grvListTrx;
        protected MessageBox MessageBox1;
        protected AjaxControlToolkit.MaskedEditValidator MaskedEditValidator1;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender1;
        //Function declarations
        //Function check Authen
        private bool fcnCheckAuthen()
        {
            string l_strAccessList = clsCommon.fcnGetServiceAccess(Session["gstrLoginID"].ToString());
            if ((l_strAccessList == null) || (l_strAccessList == ""))
            {
                return false;
            }
            else
            {
                TBLSERVICE_LISTModule objTBLSERVICE_LISTModule = new TBLSERVICE_LISTModule();
                IList<TBLSERVICE_LIST> objTBLSERVICE_LIST = objTBLSERVICE_LISTModule.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE IN ('HR','LR')");
                string l_strFRLAccess = string.Empty;
                if (objTBLSERVICE_LIST.Count > 0)
                {
                    foreach (TBLSERVICE_LIST objTBLSERVICE_LIST1 in objTBLSERVICE_LIST)
                    {
                        if (l_strAccessList.IndexOf(objTBLSERVICE_LIST1.ID) > 0)
                        {
                            // Each match is appended with a leading comma, so IDs X then Y give
                            // ",'X','Y'"; the Substring(1) below drops the first comma to leave
                            // "'X','Y'".
                            l_strFRLAccess = l_strFRLAccess + ",'" + objTBLSERVICE_LIST1.ID + "'";
                        }
                    }
                    if (l_strFRLAccess != "")
                    {
                        l_strFRLAccess = l_strFRLAccess.Substring(1);
                    }
                }
                else
                {
                    return false;
                }
                Session.Remove("FRAccess");
                Session["FRAccess"] = l_strFRLAccess;
                return true;
            }
        }

        //Function Load combo Trx_Satus
        private void subLoadCboTrx_Satus()
        {
            cboTrx_Status.Items.Clear();
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "2"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "4"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "5"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG7"), "7"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG8"), "8"));
            cboTrx_Status.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));
            cboTrx_Status.SelectedIndex = 0;
        }
        //Function Load Fund Return
        private void prcLoadFund_Return(int intPageIndex)
        {
            try
            {
                grvListTrx.DataSource = null;
                grvListTrx.DataBind();
                DateTime date_Test;
                if (txtTRX_Date.Text.Trim() != "")
                {
                    // The date box must parse exactly as dd/MM/yyyy, because the date filter below
                    // cuts the text at fixed character positions.
                    if (!(DateTime.TryParseExact(txtTRX_Date.Text.Trim(), "dd/MM/yyyy", null, System.Globalization.DateTimeStyles.None, out date_Test)))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                }
                string l_Condition = "";
                string l_Where_Condition = "";
                clsDAL objclsDAL = new clsDAL();
                DataSet dtsTable = new DataSet();
                // Name of the substring function used in the status filters: SUBSTRING on SQL
                // Server, and SUBSTR on Oracle or any other database type.
                string l_strSubString = "SUBSTR";
                if (objclsDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    l_strSubString = "SUBSTRING";
                }
                else if (objclsDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    l_strSubString = "SUBSTR";
                }
                // The constant columns No, LOAIGIAODICH, NOCO and TINHTRANG are placeholders
                // filled per row after the query, so the grid can bind them like real columns. FR
                // rows are matched to their original message on serial number, date, type and
                // sending CI.
                l_Condition = "SELECT '0' as No,'' as LOAIGIAODICH,'' as NOCO, '' as TINHTRANG,FR.*,ORG.MSG_KEY as KHOA, ORG.RELATION_NO AS RELATION_NO,CI.CI_CODE as R_CI_CODE FROM TBLFUND_RETURN FR INNER JOIN TBLTRANSACTIONMSG_ORG ORG ON FR.SERIAL_NO_ORG = ORG.SERIAL_NO and FR.TRX_DATE_ORG = ORG.TRX_DATE and FR.TRX_TYPE_ORG= ORG.TRX_TYPE and FR.O_CI_ID_ORG = ORG.O_CI_ID INNER JOIN TBLCI_LIST CI ON FR.R_CI_ID = CI.CI_ID ";
                if (txtRelation_No.Text.Trim() != string.Empty)
                {
                    // Each optional filter starts with "and" because all of them are appended
                    // after the mandatory WHERE built below; the relation number may match
                    // anywhere in the value.
                    l_Where_Condition = l_Where_Condition + "and ORG.Relation_No LIKE '%" + clsCommon.fcnFomatString(txtRelation_No.Text.Trim()) + "%'";
                }
                if (txtReceivingBank.Text.Trim() != string.Empty)
                {
                    l_Where_Condition = l_Where_Condition + "and CI.CI_CODE ='" + clsCommon.fcnFomatString(txtReceivingBank.Text.Trim()) + "'";
                }
                if (chTRX_Date.Checked && txtTRX_Date.Text.Trim() != string.Empty)
                {
                    string myDay = txtTRX_Date.Text.Trim();
                    // Reorders dd/MM/yyyy into yyyyMMdd for comparison with FR.TRX_DATE:
                    // characters 6–9 give the year, 3–4 the month and 0–1 the day.
                    string l_Date = myDay.Substring(6, 4) + myDay.Substring(3, 2) + myDay.Substring(0, 2);

                    l_Where_Condition = l_Where_Condition + "and FR.TRX_DATE = '" + l_Date + "'";
                }
                // The type radios restrict FR.TRX_TYPE to the ID of the service whose SERV_CODE is
                // HR or LR. With rdbAll checked, neither branch runs and every permitted type is
                // listed.
                if (rdbHV.Checked)
                {
                    TBLSERVICE_LIST objTBLSERVICE_LIST = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule objTBLSERVICE_LISTModule = new TBLSERVICE_LISTModule();
                    objTBLSERVICE_LIST = objTBLSERVICE_LISTModule.GetByUniqueField("SERV_CODE", "HR");
                    l_Where_Condition = l_Where_Condition + "and FR.TRX_TYPE ='" + objTBLSERVICE_LIST.ID + "'";
                }
                if (rdbLV.Checked)
                {
                    TBLSERVICE_LIST objTBLSERVICE_LIST = new TBLSERVICE_LIST();
                    TBLSERVICE_LISTModule objTBLSERVICE_LISTModule = new TBLSERVICE_LISTModule();
                    objTBLSERVICE_LIST = objTBLSERVICE_LISTModule.GetByUniqueField("SERV_CODE", "LR");
                    l_Where_Condition = l_Where_Condition + "and FR.TRX_TYPE ='" + objTBLSERVICE_LIST.ID + "'";
                }
                if (cboTrx_Status.SelectedItem != null)
                {
                    // Each status tests one flag character of FR.TRX_STATUS (1-based position 2, 4
                    // or 5) against eFlag.ON, together with a second condition. "7" and "8" test
                    // the same position 4 but differ in that condition: "8" requires characters
                    // 2–4 of RESPONSE_CODE to be '000' instead of a PROCESS value.
                    switch (cboTrx_Status.SelectedValue.ToString())
                    {
                        case "2":
                            l_Where_Condition = l_Where_Condition + "and " + l_strSubString + "(FR.TRX_STATUS,2,1)='" + ((int)eFlag.ON).ToString() + "' and FR.PROCESS ='3'";
                            break;
                        case "4":
                            l_Where_Condition = l_Where_Condition + "and " + l_strSubString + "(FR.TRX_STATUS,4,1)='" + ((int)eFlag.ON).ToString() + "' and FR.PROCESS ='5'";
                            break;
                        case "5":
                            l_Where_Condition = l_Where_Condition + "and " + l_strSubString + "(FR.TRX_STATUS,5,1)='" + ((int)eFlag.ON).ToString() + "' and FR.PROCESS ='6'";
                            break;
                        case "7":
                            l_Where_Condition = l_Where_Condition + "and " + l_strSubString + "(FR.TRX_STATUS,4,1)='" + ((int)eFlag.ON).ToString() + "' and FR.PROCESS ='9'";
                            break;

                        case "8":
                            l_Where_Condition = l_Where_Condition + "and " + l_strSubString + "(FR.TRX_STATUS,4,1)='" + ((int)eFlag.ON).ToString() + "' and " + l_strSubString + " (FR.RESPONSE_CODE,2,3) ='000'";
                            break;
                    }
                }
                // The WHERE clause is always present and keeps only rows whose FR.O_CI_ID equals
                // the CI held in Application["gstrCI_ID"].
                l_Condition = l_Condition + " where FR.O_CI_ID ='" + Application["gstrCI_ID"].ToString() + "' ";
                String l_strTRX_TYPEAccess = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)eScreenID.LenhHoanChuyenTien);

                // Turns the comma list of permitted transaction types into quoted SQL literals, so
                // A,B becomes 'A','B' for the IN clause.
                l_strTRX_TYPEAccess = "'" + l_strTRX_TYPEAccess.Replace(",", "','") + "'";

                l_Condition = l_Condition + " and FR.TRX_TYPE IN(" + l_strTRX_TYPEAccess + ")";
                if (l_Where_Condition != string.Empty)
                {
                    l_Condition = l_Condition + l_Where_Condition;
                }
                // Builds an ORDER BY body from the sort column and direction that
                // grvListTrx_Sorting keeps in ViewState; an empty result means no sort has been
                // chosen, and no ORDER BY is added.
                string l_Write_Sort_Expression = CITAD.Common.CitadSortGrid.OrderString(objclsDAL.DataBaseType, this.ViewState);
                if (l_Write_Sort_Expression != "")
                {
                    l_Condition = l_Condition + " ORDER BY " + l_Write_Sort_Expression;
                }
                dtsTable = objclsDAL.fcnExecQuery(l_Condition);
                //Gan Tinh Trang         
                if (dtsTable.Tables[0] != null)
                {
                    if (dtsTable.Tables[0].Rows.Count > 0)
                    {
                        int l_GridIndex = 0;
                        foreach (DataRow dr in dtsTable.Tables[0].Rows)
                        {
                            // 1-based running number per row; grvListTrx_RowDataBound later
                            // overwrites cell 1 with a number that counts across pages.
                            dr["No"] = l_GridIndex + 1;
                            //Gan Loai Giao Dich
                            string l_strKey = dr["KHOA"].ToString().Substring(0, 2);
                            // The first two characters of the original MSG_KEY pick the label: a
                            // prefix in "PA,LF,LN" gives Trxmsg47, a prefix in "HF,HP,PN,HN" gives
                            // Trxmsg48, and any other prefix leaves the column empty.
                            if ("PA,LF,LN".IndexOf(l_strKey) > -1)
                            {
                                dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg47");
                            }
                            if ("HF,HP,PN,HN".IndexOf(l_strKey) > -1)
                            {
                                dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg48");
                            }

                            // Prefixes PA, HP and PN take Trxmsg56; every other prefix takes
                            // Trxmsg57.
                            dr["NOCO"] = clsCommon.fcnGetMessage((("PA,HP,PN".Contains(l_strKey)) ? "Trxmsg56" : "Trxmsg57"));
                            // The status text is looked up by this row's MSG_KEY in
                            // TBLFUND_RETURN, and the original amount is replaced by its formatted
                            // text.
                            dr["TINHTRANG"] = clsCommon.fcnGetStatus_S_Trx(dr["MSG_KEY"].ToString(), "TBLFUND_RETURN");
                            dr["AMOUNT_ORG"] = clsCommon.fcnFomatAmount(dr["AMOUNT_ORG"]);
                            l_GridIndex++;
                    }
                        // Menu item 2 is enabled only when the query returns rows; Page_Load
                        // disables it before the first load.
                        Menu1.Items[2].Enabled = true;
                        dtsTable.Tables[0].AcceptChanges();

                        // A GRID_SIZE setting, when present, overrides the page size; int.Parse
                        // throws on non-numeric text, which lands in the catch below and leaves
                        // the grid empty.
                        string l_strGridSize = CITAD.Common.clsCommon.fcnGetENVControl("GRID_SIZE");
                        if (l_strGridSize != "")
                        {
                            grvListTrx.PageSize = int.Parse(l_strGridSize);
                        }
                        grvListTrx.DataSource = dtsTable;
                        // The page index is set before DataBind so the grid shows the requested
                        // page of the full result.
                        grvListTrx.PageIndex = intPageIndex;
                        grvListTrx.DataBind();
                    }
                    else
                    {
                        Menu1.Items[2].Enabled = false;
                    }
                // lblCount shows the total row count of the query, not the number of rows on the
                // visible page.
                lblCount.Text = dtsTable.Tables[0].Rows.Count.ToString();
                }
                //Set Focus
                ((ScriptManager)ScriptManager1).SetFocus(txtRelation_No);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhHoanChuyen.frmFundReturnCreate_List.prcLoadFund_Return", ex.Message);
            }
        }
        //Function Open Fund Return
        private void prcOpenFund_Return()
        {
            if (Session["arr_ID"] != null)
            {
                Session.Remove("arr_ID");
            }
            ArrayList arlID = new ArrayList();
            for (int index = 0; index < grvListTrx.Rows.Count; index++)
            {
                GridViewRow row = grvListTrx.Rows[index];
                HtmlInputCheckBox lblChkBox = (HtmlInputCheckBox)row.FindControl("chkOne");
                if (lblChkBox.Checked)
                {
                    // DataKeys is indexed by the row's position on the current page, so only
                    // ticked rows on the visible page are collected.
                    string l_strPayMsgID = grvListTrx.DataKeys[index].Value.ToString();
                    arlID.Add(l_strPayMsgID);
                }
            }
            if (arlID.Count > 0)
                {
                    Session["arr_ID"] = arlID;
                    // Redirect with endResponse false lets the current request finish instead of
                    // ending it at this call.
                    Response.Redirect("frmFundReturnCreate.aspx", false);
                }
                else
                {
                    Response.Redirect("frmFundReturnCreate.aspx", false);
                }
        }

        //Event Page_Load
        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;
            txtReceivingBank.Attributes.Add("onkeydown", "javascript:fcnShowR_CI_List('" + txtReceivingBank.ClientID + "');");
            if (!(this.Page.IsPostBack))
            {
                ((ScriptManager)ScriptManager1).SetFocus(txtRelation_No.ClientID);
                // Without service access, the user is sent to the default page and no list is
                // loaded.
                if (fcnCheckAuthen())
                {
                chTRX_Date.Checked = true;
                    txtRelation_No.Focus();
                    string l_Date = Application["gstrCI_Date"].ToString();
                    // Application["gstrCI_Date"] is held as yyyyMMdd; characters 6–7, 4–5 and 0–3
                    // are rearranged into dd/MM/yyyy, the format that prcLoadFund_Return
                    // validates.
                    txtTRX_Date.Text = l_Date.Substring(6, 2) + "/" + l_Date.Substring(4, 2) + "/" + l_Date.Substring(0, 4);
                Menu1.Items[2].Enabled = false;
                    subLoadCboTrx_Satus();
                    // Loads page 0 with the date filter on, so the first view shows only records
                    // of the current CI date.
                    prcLoadFund_Return(0);
                }
                else
                {
                Response.Redirect("~/default.aspx");
                }
            }
        }
        /// <summary>
        /// Sends the user to the default page unless this form's screen ID appears in the user's
        /// menu access list; any exception during the check also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intScreenID = (int)eScreenID.LenhHoanChuyenTien;
                // Wrapping the list in commas makes Contains match whole IDs only: a list "3,15"
                // becomes ",3,15,", so screen 5 looks for ",5," and finds no match inside 15.
                String strList = ",";
                String strGroupAccess = clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]);
                strList = strList + strGroupAccess + ",";

                if (!strList.Contains("," + intScreenID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception ex)
            {
                Response.Redirect("~/Default.aspx");
            }
        }
        //Event change language
        protected override void InitializeCulture()
        {
            if (Session["gstrLanguage"] == null)
            {
                Session["gstrLanguage"] = "vi-VN";
            }
            if (Session["gstrLanguage"] != null)
            {
                String selectedLanguage = (String)Session["gstrLanguage"];
                System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(selectedLanguage);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }
            base.InitializeCulture();
        }
        //Event change Menu
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            txtRelation_No.Focus();
            switch (e.Item.Value.ToString())
            {
                case "mnuAdd":
                    Session["arr_ID"] = null;
                    // Redirect without endResponse ends the response here, so the break below is
                    // not reached.
                    Response.Redirect("frmFundReturnCreate.aspx");
                    break;
                case "mnuOpen":
                    prcOpenFund_Return();
                    break;
                case "mnuIquiry":
                    prcLoadFund_Return(0);
                    break;
            }
        }
        //Event page index changing
        protected void grvListTrx_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            grvListTrx.PageIndex = e.NewPageIndex;
            prcLoadFund_Return(e.NewPageIndex);
        }
        //Event Grid View RowDataBound
        protected void grvListTrx_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                e.Row.Cells[1].Text = (grvListTrx.PageIndex * grvListTrx.PageSize +
                                       (++m_intGridIndex)).ToString();

                // Puts the row's MSG_KEY on the rendered row element and wires the client-side
                // hover and double-click scripts.
                e.Row.Attributes.Add("msg_key", DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString());
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                e.Row.Attributes.Add("ondblclick", "row_ondblclick(this);");

            }
        }
        //Event checkbox change
        protected void chTRX_Date_CheckedChanged(object sender, EventArgs e)
        {
            if (chTRX_Date.Checked)
            {
                txtTRX_Date.Enabled = true;
                CalendarExtender1.Enabled = true;
                MaskedEditExtender1.Enabled = true;
                string l_Date = Application["gstrCI_Date"].ToString();
                txtTRX_Date.Text = l_Date.Substring(6, 2) + "/" + l_Date.Substring(4, 2) + "/" + l_Date.Substring(0, 4);
            }
            else
            {
                txtTRX_Date.Text = "";
                txtTRX_Date.Enabled = false;
                CalendarExtender1.Enabled = false;
                MaskedEditExtender1.Enabled = false;
            }
        }
        //Event Grid View selected
        protected void grvListTrx_SelectedIndexChanged(object sender, EventArgs e)
        {
            ArrayList arlID = new ArrayList();
            arlID.Add(grvListTrx.SelectedDataKey["MSG_KEY"].ToString());
            Session["arr_ID"] = arlID;
            Response.Redirect("frmFundReturnCreate.aspx", false);
        }
        //Event grid view sorting
        protected void grvListTrx_Sorting(object sender, GridViewSortEventArgs e)
        {
            if (e.SortExpression == (string)this.ViewState["_SortExpression"]
                && ((SortDirection)this.ViewState["_SortDirection"] == SortDirection.Ascending))
            {
                e.SortDirection = SortDirection.Descending;
            }

            // _ConvertToNumber is true only for AMOUNT_ORG and is kept in the ViewState that
            // OrderString receives.
            this.ViewState["_ConvertToNumber"] = false;
            if (e.SortExpression == "AMOUNT_ORG")
            {
                this.ViewState["_ConvertToNumber"] = true;
            }

            this.ViewState["_SortDirection"] = e.SortDirection;
            this.ViewState["_SortExpression"] = e.SortExpression;
            // Reloads the current page index with the new order.
            prcLoadFund_Return(grvListTrx.PageIndex);
        }
        // # TH20 - Tao Lenh Hoan Chuyen - END
    }
}
