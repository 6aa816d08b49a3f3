/*
 * Lists incoming letter messages addressed to the current institution, each joined to its reply
 * record when one exists, and lets an authorised user open them or approve the replies in bulk.
 * Page_PreLoad checks menu access, and Page_Load fills the filters on first load and calls
 * subQuery. subQuery builds SQL from the filter controls, fills each row's category and status
 * text, and decides whether the approve menu item is enabled. The approve menu item gathers the
 * checked rows' reply keys, MACs and signature content in parallel lists and passes them to
 * subApprove, which approves each reply through clsApproveTransaction and collects failure
 * messages for display. When the USE_ESIGN setting is on, the eSIGN region registers client
 * signing script on first load and fills each row's hidden signature message after a query;
 * subQuery reruns after every approval attempt.
 */
using System;
using System.Data;
using CITAD.Data;
using CITAD.Common;
using System.Web.UI.WebControls;
using CITAD.Core.Domain;
using NHibernate;
using System.Collections.Generic;

namespace CITAD.Modules.DuyetTraLoiTraSoatDen.Web
{
    public partial class frmTrx_LM_A : System.Web.UI.Page
    {
        /// <summary>
        /// Position of the approve item in Menu1.Items; subQuery and fcnInitESIGN_FUNCTION enable,
        /// disable or retarget the item by this index, so it has to match the menu's item order.
        /// </summary>
        private const int MENUITEM_APPROVE = 1;
        private const int COL_ESIGN_MESSAGE = 6;
        private const int COL_ESIGN_CONTENT = 7;

        /// <summary>
        /// Category IDs compared with SL.CAT_ID when rdbLV or rdbHV is checked; when neither is
        /// checked (rdbAll), subQuery adds no category condition at all.
        /// </summary>
        private string m_strLV_CAT_ID = "1";
        private string m_strHV_CAT_ID = "2";
        /// <summary>
        /// Set from the USE_ESIGN environment control on every request in Page_Load, because
        /// instance fields of a page do not survive a postback.
        /// </summary>
        private bool USE_ESIGN;
        /// <summary>
        /// Runs the raw listing SQL in subQuery; its DataBaseType also decides between SUBSTR and
        /// SUBSTRING and is passed to CitadSortGrid for the ORDER BY text.
        /// </summary>
        clsDAL m_objDAL = new clsDAL();
        /// <summary>
        /// Entity modules for letter messages and their reply records; subQuery uses them once per
        /// listed row to find the reply and its status.
        /// </summary>
        TBLLETTER_MSGModule m_mdl_LM = new TBLLETTER_MSGModule();
        TBLLETTER_MSGXModule m_mdl_LMX = new TBLLETTER_MSGXModule();

        /// <summary>
        /// Detail page opened when one grid row is selected; the chosen key travels to it through
        /// m_objCITADSession rather than the query string.
        /// </summary>
        string _strDetailForm = "frmLM_Approve.aspx";

        /// <summary>
        /// Key list shared with the detail page, created in Page_Load under the module's name, so
        /// handlers that run after Page_Load can rely on it being set.
        /// </summary>
        private CITADSession m_objCITADSession;
        private ISession NHibernateSession
        {
            get
            {
                return CITAD.Data.NHibernateSessionManager.Instance.GetSession();
            }
        }

        private ITransaction stran;

        #region EVENTS

        /// <summary>
        /// Rebuilds per-request state on every request, then on the first request only fills the
        /// filters and loads page 0; postbacks keep the controls' state and reload only through the
        /// menu, paging and sorting handlers.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            m_objCITADSession = new CITAD.Common.CITADSession("DUYET_TRA_LOI_TRA_SOAT_DEN");
            USE_ESIGN = clsCommon.fcnGetENVControl("USE_ESIGN") == "1";
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (!IsPostBack)
            {

                // eSign script and the ESIGN_IS_APPROVE session value are prepared before the
                // first subQuery, because fcnInitESIGN_MESSAGE inside subQuery reads that session
                // value.
                if (USE_ESIGN)
                {
                    fcnInitESIGN_FUNCTION();
                }
                chkRV_Date.Checked = true;
                txtRV_Date.ReadOnly = false;

                // The default received date is the institution's business date from
                // Application["gstrCI_Date"], written as dd/MM/yyyy because subQuery later slices
                // this text by character position.
                txtRV_Date.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                subLoadTrxStatus();
                subQuery(0);
            }
            // Focus returns to the serial number box after every request, including postbacks.
            txtSerial_No.Focus();
        }

        /// <summary>
        /// Access gate: the user's menu access list must contain function ID 47, otherwise the
        /// request is redirected to the default page before Page_Load runs.
        /// </summary>
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                Int64 lngFuncID = 47;
                // Commas are added at both ends so only a whole entry matches; for access "147,48"
                // the text becomes ",147,48," which does not contain ",47,", so the user is
                // redirected.
                string strMenuArray = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (strMenuArray.Contains("," + lngFuncID + ",") == false)
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (System.Exception)
            {
                // Any exception while checking, for example a missing login ID in session, also
                // ends at the default page.
                Response.Redirect("~/Default.aspx");
            }
        }

        /// <summary>
        /// Dispatches on the clicked menu item's Value; values with no case here do nothing.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "tsbClose":
                    Response.Redirect("~/Default.aspx");
                    break;

                case "mnuApprove":
                    System.Collections.ArrayList arrMsgKey = new System.Collections.ArrayList();
                    System.Collections.ArrayList arrOldMac = new System.Collections.ArrayList();
                    System.Collections.ArrayList arrESIGN = new System.Collections.ArrayList();

                    // Checked rows are read from the checkbox in each rendered row, so only rows
                    // on the current grid page can be approved in one click.
                    foreach (GridViewRow gr in dgvTrxList.Rows)
                    {
                        if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)gr.FindControl("chkOne")).Checked)
                        {
                            // The three lists are filled together for each checked row, so index i
                            // in arrMsgKey, arrOldMac and arrESIGN always refers to the same row;
                            // the grid's data keys must include MSG_KEYX and MACX.
                            arrMsgKey.Add(dgvTrxList.DataKeys[gr.RowIndex]["MSG_KEYX"].ToString());
                            arrOldMac.Add(dgvTrxList.DataKeys[gr.RowIndex]["MACX"].ToString());
                            // Signature content is whatever client script wrote into the row's
                            // hidden field before postback; it is passed on unchanged here.
                            string strESIGN_CONTENT = ((HiddenField)gr.FindControl("hidESIGN_CONTENT")).Value;
                            arrESIGN.Add(strESIGN_CONTENT);
                        }
                    }
                    if (arrMsgKey.Count > 0)
                    {
                        System.Collections.ArrayList listRelation_No;
                        // listRelation_No comes back holding one message per failed reply, or a
                        // single general message if an exception stopped the batch.
                        subApprove(arrMsgKey, arrOldMac, arrESIGN, out listRelation_No);
                        // Any failure shows MORG40 with the list of messages; only a batch with no
                        // failures shows MORG41.
                        if (listRelation_No.Count > 0)
                        {
                            MessageBox1.Show("MORG40: " + clsCommon.fcnGetMessage("MORG40"), listRelation_No);
                        }
                        else
                        {
                            MessageBox1.Show("MORG41: " + clsCommon.fcnGetMessage("MORG41"), MessageBoxType.Info);
                        }

                    }
                    else
                    {
                        MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);
                    }
                    // The list is always reloaded from page 0 after an approval attempt so changed
                    // statuses and MACs are shown and the approve item state is recalculated.
                    subQuery(0);
                    break;
                case "tsbOpen":
                    subOpen();
                    break;

                case "tsbQuery":
                    subQuery(0);
                    break;

            }
        }

        /// <summary>
        /// Paging re-runs the whole query and rebinds at the new page index instead of relying on a
        /// stored data source.
        /// </summary>
        protected void dgvTrxList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            subQuery(e.NewPageIndex);
        }

        /// <summary>
        /// Turning the date filter on restores the business date; turning it off clears the text,
        /// which makes subQuery skip the date condition.
        /// </summary>
        protected void chkRV_Date_CheckedChanged(object sender, EventArgs e)
        {
            if (chkRV_Date.Checked == true)
            {
                txtRV_Date.ReadOnly = false;
                CalendarExtender1.Enabled = true;
                MaskedEditExtender1.Enabled = true;
                txtRV_Date.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
            }
            else
            {
                txtRV_Date.Text = "";
                txtRV_Date.ReadOnly = true;
                CalendarExtender1.Enabled = false;
                MaskedEditExtender1.Enabled = false;
            }
        }

        #endregion

        #region SUBS

        /// <summary>
        /// Per-row rendering: numbers the row, adds hover script hooks and exposes MSG_KEY as an
        /// HTML attribute for client script.
        /// </summary>
        protected void dgvTrxList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    int iNo = e.Row.RowIndex + 1;
                    // Cell 1 gets the row's position within the current page, so numbering starts
                    // from 1 again on every page and overrides the No value set in subQuery.
                    e.Row.Cells[1].Text = iNo.ToString();
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                    e.Row.Attributes.Add("MSG_KEY", System.Web.UI.DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString());
                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Opening one row replaces the shared key list with just that row's MSG_KEY before moving
        /// to the detail page.
        /// </summary>
        protected void dgvTrxList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                m_objCITADSession.Clear();
                m_objCITADSession.Add(dgvTrxList.SelectedDataKey["MSG_KEY"].ToString());
                // endResponse is false so Redirect does not raise ThreadAbortException, which the
                // catch below would otherwise log and report.
                Response.Redirect(_strDetailForm, false);
            }
            catch (System.Exception ex)
            {
                clsCommon.fcnWriteLogFile("DuyetTraLoiTraSoatDen.frmLM_Approve.dgvTrxList_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }
        }

        /// <summary>
        /// Applies the culture stored in session to the request thread before controls load, so
        /// messages and formats follow the user's language; without a stored language the defaults
        /// are kept.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string culture = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(culture);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception objE)
            {
                throw objE;
            }
        }

        /// <summary>
        /// Builds and runs the listing query from the filter controls, completes each row's display
        /// columns, then binds the requested page and sets the menu items' enabled state.
        /// </summary>
        private void subQuery(int intPageIndex)
        {
            try
            {
                string strCI_ID = Application["gstrCI_ID"].ToString();
                string strSQL = "";
                string strWhere = "";
                string strSUBSTRING = "SUBSTRING";
                DataSet objActSet = new DataSet();
                // Oracle has SUBSTR instead of SUBSTRING; both take a 1-based start position and a
                // length, so the same arguments work for either database.
                if (m_objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    strSUBSTRING = "SUBSTR";
                }
                else
                {
                    strSUBSTRING = "SUBSTRING";
                }
                // No, LOAIGIAODICH and TINHTRANG are placeholder columns so the DataTable has
                // them; the loop below overwrites them for every row.
                strSQL = "SELECT 1 AS No, ";
                strSQL += "LM.MSG_KEY, ";
                strSQL += "LM.TRX_STATUS, ";
                strSQL += "LM.SERIAL_NO, ";
                strSQL += "'' AS LOAIGIAODICH, ";
                strSQL += "'' AS TINHTRANG, ";
                strSQL += "LM.O_CI_ID, ";
                strSQL += "SL.SERV_CODE, ";
                strSQL += "SL.CAT_ID, ";
                strSQL += "TBLCI_LIST.CI_CODE AS O_CI_CODE, ";
                strSQL += "SL.CAT_ID, ";
                strSQL += "LM.MAC ,";
                strSQL += "LMX.MSG_KEY AS MSG_KEYX, ";
                strSQL += "LMX.MAC AS MACX   ";
                strSQL += "FROM  TBLLETTER_MSG LM ";
                strSQL += "INNER JOIN TBLSERVICE_LIST SL ON LM.TRX_TYPE = SL.TRX_TYPE ";
                strSQL += "INNER JOIN TBLCI_LIST  ON LM.O_CI_ID = TBLCI_LIST.CI_ID ";
                // Left join keeps letters that have no reply yet; the reply is matched on serial
                // number, transaction date, originating institution and transaction type together.
                strSQL += "LEFT OUTER JOIN TBLLETTER_MSGX LMX ON LM.SERIAL_NO = LMX.LET_SERIAL_NO ";
                strSQL += "   AND LM.TRX_DATE = LMX.LET_TRX_DATE ";
                strSQL += "   AND LM.O_CI_ID = LMX.LET_O_CI_ID ";
                strSQL += "   AND LM.TRX_TYPE = LMX.LET_TRX_TYPE ";
                // Only messages whose key starts with LM or HM and whose receiving institution is
                // the current one are listed.
                strSQL += " WHERE (" + strSUBSTRING + "(LM.MSG_KEY,1,2) = 'LM' OR " + strSUBSTRING + "(LM.MSG_KEY,1,2) = 'HM') AND LM.R_CI_ID = '" + strCI_ID + "' ";

                // The returned text is a comma-separated, quoted list ready to put inside IN
                // (...); when the user has no matching access it is '' so the list shows nothing.
                string strTrxType = fcnGetTrx_TypeIsAccess();

                strWhere = " AND SL.TRX_TYPE IN (" + strTrxType + ")";
                // rdbAll adds nothing here, so all categories allowed by the transaction-type
                // filter are listed.
                if (rdbLV.Checked == true)
                {
                    strWhere = strWhere + " AND SL.CAT_ID =  '" + m_strLV_CAT_ID + "'";
                }
                else if (rdbHV.Checked == true)
                {
                    strWhere = strWhere + " AND SL.CAT_ID =  '" + m_strHV_CAT_ID + "'";
                }

                string strTemp = "";
                // Status filter: codes 0 and 1 test the sixth TRX_STATUS character together with a
                // PROCESS value; 10, 11 and 12 test PROCESS alone; 9 also needs the reply's
                // PROCESS; 15 has no case, so only the other filters apply.
                switch (cboTrxStatus.SelectedItem.Value.ToString())
                {
                    case "0":
                        strTemp = " AND " + strSUBSTRING + "(LM.TRX_STATUS,6,1)='0' AND LM.PROCESS = '8' ";
                        break;
                    case "1":
                        strTemp = " AND " + strSUBSTRING + "(LM.TRX_STATUS,6,1)='1' AND LM.PROCESS = '7' ";
                        break;
                    case "10":
                        strTemp = " AND LM.PROCESS = 10 ";
                        break;
                    case "11":
                        strTemp = " AND LM.PROCESS = 11 ";
                        break;
                    case "12":
                        strTemp = " AND LM.PROCESS = 12 ";
                        break;
                    case "9":
                        strTemp = " AND LM.PROCESS = 11 AND LMX.PROCESS = 9 ";
                        break;
                }
                strWhere = strWhere + strTemp;

                // Serial number and bank code are matched exactly after trimming, with single
                // quotes doubled.
                if (txtSerial_No.Text.Trim() != "")
                {
                    strWhere = strWhere + " AND LM.SERIAL_NO = '" + txtSerial_No.Text.Trim().Replace("'", "''") + "' ";
                }
                if (txtBankB.Text.Trim().ToUpper() != "")
                {
                    strWhere = strWhere + " AND TBLCI_LIST.CI_CODE = '" + txtBankB.Text.Trim().Replace("'", "''") + "' ";
                }

                string strMX_REMITTANCE_DATE = "";
                if (chkRV_Date.Checked == true && txtRV_Date.Text.Trim() != "")
                {
                    string strX = txtRV_Date.Text.Trim();
                    // Turns dd/MM/yyyy into yyyyMMdd by position: characters 6-9 give the year,
                    // 3-4 the month and 0-1 the day; text shorter than ten characters throws and
                    // ends up in the catch.
                    strMX_REMITTANCE_DATE = strX.Substring(6, 4) + strX.Substring(3, 2) + strX.Substring(0, 2);
                    // The condition is on the reply's TRX_DATE, so with the date filter on,
                    // letters without a reply row are left out.
                    strWhere = strWhere + " AND LMX.TRX_DATE = '" + strMX_REMITTANCE_DATE.Replace("'", "''") + "' ";
                }

                strSQL += strWhere;
                //Sorting for grid view
                string strOrderBy = CitadSortGrid.OrderString(m_objDAL.DataBaseType, this.ViewState);
                if (strOrderBy != "")
                {
                    strSQL = strSQL + " ORDER BY " + strOrderBy;
                }
                objActSet = m_objDAL.fcnExecQuery(strSQL);

                int iNumber = 1;
                // Each row triggers its own entity load and reply lookup, so the cost grows with
                // the number of rows returned, not with the page size.
                foreach (DataRow dr in objActSet.Tables[0].Rows)
                {
                    dr["LOAIGIAODICH"] = clsCommon.fcnGetCATEGORISE(Convert.ToInt64(dr["CAT_ID"].ToString()));
                    string strMSG_KEY = dr["MSG_KEY"].ToString();
                    // The reply is looked up again through the entity module on the same four
                    // matching fields as the SQL join.
                    TBLLETTER_MSG objLM = m_mdl_LM.GetById(strMSG_KEY);
                    string strQueryString = "FROM TBLLETTER_MSGX WHERE ";
                    strQueryString = strQueryString + " LET_SERIAL_NO ='" + fcnQuoteLiteral(objLM.SERIAL_NO) + "'";
                    strQueryString += " AND LET_O_CI_ID ='" + fcnQuoteLiteral(objLM.O_CI_ID) + "'";
                    strQueryString += " AND LET_TRX_DATE ='" + fcnQuoteLiteral(objLM.TRX_DATE) + "'";
                    strQueryString += " AND LET_TRX_TYPE ='" + fcnQuoteLiteral(objLM.TRX_TYPE) + "'";
                    List<TBLLETTER_MSGX> lstLMX = m_mdl_LMX.GetByQueryString(strQueryString);
                    // Status text comes from the reply when one exists, otherwise from the letter
                    // itself; with several replies only the first returned is used.
                    if (lstLMX.Count > 0)
                    {
                        dr["TINHTRANG"] = clsCommon.fcnGetStatus_S_Trx(lstLMX[0].ID, "TBLLETTER_MSGX");
                    }
                    else
                    {
                        dr["TINHTRANG"] = clsCommon.fcnGetStatus_S_Trx(objLM.ID, "TBLLETTER_MSG");
                    }
                    // Sequential numbering across the whole result, set after any ORDER BY has
                    // been applied.
                    dr["No"] = iNumber;
                    iNumber++;
                }
                // Page size comes from the GRID_SIZE environment setting and falls back to 10 when
                // empty; a non-numeric value makes int.Parse throw.
                string strGridSizeFromDatabase = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (strGridSizeFromDatabase == "")
                {
                    dgvTrxList.PageSize = 10;
                }
                else
                {
                    dgvTrxList.PageSize = int.Parse(strGridSizeFromDatabase);
                }
                if (objActSet.Tables[0].Rows.Count > 0)
                {
                    dgvTrxList.DataSource = objActSet.Tables[0];
                    dgvTrxList.PageIndex = intPageIndex;
                    dgvTrxList.DataBind();
                    lblCount.Visible = true;
                    lblTongSo.Visible = true;
                    lblCount.Text = objActSet.Tables[0].Rows.Count.ToString();
                    bool appr_multi = false;
                    if (clsCommon.fcnGetENVControl("APPROVE_MULTI_TRX") == "1")
                    {
                        appr_multi = true;
                    }
                    // Bulk approve is offered only when listing status 10 and APPROVE_MULTI_TRX is
                    // "1"; with eSign on, fcnInitESIGN_MESSAGE can still disable it for a
                    // non-approving user.
                    if (cboTrxStatus.SelectedItem.Value.ToString() == "10" && appr_multi != false)
                    {
                        Menu1.Items[MENUITEM_APPROVE].Enabled = true;
                        if (USE_ESIGN)
                        {
                            fcnInitESIGN_MESSAGE();
                        }
                    }
                    else
                    {
                        Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                    }
                    // Menu1.Items[2] is enabled whenever rows are shown and disabled when the
                    // result is empty.
                    Menu1.Items[2].Enabled = true;
                }
                else
                {
                    // An empty result hides the count and binds null so old rows disappear.
                    lblCount.Visible = false;
                    lblTongSo.Visible = false;
                    dgvTrxList.DataSource = null;
                    dgvTrxList.DataBind();
                    Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                    Menu1.Items[2].Enabled = false;

                }
            }
            catch (System.Exception ex)
            {
                clsCommon.fcnWriteLogFile("DuyetTraLoiTraSoatDen.fcnGetObjLMX", ex.Message);
                // The original exception is replaced by a new one carrying only its message, so
                // the stack trace is not passed up.
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Doubles single quotes so a value fits inside a quoted literal, e.g. a'b becomes a''b; a
        /// null value becomes an empty string through Convert.ToString.
        /// </summary>
        private static string fcnQuoteLiteral(object value)
        {
            return Convert.ToString(value).Replace("'", "''");
        }

        /// <summary>
        /// Turns the transaction types the user may access for this menu into the service IDs of
        /// the matching letter services, returned as a quoted, comma-separated list.
        /// </summary>
        private string fcnGetTrx_TypeIsAccess()
        {
            string strTrx_StatusAccess = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.DuyetTraLoiTraSoatDen);
            if (strTrx_StatusAccess == null || strTrx_StatusAccess == "")
            {
                // Returning '' instead of an empty string keeps the caller's IN ('') clause valid
                // while matching no real type.
                return "''";
            }
            TBLSERVICE_LISTModule objTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
            List<TBLSERVICE_LIST> lstTBLSERVICE_LIST = objTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE TRX_TYPE IN (" + strTrx_StatusAccess + ")");
            string strListMT = "";
            foreach (TBLSERVICE_LIST objTBLSERVICE_LIST1 in lstTBLSERVICE_LIST)
            {
                if (strListMT == "")
                {
                    // Each accessible service contributes the upper-cased first letter of its
                    // SERV_CODE plus M; for codes starting with l and L both give 'LM', and the
                    // IndexOf check below keeps it once.
                    strListMT = "'" + objTBLSERVICE_LIST1.SERV_CODE.Substring(0, 1).ToUpper() + "M'";
                }
                else
                {
                    string strValueTemp = "'" + objTBLSERVICE_LIST1.SERV_CODE.Substring(0, 1).ToUpper() + "M'";
                    if (strListMT.IndexOf(strValueTemp) < 0)
                    {
                        strListMT += "," + strValueTemp;
                    }
                }
            }
            // If no service was found for the accessible types there is nothing to look up, so the
            // same empty-list value is returned.
            if (strListMT == "")
            {
                return "''";
            }
            lstTBLSERVICE_LIST = null;
            // Second lookup: all services whose SERV_CODE is one of the derived codes, e.g.
            // 'LM','HM'.
            lstTBLSERVICE_LIST = objTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE IN(" + strListMT + ")");
            string strResult = "";
            foreach (TBLSERVICE_LIST objTBLSERVICE_LIST1 in lstTBLSERVICE_LIST)
            {
                strResult += ",'" + objTBLSERVICE_LIST1.ID + "'";
            }
            if (strResult != "")
            {
                // Each ID was added with a leading comma, so the first character is cut off:
                // ",'a','b'" becomes "'a','b'".
                return strResult.Substring(1);
            }
            else
            {
                return "''";
            }
        }

        private void subApprove()
        {
            try
            {
                int iCheckedRow = 0;
                foreach (GridViewRow gr in dgvTrxList.Rows)
                {
                    if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)gr.FindControl("chkOne")).Checked)
                    {
                        iCheckedRow += 1;
                    }
                }
                if (iCheckedRow == 0)
                {
                    MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
                    return;
                }
                int iCountForError = 0;
                foreach (GridViewRow gr2 in dgvTrxList.Rows)
                {
                    if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)gr2.FindControl("chkOne")).Checked)
                    {
                        try
                        {

                            string strMSG_KEY = dgvTrxList.DataKeys[gr2.RowIndex]["MSG_KEY"].ToString();
                            m_mdl_LM.BeginTransaction();
                            CITAD.Core.Domain.TBLLETTER_MSG objLM = new CITAD.Core.Domain.TBLLETTER_MSG();
                            objLM = m_mdl_LM.GetById(strMSG_KEY, true);
                            if (objLM == null)
                            {
                                return;
                            }
                            else
                            {
                                CITAD.Core.Domain.TBLLETTER_MSGX objLMX = new CITAD.Core.Domain.TBLLETTER_MSGX();
                                if (objLM.MAC.ToString() == dgvTrxList.DataKeys[gr2.RowIndex]["MAC"].ToString())
                                {
                                    string strSQL = "FROM TBLLETTER_MSGX WHERE ";
                                    strSQL = strSQL + " LET_SERIAL_NO ='" + fcnQuoteLiteral(objLM.SERIAL_NO) + "'";
                                    strSQL += " AND LET_O_CI_ID ='" + fcnQuoteLiteral(objLM.O_CI_ID) + "'";
                                    strSQL += " AND LET_TRX_DATE ='" + fcnQuoteLiteral(objLM.TRX_DATE) + "'";
                                    strSQL += " AND LET_TRX_TYPE ='" + fcnQuoteLiteral(objLM.TRX_TYPE) + "'";
                                    List<CITAD.Core.Domain.TBLLETTER_MSGX> lstLMX = m_mdl_LMX.GetByQueryString(strSQL);
                                    if (lstLMX.Count > 0)
                                    {
                                        objLMX = lstLMX[0];
                                        bool IsOk = clsCommon.fcnCheckMAC(
                                            objLMX.ID,
                                            objLMX.TRX_STATUS,
                                            (int)objLMX.PROCESS.Value,
                                            objLMX.MAC,
                                            objLMX.APPR_IN_ID,
                                            objLMX.APPR_IN_TIME);
                                        if (IsOk == false)
                                        {
                                            MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Warning);
                                            return;
                                        }

                                        if (clsCommon.fcnIsApproval(objLMX.TRX_STATUS) == false)
                                        {
                                            return;
                                        }
                                        objLMX.PROCESS = 5;
                                        string strTrxStatus = objLMX.TRX_STATUS;
                                        strTrxStatus = strTrxStatus.Substring(0, 3) + "1" + strTrxStatus.Substring(4, 11);
                                        objLMX.TRX_STATUS = strTrxStatus;
                                        objLMX.E_SIGN = ((HiddenField)gr2.FindControl("hidESIGN_CONTENT")).Value;
                                        objLMX.APPR_ID = Session["gstrLoginID"].ToString();
                                        objLMX.APPR_TIME = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                                        m_mdl_LMX.SaveOrUpdate(objLMX);
                                        m_mdl_LMX.Flush();
                                        string strMAC = clsCommon.fcnMakeMessage((objLMX.ID));
                                        objLMX.MAC = clsCommon.fcnCreateMAC(strMAC, objLMX.TRX_STATUS, (int)objLMX.PROCESS.Value, objLMX.APPR_ID, objLMX.APPR_TIME);

                                        m_mdl_LMX.SaveOrUpdate(objLMX);

                                        objLM.PROCESS = 11;
                                        m_mdl_LM.SaveOrUpdate(objLM);
                                        m_mdl_LM.Flush();
                                        string strMAC_LM = clsCommon.fcnMakeMessage((objLM.ID));
                                        objLM.MAC = clsCommon.fcnCreateMAC(strMAC_LM, objLM.TRX_STATUS, (int)objLM.PROCESS.Value, objLM.APPR_IN_ID, objLM.APPR_IN_TIME);
                                        m_mdl_LM.SaveOrUpdate(objLM);

                                        string strDate = Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss");
                                        string strMessage = clsCommon.fcnMakeMessage(objLMX.ID);
                                        clsCommon.fcnPutMessageToQueue("TBLLETTER_MSGX", objLMX.ID,
                                           strMessage, strDate, objLMX.R_CI_ID.Value);
                                        clsCommon.fcnAudit(objLMX.ID, long.Parse(Application["gstrCI_ID"].ToString()), Session["gstrLoginID"].ToString(), 4, Application["gstrCI_Date"].ToString(), objLMX.TRX_STATUS, objLMX.MAC, strMAC, objLMX.MSG_REASON, "", (long)objLMX.PROCESS, objLMX.SERIAL_NO, objLMX.TRX_DATE, objLMX.TRX_TYPE);
                                        m_mdl_LM.Commit();
                                        iCountForError += 1;
                                    }
                                    else
                                    {
                                        return;
                                    }
                                }
                                else
                                {
                                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Warning);
                                }
                            }
                        }
                        catch
                        {
                            m_mdl_LM.Rollback();
                        }
                    }
                }
                if (iCountForError > 0)
                {
                    MessageBox1.Show("MORG121: " + clsCommon.fcnGetMessage("MORG121"), MessageBoxType.Warning);
                    subQuery(0);
                }
            }
            catch (System.Exception ex)
            {
                if (m_mdl_LMX.HaveTransaction() == true)
                {
                    m_mdl_LMX.Rollback();
                }
                clsCommon.fcnWriteLogFile("DuyetTraLoiTraSoatDen.subApprove", ex.Message);
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Approves the replies one key at a time through clsApproveTransaction and collects the
        /// message of every failed key in listRelation_No; a key's failure does not stop the
        /// following ones.
        /// </summary>
        private void subApprove(System.Collections.ArrayList arrMsgKey, System.Collections.ArrayList arrOldMac, System.Collections.ArrayList arrESIGN, out System.Collections.ArrayList listRelation_No)
        {
            listRelation_No = new System.Collections.ArrayList();
            try
            {
                string strUserCert = "";
                if (USE_ESIGN)
                {
                    // With eSign on, the user's certificate ID is looked up once and appended to
                    // every signature content in the loop.
                    strUserCert = clsCommon.fcnGetUSER_CERT(Session["gstrLoginID"].ToString(), Application["gstrCI_ID"].ToString()).ID;
                }
                CITAD.Web.clsApproveTransaction objApprove = new CITAD.Web.clsApproveTransaction();
                string strMessage = "";
                for (int i = 0; i < arrMsgKey.Count; i++)
                {
                    string strESIGN_CONTENT = arrESIGN[i].ToString();
                    // Signature content sent for approval is the client-side content, then the
                    // business date, the current time as HHmmss and the certificate ID (empty when
                    // eSign is off).
                    strESIGN_CONTENT += Application["gstrCI_Date"].ToString() + DateTime.Now.ToString("HHmmss") + strUserCert;
                    // Each key is checked against the MAC read when the list was shown, so a reply
                    // changed since then is refused and its message is added to the list.
                    if (objApprove.fcnApproveLetterMsgX(arrMsgKey[i].ToString(), arrOldMac[i].ToString(), (string)Session["gstrLoginID"], (string)Application["gstrCI_Date"], strESIGN_CONTENT, out strMessage) == false)
                    {
                        listRelation_No.Add(strMessage);
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Exceptions are logged and reported in listRelation_No, so the caller shows the
                // failure message when part of the batch was never approved.
                clsCommon.fcnWriteLogFile("DuyetTraLoiTraSoatDen.subApprove", ex.Message);
                listRelation_No.Add(clsCommon.fcnGetMessage("MORG42"));
            }
        }

        /// <summary>
        /// Stores the MSG_KEY of every checked row in the shared session list and opens the detail
        /// page, which receives them all at once.
        /// </summary>
        private void subOpen()
        {
            try
            {
                m_objCITADSession.Clear();
                int iCheckedRow = 0;
                foreach (GridViewRow gr in dgvTrxList.Rows)
                {
                    if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)gr.FindControl("chkOne")).Checked)
                    {
                        iCheckedRow += 1;
                        m_objCITADSession.Add(dgvTrxList.DataKeys[gr.RowIndex]["MSG_KEY"].ToString());
                    }
                }
                // With no checked row the user gets MORG114 and stays on the page.
                if (iCheckedRow > 0)
                {
                    Response.Redirect("~/Modules/DuyetTraLoiTraSoatDen/frmLM_Approve.aspx", false);
                }
                else
                {
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);
                }
            }
            catch (System.Exception ex)
            {
                clsCommon.fcnWriteLogFile("DuyetTraLoiTraSoatDen.subOpen", ex.Message);
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Status codes used by subQuery's filter switch; the display text comes from message
        /// resources.
        /// </summary>
        private void subLoadTrxStatus()
        {
            cboTrxStatus.Items.Clear();
            cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG11"), "0"));
            cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG12"), "1"));
            cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "10"));
            cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "11"));
            cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "12"));
            cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG14"), "9"));
            cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));
            // 10 is selected by default, which is the only status for which subQuery can enable
            // bulk approve.
            cboTrxStatus.SelectedValue = "10";
        }

        /// <summary>
        /// Approves one reply record inside its own transaction: validates it, marks it approved,
        /// recomputes its MAC, updates the linked letter, queues the outgoing message and writes an
        /// audit entry; any failed check or exception rolls back and returns false with a message.
        /// </summary>
        public bool fcnApproveLetterMsgX(string strKEY, string strOldMac, string strApp_ID, string strCI_Date, string strESIGN, out string strMessage)
        {
            strMessage = "";
            TBLLETTER_MSGXModule objThread = new TBLLETTER_MSGXModule();
            TBLLETTER_MSGX objTaiChinhGianTiepX;
            try
            {
                objThread.BeginTransaction();
                objTaiChinhGianTiepX = new TBLLETTER_MSGX();
                // A missing record rolls back and returns false with Trxmsg100.
                objTaiChinhGianTiepX = objThread.GetById(strKEY, true);
                if (objTaiChinhGianTiepX == null)
                {
                    strMessage = clsCommon.fcnGetMessage("Trxmsg100");
                    if (objThread.HaveTransaction() == true)
                    {
                        objThread.Rollback();
                    }
                    return false;
                }

                // The stored MAC has to equal the one read when the list was displayed; any change
                // since then makes the approval fail with Trxmsg4.
                if (objTaiChinhGianTiepX.MAC != strOldMac)
                {
                    strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                    if (objThread.HaveTransaction() == true)
                    {
                        objThread.Rollback();
                    }
                    return false;
                }
                // fcnCheckMAC checks the stored MAC against the record's ID, status, process and
                // inbound approver fields, and fcnIsApproval then checks the status allows
                // approval; failing either rolls back with Trxmsg4.
                bool IsOk = clsCommon.fcnCheckMAC(
                    objTaiChinhGianTiepX.ID,
                    objTaiChinhGianTiepX.TRX_STATUS,
                    (int)objTaiChinhGianTiepX.PROCESS.Value,
                    objTaiChinhGianTiepX.MAC,
                    objTaiChinhGianTiepX.APPR_IN_ID,
                    objTaiChinhGianTiepX.APPR_IN_TIME);
                if (IsOk == true)
                {
                    if (clsCommon.fcnIsApproval(objTaiChinhGianTiepX.TRX_STATUS) == false)
                    {
                        strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                        if (objThread.HaveTransaction() == true)
                        {
                            objThread.Rollback();
                        }
                        return false;
                    }
                }
                else
                {
                    strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                    if (objThread.HaveTransaction() == true)
                    {
                        objThread.Rollback();
                    }
                    return false;
                }

                // Approval sets PROCESS to 5 and stores the approver ID and a timestamp of
                // business date plus current time as HHmmss.
                objTaiChinhGianTiepX.PROCESS = 5;
                string strTRX_STATUS = objTaiChinhGianTiepX.TRX_STATUS;
                // Replaces the fourth status character with 1 and keeps the next eleven
                // characters, so the result is fifteen characters long, e.g. 000000000000000
                // becomes 000100000000000; a shorter status throws and the catch rolls back.
                strTRX_STATUS = strTRX_STATUS.Substring(0, 3) + "1" + strTRX_STATUS.Substring(4, 11);
                objTaiChinhGianTiepX.TRX_STATUS = strTRX_STATUS;
                // A null signature leaves the existing E_SIGN as it was.
                if (strESIGN != null)
                {
                    objTaiChinhGianTiepX.E_SIGN = strESIGN;
                }
                objTaiChinhGianTiepX.APPR_ID = strApp_ID;
                objTaiChinhGianTiepX.APPR_TIME = strCI_Date + DateTime.Now.ToString("HHmmss");
                objThread.Update(objTaiChinhGianTiepX);
                // Flush writes the pending changes to the database before fcnMakeMessage is
                // called, which is given only the record's ID.
                objThread.Flush();
                string strMessage1 = clsCommon.fcnMakeMessage(objTaiChinhGianTiepX.ID);
                // The new MAC covers the updated status and process but the inbound approver
                // fields APPR_IN_ID and APPR_IN_TIME, not the APPR_ID set above.
                string strMAC = clsCommon.fcnCreateMAC(strMessage1, objTaiChinhGianTiepX.TRX_STATUS, (int)objTaiChinhGianTiepX.PROCESS.Value, objTaiChinhGianTiepX.APPR_IN_ID, objTaiChinhGianTiepX.APPR_IN_TIME);
                objTaiChinhGianTiepX.MAC = strMAC;

                objTaiChinhGianTiepX = objThread.Update(objTaiChinhGianTiepX);

                TBLLETTER_MSG objLM = new TBLLETTER_MSG();
                TBLLETTER_MSGModule objLMModule = new TBLLETTER_MSGModule();
                // The parent letter is found on the same four fields that link letters and replies
                // in the listing query.
                string strQueryString = "FROM TBLLETTER_MSG WHERE ";
                strQueryString = strQueryString + " SERIAL_NO ='" + fcnQuoteLiteral(objTaiChinhGianTiepX.SERIAL_NO) + "'";
                strQueryString += " AND O_CI_ID ='" + fcnQuoteLiteral(objTaiChinhGianTiepX.O_CI_ID) + "'";
                strQueryString += " AND TRX_DATE ='" + fcnQuoteLiteral(objTaiChinhGianTiepX.TRX_DATE) + "'";
                strQueryString += " AND TRX_TYPE ='" + fcnQuoteLiteral(objTaiChinhGianTiepX.TRX_TYPE) + "'";
                List<TBLLETTER_MSG> lstLM = objLMModule.GetByQueryString(strQueryString);
                if (lstLM.Count > 0)
                {
                    objLM = lstLM[0];
                    // The parent letter moves to PROCESS 11 and gets a new MAC in the same way; if
                    // no parent is found the reply is still approved.
                    objLM.PROCESS = 11;
                    objLMModule.Update(objLM);
                    objLMModule.Flush();
                    string strMessageLM = clsCommon.fcnMakeMessage(objLM.ID);
                    string strMACLM = clsCommon.fcnCreateMAC(strMessageLM, objLM.TRX_STATUS, (int)objLM.PROCESS.Value, objLM.APPR_IN_ID, objLM.APPR_IN_TIME);
                    objLM.MAC = strMACLM;

                    objLM = objLMModule.Update(objLM);
                }
                // The reply's message is rebuilt after both updates and queued towards its
                // receiving institution with a business-date timestamp.
                string strMessage3 = clsCommon.fcnMakeMessage(objTaiChinhGianTiepX.ID);
                clsCommon.CreateE_Sign(strMessage3);
                string strDate = strCI_Date + DateTime.Now.ToString("HHmmss");
                clsCommon.fcnPutMessageToQueue("TBLLETTER_MSGX", objTaiChinhGianTiepX.ID,
                                               strMessage3, strDate, objTaiChinhGianTiepX.R_CI_ID.Value);

                // Audit row for the approval, recorded against the reply's originating
                // institution.
                clsCommon.fcnAudit(objTaiChinhGianTiepX.ID, objTaiChinhGianTiepX.O_CI_ID.Value, strApp_ID, long.Parse("4"), strCI_Date, objTaiChinhGianTiepX.TRX_STATUS, objTaiChinhGianTiepX.MAC, strMessage3, objTaiChinhGianTiepX.MSG_REASON, "F"
                    , (long)objTaiChinhGianTiepX.PROCESS, objTaiChinhGianTiepX.SERIAL_NO, objTaiChinhGianTiepX.TRX_DATE, objTaiChinhGianTiepX.TRX_TYPE);
                // Commit only after the queue and audit calls, so an exception in either rolls
                // back both record updates.
                objThread.Commit();
                return true;
            }
            catch (System.Exception)
            {
                // Any exception is reported with the same Trxmsg4 message as a MAC mismatch.
                strMessage = clsCommon.fcnGetMessage("Trxmsg4");
                if (objThread.HaveTransaction() == true)
                {
                    objThread.Rollback();
                }
                return false;
            }
        }

        #endregion

        #region eSIGN
        /// <summary>
        /// Fills each row's hidden signature message from its reply key so client script can sign
        /// it; a user who is not an eSign approver gets the approve item disabled instead.
        /// </summary>
        private void fcnInitESIGN_MESSAGE()
        {
            // Session["ESIGN_IS_APPROVE"] is set by fcnInitESIGN_FUNCTION on first load; it is
            // read here as text, so the stored integer 1 compares equal to "1".
            if (Session["ESIGN_IS_APPROVE"].ToString() != "1") //khong phai kiem soat
            {
                Menu1.Items[MENUITEM_APPROVE].Enabled = false;
                return;
            }
            foreach (GridViewRow gr in dgvTrxList.Rows)
            {
                if (gr.RowType == DataControlRowType.DataRow)
                {
                    string strMSG_KEYX = dgvTrxList.DataKeys[gr.RowIndex]["MSG_KEYX"].ToString();
                    ((HiddenField)gr.FindControl("hidESIGN_MESSAGE")).Value = clsCommon.fcnMakeESIGN_CONTENT(strMSG_KEYX);
                }
            }
        }
        /// <summary>
        /// Runs on first load with eSign on: finds whether the user may approve with eSign, reports
        /// the reason when not, and for an approver registers the signing object and the script
        /// that signs the checked rows.
        /// </summary>
        private void fcnInitESIGN_FUNCTION()
        {
            string strLoginID = (string)Session["gstrLoginID"];
            string strCI_ID = (string)Application["gstrCI_ID"];
            string strCI_Date = (string)Application["gstrCI_Date"];
            // The eSign check result is cached in session, so fcnIsApprove_ESIGN runs once per
            // session rather than on every visit to the page.
            if (Session["ESIGN_IS_APPROVE"] == null)
            {
                int intResult = CITAD.Common.clsCommon.fcnIsApprove_ESIGN(strLoginID, strCI_ID);
                Session["ESIGN_IS_APPROVE"] = intResult;
            }
            // Negative results are reported to the user with their own error messages; other
            // results other than 1 show nothing here but still stop at the check below.
            switch ((int)Session["ESIGN_IS_APPROVE"])
            {
                case -1:
                    MessageBox1.Show("MSG275: " + CITAD.Common.clsCommon.fcnGetMessage("MSG275"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -2:
                    MessageBox1.Show("MSG276: " + CITAD.Common.clsCommon.fcnGetMessage("MSG276"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -3:
                    MessageBox1.Show("MSG271: " + CITAD.Common.clsCommon.fcnGetMessage("MSG271"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -4:
                    MessageBox1.Show("MSG272: " + CITAD.Common.clsCommon.fcnGetMessage("MSG272"), CITAD.Common.MessageBoxType.Error);
                    break;
                case -5:
                    MessageBox1.Show("MSG273: " + CITAD.Common.clsCommon.fcnGetMessage("MSG273"), CITAD.Common.MessageBoxType.Error);
                    break;
            }
            if (Session["ESIGN_IS_APPROVE"].ToString() != "1") //khong phai kiem soat
            {
                return;
            }
            // Registers the client signing object markup returned for this request.
            string strRegHTML_OBJECT = CITAD.Common.clsCommon.fcnGetIKEY_OBJECT(Request);
            ClientScript.RegisterStartupScript(typeof(System.Web.UI.Page), "CreatObjIKEY", strRegHTML_OBJECT);
            // For an approver the approve item runs fcnSign() in the browser instead of posting
            // back directly, so the signature is written to the hidden fields before the approval
            // postback.
            Menu1.Items[MENUITEM_APPROVE].NavigateUrl = "javascript:fcnSign()";

            // isLV and the column indexes 6 and 7 of the hidden signature message and content are
            // passed to the registered signing script.
            bool isLV = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), 47, "PV");
            int COL_E_SIGN_MESSAGE = 6; int COL_E_SIGN_CONTENT = 7;
            string strFunctionScript = CITAD.Common.clsCommon.fcnRegisterFunctionSIGN_LIST(strLoginID, strCI_ID, strCI_Date, COL_E_SIGN_MESSAGE, COL_E_SIGN_CONTENT, isLV);
            ClientScript.RegisterStartupScript(typeof(System.Web.UI.Page), "JS_function", strFunctionScript);
        }
        #endregion
        /// <summary>
        /// Records the sort column and direction in ViewState, where CitadSortGrid.OrderString
        /// reads them, then reloads the current page.
        /// </summary>
        protected void dgvTrxList_Sorting(object sender, GridViewSortEventArgs e)
        {
            // Clicking the column already sorted ascending switches to descending; any other click
            // keeps the direction the grid supplies.
            if (e.SortExpression == (string)this.ViewState["_SortExpression"] &&
                (SortDirection)(this.ViewState["_SortDirection"]) == SortDirection.Ascending)
            {
                e.SortDirection = SortDirection.Descending;
            }
            //Convert to number for sorting
            this.ViewState["_ConvertToNumber"] = false;
            // AMOUNT is flagged for numeric sorting so its values are not ordered as text.
            if (e.SortExpression == "AMOUNT")
            {
                this.ViewState["_ConvertToNumber"] = true;
            }

            this.ViewState["_SortDirection"] = e.SortDirection;
            this.ViewState["_SortExpression"] = e.SortExpression;
            // The query is re-run at the current page index rather than page 0.
            subQuery(dgvTrxList.PageIndex);
        }

    }

}
