/*
 * Lists TBLLETTER_MSG rows whose MSG_KEY starts with LM or HM and whose receiving CI_ID is the
 * application's gstrCI_ID, filtered by serial number, sending bank, date, category and status.
 * Selected MSG_KEYs go to the reply form through a CITADSession store. Page_PreLoad enforces menu
 * access for function 46, and Page_Load sets defaults and runs the first query. subQuery builds
 * SQL for MSSQL or Oracle, limits it to the transaction types the user may access, adds the sort
 * kept in ViewState, and fills the display-only columns row by row before binding. Paging, sorting
 * and the inquiry menu item all rerun subQuery.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Threading;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Common;
using CITAD.Controls;



namespace CITAD.Modules.TaoTraLoiTraSoatDen.Web
{
    public partial class DanhSachLenhTraSoatDen : System.Web.UI.Page
    {

        #region "Private members variables"
        /// <summary>
        /// Its DataBaseType decides whether subQuery uses SUBSTRING or SUBSTR.
        /// </summary>
        clsDAL m_objDAL = new clsDAL();       
        /// <summary>
        /// Holds the MSSQL name by default; subQuery resets it on each run to match the database.
        /// </summary>
        string m_strFCN_SUB = "SUBSTRING";
        string m_strLV_CAT_ID = "1";
        string m_strHV_CAT_ID = "2";
        TBLLETTER_MSGModule m_mdl_LM = new TBLLETTER_MSGModule();
        TBLLETTER_MSGXModule m_mdl_LMX = new TBLLETTER_MSGXModule();
        /// <summary>
        /// Target of grid selection; subOpen redirects by a full path instead.
        /// </summary>
        private string _strDetailForm = "TaoLenhTraLoiTraSoatDen.aspx";
        /// <summary>
        /// Created anew in Page_Load on every request under a fixed name. It carries the chosen
        /// MSG_KEYs to the reply form.
        /// </summary>
        private CITADSession m_objCITADSession;
        #endregion

        #region "Event Handles"

        /// <summary>
        /// Page Load
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Page_Load(object sender, EventArgs e)
        {
            // Must be created in Page_Load because the postback event handlers that use it run
            // after Load.
            m_objCITADSession = new CITADSession("TAO_LENH_TRA_LOI_TRA_SOAT_DEN");

            // Gives MessageBox1 the page's script manager before any message is shown.
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (!IsPostBack)
            {

                // The date filter starts on, with the application's CI date in dd/MM/yyyy, which
                // is the format subQuery parses.
                chkRV_Date.Checked = true;
                txtTrx_Date.ReadOnly = false;
                txtTrx_Date.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");

                // The status list must be filled before subQuery, because subQuery reads
                // cboTrxStatus.SelectedItem.
                fcnInitClientEvent();
                // Load status
                subLoadTrxStatus();
                // Load list
                subQuery(0);
                txtSerian_No.Focus();
            }
        }

        private void Page_PreLoad(object sender, EventArgs e)
        {
            // Check access
            try
            {
                // Same comma-wrapped whole-entry check as the other list pages, here for function
                // 46; a missing entry or any exception redirects to the home page.
                int iFunctionID = 46;
                string strAccessRight = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";

                if (!strAccessRight.Contains("," + iFunctionID + ","))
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
        /// CheckedChanged Event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void chkRV_Date_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // Checking restores the CI date and enables the calendar and input mask.
                // Unchecking clears the text, so subQuery adds no date condition.
                if (chkRV_Date.Checked == true)
                {
                    txtTrx_Date.ReadOnly = false;
                    CalendarExtender1.Enabled = true;
                    MaskedEditExtender1.Enabled = true;
                    txtTrx_Date.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                   
                }
                else
                {
                    txtTrx_Date.Text = "";
                    txtTrx_Date.ReadOnly = true;
                    CalendarExtender1.Enabled = false;
                    MaskedEditExtender1.Enabled = false;
                   
                }
            }
            catch (Exception exp)
            {

                // Only the message is rethrown; the original stack trace is lost.
                throw new Exception(exp.Message);
            }
        }

        /// <summary>
        /// Menu Item Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {

            switch (e.Item.Value)
            {
                //Close
                case "mnuClose":
                    // Without a second argument, the redirect ends the response immediately.
                    Response.Redirect("../../");
                    break;
                case "mnuOpen":
                    subOpen();
                    break;
                case "mnuIquiry":
                    subQuery(0);
                    break;
            }
        }

        /// <summary>
        /// Page Index Changing Event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void grvTrxList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            subQuery(e.NewPageIndex);
        }

        /// <summary>
        /// SelectedIndexChanged Event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void grvTrxList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Only the clicked row's key is stored, replacing anything left from earlier.
                m_objCITADSession.Clear();
                m_objCITADSession.Add(grvTrxList.SelectedDataKey["MSG_KEY"].ToString());
                Response.Redirect(_strDetailForm, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.DanhSachLenhTraSoatDen.grvListTrx_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }
        }
        #endregion

        #region "Private methods"
        /// <summary>
        /// Set lenguage
        /// </summary>
        protected override void InitializeCulture()
        {
            // A culture name that is not valid throws here, because nothing catches it in this
            // method.
            if (Session["gstrLanguage"] != null)
            {
                string sel = (string)Session["gstrLanguage"];
                CultureInfo initCulture = new CultureInfo(sel);
                Thread.CurrentThread.CurrentCulture = initCulture;
                Thread.CurrentThread.CurrentUICulture = initCulture;
            }
            base.InitializeCulture();
        }

        /// <summary>
        /// Load Trx status
        /// </summary>
        private void subLoadTrxStatus()
        {
            try
            {
                // The item values are the codes subQuery switches on. Value "15" has no case
                // there, so choosing it adds no status condition.
                cboTrxStatus.Items.Clear();
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG11"), "0"));//Waiting to approve
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG12"), "1"));//Processing
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "10"));//Outward in process
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "11"));//Outward Processed
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "12"));//Outward rejected
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG14"), "9"));//Awaiting response
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));//Processed

                // Processing is the default status.
                cboTrxStatus.SelectedValue = "1";
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.subLoadTrxStatus", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Query
        /// </summary>
        /// <param name="i_intPageIndex"></param>
        private void subQuery(int i_intPageIndex)
        {
            try
            {
                #region "Check date"
                DateTime dteValidate;
                // Check Trx_Date
                if (txtTrx_Date.Text.Trim() != "")
                {
                    // An unparseable date stops the query before it runs and shows VMSG20; the
                    // grid keeps its previous contents.
                    if (!DateTime.TryParseExact(txtTrx_Date.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out dteValidate))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                        return;
                    }
                }
                #endregion

                #region "Variables"
                // If no category radio button is checked, strCAT_ID stays empty and the filter
                // becomes CAT_ID = ''. "3" means all categories and adds no condition.
                string strCAT_ID = "";
                string strTrxStatus = cboTrxStatus.SelectedItem.Value.ToString();
                string strBank_B = txtBankB.Text.Trim();
                string strRV_Date = "";
                string strSerial_No = txtSerian_No.Text.Trim();
                #endregion

                #region "Get CAT_ID"
                // CAT_ID
                if (rdbLV.Checked == true)
                {
                    strCAT_ID = "1";
                }
                if (rdbHV.Checked == true)
                {
                    strCAT_ID = "2";
                }
                if (rdbAll.Checked == true)
                {
                    strCAT_ID = "3";
                }

                #endregion

                #region "Get RV_Date"
                if (chkRV_Date.Checked == true && txtTrx_Date.Text.Trim() != "")
                {
                    string strDate = txtTrx_Date.Text.Trim();
                    // Reorders dd/MM/yyyy into yyyyMMdd by fixed positions, the form compared
                    // against A.TRX_DATE.
                    strRV_Date = strDate.Substring(6, 4) + strDate.Substring(3, 2) + strDate.Substring(0, 2);
                }
                #endregion

                string strWhereCondition = "";
                DataSet dsData = new DataSet();

                // Any other database type keeps the function name from the previous run.
                switch (m_objDAL.DataBaseType)
                {
                    case eDataBaseType.MSSQL:
                        m_strFCN_SUB = "SUBSTRING";
                        break;
                    case eDataBaseType.ORACLE:
                        m_strFCN_SUB = "SUBSTR";
                        break;
                }
                string strSQL = "";
                strSQL += "SELECT ";
                // Empty literal columns such as TT, LOAI_GIAO_DICH, TINH_TRANG and
                // MA_NGAN_HANG_GUI are placeholders filled in the row loop below.
                strSQL += "'' TT, ";
                strSQL += "'' AS LOAI_GIAO_DICH, ";
                strSQL += "'' AS NO_CO, ";
                strSQL += "L.SERV_CODE, ";
                strSQL += "A.SERIAL_NO AS SO_HIEU_GIAO_DICH, ";
                strSQL += "'' AS TINH_TRANG, ";
                strSQL += "A.O_CI_ID,A.SD_TIME, ";
                strSQL += "'' MA_NGAN_HANG_GUI, ";
                strSQL += "L.CAT_ID, ";
                strSQL += "A.PROCESS, ";
                strSQL += "'' TRANG_THAI, ";
                strSQL += "A.TRX_STATUS, ";
                strSQL += "A.MSG_KEY, ";
                strSQL += "AX.MSG_KEY AS MSG_KEY_X, ";
                strSQL += "A.MAC ";
                strSQL += "FROM TBLLETTER_MSG A ";
                strSQL += "INNER JOIN TBLSERVICE_LIST L ON A.TRX_TYPE = L.TRX_TYPE ";
                // The left join on serial number, sending CI, date and type keeps messages that
                // have no TBLLETTER_MSGX row; for those, MSG_KEY_X is null.
                strSQL += "LEFT OUTER JOIN TBLLETTER_MSGX AX ";
                strSQL += "ON A.SERIAL_NO = AX.LET_SERIAL_NO ";
                strSQL += "AND A.O_CI_ID = AX.LET_O_CI_ID ";
                strSQL += "AND A.TRX_DATE = AX.LET_TRX_DATE ";
                strSQL += "AND A.TRX_TYPE = AX.LET_TRX_TYPE ";
                // Keeps only keys whose first two characters are LM or HM.
                strSQL += "WHERE (" + m_strFCN_SUB + "(A.MSG_KEY,1,2) = 'LM' OR " + m_strFCN_SUB + "(A.MSG_KEY,1,2) = 'HM') ";
                strSQL += "AND A.R_CI_ID = '" + Application["gstrCI_ID"].ToString() + "' ";
                // Filter by CatID 
                if (strCAT_ID != "3")
                {
                    strWhereCondition += " AND CAT_ID =  " + "'" + strCAT_ID + "'";
                }
                switch (strTrxStatus)
                {
                    case "0"://Waiting to approve
                        // Waiting and Processing are told apart by the sixth character of
                        // TRX_STATUS together with the PROCESS code.
                        strWhereCondition += " AND " + m_strFCN_SUB + "(A.TRX_STATUS,6,1)='0' AND A.PROCESS = '8' ";
                        break;
                    case "1"://Processing
                        strWhereCondition += " AND " + m_strFCN_SUB + "(A.TRX_STATUS,6,1)='1' AND A.PROCESS = '7' ";
                        break;
                    case "10"://Outward in process
                        strWhereCondition += " AND A.PROCESS = 10 ";
                        break;
                    case "11"://Outward processed
                        strWhereCondition += " AND A.PROCESS = 11 ";
                        break;
                    case "12"://Outward rejected
                        strWhereCondition += " AND A.PROCESS = 12 ";
                        break;
                    case "9"://Awaiting reponse
                        // Awaiting response means the message itself has PROCESS 11 and the joined
                        // TBLLETTER_MSGX row has PROCESS 9.
                        strWhereCondition += "AND A.PROCESS = 11 AND AX.PROCESS = 9 ";
                        break;
                }

                // Filter SerialNo
                if (strSerial_No.ToUpper() != "")
                {
                    strWhereCondition += " AND A.SERIAL_NO LIKE '%" + strSerial_No.Replace("'", "''") + "%'";
                }
                // Filter Bank B
                if (strBank_B.ToUpper() != "")
                {
                    // The entered bank code is converted to a CI_ID before it is compared with
                    // O_CI_ID.
                    strWhereCondition += " AND A.O_CI_ID = '" + clsCommon.fcnGetCI_ID_ByCICode(strBank_B) + "'";
                }
                // Filter date
                if (strRV_Date != "")
                {
                    strWhereCondition += " AND A.TRX_DATE = '" + strRV_Date + "'";
                }
                //Phan quyen dich vu
                string strListTRX_TYPE = fcnGetTrx_TypeIsAccess();
                // When the user has no accessible types, the list is '', so only rows with an
                // empty TRX_TYPE could match.
                strWhereCondition += " AND A.TRX_TYPE IN (" + strListTRX_TYPE + ")";

                strSQL += strWhereCondition;
                //Order by
                string strOrder = CitadSortGrid.OrderString(m_objDAL.DataBaseType, this.ViewState);

                if (strOrder != "")
                {
                    strSQL += " ORDER BY " + strOrder;
                }

                dsData = m_objDAL.fcnExecQuery(strSQL);

                grvTrxList.DataSource = null;
                grvTrxList.DataBind();
                // TT numbers rows 1..n across the whole result, not per page. The sending bank
                // code comes from O_CI_ID, and the transaction kind from the first letter of
                // MSG_KEY (L gives Trxmsg47, anything else Trxmsg48).
                for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
                {
                    string strBIC_CI_ID = "";
                    strBIC_CI_ID = dsData.Tables[0].Rows[i]["O_CI_ID"].ToString();                    
                    dsData.Tables[0].Rows[i]["MA_NGAN_HANG_GUI"] = clsCommon.fcnGetCICode_ByCI_ID(strBIC_CI_ID);
                    dsData.Tables[0].Rows[i]["TT"] = i + 1;
                    string strProcess = dsData.Tables[0].Rows[i]["PROCESS"].ToString();
                    string strMSGKey = dsData.Tables[0].Rows[i]["MSG_KEY"].ToString();
                    // MSG_KEY always has at least two characters here because the WHERE clause
                    // requires an LM or HM prefix.
                    if (strMSGKey.Substring(0, 1).ToUpper() == ("L"))
                    {
                        dsData.Tables[0].Rows[i]["LOAI_GIAO_DICH"] = clsCommon.fcnGetMessage("Trxmsg47");
                    }
                    else
                    {
                        dsData.Tables[0].Rows[i]["LOAI_GIAO_DICH"] = clsCommon.fcnGetMessage("Trxmsg48");
                    }
                    string strMSGKeyX = dsData.Tables[0].Rows[i]["MSG_KEY_X"].ToString();
                    if (strMSGKeyX.Length > 0)
                    {
                        // When a TBLLETTER_MSGX row exists, the status is read from it; otherwise
                        // it comes from the message row itself.
                        dsData.Tables[0].Rows[i]["TINH_TRANG"] = clsCommon.fcnGetStatus_S_Trx(strMSGKeyX, "TBLLETTER_MSGX");
                    }
                    else
                    {
                        dsData.Tables[0].Rows[i]["TINH_TRANG"] = clsCommon.fcnGetStatus_S_Trx(strMSGKey, "TBLLETTER_MSG");
                    }

                }


                string strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (strGridSize == "")
                {
                    grvTrxList.PageSize = 10;
                }
                else
                {
                    // A non-numeric GRID_SIZE makes int.Parse throw, which the catch logs and
                    // rethrows.
                    grvTrxList.PageSize = int.Parse(strGridSize);
                }

                if (dsData.Tables[0].Rows.Count > 0)
                {
                    grvTrxList.DataSource = dsData.Tables[0];
                    grvTrxList.PageIndex = i_intPageIndex;
                    grvTrxList.DataBind();
                    lblCount.Visible = true;
                    lblTongSo.Visible = true;
                    lblCount.Text = dsData.Tables[0].Rows.Count.ToString();
                    // Menu item 1 is enabled only when there are rows, and disabled otherwise in
                    // the else branch.
                    Menu1.Items[1].Enabled = true;
                }
                else
                {
                    lblCount.Visible = false;
                    lblTongSo.Visible = false;
                    grvTrxList.DataSource = null;
                    grvTrxList.DataBind();
                    Menu1.Items[1].Enabled = false;
                }

                lblCount.Text = dsData.Tables[0].Rows.Count.ToString();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.subQuery", ex.Message);
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Returns the quoted, comma-separated IDs of the service types the user may use, or "''"
        /// when there are none. The user's allowed TRX_TYPEs are mapped to the first letters of
        /// their SERV_CODEs plus "M", with duplicates dropped. For example, codes starting with L
        /// and H give "'LM','HM'". The method then returns the IDs of every service whose SERV_CODE
        /// is in that list; for example, IDs 101 and 102 give "'101','102'".
        /// </summary>
        private string fcnGetTrx_TypeIsAccess()
        {
            string strListTrx_Type_Access = clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TaoTraLoiTraSoatDen);
            if (strListTrx_Type_Access == null || strListTrx_Type_Access == "")
            {
                return "''";
            }
            else
            {
                TBLSERVICE_LISTModule mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();
                IList<TBLSERVICE_LIST> lstTBLSERVICE_LIST;
                lstTBLSERVICE_LIST = mdlTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE TRX_TYPE IN (" + strListTrx_Type_Access + ")");
                string strListTrx_Code_Access = "";
                foreach (TBLSERVICE_LIST row in lstTBLSERVICE_LIST)
                {
                    if (strListTrx_Code_Access == "")
                    {
                        strListTrx_Code_Access = "'" + row.SERV_CODE.Substring(0, 1).ToUpper() + "M'";
                    }
                    else
                    {
                        string strTemp = "'" + row.SERV_CODE.Substring(0, 1).ToUpper() + "M'";
                        // Each letter code is added only once; the IndexOf test against the
                        // growing list prevents repeats.
                        if (strListTrx_Code_Access.IndexOf(strTemp) < 0)
                        {
                            strListTrx_Code_Access += "," + strTemp;
                        }
                    }
                }
                if (strListTrx_Code_Access == "")
                {
                    return "''";
                }
                else
                {
                    lstTBLSERVICE_LIST = null;
                    lstTBLSERVICE_LIST = mdlTBLSERVICE_LIST.GetByQueryString("FROM TBLSERVICE_LIST WHERE SERV_CODE IN(" + strListTrx_Code_Access + ")");
                    {
                        string strTrx_TypeIsAccess = "";
                        foreach (TBLSERVICE_LIST row in lstTBLSERVICE_LIST)
                        {
                            // Each ID is prefixed with a comma, and the leading comma is removed
                            // by Substring(1) below.
                            strTrx_TypeIsAccess += ",'" + row.ID + "'";
                        }
                        if (strTrx_TypeIsAccess != "")
                        {
                            return strTrx_TypeIsAccess.Substring(1);
                        }
                        else
                        {
                            return "''";
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Init client event
        /// </summary>
        private void fcnInitClientEvent()
        {
            // Each key press in the bank box calls the client function fcnShowCIList with the
            // box's client ID.
            txtBankB.Attributes.Add("onkeydown", "javascript:fcnShowCIList('" + txtBankB.ClientID + "');");
        }      

        /// <summary>
        /// Open detail
        /// </summary>
        private void subOpen()
        {
            try
            {
                m_objCITADSession.Clear();
                int intCountCheck = 0;
                foreach (GridViewRow rowItem in grvTrxList.Rows)
                {
                    if (((HtmlInputCheckBox)rowItem.FindControl("chkOne")).Checked)
                    {
                        intCountCheck += 1;
                        m_objCITADSession.Add(grvTrxList.DataKeys[rowItem.RowIndex]["MSG_KEY"].ToString());
                    }
                }

                if (intCountCheck > 0)
                {
                    Response.Redirect("~/Modules/TaoTraLoiTraSoatDen/TaoLenhTraLoiTraSoatDen.aspx", false);
                }
                else
                {
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);
                }
            }
            catch(Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhTraLoiTraSoatDen.subOpen", ex.Message);
                throw new Exception(ex.Message);
            }

        }
        #endregion

        /// <summary>
        /// Clicking the column already sorted ascending switches it to descending; otherwise the
        /// direction the grid supplies is kept. _ConvertToNumber is set true only for AMOUNT. Both
        /// values are saved to ViewState before the query reruns on the current page.
        /// </summary>
        protected void grvTrxList_Sorting(object sender, GridViewSortEventArgs e)
        {
            if (e.SortExpression == (string)ViewState["_SortExpression"] &&
                (SortDirection)ViewState["_SortDirection"] == SortDirection.Ascending)
            {
                e.SortDirection = SortDirection.Descending;
            }
            ViewState["_ConvertToNumber"] = false;
            if (e.SortExpression == "AMOUNT")
            {
                ViewState["_ConvertToNumber"] = true;
            }
            ViewState["_SortDirection"] = e.SortDirection;
            ViewState["_SortExpression"] = e.SortExpression;
            subQuery(grvTrxList.PageIndex);
        }
    }
}
