/*
 * An ASP.NET page that lists incoming transactions addressed to this site's bank (R_CI_ID equals
 * Application["gstrCI_ID"]) and lets the user approve, reject or delete them, or open them on a
 * detail page. The user picks a service table, a date range, a low or high value category and an
 * approval status. subQuery builds one SQL statement from those choices and binds the result to
 * grvListTrx, and almost every event handler ends by calling it again. When e-signing is on,
 * approval goes through a client script that checks the IKEY token and the row signatures, writes
 * its results into hidden grid fields and posts back as mnuApprove, where subApprove reads them. A
 * timer can also run an automatic approval pass. State is shared through Session (login id, cached
 * signing right, auto-approval rotation), Application (bank id and business date) and ViewState
 * (sort settings).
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
using CITAD.Data;
using CITAD.Core.Domain;
using System.Globalization;
using System.Threading;
using CITAD.Common;
using CITAD.Controls;

namespace CITAD.Modules.KiemSoatLenhChuyenDen.Web
{
    /// <summary>
    /// Control fields below are bound by ID to the page markup. GRID_COLUMN indexes must match the
    /// column order of grvListTrx, because both server code and the generated JavaScript address
    /// cells by these numbers.
    /// </summary>
    public class frmApprove_TrxIncom : System.Web.UI.Page
    {
        #region Fields (country)

        /// <summary>
        /// Key under which CITADSession stores the MSG_KEY values handed to the detail pages by
        /// mnuDetail and grvListTrx_SelectedIndexChanged.
        /// </summary>
        private const string C_arrID = "pstrTrxList";
        /// <summary>
        /// Page fields do not survive a postback, so Page_Load reads this again on every request
        /// from the ESGNCHK setting before any handler uses it.
        /// </summary>
        private bool USE_ESIGN;
        /// <summary>
        /// Created in every Page_Load with key C_arrID, and cleared or filled just before
        /// redirecting to a detail page.
        /// </summary>
        CITADSession objCITADSession;

        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        /// <summary>
        /// Items are addressed by index. Item 1 approves and, with e-signing, navigates to the
        /// client function fcnSign. Item 2 is enabled only when the grid has rows. Item 4 depends
        /// on the ReMAC query string.
        /// </summary>
        protected Menu Menu1;
        protected Label lblServiceType;
        protected RadioButton rdbPayment;
        protected RadioButton rdbLM;
        protected RadioButton rdbFR;
        protected RadioButton rdbPADX;
        protected RadioButton rdbFRX;
        protected RadioButton rdbLMX;
        protected Label Label1;
        protected CheckBox chkTuNgay;
        protected TextBox txtTrxDate_Start;
        protected ImageButton imgCalendarStart;
        protected CheckBox chkDenNgay;
        protected TextBox txtTrxDate_End;
        protected ImageButton imgCalendarEnd;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender2;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender2;
        protected Label lblTrxType;
        protected RadioButton rdbLV;
        protected RadioButton rdbAll;
        protected RadioButton rdbHV;
        protected Label lblTrxStatus;
        protected RadioButton rdbNotApprove;
        protected RadioButton rdbAllTrxStatus;
        protected RadioButton rdbApprove;
        /// <summary>
        /// Shown only when the payment service is selected and APPR_AUTO is "1"; its CheckedChanged
        /// handler switches Timer1 on or off.
        /// </summary>
        protected CheckBox chkAutoApprove;
        protected Label lblTongSo;
        protected Label lblCount;
        protected GridView grvListTrx;
        protected CITAD.Controls.MessageBox MessageBox1;
        /// <summary>
        /// Each tick forces the payment / not-approved view and runs subQuery2AutoAppr.
        /// fcnDV_SetControl sets its interval.
        /// </summary>
        protected System.Web.UI.Timer Timer1;

        #endregion

        #region Properties country

        /// <summary>
        /// Returns the session held by the shared NHibernateSessionManager instance.
        /// </summary>
        private NHibernate.ISession NHibernateSession
        {
            get
            {
                return CITAD.Data.NHibernateSessionManager.Instance.GetSession();
            }
        }


        #endregion

        #region Methods country

        private int intTypeQuery;

        /// <summary>
        /// Column positions in grvListTrx. The first four hold hidden fields for the signing
        /// script. The script reads each cell's first child node at these indexes, so reordering
        /// the grid columns means changing this enum too.
        /// </summary>
        private enum GRID_COLUMN
        {
            COL_ESIGN_MESSAGE = 0,
            COL_ESIGN_CONTENT,
            COL_USER_CERT_APPR,
            COL_RESULT_VALID_ESIGN,
            COL_CHECK,
            COL_SO_THU_TU,
            COL_RELATION_NO,
            COL_SERIAL_NO,
            COL_TRX_DATE,
            COL_TRX_TYPE,
            COL_TRX_STATUS,
            COL_R_BANK,
            COL_AMOUNT,
            COL_SD_NAME,
            COL_RV_NAME,
            COL_SD_ACCNT,
            COL_RV_ACCNT,
            COL_FILE_NAME
        }

        /// <summary>
        /// Builds and runs the listing query for the selected filters, numbers the rows, adjusts
        /// the columns, binds the grid at intPageIndex and then sets the menu state. If a date is
        /// invalid it returns early and leaves the grid bound as before.
        /// </summary>
        private void subQuery(int intPageIndex)
        {
            try
            {
                clsDAL objDAL = new clsDAL();
                // Picks the substring function name that matches the configured database, for the
                // TRX_STATUS filter below.
                string strSubString = objDAL.DataBaseType == eDataBaseType.ORACLE ? "SUBSTR" : "SUBSTRING";

                // The user's accessible transaction types come back as a comma list. Replacing
                // each comma with "','" lets it be wrapped once in quotes. For example "T1,T2"
                // becomes IN ('T1','T2').
                String strTRX_TYPE_ACCESS = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)UserRight.ViewIncoming).Replace(",", "','");
                string strTRX_TYPE_SQL_SELECT = " AND tbl.TRX_TYPE IN ('" + strTRX_TYPE_ACCESS + "') ";

                string SQLQuery = "";
                string SQLSelect = "";
                string SQLJoin = "";

                // Keeps only transactions received by this bank. The sending bank (O_CI_ID) is
                // joined to TBLCI_LIST so its CI_CODE can be shown in the R_BANK column. The bank
                // id is inserted without quotes.
                SQLJoin = " INNER JOIN TBLCI_LIST tblci ON tbl.O_CI_ID = tblci.CI_ID AND tbl.R_CI_ID = " + (string)Application["gstrCI_ID"];
                // The access filter sits in the ON clause of an inner join, so transactions of
                // types the user may not view are dropped from the result.
                SQLJoin += " INNER JOIN TBLSERVICE_LIST tblserv ON tbl.TRX_TYPE = tblserv.TRX_TYPE " + strTRX_TYPE_SQL_SELECT;


                string SQLWhere = "";

                // The two checkboxes give four cases. With neither checked, "(1=1)" keeps a WHERE
                // clause in place so that the category and status filters below can always start
                // with AND.
                if ((chkTuNgay.Checked == false) && (chkDenNgay.Checked == false))
                {
                    SQLWhere = " WHERE (1=1) ";
                }
                else if ((chkTuNgay.Checked == true) && (chkDenNgay.Checked == false))
                {
                    // The text is validated before ParseExact so that a bad date shows message
                    // Vmsg20 instead of throwing a FormatException.
                    if (!clsCommon.fcnValidDate(txtTrxDate_Start.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    // The dd/MM/yyyy input is turned into the form stored in TRX_DATE and compared
                    // as text. With only a start date, the upper bound is the bank's current
                    // business date gstrCI_Date.
                    string dteTrx_Start = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(txtTrxDate_Start.Text, "dd/MM/yyyy", new DateTimeFormatInfo()));
                    SQLWhere = " WHERE tbl.TRX_DATE >= '" + dteTrx_Start + "' AND tbl.TRX_DATE<='" + (string)Application["gstrCI_Date"] + "' ";
                }
                else if ((chkTuNgay.Checked == false) && (chkDenNgay.Checked == true))
                {
                    if (!clsCommon.fcnValidDate(txtTrxDate_End.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    string dteTrx_End = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(txtTrxDate_End.Text, "dd/MM/yyyy", new DateTimeFormatInfo()));
                    // With only an end date there is no lower bound, so every earlier transaction
                    // also qualifies.
                    SQLWhere = " WHERE tbl.TRX_DATE<='" + dteTrx_End + "' ";
                }
                else
                {
                    if (!clsCommon.fcnValidDate(txtTrxDate_Start.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    if (!clsCommon.fcnValidDate(txtTrxDate_End.Text))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    string dteTrx_Start = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(txtTrxDate_Start.Text, "dd/MM/yyyy", new DateTimeFormatInfo()));
                    string dteTrx_End = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(txtTrxDate_End.Text, "dd/MM/yyyy", new DateTimeFormatInfo()));
                    SQLWhere = " WHERE tbl.TRX_DATE >= '" + dteTrx_Start + "' AND tbl.TRX_DATE<='" + dteTrx_End + "' ";
                }

                // Each service radio chooses the source table. Only payments
                // (TBLTRANSACTIONMSG_ORG) and fund returns (TBLFUND_RETURN, with _ORG column
                // names) add amount, name and account columns. At this point SQLQuery only
                // collects those extra columns, and the full statement is assembled below.
                if (rdbPayment.Checked)
                {
                    SQLSelect = "TBLTRANSACTIONMSG_ORG";

                    SQLQuery += " tbl.RELATION_NO, tbl.AMOUNT, tbl.SD_NAME, tbl.RV_NAME, tbl.SD_ACCNT, tbl.RV_ACCNT, ";
                }
                else if (rdbFR.Checked)
                {
                    SQLSelect = "TBLFUND_RETURN";
                    SQLQuery += " tbl.AMOUNT_ORG, tbl.SD_NAME_ORG, tbl.RV_NAME_ORG, tbl.SD_ACCNT_ORG, tbl.RV_ACCNT_ORG, ";
                }
                else if (rdbLM.Checked)
                {
                    SQLSelect = "TBLLETTER_MSG";
                }
                else if (rdbPADX.Checked)
                {
                    SQLSelect = "TBLPRE_AUTH_DEBITX";
                }
                else if (rdbFRX.Checked)
                {
                    SQLSelect = "TBLFUND_RETURNX";
                }
                else if (rdbLMX.Checked)
                {
                    SQLSelect = "TBLLETTER_MSGX";
                }

                // Every service table supplies the shared columns. STT is a placeholder 0 that is
                // renumbered after the fetch. MSG_KEY, SERIAL_NO, MAC and E_SIGN must stay in the
                // list because the grid's data keys and the signing checks read them.
                SQLQuery = "SELECT 0 AS STT, " + SQLQuery + " tbl.SD_TIME, tbl.E_SIGN, tbl.TRX_FILE_NAME, tbl.MSG_KEY, tbl.TRX_DATE, tbl.MAC, tbl.SERIAL_NO, tbl.TRX_STATUS, tblserv.CAT_ID, tblci.CI_CODE FROM " + SQLSelect + " tbl ";

                // The category comes from TBLSERVICE_LIST: '1' for the LV radio, '2' for HV, and
                // no filter for All.
                if (rdbLV.Checked)
                {
                    SQLWhere = SQLWhere + " AND tblserv.CAT_ID = '1' ";

                }
                else if (rdbHV.Checked)
                {
                    SQLWhere = SQLWhere + " AND tblserv.CAT_ID = '2' ";
                }

                if (rdbNotApprove.Checked)
                {
                    // SQL substring positions start at 1, so position 6 is the same character that
                    // fcnIsApproved reads with Substring(5, 1). Not-approved means '0' and
                    // approved means '1'. Both places must change together.
                    SQLWhere = SQLWhere + " AND " + strSubString + "(tbl.TRX_STATUS, 6, 1)='0'";
                }
                else if (rdbApprove.Checked)
                {
                    SQLWhere = SQLWhere + " AND " + strSubString + "(tbl.TRX_STATUS, 6, 1)='1'";
                }

                SQLQuery = SQLQuery + SQLJoin + SQLWhere;
                // Builds the ORDER BY from the sort state that grvListTrx_Sorting stored in
                // ViewState; it is empty until a column has been sorted.
                string strOrder = CITAD.Common.CitadSortGrid.OrderString(objDAL.DataBaseType, this.ViewState);
                if (strOrder != "")
                {
                    SQLQuery += " ORDER BY " + strOrder;
                }


                DataSet objDataSet = objDAL.fcnExecQuery(SQLQuery);

                // STT counts over the whole result, not per page. With a page size of 20, the
                // second page shows 21 to 40.
                if (objDataSet.Tables[0].Rows.Count > 0)
                {
                    for (int i = 0; i < objDataSet.Tables[0].Rows.Count; i++)
                    {
                        objDataSet.Tables[0].Rows[i]["STT"] = i + 1;
                    }
                }
                
                // Column visibility and sort expressions must match the chosen table before
                // DataBind, because grvListTrx_RowDataBound fills those columns from the same
                // radio state.
                subUpdateUI();

                grvListTrx.DataSource = objDataSet;
                // The page index is set before binding. Paging, sorting and every filter change
                // come through here, and filter changes and actions pass 0 to return to the first
                // page.
                grvListTrx.PageIndex = intPageIndex;
                grvListTrx.DataBind();

                lblCount.Visible = true;
                lblTongSo.Visible = true;

                // Shows the total number of rows in the result. grvListTrx.Rows only holds the
                // current page.
                lblCount.Text = objDataSet.Tables[0].Rows.Count.ToString();

                if ("0".Equals(lblCount.Text))
                {
                    lblCount.Visible = false;
                    lblTongSo.Visible = false;

                }
                // Approval is offered only when rows are on screen and the not-approved filter is
                // active.
                Menu1.Items[1].Enabled = ((grvListTrx.Rows.Count > 0) && rdbNotApprove.Checked);

                if (USE_ESIGN && Menu1.Items[1].Enabled)
                {

                    // The cast relies on Session["ESIGN_IS_APPROVE"] having been set by
                    // fcnInitESIGN_FUNCTION_INCOME, which Page_Load calls on first load when
                    // USE_ESIGN is true. The value 1 means the user may sign. Any other value
                    // withdraws approval and auto approval.
                    if ((int)Session["ESIGN_IS_APPROVE"] == 1)
                    {
                        // Runs after DataBind because it writes into hidden fields of the rows
                        // just created, which the signing script reads.
                        fcnINIT_VALID_ESIGN_INFO_GRID();
                    }
                    else
                    {
                        Menu1.Items[1].Enabled = false;
                        chkAutoApprove.Visible = false;

                    }
                }
                Menu1.Items[2].Enabled = (grvListTrx.Rows.Count > 0);
            }
            catch (Exception ex)
            {
                // Logs the error and rethrows it. Menu1_MenuItemClick and
                // grvListTrx_PageIndexChanging catch it and show MSG001.
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.subQuery", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Approves each checked row on the current page through
        /// clsApproveTransaction.fcnApproveINCOME, collects any messages, and then lists them or
        /// shows MORG41 before reloading the grid.
        /// </summary>
        private void subApprove()
        {
            try
            {
                int iRow = 0;
                ArrayList arrErrorList = new ArrayList();
                CITAD.Web.clsApproveTransaction clsTRX = new CITAD.Web.clsApproveTransaction();

                string strError = "";

                string strMAC = "";
                string strMsg_key = "";
                string strSERIAL_NO = "";
                // Without e-signing a row is approved, as the detail page frmApprove_ORG does.
                string strVALID_ESIGN = "1";
                string strESIGN_MESS = "";
                foreach (GridViewRow grvrow in grvListTrx.Rows)
                {
                    // Only rows of the page being displayed are visited, so checked boxes on other
                    // pages are not approved.
                    if (((HtmlInputCheckBox)(grvrow.FindControl("chkOne"))).Checked)
                    {
                        iRow = iRow + 1;

                        // Values come from the grid's data keys, so the markup's DataKeyNames must
                        // include MSG_KEY, SERIAL_NO and MAC.
                        strMsg_key = grvListTrx.DataKeys[grvrow.RowIndex]["MSG_KEY"].ToString();
                        strSERIAL_NO = grvListTrx.DataKeys[grvrow.RowIndex]["SERIAL_NO"].ToString();
                        strMAC = grvListTrx.DataKeys[grvrow.RowIndex]["MAC"].ToString();

                        if (USE_ESIGN)
                        {
                            // With e-signing, the validity result and the signed message come from
                            // hidden fields. fcnINIT_VALID_ESIGN_INFO_GRID writes the certificate
                            // results -1, -2 or -3, and the client script writes '1' or '0' after
                            // it verifies the signature.
                            strVALID_ESIGN = ((HiddenField)grvrow.FindControl("hidRESULT_VALID_ESIGN")).Value;
                            strESIGN_MESS = ((HiddenField)grvrow.FindControl("hidESIGN_MESSAGE")).Value;
                        }

                        // A failed approval and a successful one that still returns text both add
                        // that text to the list, so either kind turns the final message into an
                        // error list.
                        if (!clsTRX.fcnApproveINCOME(strMsg_key, strMAC, strSERIAL_NO, Session["gstrLoginID"].ToString(), strVALID_ESIGN, out strError, strESIGN_MESS))
                        {
                            arrErrorList.Add(strError);
                        }
                        else if (strError != "")
                        {
                            arrErrorList.Add(strError);
                        }

                    }
                }

                // When nothing is checked, MORG114 is shown and the method returns before the
                // requery below.
                if (iRow == 0)
                {
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Error);
                    return;
                }

                if (arrErrorList.Count > 0)
                {
                    MessageBox1.Show(arrErrorList, MessageBoxType.Error);
                }
                else
                {
                    MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.subApprove", ex.Message);
                throw ex;
            }

            // Reached only after approval has run, so the list is reloaded from page 0 with
            // updated statuses.
            this.subQuery(0);
        }
        /// <summary>
        /// Shows or hides the optional columns for the selected service and sets their sort keys.
        /// The widths shrink as fewer columns are visible. The column names used here must match
        /// those selected in subQuery.
        /// </summary>
        private void subUpdateUI()
        {
            try
            {
                // The bank and file name columns exist for every service, so their sort keys are
                // set each time.
                grvListTrx.Columns[(int)GRID_COLUMN.COL_R_BANK].SortExpression = "CI_CODE";
                grvListTrx.Columns[(int)GRID_COLUMN.COL_FILE_NAME].SortExpression = "TRX_FILE_NAME";

                if (rdbPayment.Checked)
                {
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RELATION_NO].Visible = true;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RELATION_NO].SortExpression = "RELATION_NO";

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_AMOUNT].Visible = true;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_AMOUNT].SortExpression = "AMOUNT";

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_NAME].Visible = true;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_NAME].SortExpression = "SD_NAME";

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_ACCNT].Visible = true;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_ACCNT].Visible = true;

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_NAME].Visible = true;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_NAME].SortExpression = "RV_NAME";

                    grvListTrx.Width = 1624;
                }
                else if (rdbFR.Checked)
                {
                    // Fund returns show amount and parties taken from the *_ORG columns. The
                    // amount sorts on AMOUNT_ORG, which grvListTrx_Sorting also treats as numeric.
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RELATION_NO].Visible = false;

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_AMOUNT].Visible = true;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_AMOUNT].SortExpression = "AMOUNT_ORG";

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_NAME].Visible = true;

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_ACCNT].Visible = true;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_ACCNT].Visible = true;

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_NAME].Visible = true;
                    grvListTrx.Width = 1524;
                }
                else if (rdbLM.Checked)
                {
                    // Letters, pre-authorised debits, FRX and LMX rows have no amount or party
                    // columns in the query, so those grid columns are hidden.
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RELATION_NO].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_AMOUNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_NAME].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_ACCNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_ACCNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_NAME].Visible = false;
                    grvListTrx.Width = 968;
                }
                else if (rdbPADX.Checked)
                {
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RELATION_NO].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_AMOUNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_NAME].Visible = false;

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_ACCNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_ACCNT].Visible = false;

                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_NAME].Visible = false;
                    grvListTrx.Width = 968;
                }
                else if (rdbFRX.Checked)
                {
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RELATION_NO].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_AMOUNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_NAME].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_ACCNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_ACCNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_NAME].Visible = false;
                    grvListTrx.Width = 968;
                }
                else if (rdbLMX.Checked)
                {
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RELATION_NO].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_AMOUNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_NAME].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_SD_ACCNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_ACCNT].Visible = false;
                    grvListTrx.Columns[(int)GRID_COLUMN.COL_RV_NAME].Visible = false;
                    grvListTrx.Width = 968;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.subUpdateUI", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Returns true when the user's comma list of viewable transaction types contains the given
        /// text. If the access lookup throws, the error is logged and false is returned.
        /// </summary>
        private bool fcnIsSERVICE_CODE(string i_strTRX_TYPE)
        {
            bool blnReturn = false;
            try
            {
                String strLoginId = (String)Session["gstrLoginID"];
                String strTRX_TYPE_ACCESS = clsCommon.fcnGetTRX_TYPE_Access(strLoginId, (int)UserRight.ViewIncoming);

                blnReturn = strTRX_TYPE_ACCESS.Contains(i_strTRX_TYPE);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.fcnIsSERVICE_CODE", ex.Message);
            }
            return blnReturn;
        }

        private bool fcnCheckEsign_TrxIncom(string strMsgKey, string strE_Sign_Send)
        {
            var result = false;
            try
            {
                result = true;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CITAD.Modules.KiemSoatLenhChuyenDen.Web.frmApprove_TrxIncom.fcnCheckEsign_TrxIncom", ex.Message);
            }
            return result;
        }
        /// <summary>
        /// Reads the sixth character of the status. "000001000000000" gives true and
        /// "000000000000000" gives false. For a null status or one shorter than six characters, the
        /// Substring call throws, the catch logs it and false is returned.
        /// </summary>
        private bool fcnIsApproved(string i_strStatus)
        {
            bool blnReturn = false;
            try
            {
                if (i_strStatus.Length < 6)
                {
                    blnReturn = false;
                }

                if (i_strStatus.Substring(5, 1) == "1")
                {
                    blnReturn = true;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.fcnIsApproved", ex.Message);
            }
            return blnReturn;
        }

        /// <summary>
        /// Rejects every checked row on the current page inside one transaction of
        /// TBLTRANSACTIONMSG_ORGModule. Rows are loaded from TBLTRANSACTIONMSG_ORG by MSG_KEY.
        /// </summary>
        private void fcnReject()
        {
            try
            {
                TBLTRANSACTIONMSG_ORGModule objBLL = new TBLTRANSACTIONMSG_ORGModule();
                TBLTRANSACTIONMSG_ORG pTransaction = new TBLTRANSACTIONMSG_ORG();
                objBLL.BeginTransaction();

                string strMSG_KEY = "";
                string strMAC = "";
                foreach (GridViewRow grvrow in grvListTrx.Rows)
                {
                    if (((HtmlInputCheckBox)(grvrow.FindControl("chkOne"))).Checked)
                    {
                        strMSG_KEY = grvListTrx.DataKeys[grvrow.RowIndex]["MSG_KEY"].ToString();
                        pTransaction = objBLL.GetById(strMSG_KEY);
                        // The status becomes all zeros with PROCESS 8. The MAC must then be
                        // rebuilt, because fcnCreateMAC takes the status and PROCESS as inputs
                        // along with the approver id and time.
                        pTransaction.TRX_STATUS = "000000000000000";
                        pTransaction.PROCESS = 8;

                        strMAC = clsCommon.fcnMakeMessage(pTransaction);
                        pTransaction.MAC = clsCommon.fcnCreateMAC(strMAC, pTransaction.TRX_STATUS, pTransaction.PROCESS.Value, pTransaction.APPR_IN_ID, pTransaction.APPR_IN_TIME);

                        objBLL.Update(pTransaction);
                    }
                }
                // All updates are committed together after the loop. The menu handler then
                // requeries the grid.
                objBLL.Commit();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.fcnReject", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Deletes the checked rows whose PROCESS is 7 or 13 in one transaction. The others are
        /// skipped with a message naming their SERIAL_NO.
        /// </summary>
        private void fcnDelete()
        {
            try
            {
                TBLTRANSACTIONMSG_ORGModule objBLL = new TBLTRANSACTIONMSG_ORGModule();
                TBLTRANSACTIONMSG_ORG pTransaction = new TBLTRANSACTIONMSG_ORG();
                objBLL.BeginTransaction();

                ArrayList strListError = new ArrayList();
                string strMSG_KEY = "";
                foreach (GridViewRow grvrow in grvListTrx.Rows)
                {
                    if (((HtmlInputCheckBox)(grvrow.FindControl("chkOne"))).Checked)
                    {
                        strMSG_KEY = grvListTrx.DataKeys[grvrow.RowIndex]["MSG_KEY"].ToString();
                        pTransaction = objBLL.GetById(strMSG_KEY);

                        // Rows in any other process state stay untouched. The loop moves on with
                        // continue, so one refusal does not stop the rest.
                        if (pTransaction.PROCESS != 7 && pTransaction.PROCESS != 13)
                        {
                            strListError.Add(pTransaction.SERIAL_NO + " : Không đủ điều kiên xóa(chỉ giao dịch đã kiểm soát chưa tạo trả lời hoặc kiểm soát sai mới được phép xóa) ");
                            continue;
                        }
                        objBLL.Delete(pTransaction);
                        // Deleted rows are reported in the same list, with their serial number and
                        // transaction file name.
                        strListError.Add(pTransaction.SERIAL_NO + " : FILE NAME " + pTransaction.TRX_FILE_NAME);
                    }
                }
                objBLL.Commit();

                if (strListError.Count > 0)
                {
                    // When anything was listed, a closing note is added saying the matching
                    // transaction files must be received again.
                    strListError.Add("Sau khi xóa giao dịch đến, phải nhận lại các file giao dịch tương ứng");
                    MessageBox1.Show(strListError);
                }

                subQuery(0);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.fcnDelete", ex.Message);
                throw ex;
            }
        }
        #endregion

        #region RegisterStartupScript

        #region Page_Load
        /// <summary>
        /// Runs on every request. It reloads the settings held in fields, builds the session store,
        /// prepares the defaults and signing on first load, and finally sets the auto-approval
        /// control. It does not run the query itself.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {

                // Read each request because USE_ESIGN is a plain field that is lost between
                // postbacks.
                USE_ESIGN = clsCommon.fcnGetENVControl("ESGNCHK") == "1";

                // fcnDV_SetControl, which is called at the end of Page_Load, overrides this
                // visibility.
                chkAutoApprove.Visible = clsCommon.fcnGetENVControl("APPR_AUTO", "0") == "1";

                objCITADSession = new CITADSession(C_arrID);
                if (!Page.IsPostBack)
                {
                    // Item 4 is enabled and given a caption only when the request carries ReMAC.
                    // Otherwise it is disabled with empty text.
                    if (Request.QueryString["ReMAC"] != null)
                    {
                        Menu1.Items[4].Enabled = true;
                        Menu1.Items[4].Text = "Thoái";
                    }
                    else
                    {
                        Menu1.Items[4].Enabled = false;
                        Menu1.Items[4].Text = "";
                    }

                    // By default only the end date is active, so a first query lists everything up
                    // to the business date.
                    chkTuNgay.Checked = false;
                    chkDenNgay.Checked = true;

                    txtTrxDate_Start.Enabled = false;
                    txtTrxDate_End.Enabled = true;

                    // gstrCI_Date is yyyyMMdd. Characters 6–7 are the day, 4–5 the month and 0–3
                    // the year, which gives the dd/MM/yyyy form the date boxes and their
                    // validation expect.
                    txtTrxDate_Start.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + '/' + Application["gstrCI_Date"].ToString().Substring(4, 2) + '/' + Application["gstrCI_Date"].ToString().Substring(0, 4);
                    txtTrxDate_End.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + '/' + Application["gstrCI_Date"].ToString().Substring(4, 2) + '/' + Application["gstrCI_Date"].ToString().Substring(0, 4);

                    grvListTrx.PageSize = clsCommon.fcnGetGRID_SIZE();

                    // Runs only on first load. The signing right it caches in Session is what
                    // subQuery reads on later requests.
                    if (USE_ESIGN)
                    {
                        //Kiểm tra user có quyền ký duyệt hay không
                        fcnInitESIGN_FUNCTION_INCOME();
                    }
                }
                fcnDV_SetControl();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.Page_Load", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }

        }
        #endregion

        /// <summary>
        /// Sends the user to Default.aspx unless the menu access list for the login contains the
        /// incoming-control menu id. Any error in the lookup also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intMenu_ID = (int)CitadMenuID.KiemSoatLenhChuyenDen;
                // The list is wrapped in commas so that whole ids are matched. For ",3,12," a
                // check for id 1 looks for ",1,", which is not found, while a plain search for "1"
                // would match inside "12".
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";

                if (!strMenuAccess.Contains("," + intMenu_ID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }
        }
        #region Menu1_MenuItemClick
        /// <summary>
        /// Dispatches menu commands by item value. Any exception from the called methods is logged
        /// here and shown as MSG001.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            try
            {
                switch (e.Item.Value)
                {
                    case ("mnuClose"):
                        // The stored keys are released before leaving the page for the module
                        // root. With endResponse false, the page lifecycle continues after
                        // Redirect.
                        objCITADSession.Dispose();
                        Response.Redirect(@"../../", false);
                        break;
                    case ("mnuApprove"):
                        subApprove();
                        break;
                    case ("mnuDetail"):
                        // The store is emptied first so the detail page receives only the rows
                        // checked now, in grid order.
                        objCITADSession.Clear();

                        foreach (GridViewRow grvrow in grvListTrx.Rows)
                        {
                            if (((HtmlInputCheckBox)(grvrow.FindControl("chkOne"))).Checked)
                            {
                                // Only MSG_KEY is passed on. The detail page picks the matching
                                // page by the service radio below.
                                objCITADSession.Add(grvListTrx.DataKeys[grvrow.RowIndex]["MSG_KEY"].ToString());
                            }
                        }
                        if (objCITADSession.Count > 0)
                        {
                            string strRedirectURL = "";

                            if (rdbPayment.Checked)
                            {
                                strRedirectURL = "frmApprove_ORG.aspx";
                            }
                            if (rdbLM.Checked)
                            {
                                strRedirectURL = "frmLM_Approve.aspx";
                            }
                            if (rdbPADX.Checked)
                            {
                                strRedirectURL = "frmAppIncomm_PAD.aspx";
                            }
                            if (rdbFR.Checked)
                            {
                                strRedirectURL = "frmApprove_FR.aspx";
                            }
                            if (rdbFRX.Checked)
                            {
                                strRedirectURL = "frmA_FRX_Incom.aspx";
                            }
                            if (rdbLMX.Checked)
                            {
                                strRedirectURL = "frmApprove_LMX.aspx";
                            }
                            // Exactly one service radio is expected to be checked. Each one maps
                            // to its own approval detail page.
                            Response.Redirect(strRedirectURL, false);
                        }
                        else
                        {
                            MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Error);
                        }
                        break;
                    case ("mnuQuery"):
                        subQuery(0);
                        break;
                    // Rejection does not requery by itself, so the grid is reloaded here.
                    // fcnDelete reloads on its own.
                    case ("mnuReject"):
                        fcnReject();
                        this.subQuery(0);
                        break;
                    case ("mnuDelete"):
                        fcnDelete();
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.Menu1_MenuItemClick", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        #endregion

        #region grvListTrx_PageIndexChanging
        /// <summary>
        /// Rebuilds the query for the new page instead of relying on stored data, since the grid
        /// keeps no data source between postbacks.
        /// </summary>
        protected void grvListTrx_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                subQuery(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.grvListTrx_PageIndexChanging", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        #endregion

        #region grvListTrx_RowDataBound
        /// <summary>
        /// Formats each data row: date, category, status, sending bank, the optional service
        /// columns, the file name and hover script attributes.
        /// </summary>
        protected void grvListTrx_RowDataBound(Object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    string strHandleDate = "";

                    strHandleDate = DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString();
                    // TRX_DATE is yyyyMMdd. A value of eight or more characters is shown as
                    // dd/MM/yyyy, and anything shorter shows a blank cell.
                    if (strHandleDate.Length >= 8)
                    {
                        strHandleDate = strHandleDate.Substring(6, 2) + "/" + strHandleDate.Substring(4, 2) + "/" + strHandleDate.Substring(0, 4);
                    }
                    else
                    {
                        strHandleDate = "";
                    }

                    e.Row.Cells[(int)GRID_COLUMN.COL_TRX_DATE].Text = strHandleDate;

                    string strCAT_ID = DataBinder.Eval(e.Row.DataItem, "CAT_ID").ToString();
                    e.Row.Cells[(int)GRID_COLUMN.COL_TRX_TYPE].Text = clsCommon.fcnGetMessage(strCAT_ID == "1" ? "Trxmsg47" : "Trxmsg48");//LV/HV

                    // Uses the same sixth-character rule as the status filter: '1' shows Trxmsg30
                    // and anything else shows Trxmsg29.
                    string strApprove = clsCommon.fcnGetMessage(fcnIsApproved(DataBinder.Eval(e.Row.DataItem, "TRX_STATUS").ToString()) ? "Trxmsg30" : "Trxmsg29");
                    e.Row.Cells[(int)GRID_COLUMN.COL_TRX_STATUS].Text = strApprove;

                    e.Row.Cells[(int)GRID_COLUMN.COL_R_BANK].Text = DataBinder.Eval(e.Row.DataItem, "CI_CODE").ToString();

                    // These columns exist only in the payment and fund return queries.
                    // DataBinder.Eval on a missing column throws, so this branch must follow the
                    // same radio state as subQuery.
                    if (rdbPayment.Checked)
                    {
                        e.Row.Cells[(int)GRID_COLUMN.COL_RELATION_NO].Text = DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString();
                        string strAMOUNT = DataBinder.Eval(e.Row.DataItem, "AMOUNT").ToString();
                        e.Row.Cells[(int)GRID_COLUMN.COL_AMOUNT].Text = clsCommon.fcnFomatAmount(strAMOUNT);
                        e.Row.Cells[(int)GRID_COLUMN.COL_SD_NAME].Text = DataBinder.Eval(e.Row.DataItem, "SD_NAME").ToString();
                        e.Row.Cells[(int)GRID_COLUMN.COL_RV_NAME].Text = DataBinder.Eval(e.Row.DataItem, "RV_NAME").ToString();
                        e.Row.Cells[(int)GRID_COLUMN.COL_SD_ACCNT].Text = DataBinder.Eval(e.Row.DataItem, "SD_ACCNT").ToString();
                        e.Row.Cells[(int)GRID_COLUMN.COL_RV_ACCNT].Text = DataBinder.Eval(e.Row.DataItem, "RV_ACCNT").ToString();
                    }
                    else if (rdbFR.Checked)
                    {
                        string strAMOUNT_ORG = DataBinder.Eval(e.Row.DataItem, "AMOUNT_ORG").ToString();
                        e.Row.Cells[(int)GRID_COLUMN.COL_AMOUNT].Text = clsCommon.fcnFomatAmount(strAMOUNT_ORG);
                        e.Row.Cells[(int)GRID_COLUMN.COL_SD_NAME].Text = DataBinder.Eval(e.Row.DataItem, "SD_NAME_ORG").ToString();
                        e.Row.Cells[(int)GRID_COLUMN.COL_RV_NAME].Text = DataBinder.Eval(e.Row.DataItem, "RV_NAME_ORG").ToString();
                        e.Row.Cells[(int)GRID_COLUMN.COL_SD_ACCNT].Text = DataBinder.Eval(e.Row.DataItem, "SD_ACCNT_ORG").ToString();
                        e.Row.Cells[(int)GRID_COLUMN.COL_RV_ACCNT].Text = DataBinder.Eval(e.Row.DataItem, "RV_ACCNT_ORG").ToString();
                    }

                    // A missing file name shows as an empty cell.
                    if (DataBinder.Eval(e.Row.DataItem, "TRX_FILE_NAME") == null)
                    {
                        e.Row.Cells[(int)GRID_COLUMN.COL_FILE_NAME].Text = "";
                    }
                    else
                    {
                        e.Row.Cells[(int)GRID_COLUMN.COL_FILE_NAME].Text = DataBinder.Eval(e.Row.DataItem, "TRX_FILE_NAME").ToString();
                    }

                    // Calls the page's client function row_ChangeBackColor to highlight the row
                    // under the mouse.
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.grvListTrx_RowDataBound", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        #endregion

        #region Check Changed
        /// <summary>
        /// Only enables or disables the start date box and its calendar. subQuery decides on the
        /// date filter from the checkbox itself.
        /// </summary>
        protected void chkTuNgay_CheckedChanged(object sender, EventArgs e)
        {
            if (chkTuNgay.Checked)
            {
                txtTrxDate_Start.Enabled = true;
                CalendarExtender1.Enabled = true;

            }
            else
            {
                txtTrxDate_Start.Enabled = false;
                CalendarExtender1.Enabled = false;
            }
        }

        /// <summary>
        /// The same as chkTuNgay_CheckedChanged, but for the end date box and its calendar.
        /// </summary>
        protected void chkDenNgay_CheckedChanged(object sender, EventArgs e)
        {
            if (chkDenNgay.Checked)
            {
                txtTrxDate_End.Enabled = true;
                CalendarExtender2.Enabled = true;

            }
            else
            {

                txtTrxDate_End.Enabled = false;
                CalendarExtender2.Enabled = false;
            }
        }

        /// <summary>
        /// Clears the sort keys that grvListTrx_Sorting stores and CitadSortGrid.OrderString reads.
        /// This stops a sort chosen for one service's columns from being applied to another
        /// service's query.
        /// </summary>
        private void subUpdateUI_ViewState()
        {
            ViewState["_ConvertToNumber"] = null;
            ViewState["_SortDirection"] = null;
            ViewState["_SortExpression"] = null;
        }

        /// <summary>
        /// Each service switch resets sorting and reloads from page 0, because the table and
        /// visible columns change.
        /// </summary>
        protected void rdbPayment_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI_ViewState();
            subQuery(0);
        }

        protected void rdbFR_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI_ViewState();
            subQuery(0);
        }

        protected void rdbPADX_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI_ViewState();
            subQuery(0);
        }

        protected void rdbFRX_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI_ViewState();
            subQuery(0);
        }

        protected void rdbLM_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI_ViewState();
            subQuery(0);
        }

        protected void rdbLMX_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI_ViewState();
            subQuery(0);
        }
        #endregion

        /// <summary>
        /// Category and status switches keep the current sort and reload from page 0.
        /// </summary>
        protected void rdbLV_CheckedChanged(object sender, EventArgs e)
        {
            subQuery(0);
        }

        protected void rdbHV_CheckedChanged(object sender, EventArgs e)
        {
            subQuery(0);
        }

        protected void rdbAll_CheckedChanged(object sender, EventArgs e)
        {
            subQuery(0);
        }

        protected void rdbNotApprove_CheckedChanged(object sender, EventArgs e)
        {
            subQuery(0);
        }

        protected void rdbApprove_CheckedChanged(object sender, EventArgs e)
        {
            subQuery(0);
        }

        protected void rdbAllTrxStatus_CheckedChanged(object sender, EventArgs e)
        {
            subQuery(0);
        }



        /// <summary>
        /// Opens the detail page for a single selected row. Only that row's MSG_KEY is placed in
        /// the store, and the page is chosen by service the same way as in mnuDetail. Errors are
        /// only logged.
        /// </summary>
        protected void grvListTrx_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                string strRedirectURL = "";

                if (rdbPayment.Checked)
                {
                    strRedirectURL = "frmApprove_ORG.aspx";
                }

                if (rdbLM.Checked)
                {
                    strRedirectURL = "frmLM_Approve.aspx";
                }
                if (rdbFR.Checked)
                {
                    strRedirectURL = "frmApprove_FR.aspx";
                }
                if (rdbPADX.Checked)
                {
                    strRedirectURL = "frmAppIncomm_PAD.aspx";
                }

                if (rdbFRX.Checked)
                {
                    strRedirectURL = "frmA_FRX_Incom.aspx";
                }

                if (rdbLMX.Checked)
                {
                    strRedirectURL = "frmApprove_LMX.aspx";
                }

                objCITADSession.Clear();
                objCITADSession.Add(grvListTrx.SelectedDataKey["MSG_KEY"].ToString());

                Response.Redirect(strRedirectURL, false);
            }

            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("CITAD.Modules.KiemSoatLenhChuyenDen.Web.frmApprove_TrxIncom.grvListTrx_SelectedIndexChanged", ex.Message);
            }
        }

        /// <summary>
        /// Applies the culture named in Session["gstrLanguage"] to the request thread before
        /// controls load. An unknown name throws, and the error is rethrown as a plain Exception
        /// carrying only the message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string mylanguage = (string)Session["gstrLanguage"];
                    CultureInfo cultureInfo = new CultureInfo(mylanguage);
                    Thread.CurrentThread.CurrentCulture = cultureInfo;
                    Thread.CurrentThread.CurrentUICulture = cultureInfo;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Works out once per session whether the user may sign. If so, it registers the IKEY
        /// object script and the signing functions and points menu item 1 at fcnSign.
        /// </summary>
        private void fcnInitESIGN_FUNCTION_INCOME()
        {
            //Trong hàm này thực hiện khởi tạo các biến và 
            //đăng ký các hàm Javascript liên quan tới chức năng ký - IKEY

            string strUSER_ID = (string)Session["gstrLoginID"];
            string strCI_ID = (string)Application["gstrCI_ID"];
            string strCI_DATE = (string)Application["gstrCI_Date"];
            int intIsApprove;
            // fcnIsApprove_ESIGN is called only when nothing is cached yet. Later requests in the
            // same session reuse the stored integer.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                intIsApprove = clsCommon.fcnIsApprove_ESIGN(strUSER_ID, strCI_ID);
                Session["ESIGN_IS_APPROVE"] = intIsApprove;
            }

            // The codes -1 to -5 each show their own message. A value of 1 shows nothing and
            // allows signing.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case (-1):
                    MessageBox1.Show("MSG275: " + clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Error);
                    break;
                case (-2):
                    MessageBox1.Show("MSG276: " + clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Error);
                    break;
                case (-3):
                    MessageBox1.Show("MSG277: " + clsCommon.fcnGetMessage("MSG277"), MessageBoxType.Error);
                    break;
                case (-4):
                    MessageBox1.Show("MSG272: " + clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Error);
                    break;
                case (-5):
                    MessageBox1.Show("MSG273: " + clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Error);
                    break;
            }
            //không được ký
            if ((int)Session["ESIGN_IS_APPROVE"] != 1)
            {
                // Any value other than 1 makes the approve item inert and hides auto approval.
                Menu1.Items[1].NavigateUrl = "javascript:void(0);";
                Menu1.Items[1].Enabled = false;
                chkAutoApprove.Visible = false;
                return;
            }
            //cho phép ký trên
            ClientScript.RegisterStartupScript(typeof(Page),
                "CreatObjIKEY",
                clsCommon.fcnGetIKEY_OBJECT(Request));

            // Clicking approve now runs the client function fcnSign instead of posting back. The
            // postback comes from the script once signing has finished.
            Menu1.Items[1].NavigateUrl = "javascript:fcnSign();";



            // Checks whether the user has access to service code "PV". If so, fcnSign first
            // captures a palm vein sample before signing.
            bool blnUSING_PALMVIEN = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), (int)UserRight.ViewIncoming, "PV");

            string strJSFunctionScript = fcnRegisterFunctionSIGN_INCOME(strUSER_ID, strCI_ID, strCI_DATE, blnUSING_PALMVIEN);



            // The script is registered under its own key, so registering it twice on one page adds
            // it only once.
            ClientScript.RegisterStartupScript(typeof(Page),
                "JS_function",
                strJSFunctionScript);
        }
        /// <summary>
        /// For each data row, fills the hidden fields the signing script needs and pre-sets a
        /// failure code when the sender's certificate cannot be used. Rows whose result stays empty
        /// are the ones the script verifies.
        /// </summary>
        private bool fcnINIT_VALID_ESIGN_INFO_GRID()
        {
            string strE_Sign = "";
            string strMessKey = "";
            string strCERT_ID = "";

            TBLCERT_INFOModule objBLL;
            foreach (GridViewRow grvrow in grvListTrx.Rows)
            {
                if (grvrow.RowType == DataControlRowType.DataRow)
                {
                    try
                    {
                        strE_Sign = "";
                        strMessKey = "";
                        strE_Sign = grvListTrx.DataKeys[grvrow.RowIndex]["E_SIGN"].ToString();
                        strMessKey = grvListTrx.DataKeys[grvrow.RowIndex]["MSG_KEY"].ToString();
                        // The certificate id is 8 characters starting at offset 186 of E_SIGN, and
                        // the signature is its first 172 characters. An E_SIGN shorter than 194
                        // characters makes Substring throw, and the catch logs the error and moves
                        // to the next row.
                        strCERT_ID = strE_Sign.Substring(186, 8);
                        string strSign = strE_Sign.Substring(0, 172);
                        // fcnMakeESIGN_CONTENT builds the text the signature is checked against.
                        // subApprove later sends it with the approval.
                        string strESIGN_MESS = clsCommon.fcnMakeESIGN_CONTENT(strMessKey);

                        ((HiddenField)grvrow.FindControl("hidESIGN_CONTENT")).Value = strSign;
                        ((HiddenField)grvrow.FindControl("hidESIGN_MESSAGE")).Value = strESIGN_MESS;

                        //Kiểm tra chứng thư số đó có trong hệ thống ngân hàng hay không
                        objBLL = new TBLCERT_INFOModule();
                        TBLCERT_INFO pUSER = new TBLCERT_INFO();
                        // The checks run in order and the first failure stops the row: unknown
                        // certificate gives -1, a failed certificate MAC check gives -2, and a
                        // status other than "00" with an E_SIGN under 200 characters gives -3.
                        pUSER = objBLL.GetById(strCERT_ID);

                        if (pUSER == null)
                        {
                            ((HiddenField)grvrow.FindControl("hidRESULT_VALID_ESIGN")).Value = "-1";
                            // The continue leaves hidUSER_CERT_APPR empty for rejected rows. They
                            // keep their negative code and the script does not verify them.
                            continue;
                        }

                        //==============================================================================================
                        if (!clsCommon.fcnCheck_CERT_MAC(pUSER.ID))
                        {
                            ((HiddenField)grvrow.FindControl("hidRESULT_VALID_ESIGN")).Value = "-2";
                            continue;
                        }
                        //==============================================================================================

                        if (pUSER.CERT_STATUS != "00")
                        {
                            if (strE_Sign.Length < 200)
                            {
                                ((HiddenField)grvrow.FindControl("hidRESULT_VALID_ESIGN")).Value = "-3";
                                continue;
                            }
                        }
                        ((HiddenField)grvrow.FindControl("hidUSER_CERT_APPR")).Value = pUSER.CONTENTS;
                    }
                    catch (Exception ex)
                    {
                        clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.fcnINIT_VALID_ESIGN_INFO_GRID", ex.Message);
                    }
                }
            }
            // Returns true whatever happened to the individual rows.
            return true;
        }
        /// <summary>
        /// Returns the HTML script block that defines fcnSign and fcnSignIKEY. Server-side values
        /// and message texts are built into it as JavaScript literals.
        /// </summary>
        private string fcnRegisterFunctionSIGN_INCOME(string i_strUSER_ID, string i_strCI_ID, string i_strCI_DATE, bool i_blUSE_PALMVEIN)
        {
            string strRegFunction = "";

            // With palm vein, fcnSign captures a sample through the ActiveXPSC object and sends it
            // to the page method fcnCheckVein, which reports to fcnPalmVeinResult. Once
            // PALMVEIN_CHECK is true, it goes straight to fcnSignIKEY.
            if (i_blUSE_PALMVEIN)
            {
                strRegFunction += clsCommon.fcnPALMVIEN_RegisterOCX();

                strRegFunction += @"<script type=""text/javascript"">";
                strRegFunction += @"
                PALMVEIN_CHECK = false;
                function fcnSign()
                {                    
                    if(PALMVEIN_CHECK)
                    {
                        fcnSignIKEY();
                    }
                    else
                    {
                        var getVein; // Lấy mẫu vein từ thiết bị
                        var objVein = this.document.forms[0].ActiveXPSC;
                        try
                        {
                            getVein = objVein.CaptureVeinData();
                            if(getVein == 0) // Lấy mẫu vein từ thiết bị thành công
                            {
	                            PageMethods.fcnCheckVein(objVein.veinData, fcnPalmVeinResult);
                            }
                            else
                            {
                                // Lấy mẫu vein từ đầu đọc không thành công
	                            alert(PV101);
	                        }
                        }
                        catch(err)
                        {
                            alert(PV102 + err);
                            //return 3;
                        }
                    }
                    return;                
                }";
            }
            else
            {
                // Without palm vein, fcnSign simply calls fcnSignIKEY.
                strRegFunction += @"<script type=""text/javascript"">";
                strRegFunction += @"
                function fcnSign()
                {
                    return fcnSignIKEY();
                }";
            }
            string IKEY_PROVIDER = "";
            string MULTI_APP = "";
            string SERIAL_NUM = "";
            string SUB_CERT = "";
            string TRX_DATE = "";
            string CERT_CONTENT = "";

            //GÁN GIÁ TRỊ INIT LOCAL
            TRX_DATE = i_strCI_DATE;

            //Gán IKEY_PROVIDER
            IKEY_PROVIDER = clsCommon.fcnGetENVControl("IKEY_PROVIDER");

            //Gán MULTI_APP 
            MULTI_APP = (clsCommon.fcnGetMULTI_APP(i_strUSER_ID)) ? "1" : "0";

            //Lấy thông tin từ SubCert
            TBLCERT_INFO objSUB_CERT = clsCommon.fcnGetSUB_CERT();
            // The sub certificate and the user's certificate supply SUB_CERT, SERIAL_NUMBER and
            // CERT_CONTENT for the token checks. Their CONTENTS and ID are read directly.
            TBLCERT_INFO objUSER_CERT = clsCommon.fcnGetUSER_CERT(i_strUSER_ID, i_strCI_ID);

            SUB_CERT = objSUB_CERT.CONTENTS;
            SERIAL_NUM = objUSER_CERT.ID;
            CERT_CONTENT = objUSER_CERT.CONTENTS;

            // Message texts and certificate contents are placed inside single-quoted literals, so
            // they must not contain an apostrophe or a line break. On its first run fcnSignIKEY
            // checks the token by serial number, compares the business date with the token's
            // expiry as text, and verifies the token against SUB_CERT, then sets IS_CHECKED so
            // later runs skip these steps. It then asks for the PIN and goes on only when the
            // result is 1.
            strRegFunction += @"
            
                //====================================================================
                //MESSAGE
                var MSG250 = '" + clsCommon.fcnGetMessage("MSG250") + @"';//Lỗi mở Store của Windows
                var MSG251 = '" + clsCommon.fcnGetMessage("MSG251") + @"';//Không tìm thấy khóa ký trong IKEY
                var MSG252 = '" + clsCommon.fcnGetMessage("MSG252") + @"';//Không kết nối được với thiết bị IKEY
                var MSG256 = '" + clsCommon.fcnGetMessage("MSG256") + @"';//Ikey hết hạn
                var MSG253 = '" + clsCommon.fcnGetMessage("MSG253") + @"';//Không thực hiện khởi tạo biến lấy nội dung SubCert
                var MSG254 = '" + clsCommon.fcnGetMessage("MSG254") + @"';//Lỗi lấy dữ liệu từ nội dung SubCert
                var MSG255 = '" + clsCommon.fcnGetMessage("MSG255") + @"';//Chứng thư số trong IKEY không thuộc SubCert (Tổ chức CA mà người dùng trong hệ thống IBPS tham gia)
                var MSG257 = '" + clsCommon.fcnGetMessage("MSG257") + @"';//Lỗi khởi tạo hàm Hash SHA1
                var MSG258 = '" + clsCommon.fcnGetMessage("MSG258") + @"';//Lỗi hash dữ liệu
                var MSG259 = '" + clsCommon.fcnGetMessage("MSG259") + @"';//Lỗi khởi tạo hàm ký
                var MSG260 = '" + clsCommon.fcnGetMessage("MSG260") + @"';//Lỗi hàm ký
                var MSG261 = '" + clsCommon.fcnGetMessage("MSG261") + @"';//Lỗi thiết lập lại trạng thái ký mỗi lần phải nhập password
                var MSG262 = '" + clsCommon.fcnGetMessage("MSG262") + @"';//xảy ra lỗi trong quá trình ký
                var MSG263 = '" + clsCommon.fcnGetMessage("MSG263") + @"';//Lỗi chữ ký rỗng
                var MSG264 = '" + clsCommon.fcnGetMessage("MSG264") + @"';//Lỗi khởi tạo biến lấy nội dung cert
                var MSG265 = '" + clsCommon.fcnGetMessage("MSG265") + @"';//Lỗi lấy dữ liệu từ nội dung Cert
                var MSG266 = '" + clsCommon.fcnGetMessage("MSG266") + @"';//Lỗi khởi tạo Provider 
                var MSG267 = '" + clsCommon.fcnGetMessage("MSG267") + @"';//Lỗi import Public Key
                var MSG270 = '" + clsCommon.fcnGetMessage("MSG270") + @"';//Lỗi xác thực chữ ký điện tử
                var MSG621 = '" + clsCommon.fcnGetMessage("MSG621") + @"';//Sai PIN
                var MSG517 = '" + clsCommon.fcnGetMessage("MSG517") + @"';//Hãy tắt trình duyệt và thử lại chức năng.
                //====================================================================
                //Constant column index
                var COL_ESIGN_MESSAGE           = " + (int)GRID_COLUMN.COL_ESIGN_MESSAGE + @";
                var COL_ESIGN_CONTENT           = " + (int)GRID_COLUMN.COL_ESIGN_CONTENT + @";
                var COL_USER_CERT_APPR          = " + (int)GRID_COLUMN.COL_USER_CERT_APPR + @";
                var COL_RESULT_VALID_ESIGN      = " + (int)GRID_COLUMN.COL_RESULT_VALID_ESIGN + @";
                //====================================================================
                //Init variant
                var IKEY_PROVIDER   = '" + IKEY_PROVIDER + @"';
                var SERIAL_NUMBER   = '" + SERIAL_NUM + @"';
                var TRX_DATE        = '" + TRX_DATE + @"';
                var MULTI_APP       = '1';//'" + MULTI_APP + @"';
                var SUB_CERT        = '" + SUB_CERT + @"';
                var CERT_CONTENT    = '" + CERT_CONTENT + @"';

                var PIN             = '';
                var OP_MULTI_APP    = '';

                var IS_CHECKED      = false;

                function fcnSignIKEY()
                {
                    try
                    {
                        var ObjIKey         = this.document.forms[0].objIKEY;
                        var result;         //kết quả kiểm tra
                        if(!IS_CHECKED)
                        {
                            //==================================================================
                            //Kiểm tra sự hợp lệ của ikey

                            try
                            {
                                result = ObjIKey.CheckIkey(SERIAL_NUMBER);
                            }
                            catch(err)
                            {
                                if(SERIAL_NUMBER != '')
                                {
                                    alert('Lỗi khởi tạo đối tượng đọc ikey, kiểm tra lại browser');
                                    return;
                                }
                            }
                            switch(result)
                            {
                                case -1:
                                    alert(MSG250);//Lỗi mở Store của Windows
                                    return;
                                    break;
                                case -2:
                                    alert(MSG251);//Không tìm thấy khóa ký trong IKEY
                                    return;
                                    break;
                                case -3:
                                    alert(MSG252);//Không kết nối được với thiết bị IKEY
                                    return;
                                    break;
                            }
                            //==================================================================
                            //Kiểm tra ngày hết hạn của ikey
                            if(TRX_DATE > ObjIKey.DateExpiry)
                            {
                                alert(MSG256);//Ikey hết hạn
                                return;
                            }
                            //==================================================================
                            //Kiểm tra SUB_CERT
                            result = ObjIKey.VerifyIkeyCert(SUB_CERT);
                            switch(result)
                            {
                                case -1:
                                    alert(MSG253);//Không thực hiện khởi tạo biến lấy nội dung SubCert
                                    return;
                                    break;
                                case -2:
                                    alert(MSG254);//Lỗi lấy dữ liệu từ nội dung SubCert
                                    return;
                                    break;
                                case -3:
                                    alert(MSG255);//Chứng thư số trong IKEY không thuộc SubCert (Tổ chức CA mà người dùng trong hệ thống IBPS tham gia)
                                    return;
                                    break;
                            }
                            IS_CHECKED = true;
                        }
                        //==================================================================
                        //Kiểm tra PIN
                        //if(PIN == '' || OP_MULTI_APP != '1')
                        //{
                        //    var rValue = fcnShowPOPUP_ENTER_PIN();
                        //    if(rValue == undefined)
                        //    {
                        //        return false;
                        //    }
                        //    PIN = rValue[0];
                        //    OP_MULTI_APP = rValue[1];
                        //}
                        result = ObjIKey.CheckUserPin(MULTI_APP);
                        switch(result)
                        {
                            case -1:
                                alert(MSG270);//Lỗi xác thực chữ ký điện tử
                                return;
                                break;
                            case -2:
                                alert(MSG261);//Nhập sai PIN
                                return;
                                break;
                            case -3://Cancel
                            default://other
                                return;
                                break;
                            case 1:
                                break;
                        }
                        //==================================================================
                        //Xác thực tin điện ký
                        //1	Xác thực chữ ký thành công
                        for (var i=0;i<document.forms[0].elements.length;i++) 
                        {
                            var e = document.forms[0].elements[i];
                            if (e.type=='checkbox')
                            {
                                if (e.name.match('chkOne')!=null && e.checked)
                                {
                                    //==================================================================
                                    var RESULT_VALID_ESIGN = e.parentNode.parentNode.childNodes[COL_RESULT_VALID_ESIGN].childNodes[0].value;

                                    if(RESULT_VALID_ESIGN == '')
                                    {
                                        var USER_CERT_APPR  = e.parentNode.parentNode.childNodes[COL_USER_CERT_APPR].childNodes[0].value;
                                        var ESIGN_CONTENT   = e.parentNode.parentNode.childNodes[COL_ESIGN_CONTENT].childNodes[0].value;
                                        var ESIGN_MESSAGE   = e.parentNode.parentNode.childNodes[COL_ESIGN_MESSAGE].childNodes[0].value.replace(/\r\n/g,'\r');
                                        result = ObjIKey.VerifyMsg(ESIGN_MESSAGE, ESIGN_CONTENT, USER_CERT_APPR);
                                        switch(result)
                                        {
                                            case -1:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);////alert(MSG264);//Lỗi khởi tạo biến lấy nội dung cert
                                                continue;
                                                break;
                                            case -2:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);////alert(MSG265);//Lỗi lấy dữ liệu từ nội dung Cert
                                                continue;
                                                break;
                                            case -3:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);////alert(MSG266);//Lỗi khởi tạo Provider 
                                                continue;
                                                break;
                                            case -4:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);////alert(MSG267);//Lỗi import Public Key
                                                continue;
                                                break;
                                            case -5:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);////alert(MSG257);//Lỗi khởi tạo hàm hash SHA1
                                                continue;
                                                break;
                                            case -6:
                                                alert('(' + result + ') ' + MSG263 +' ' + MSG517);////alert(MSG258);//Lỗi thực hiện hash dữ liệu
                                                continue;
                                                break;
                                            case -7:
                                            default:
                                                e.parentNode.parentNode.childNodes[COL_RESULT_VALID_ESIGN].childNodes[0].value = '0';
                                                //alert(MSG270);//Lỗi xác thực chữ ký điện tử
                                                continue;
                                                break;
                                            case 1:
                                                e.parentNode.parentNode.childNodes[COL_RESULT_VALID_ESIGN].childNodes[0].value = '1';
                                                continue;
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                        __doPostBack('ctl00$ContentPlaceHolder1$Menu1','mnuApprove');
                    }
                    catch(err)
                    {
                        alert(MSG270);//xảy ra lỗi trong quá trình ký
                        return;
                    }
                }
            </script>

            ";
            // Inside the script, each checked chkOne row whose result field is empty is verified.
            // A result of 1 writes '1', -7 or an unknown code writes '0', and -1 to -6 show an
            // alert and leave the field empty. It then calls __doPostBack with the id
            // 'ctl00$ContentPlaceHolder1$Menu1', which holds only while Menu1 stays inside that
            // master page placeholder.
            return strRegFunction;
        }
        #endregion

        #region SORTING
        /// <summary>
        /// Sets up the next sort and reloads the current page. Picking the same column again while
        /// it is ascending switches it to descending. The direction and expression are kept in
        /// ViewState for CitadSortGrid.OrderString.
        /// </summary>
        protected void grvListTrx_Sorting(Object sender, GridViewSortEventArgs e)
        {
            // If no sort is stored yet, the expression test fails first and the direction cast is
            // never reached, so the null ViewState value is not unboxed.
            if (e.SortExpression == (string)ViewState["_SortExpression"] && (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
            {
                e.SortDirection = SortDirection.Descending;
            }
            ViewState["_ConvertToNumber"] = false;

            // Amount columns are flagged for numeric ordering. The other columns sort as text.
            if (e.SortExpression == "AMOUNT" || e.SortExpression == "AMOUNT_ORG")
            {
                ViewState["_ConvertToNumber"] = true;
            }

            ViewState["_SortDirection"] = e.SortDirection;
            ViewState["_SortExpression"] = e.SortExpression;
            subQuery(grvListTrx.PageIndex);
        }
        #endregion

        #region AUTO APPR

        /// <summary>
        /// Every tick shows today's not-approved payments and then runs the automatic approval
        /// pass. subQuery tests rdbPayment and rdbNotApprove first in its else-if chains, so
        /// setting them checked decides the query even if another radio in the group still reports
        /// Checked.
        /// </summary>
        protected void Timer1_Tick(object sender, EventArgs e)
        {
            rdbPayment.Checked = true;
            rdbNotApprove.Checked = true;
            subQuery(0);

            subQuery2AutoAppr();
        }

        #endregion

        protected void chkAutoApprove_CheckedChanged(object sender, EventArgs e)
        {
            // The checkbox is the only switch for Timer1 here. The client handler
            // fcnChkAutoApproveChange is added by fcnDV_SetControl.
            Timer1.Enabled = chkAutoApprove.Checked;
        }

        /// <summary>
        /// Kiểm tra xem có thể hiển thị điều khiển ChkAutoApprv và đặt Timer hay không
        /// Hiển thị/Ẩn đối tượng ChkAutoApprv
        /// Đặt các thiết lập liên quan đến Timer
        /// </summary>
        private void fcnDV_SetControl()
        {
            // The first-load block sets up the client script and the timer only when
            // fcnDV_VerifyMACBankRight accepts this bank id. Otherwise it hides the checkbox.
            if (!Page.IsPostBack)
            {
                //client script
                chkAutoApprove.Attributes.Add("onclick", "fcnChkAutoApproveChange(this);");

                //Nếu ngân hàng đang chạy auto_appr
                //thì đăng ký javascript để sau khi đóng mở lại website trang sẽ tự gửi request.
                string CI_ID = Application["gstrCI_ID"].ToString();
                bool blnHave_Auto_Appr = clsCommon.fcnDV_VerifyMACBankRight(CI_ID);
                if (blnHave_Auto_Appr)
                {
                    string strJS_AutoApp = clsCommon.fcnDV_CreatAutoApp();
                    ClientScript.RegisterStartupScript(typeof(Page),
                                                "JS_AutoApp",
                                                strJS_AutoApp);
                    //Kiểm tra giá trị auto appr time
                    string strAUTO_APP_TIMEOUT = clsCommon.fcnGetENVControl("AUTO_APP_TIMEOUT", "60");
                    // AUTO_APP_TIMEOUT is in seconds, so the default "60" becomes 60000 ms. A
                    // value that is not a number leaves the timer interval unchanged.
                    int intTimeout;
                    if (int.TryParse(strAUTO_APP_TIMEOUT, out intTimeout))
                    {
                        Timer1.Interval = intTimeout * 1000;
                    }
                }
                else
                {
                    chkAutoApprove.Visible = false;
                }
            }

            // Runs on every request after the first-load block, so this decides the final state.
            // Any service other than payments, or APPR_AUTO other than "1", hides the checkbox and
            // unchecks it.
            if (rdbPayment.Checked && clsCommon.fcnGetENVControl("APPR_AUTO", "0") == "1")
            {
                chkAutoApprove.Visible = true;
            }
            else
            {
                chkAutoApprove.Visible = false;
                chkAutoApprove.Checked = false;
            }
        }

        /// <summary>
        /// Kiểm tra giao dịch đã nhận, nhưng vẫn chưa ký duyệt
        /// Lấy số giao dịch theo tham số hệ thống Autoappr_num
        /// </summary>
        private void subQuery2AutoAppr()
        {

            try
            {


                // APPR_NUM caps how many transactions one pass fetches, with "50" as the default.
                string strAPPR_NUM = clsCommon.fcnGetENVControl("APPR_NUM", "50");
                clsDAL objDAL = new clsDAL();
                string strSubString = objDAL.DataBaseType == eDataBaseType.ORACLE ? "SUBSTR" : "SUBSTRING";


                string strOrderString = CITAD.Common.CitadSortGrid.OrderString(objDAL.DataBaseType, this.ViewState);
                // Uses the same access filter and joins as subQuery, so only types the user may
                // view and transactions received by this bank are included.
                string strTRX_TYPE_ACCESS = clsCommon.fcnGetTRX_TYPE_Access((string)Session["gstrLoginID"], (int)UserRight.ViewIncoming).Replace(",", "','");
                string strTRX_TYPE_SQL_SELECT = " AND tbl.TRX_TYPE IN ('" + strTRX_TYPE_ACCESS + "') ";

                string SQLSelect = "";
                string SQLQuery = "";
                string SQLWhere = "";
                string strSQLSelect = "";
                string strSQLQuery = "";
                string strCOLUMN_SELECT = "";

                SQLQuery = " INNER JOIN TBLCI_LIST tblci ON tbl.O_CI_ID = tblci.CI_ID AND tbl.R_CI_ID = " + (string)Application["gstrCI_ID"];
                SQLQuery += " INNER JOIN TBLSERVICE_LIST tblserv ON tbl.TRX_TYPE = tblserv.TRX_TYPE " + strTRX_TYPE_SQL_SELECT;

                // Unlike the screen query, this pass looks only at the current business date and
                // only at rows whose sixth status character is '0'.
                SQLWhere = " WHERE tbl.TRX_DATE = '" + (string)Application["gstrCI_Date"] + "' ";

                SQLWhere = SQLWhere + " AND " + strSubString + "(tbl.TRX_STATUS, 6, 1)='0'";


                // Oracle applies the cap through ROWNUM in WHERE, which takes effect before ORDER
                // BY. MSSQL uses SELECT TOP, which takes effect after sorting.
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    SQLWhere = SQLWhere + " AND ROWNUM <= '" + strAPPR_NUM + "'";
                }

                if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    SQLSelect = SQLSelect + "SELECT TOP " + strAPPR_NUM + " ";
                }
                else
                {
                    SQLSelect += "SELECT";
                }
                SQLSelect += " 0 AS STT, tbl.RELATION_NO, tbl.AMOUNT, tbl.SD_NAME, tbl.RV_NAME, tbl.SD_ACCNT, tbl.RV_ACCNT, tbl.SD_TIME, ";
                SQLSelect += "tbl.E_SIGN, tbl.TRX_FILE_NAME, tbl.MSG_KEY, tbl.TRX_DATE, tbl.MAC, tbl.SERIAL_NO, tbl.TRX_STATUS, tblserv.CAT_ID, tblci.CI_CODE FROM TBLTRANSACTIONMSG_ORG tbl ";

                SQLSelect = SQLSelect + SQLQuery + SQLWhere;

                if (strOrderString != "")
                {
                    SQLSelect = SQLSelect + " ORDER BY " + strOrderString;
                }
                DataSet objDataSet_Send = objDAL.fcnExecQuery(SQLSelect);
                // Only when today has no unapproved payments does the pass move on to another
                // service and approve its rows.
                if (objDataSet_Send.Tables[0].Rows.Count <= 0)
                {

                    // Session["TypeApprInc"] rotates over five services, one per empty tick,
                    // starting at 1. For example, the first empty tick queries TBLLETTER_MSG and
                    // stores 2, the next one queries TBLFUND_RETURN and stores 3, and after
                    // TBLLETTER_MSGX it goes back to 1.
                    Session["TypeApprInc"] = Session["TypeApprInc"] != null ? Session["TypeApprInc"] : 1;
                    int intTypeApprInc = (int)Session["TypeApprInc"];
                    switch (intTypeApprInc)
                    {
                        case 1:
                            strSQLSelect = "TBLLETTER_MSG";
                            Session["TypeApprInc"] = 2;
                            break;
                        case 2:
                            strSQLSelect = "TBLFUND_RETURN";
                            // Fund returns need their *_ORG columns, the same ones subQuery
                            // selects for that service.
                            strCOLUMN_SELECT = " tbl.AMOUNT_ORG, tbl.SD_NAME_ORG, tbl.RV_NAME_ORG, tbl.SD_ACCNT_ORG, tbl.RV_ACCNT_ORG, ";
                            Session["TypeApprInc"] = 3;
                            break;
                        case 3:
                            strSQLSelect = "TBLPRE_AUTH_DEBITX";
                            Session["TypeApprInc"] = 4;
                            break;
                        case 4:
                            strSQLSelect = "TBLFUND_RETURNX";
                            Session["TypeApprInc"] = 5;
                            break;
                        case 5:
                            strSQLSelect = "TBLLETTER_MSGX";
                            Session["TypeApprInc"] = 1;
                            break;
                        default:
                            Session["TypeApprInc"] = 1;
                            break;
                    }

                    if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                    {
                        strSQLQuery = strSQLQuery + "SELECT TOP " + strAPPR_NUM + " ";
                    }
                    else
                    {
                        strSQLQuery += "SELECT";
                    }

                    // Reuses the joins, date and status filter, cap and sort order of the payment
                    // query, with only the table and extra columns changed.
                    strSQLQuery = strSQLQuery + " 0 AS STT, " + strCOLUMN_SELECT + " tbl.SD_TIME, tbl.E_SIGN, tbl.TRX_FILE_NAME, tbl.MSG_KEY, tbl.TRX_DATE, tbl.MAC, tbl.SERIAL_NO, tbl.TRX_STATUS, tblserv.CAT_ID, tblci.CI_CODE FROM " + strSQLSelect + " tbl ";
                    strSQLQuery = strSQLQuery + SQLQuery + SQLWhere;

                    if (strOrderString != "")
                    {
                        strSQLQuery = strSQLQuery + " ORDER BY " + strOrderString;
                    }
                    objDataSet_Send = objDAL.fcnExecQuery(strSQLQuery);
                    if (objDataSet_Send.Tables[0].Rows.Count > 0)
                    {
                        // Rows are approved straight from the fetched table, without the grid or
                        // the client signing script.
                        subAutoAppr(objDataSet_Send.Tables[0]);
                    }
                }

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.subQuery2AutoAppr", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Truyền vào các tham số file, message_key và số xê ri
        /// thực hiện ký duyệt tự động
        /// </summary>
        /// <param name="tblAppr">Datatable giao dịch có trạng thái chưa ký</param>
        private void subAutoAppr(DataTable tblAppr)
        {

            try
            {
                // Approves each row of tblAppr on the server. The signature checks that
                // fcnINIT_VALID_ESIGN_INFO_GRID does for the grid are done here per row, and the
                // results are reported like in subApprove.
                int iRow = 0;
                ArrayList arrErrorList = new ArrayList();
                CITAD.Web.clsApproveTransaction clsTRX = new CITAD.Web.clsApproveTransaction();

                string strError = "";

                string strMAC = "";
                string strMsg_key = "";
                string strSERIAL_NO = "";
                string strESIGN_MESS = "";

                string strCERT_ID = "";
                string strSign = "";

                string strVALID_ESIGN = "1";


                foreach (DataRow dtRow in tblAppr.Rows)
                {
                    // Every per-row value is reset, so a code or error left by the previous row
                    // cannot carry into this one.
                    strError = "";
                    strMAC = "";
                    strMsg_key = "";
                    strSERIAL_NO = "";
                    strESIGN_MESS = "";

                    strCERT_ID = "";
                    strSign = "";

                    strVALID_ESIGN = "1";



                    iRow = iRow + 1;

                    strMsg_key = dtRow["MSG_KEY"].ToString();
                    strSign = dtRow["E_SIGN"].ToString();
                    strSERIAL_NO = dtRow["SERIAL_NO"].ToString();
                    strMAC = dtRow["MAC"].ToString();

                    if (USE_ESIGN)
                    {
                        // Same layout as in the grid check: the certificate id is 8 characters
                        // from offset 186 of E_SIGN. A shorter value throws, which aborts the
                        // whole pass through the outer catch.
                        strCERT_ID = strSign.Substring(186, 8);
                        //Chạy hàm chuẩn bị trước khi Verify
                        strESIGN_MESS = clsCommon.fcnMakeESIGN_CONTENT(strMsg_key);

                        //==================================================================================================
                        //Kiểm tra chứng thư số đó có trong hệ thống ngân hàng hay không
                        TBLCERT_INFOModule objBLL = new TBLCERT_INFOModule();
                        TBLCERT_INFO objCERT_INFO = new TBLCERT_INFO();
                        objCERT_INFO = objBLL.GetById(strCERT_ID);
                        // These checks do not stop at the first failure, so a later one overwrites
                        // an earlier code. A certificate that fails the MAC check, has a status
                        // other than "00" and an E_SIGN under 200 characters ends with -3. A
                        // certificate passing all three checks keeps "1".
                        if (objCERT_INFO == null)
                        {
                            strVALID_ESIGN = "-1";
                        }
                        else
                        {
                            //==================================================================================================
                            if (!clsCommon.fcnCheck_CERT_MAC(objCERT_INFO.ID))
                            {
                                strVALID_ESIGN = "-2";
                            }
                            //==================================================================================================

                            if (objCERT_INFO.CERT_STATUS != "00")
                            {
                                if (strSign.Length < 200)
                                {
                                    strVALID_ESIGN = "-3";
                                }
                            }
                        }

                        // As in subApprove, both a failure and a success that still returns text
                        // add that text to the error list.
                        if (!clsTRX.fcnApproveINCOME(strMsg_key, strMAC, strSERIAL_NO, Session["gstrLoginID"].ToString(), strVALID_ESIGN, out strError, strESIGN_MESS))
                        {
                            arrErrorList.Add(strError);
                        }
                        else if (strError != "")
                        {
                            arrErrorList.Add(strError);
                        }
                    }
                }

                // The caller passes only a non-empty table, so a completed loop has always counted
                // at least one row.
                if (iRow == 0)
                {
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Error);
                    return;
                }

                if (arrErrorList.Count > 0)
                {
                    MessageBox1.Show(arrErrorList, MessageBoxType.Error);
                }
                else
                {
                    MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {

                clsCommon.fcnWriteLogFile("KiemSoatLenhChuyenDen.frmApprove_TrxIncom.subAutoAppr", ex.Message);
                // The error is logged and rethrown. Timer1_Tick has no catch of its own.
                throw ex;
            }
        }
    }
}
