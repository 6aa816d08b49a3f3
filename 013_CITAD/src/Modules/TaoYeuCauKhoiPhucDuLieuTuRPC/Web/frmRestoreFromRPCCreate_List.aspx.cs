/*
 * Lists recovery request records from the TBLRECOVERY table on a search form and passes the chosen
 * records to a detail page. On first load the page fills the status dropdown, presets the date box
 * from the application-wide CI date and runs a query. Later postbacks query again through the menu
 * or grid paging. subQuery builds SQL text from the serial number, the optional date and the
 * status filter, and binds the result to the grid, where grvRestore_RowDataBound reformats each
 * row. Before redirecting to the detail form, the chosen MSG_KEY values are put in a CITADSession
 * created under C_arrID.
 */
#region

using System;
using System.Data;
using System.Web.UI.WebControls;
using CITAD.Common;
using CITAD.Controls;
using CITAD.Data;

#endregion

namespace CITAD.Modules.TaoYeuCauKhoiPhucDuLieuTuRPC.Web
{
    public partial class frmRestoreFromRPCCreate_List : System.Web.UI.Page
    {
        #region Member Variables

        /// <summary>
        /// Name passed to the CITADSession constructor on every Page_Load; the object built from it
        /// holds the MSG_KEY values picked in the grid.
        /// </summary>
        private const string C_arrID = "arrID_frmRestoreFromRPC";
        private string _strUserID;
        private string _strCIDate;

        #endregion

        #region Private Variables

        private CITADSession objCITADSession;

        private readonly TBLRECOVERYModule mdlTBLRECOVERY = new TBLRECOVERYModule();
        /// <summary>
        /// Running row counter for grvRestore_RowDataBound; it starts at zero with each new page
        /// instance.
        /// </summary>
        private int m_intGridIndex;
        private readonly PersonAs pPersonAs = PersonAs.Orign;

        #endregion

        #region "Enum"

        private enum DBAction
        {
            /// <summary>
            /// Dat o trang thai them moi
            /// </summary>
            INPUT,
            /// <summary>
            /// Dat o trang thai sua doi
            /// </summary>
            MODIFY,
            /// <summary>
            /// Dat o trang thai xem chi tiet
            /// </summary>
            READONLY,
        } ;

        #endregion

        #region "Private Routines"

        private string _detailForm = "frmRestoreFromRPCCreate.aspx";

        #endregion

        #region "Event"

        #region GridView Routine

        #endregion

        #region Form Load Routine

        /// <summary>
        /// Each item's value is a code read by subQuery: 3, 5, 6 and 9 are compared with PROCESS, 8
        /// selects rows whose RESPONSE_CODE is 000 from its second character, and 15 adds no
        /// filter, so the default selection lists every record.
        /// </summary>
        private void fcnLoadCboTRX_STATUS()
        {
            try
            {
                cboTrx_Status.Items.Clear();
                cboTrx_Status.Items.Add(new System.Web.UI.WebControls.ListItem(clsCommon.fcnGetMessage("STMSG2"), "3"));
                cboTrx_Status.Items.Add(new System.Web.UI.WebControls.ListItem(clsCommon.fcnGetMessage("STMSG4"), "5"));
                cboTrx_Status.Items.Add(new System.Web.UI.WebControls.ListItem(clsCommon.fcnGetMessage("STMSG5"), "6"));
                cboTrx_Status.Items.Add(new System.Web.UI.WebControls.ListItem(clsCommon.fcnGetMessage("STMSG7"), "9"));
                cboTrx_Status.Items.Add(new System.Web.UI.WebControls.ListItem(clsCommon.fcnGetMessage("STMSG8"), "8"));
                cboTrx_Status.Items.Add(new System.Web.UI.WebControls.ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));
                cboTrx_Status.SelectedValue = "15";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate_List.fcnLoadCboTRX_STATUS", ex.Message);
                throw ex;
            }
        }

        #endregion

        #region Control Routine

        /// <summary>
        /// Called on first load, on mnuQuery and on paging; the DataSet bound here is not kept
        /// between requests, so each page change must query again.
        /// </summary>
        private void subQuery(int i_strPageIndex)
        {
            try
            {
                // When the date text cannot be parsed, this returns before touching the grid, so
                // the previous results stay on screen under the error fcnValidForm has shown.
                if (!fcnValidForm())
                {
                    return;
                }
                string strSql = "";
                strSql += " SELECT MSG_KEY, PROCESS, TRX_STATUS, TRX_DATE, RESPONSE_CODE, SERIAL_NO, ORIG_ID, APPR_ID FROM TBLRECOVERY ";
                // Single quotes in the serial text are doubled so it stays inside the SQL literal;
                // an empty box gives LIKE '%%', which matches every non-null SERIAL_NO.
                strSql += "    WHERE SERIAL_NO LIKE '%" + txtSerial_No.Text.Trim().Replace("'", "''") + "%' ";
                // The date filter applies only while the box is enabled, which
                // chkTRX_DATE_CheckedChanged ties to the checkbox.
                if (txtTrx_Date.Enabled)
                {
                    DateTime dtmTRX_DATE = DateTime.ParseExact(txtTrx_Date.Text.Trim(), "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo());
                    // TRX_DATE is compared as yyyyMMdd text, so day 07 of month 11 is sent as the
                    // year digits followed by 1107.
                    strSql += "    AND TRX_DATE = '" + dtmTRX_DATE.ToString("yyyyMMdd") + "' ";
                }
                switch (cboTrx_Status.SelectedValue)
                {
                    case "15":
                        break;
                    case "3":   // Giao dich 'Sua/Xoa(chua Duyet)'
                    case "5":   // Giao dich 'Sua(chua Duyet)'
                    case "6":   // Giao dich 'Xoa(chua Duyet)'
                    case "9":   // Giao dich 'Xoa'
                        // The value is appended without quotes, so PROCESS is compared with it as
                        // a number.
                        strSql += " AND PROCESS = " + cboTrx_Status.SelectedValue;
                        break;
                    case "8":   // Giao dich 'Hoan Thanh'
                        // SUBSTRING counts from 1, so characters 2 to 4 are tested: a code like
                        // X000 matches.
                        strSql += " AND SUBSTRING(RESPONSE_CODE,2,3) = '000' ";
                        break;
                }

                // Xu ly them truong order
                strSql += " ORDER BY CREATE_TIME ";

                var objDAL = new clsDAL();
                // Oracle names the function SUBSTR, so the finished statement is rewritten by text
                // replacement; this has to come after every clause is appended.
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                    strSql = strSql.Replace("SUBSTRING", "SUBSTR");

                var objDS = objDAL.fcnExecQuery(strSql);

                grvRestore.DataSource = objDS;
                // PageIndex is set before DataBind so the grid renders the requested page of the
                // full result.
                grvRestore.PageIndex = i_strPageIndex;
                grvRestore.DataBind();
                // Shows the total rows returned, not just the rows on the current page.
                lblCount.Text = objDS.Tables[0].Rows.Count.ToString();


                // The third menu item is enabled only when the current page shows at least one
                // row.
                Menu1.Items[2].Enabled = (grvRestore.Rows.Count > 0);
                ScriptManager1.SetFocus(txtSerial_No);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate_List.subQuery", ex.Message);
                throw ex;
            }

        }

        /// <summary>
        /// Returns false only when the date box is enabled and its text is not a dd/MM/yyyy date;
        /// the parsed value is dropped, and subQuery parses the text again.
        /// </summary>
        private bool fcnValidForm()
        {
            try
            {
                if (txtTrx_Date.Enabled)
                {
                    DateTime dtmTRX_DATE = DateTime.ParseExact(txtTrx_Date.Text.Trim(), "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo());
                }
            }
            catch (Exception)
            {
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                return false;
            }

            return true;
        }

        #endregion

        #endregion

        #region "IG Form"

        /// <summary>
        /// MessageBox1 and objCITADSession are set up on every request, postbacks included, because
        /// the menu and grid handlers that run later in the same request use them.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                objCITADSession = new CITADSession(C_arrID);

                _strUserID = (string) Session["gstrLoginID"];
                _strCIDate = (string) Application["gstrCI_Date"];

                if (!Page.IsPostBack)
                {
                    grvRestore.PageSize = clsCommon.fcnGetGRID_SIZE(); // Gan gia tri PageSize tren Gridview
                    fcnLoadCboTRX_STATUS();
                    // The CI date string is parsed by clsCommon and shown as dd/MM/yyyy, so the
                    // first query can filter on that day.
                    txtTrx_Date.Text = clsCommon.fcnShortDateExact((string)Application["gstrCI_Date"]).ToString("dd/MM/yyyy");

                    // Form load query
                    subQuery(0);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate_List.Page_Load", ex.Message);
                throw ex;
            }
        }

        #region Event

        /// <summary>
        /// Redirects unless the user's menu access list holds group 71. The list is wrapped in
        /// commas so only a whole entry matches: "5,171" becomes ",5,171,", which does not contain
        /// ",71,". A failure while reading access also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                const int intGRP_ID = 71;    // Check quyen tao (khoi phuc, sua, xoa) GD tu Database Recovery
                var strArrMenuID = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strArrMenuID.Contains("," + intGRP_ID + ","))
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
        /// Redirects pass false for endResponse, so the response is not ended there and the page
        /// lifecycle goes on.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value)
            {
                case ("mnuNew"):
                    objCITADSession.Dispose();
                    Response.Redirect(_detailForm, false);
                    break;
                case ("mnuDetail"):
                    // Earlier keys are cleared first so only rows ticked now are passed; DataKeys
                    // is indexed by the row's position on the current page.
                    objCITADSession.Clear();
                    foreach (GridViewRow grvRow in grvRestore.Rows)
                    {
                        var chkOne = (System.Web.UI.HtmlControls.HtmlInputCheckBox)grvRow.FindControl("chkOne");
                        if (chkOne.Checked)
                        {
                            objCITADSession.Add(grvRestore.DataKeys[grvRow.RowIndex]["MSG_KEY"].ToString());
                        }
                    }
                    // If no row is ticked, the user stays on the list and sees an error.
                    if (objCITADSession.Count > 0)
                    {
                        Response.Redirect(_detailForm, false);
                    }
                    else
                    {
                        MessageBox1.Show("IGB00R30: " + clsCommon.fcnGetMessage("IGB00R30"), MessageBoxType.Error);
                    }
                    break;
                case ("mnuQuery"):
                    subQuery(0);
                    break;
                case ("mnuClose"):
                    objCITADSession.Dispose();
                    Response.Redirect("../../", false);
                    break;
            }
        }

        protected void grvRestore_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                // Only data rows are formatted. The sequence number adds the rows of earlier
                // pages: with page index 2 and page size 10, the first row gets 2*10+1 = 21.
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // So thu tu Record
                    e.Row.Cells[1].Text = (grvRestore.PageIndex * grvRestore.PageSize + (++m_intGridIndex)).ToString();

                    // Ngay giao dich
                    e.Row.Cells[3].Text = clsCommon.fcnShortDateExact(System.Web.UI.DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString()).ToString("dd/MM/yyyy");

                    // PROCESS 3 shows ORIG_ID in column 4; any other value shows APPR_ID.
                    switch (System.Web.UI.DataBinder.Eval(e.Row.DataItem, "PROCESS").ToString())
                    {
                        case "3":
                            e.Row.Cells[4].Text = System.Web.UI.DataBinder.Eval(e.Row.DataItem, "ORIG_ID").ToString();
                            break;
                        default:
                            e.Row.Cells[4].Text = System.Web.UI.DataBinder.Eval(e.Row.DataItem, "APPR_ID").ToString();
                            break;
                    }

                    string strStatus = "";
                    // Repeats the SQL test for code 8 in C#: a four-character code whose 0-based
                    // characters 1 to 3 are 000, such as X000, gets the STMSG8 text. The length
                    // check keeps Substring from throwing on shorter codes.
                    if ((System.Web.UI.DataBinder.Eval(e.Row.DataItem, "RESPONSE_CODE").ToString().Length == 4) && (System.Web.UI.DataBinder.Eval(e.Row.DataItem, "RESPONSE_CODE").ToString().Substring(1, 3) == "000"))
                    {
                        strStatus = clsCommon.fcnGetMessage("STMSG8");
                    }

                    // Any other row gets its status from fcnGetStatus_S_Trx, one call per row,
                    // keyed by MSG_KEY and the table name.
                    if (strStatus.Length == 0)
                    {
                        strStatus = clsCommon.fcnGetStatus_S_Trx(System.Web.UI.DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString(), "TBLRECOVERY");
                    }

                    e.Row.Cells[5].Text = strStatus;

                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate_List.grvRestore_RowDataBound", ex.Message);
                throw ex;
            }
        }

        #endregion

        #endregion

        /// <summary>
        /// Keeps the date box, calendar and mask in step with the checkbox; while the box is
        /// disabled, subQuery and fcnValidForm skip the date.
        /// </summary>
        protected void chkTRX_DATE_CheckedChanged(object sender, EventArgs e)
        {
            bool bln_TRX_DATE = chkTRX_DATE.Checked;

            txtTrx_Date.Enabled = bln_TRX_DATE;
            CalendarExtender1.Enabled = bln_TRX_DATE;
            MaskedEditExtender1.Enabled = bln_TRX_DATE;

            if (!bln_TRX_DATE)
            {
                txtTrx_Date.Text = "";
            }
        }

        protected void grvRestore_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // Form pagechanging query
            subQuery(e.NewPageIndex);
        }

        #region User Define Function

        #endregion

        /// <summary>
        /// A single selected row replaces the stored keys with its MSG_KEY; errors here are logged
        /// and shown, not rethrown.
        /// </summary>
        protected void grvRestore_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                objCITADSession.Clear();
                objCITADSession.Add(grvRestore.SelectedDataKey["MSG_KEY"].ToString());
                Response.Redirect(_detailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoYeuCauKhoiPhucDuLieuTuRPC.frmRestoreFromRPCCreate_List.grvRestore_SelectedIndexChanged", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        #region Initialize Language

        /// <summary>
        /// OnInit event is a best place for dynamic localization.
        /// </summary>
        protected override void InitializeCulture()
        {
            // When the session holds a language name, the request thread's formatting and resource
            // cultures are set to it before the base call; an unknown name throws and is rethrown
            // carrying only the message.
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    var cultureName = (string) Session["gstrLanguage"];
                    var culture = new System.Globalization.CultureInfo(cultureName);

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

        #endregion
    }
}
