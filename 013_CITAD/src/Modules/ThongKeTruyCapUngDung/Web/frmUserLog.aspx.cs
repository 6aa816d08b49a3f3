/*
 * Shows a searchable, paged log of user activity and passes the same result to a report viewer for
 * printing. Page_PreLoad redirects away unless the user's menu list contains this module's menu
 * ID, and Page_Load enables toolbar items from the user's action rights. The query and print
 * toolbar items validate the date boxes and their order, then both call GetQueryData, which builds
 * SQL from the filter boxes, runs it and fills display columns. subQuery binds that result to the
 * grid at a page index; subPrint stores it with report parameters in Session and redirects to the
 * shared report page.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Data;
 
using CITAD.Common;
using CrystalDecisions.Shared;
 

namespace CITAD.Modules.ThongKeTruyCapUngDung.Web
{
    public partial class frmUserLog : System.Web.UI.Page
    {
        /// <summary>
        /// Shared data-access object; GetQueryData runs its search SQL through fcnExecQuery on it.
        /// </summary>
        clsDAL dal = new clsDAL();
        private PersonAs pPersonAs;
        
        /// <summary>
        /// Switches the request thread's culture and UI culture to the session's language name, for
        /// example "vi-VN", before controls load. Later culture-dependent parsing in the request
        /// then follows that language, such as TryParseExact with a null provider and
        /// Convert.ToDateTime in subPrint. Without a session value the server default stays, and
        /// any failure, such as an unknown culture name, is rethrown.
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
                throw ex;
            }
        }

        /// <summary>
        /// Runs on every request. The message control is linked to the script manager and toolbar
        /// items are set from rights before anything else. The error label is cleared so an earlier
        /// message does not carry over.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            
            this.MessageBox1.ScriptManager1 = this.ScriptManager1;

            subSetButtons();
            lblError.Text = "";
            if (!IsPostBack)
            {
                // The default end date is the application-wide date held as yyyyMMdd; for example
                // "20240305" parses to 5 March 2024 and is shown as "05/03/2024", the layout the
                // date checks expect. A value in any other layout makes ParseExact throw.
                DateTime dtCI_Date = DateTime.ParseExact(Application["gstrCI_Date"].ToString(), "yyyyMMdd", new System.Globalization.DateTimeFormatInfo());
                string strCI_Date = dtCI_Date.ToString("dd/MM/yyyy");
                txtDateTo.Text = strCI_Date;
                // Item 2 starts disabled, and subQuery turns it on only when rows come back. The
                // final subSetButtons call then overrides both with the user's rights.
                mnToolBar.Items[2].Enabled = false;
                subQuery(0);
                subSetButtons();
            }
        }

        /// <summary>
        /// Access check that runs before Page_Load. The comma-separated menu ID list from
        /// clsCommon.fcnGetMenuAccess is wrapped in commas so only whole IDs match; for example
        /// "3,15" becomes ",3,15," and menu ID 5 does not match ",5,". A missing match or any
        /// exception sends the user to the home page.
        /// </summary>
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                int intAppMenuId = (int)CitadMenuID.ThongKeTruyCapUngDung;
                string Menu_id = "," +clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";

                if (!Menu_id.Contains("," + intAppMenuId + ","))
                {
                    //không có quyền truy cập   
                    Response.Redirect("~/Default.aspx");
                }              
            }
            catch (Exception ex)
            {
                Response.Redirect("~/Default.aspx");
            }
        }

        /// <summary>
        /// Paging re-runs the full query with the current filter boxes instead of reusing earlier
        /// results, then reapplies the rights-based toolbar state.
        /// </summary>
        protected void dgvUserLog_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            subQuery(e.NewPageIndex);
            subSetButtons();
        }

        /// <summary>
        /// Handles toolbar clicks by item value. Close returns to the home page, while print and
        /// query share the same checks before running.
        /// </summary>
        protected void mnToolBar_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "tsbClose":
                    Response.Redirect("~/Default.aspx");
                    break;
                case "tsbPrint":
                    DateTime dtFr;
                    // Each non-empty date box must parse exactly as dd/MM/yyyy under the request
                    // culture; otherwise VMSG20 is shown and nothing runs. The parsed value is
                    // discarded because later steps reread the text boxes, and fcnCheckDate then
                    // checks the order of the two dates.
                    if (txtDateFrom.Text.Trim() != "" && !DateTime.TryParseExact(txtDateFrom.Text.Trim(), "dd/MM/yyyy",
                           null, System.Globalization.DateTimeStyles.None, out dtFr))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    if (txtDateTo.Text.Trim() != "" && !DateTime.TryParseExact(txtDateTo.Text.Trim(), "dd/MM/yyyy",
                            null, System.Globalization.DateTimeStyles.None, out dtFr))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    if (fcnCheckDate(this.txtDateFrom.Text, this.txtDateTo.Text))
                    {
                        subPrint();
                        subSetButtons();
                    }
                    break;

                case "tsbQuery":
                    DateTime dtFrom;
                    // These are the same checks as printing. The search then restarts at page 0
                    // because a new filter can change the page count.
                    if (txtDateFrom.Text.Trim() != "" && !DateTime.TryParseExact(txtDateFrom.Text.Trim(), "dd/MM/yyyy",
                           null, System.Globalization.DateTimeStyles.None, out dtFrom))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    if (txtDateTo.Text.Trim() != "" && !DateTime.TryParseExact(txtDateTo.Text.Trim(), "dd/MM/yyyy",
                            null, System.Globalization.DateTimeStyles.None, out dtFrom))
                    {
                        MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    if (fcnCheckDate(this.txtDateFrom.Text, this.txtDateTo.Text))
                    {
                        subQuery(0);
                        subSetButtons();
                    }
                    break;
            }
        }

        /// <summary>
        /// Sets toolbar availability from the action rights string for this user and menu, matched
        /// by substring. Item 1 is enabled when the string contains QUERY or PRINT, item 2 only
        /// when it contains PRINT, and both are disabled when it contains neither. Item 0 is always
        /// enabled. Because the three checks cover every case, the final state depends only on the
        /// rights. Session must hold the login ID, since ToString is called on it.
        /// </summary>
        private void subSetButtons()
        {
            string users = Session["gstrLoginID"].ToString();
            int intAppMenuId = (int)CitadMenuID.ThongKeTruyCapUngDung;
            string RightAction = clsCommon.fcnGetActionRight(users, intAppMenuId);

            if (RightAction.IndexOf("QUERY") > -1   && RightAction.IndexOf("PRINT") < 0)
            {
                mnToolBar.Items[1].Enabled = true;
                mnToolBar.Items[2].Enabled = false;
            }

            if (RightAction.IndexOf("PRINT") > -1 )
            {
                mnToolBar.Items[1].Enabled = true;
                mnToolBar.Items[2].Enabled = true;
            }

            if (RightAction.IndexOf("QUERY") < 0 && RightAction.IndexOf("PRINT") < 0)
            {
                mnToolBar.Items[1].Enabled = false;
                mnToolBar.Items[2].Enabled = false;
            }

            mnToolBar.Items[0].Enabled = true; 
        }

        /// <summary>
        /// Puts the text into the popup label and opens the modal popup extender.
        /// </summary>
        private void subShowMessage(string strMessage)
        {
            this.lblMessage.Text = strMessage;
            this.ModalPopupExtender1.Show();
        }

        /// <summary>
        /// Returns true for an empty string or any text Convert.ToDateTime can read under the
        /// current culture. Otherwise it shows VMSG20 and returns false.
        /// </summary>
        private bool fcnValidDateOld(string v_sDate)
        {
            bool fcnValidDateRet = false ;
            if (v_sDate != "")
            {
                try
                {
                    DateTime dTemp ;
                    dTemp = Convert.ToDateTime(v_sDate);

                    fcnValidDateRet = true;
                }
                catch (System.Exception)
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                    fcnValidDateRet = false ;
                }
            }
            else
            {
                fcnValidDateRet = true;
            }
            return fcnValidDateRet;
        }

        /// <summary>
        /// Checks only the shape of a dd/MM/yyyy string: the characters at positions 2 and 5 must
        /// both be '/', as in "05/03/2024". Text shorter than six characters makes Substring throw,
        /// which shows VMSG20 and returns false. Other mismatches return false without a message,
        /// and an empty string counts as valid.
        /// </summary>
        private bool fcnValidDate(string v_sDate)
        {
            bool fcnValidDateRet = false;
            if (v_sDate != "")
            {
                try
                {
                    string sDate, sMonth, sYear;
                    sYear = v_sDate.Substring(2, 1).ToString();
                    sMonth = v_sDate.Substring(5, 1).ToString();

                    if (sYear == "/" && sMonth == "/")
                        fcnValidDateRet = true;
                }
                catch (System.Exception)
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                    fcnValidDateRet = false;
                }
            }
            else
            {
                fcnValidDateRet = true;
            }
            return fcnValidDateRet;
        }

        /// <summary>
        /// Checks that the start date is not after the end date. If either box is empty there is
        /// nothing to compare, so the result is true.
        /// </summary>
        private bool fcnCheckDate(string v_strDateFrom, string v_strDateTo)
        {
            bool retDate = false;

            //Check TRUOC va DEN truong hop co mot gia tri trong va mot gia tri khac
            if (v_strDateFrom.Trim().Length == 0 && v_strDateTo.Trim().Length > 0)
            {
                return true;
            }
            if (v_strDateFrom.Trim().Length > 0 && v_strDateTo.Trim().Length == 0)
            {
                return true;
            }
            if (v_strDateFrom.Trim().Length == 0 && v_strDateTo.Trim().Length == 0)
            {
                return true;
            }
            
            //chuyen ve kieu so
            v_strDateFrom = v_strDateFrom.Substring(6, 4) + v_strDateFrom.Substring(3, 2) + v_strDateFrom.Substring(0, 2);
            // Both dates are reordered from dd/MM/yyyy into yyyyMMdd digits so that numeric order
            // matches date order. For example, "05/03/2024" becomes 20240305, and 20240305 >
            // 20240301 rejects a range from 05/03/2024 to 01/03/2024 with BCIMSG06.
            v_strDateTo = v_strDateTo.Substring(6, 4) + v_strDateTo.Substring(3, 2) + v_strDateTo.Substring(0, 2);

            if (Convert.ToInt64(v_strDateFrom) > Convert.ToInt64(v_strDateTo))
            {
                retDate = false;
                MessageBox1.Show("BCIMSG06: " + clsCommon.fcnGetMessage("BCIMSG06"), MessageBoxType.Error);
            }
            else
            {
                retDate = true;
            }

            // The yyyyMMdd strings also go through clsCommon's date check. If either fails, the
            // method returns false even when the order check passed, so both conditions must hold.
            if (!clsCommon.fcnValidDate(clsCommon.subStringToDate(v_strDateFrom))||
                !clsCommon.fcnValidDate(clsCommon.subStringToDate(v_strDateTo)))
            {
                return false;
            }
            return retDate;
        }

        /// <summary>
        /// Validates text laid out as HH:mm:ss by reading the digits at positions 0–1, 3–4 and 6–7,
        /// so "08:30:00" gives 8, 30 and 0. Text that is too short or not numeric shows VMSG20 and
        /// returns false, as does an hour of 24 or more or minutes or seconds of 60 or more. An
        /// empty string is valid.
        /// </summary>
        private bool fcnValidTime(string v_sTime)
        {
            bool fcnValidTimeRet = false;
            if (v_sTime != "")
            {
                long hour, second, minute;

                try
                {
                    hour = Convert.ToInt64(v_sTime.Substring(0, 2));
                    minute = Convert.ToInt64(v_sTime.Substring(3, 2));
                    second = Convert.ToInt64(v_sTime.Substring(6, 2));
                }
                catch (System.Exception)
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                    return false;
                }

                if (hour < 24 && minute < 60 && second < 60)
                {
                    fcnValidTimeRet = true;
                }
                else
                {
                    fcnValidTimeRet = false;
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                }
            }
            else
            {
                fcnValidTimeRet = true;
            }
            return fcnValidTimeRet;
        }

        /// <summary>
        /// Binds the current search result to the grid at the given page index. Page size comes
        /// from the GRID_SIZE environment setting, defaulting to 10 when it is empty; a non-numeric
        /// value makes int.Parse throw. With no result the grid is bound to null and shows empty.
        /// The page index is set before DataBind so the grid renders that page, and focus then
        /// returns to the user ID box.
        /// </summary>
        private void subQuery(int iPageIndex)
        {
            DataSet ds = new DataSet();
            ds = GetQueryData();

            if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
            {
                dgvUserLog.DataSource = null;
                mnToolBar.Items[2].Enabled = true;
                string sSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (sSize == "")
                {
                    dgvUserLog.PageSize = 10;
                }
                else
                {
                    dgvUserLog.PageSize = int.Parse(sSize);
                }
                dgvUserLog.DataSource = ds.Tables[0];
                dgvUserLog.PageIndex = iPageIndex;
                dgvUserLog.DataBind();
            }
            else
            {
                mnToolBar.Items[2].Enabled = false; 
                string sSize = clsCommon.fcnGetENVControl("GRID_SIZE");
                if (sSize == "")
                {
                    dgvUserLog.PageSize = 10;
                }
                else
                {
                    dgvUserLog.PageSize = int.Parse(sSize);
                }
                dgvUserLog.DataSource = null;
                dgvUserLog.DataBind();
            }

            this.ScriptManager1.SetFocus(this.txtUserID);
        }

        /// <summary>
        /// Builds and runs the log search and returns the result with display columns filled, or
        /// null when no row matches. STT, TENCHUCNANG and THOIGIAN are selected as constants so the
        /// DataTable already has those columns to fill afterwards. The menu join is outer, so log
        /// rows with no menu entry still appear, while rows without a matching user or disk serial
        /// record are left out.
        /// </summary>
        private DataSet GetQueryData()
        {
            string strUserID, strCOMPUTER_NAME;
            DataSet dsResult = new DataSet();

            string strSQL = "";
            strSQL = "SELECT   0 AS STT, TBLUSER_LOG.*, ";
            strSQL += " TBLUSER.USER_NAME, TBLUSER.DESCRIPTION, ";            
            strSQL += " TBLHDD_SERIAL.COMPUTER_NAME, ";
            strSQL += "  '' AS TENCHUCNANG,  '' AS THOIGIAN, ";
            strSQL += "  TBLMENU_LIST.MENU_NAME_V  as NAME_V,  TBLMENU_LIST.MENU_NAME_E as NAME_E ";
            strSQL += " FROM  TBLUSER_LOG ";
            strSQL += " INNER JOIN TBLUSER  ON TBLUSER_LOG.USER_ID = TBLUSER.USER_ID ";
            strSQL += " INNER JOIN TBLHDD_SERIAL  ON TBLUSER_LOG.HDD_ID = TBLHDD_SERIAL.HDD_ID ";
            strSQL += " LEFT OUTER JOIN TBLMENU_LIST  ON TBLUSER_LOG.MENU_ID = TBLMENU_LIST.MENU_ID ";

            string strSQL_Where = "";
            string strWhereUserID = "";
            strUserID = this.txtUserID.Text.Trim();
            if (strUserID != "")
            {
                // User ID and computer name are substring matches (LIKE '%text%'). Each single
                // quote is doubled so the text stays inside the SQL string literal.
                strWhereUserID = " TBLUSER_LOG.USER_ID LIKE '%" + strUserID.Replace("'", "''") + "%' ";
            }

            string strWhereComp = "";
            strCOMPUTER_NAME = this.txtCOMPUTER_NAME.Text.Trim();
            if (strCOMPUTER_NAME != "")
            {
                strWhereComp = " TBLHDD_SERIAL.COMPUTER_NAME LIKE '%" + strCOMPUTER_NAME.Replace("'", "''") + "%' ";
            }

            // ACTION_TIME is compared as text in yyyyMMddHHmmss form, so both bounds are built the
            // same way. An empty start date becomes "20000101" and an empty start time "000000";
            // for example, 05/03/2024 at 08:30:00 gives the lower bound "20240305083000".
            string strTuNgay = "";
            string strWhereFrom = "";
            if (this.txtDateFrom.Text.Trim() != "")
            {
                if (fcnValidDate(txtDateFrom.Text.Trim()) == true)
                {
                    strTuNgay = this.txtDateFrom.Text.Substring(6, 4) + this.txtDateFrom.Text.Substring(3, 2) + this.txtDateFrom.Text.Substring(0, 2);
                }
            }
            else
            {
                strTuNgay = "20000101";
            }

            string stTuGio = txtTimeFrom.Text.Trim();
            if (stTuGio == "")
            {
                stTuGio = "000000";
            }
            else
            {
                if (fcnValidTime(stTuGio.Trim()) == true)
                {
                    stTuGio = stTuGio.Substring(0, 2) + stTuGio.Substring(3, 2) + stTuGio.Substring(6, 2);
                }
            }
            string strTuNgayTuGio = strTuNgay + stTuGio;
            strWhereFrom = " TBLUSER_LOG.ACTION_TIME >= '" + strTuNgayTuGio.Replace("'", "''") + "'";

            // When the end date is empty, the upper bound uses the application date. An empty end
            // time becomes "235959" so the whole end day is included; for example, 05/03/2024 with
            // no time gives "20240305235959".
            string strDenNgay = "";
            string strWhereTo = "";
            if (this.txtDateTo.Text.Trim() != "")
            {
                if (fcnValidDate(txtDateTo.Text.Trim()) == true)
                {
                    strDenNgay = this.txtDateTo.Text.Substring(6, 4) + this.txtDateTo.Text.Substring(3, 2) + this.txtDateTo.Text.Substring(0, 2);
                }
            }
            else
            {
                strDenNgay = Application["gstrCI_Date"].ToString();
            }
            string stDenGio = txtTimeTo.Text.Trim();
            if (stDenGio == "")
            {
                stDenGio = "235959";
            }
            else
            {
                if (fcnValidTime(stDenGio.Trim()) == true)
                {
                    stDenGio = stDenGio.Substring(0, 2) + stDenGio.Substring(3, 2) + stDenGio.Substring(6, 2);
                }
            }
            string strTuNgayDenGio = strDenNgay + stDenGio;
            strWhereTo = " TBLUSER_LOG.ACTION_TIME <= '" + strTuNgayDenGio.Replace("'", "''") + "'";

            

            //Noi cac dieu kien where o tren
            string strWhere_AND = "";
            // AddFilterString skips empty filters. The two time bounds are never empty, so the
            // query always has a WHERE clause, and results are sorted newest first.
            strWhere_AND = AddFilterString(strWhere_AND, strWhereUserID);
            strWhere_AND = AddFilterString(strWhere_AND, strWhereComp);
            strWhere_AND = AddFilterString(strWhere_AND, strWhereFrom);
            strWhere_AND = AddFilterString(strWhere_AND, strWhereTo);
            
            strSQL += strWhere_AND;
            strSQL += " ORDER BY TBLUSER_LOG.ACTION_TIME DESC ";

            // Each row's function name comes from the Vietnamese menu name when the session
            // language is vi-VN and from the English one otherwise. ACTION_TIME values shorter
            // than 14 characters are shown as a date only and longer ones with the time. A null
            // time leaves THOIGIAN as the empty text selected in the SQL.
            dsResult = dal.fcnExecQuery(strSQL);
            foreach (System.Data.DataRow row in dsResult.Tables[0].Rows)
            {
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    row["TENCHUCNANG"] = row["NAME_V"];
                }
                else
                {
                    row["TENCHUCNANG"] = row["NAME_E"];
                }

                if (row["ACTION_TIME"] != System.DBNull.Value)
                {
                    if (row["ACTION_TIME"].ToString().Length < 14)
                    {
                        row["THOIGIAN"] = clsCommon.fcnDateExact(row["ACTION_TIME"].ToString()).ToString("dd/MM/yyyy");
                    }
                    else
                    {
                        row["THOIGIAN"] = clsCommon.fcnDateExact(row["ACTION_TIME"].ToString()).ToString("dd/MM/yyyy HH:mm:ss");
                    }
                }
            }

            // STT is numbered 1, 2, 3… in the sorted order, so the number is the row's position in
            // the whole result, not within a grid page.
            if (dsResult.Tables[0].Rows.Count > 0)
            {
                for (int i = 0; i < dsResult.Tables[0].Rows.Count; i++)
                {
                    dsResult.Tables[0].Rows[i]["STT"] = i + 1;
                }

                return dsResult;
            }
            else
            {
                return null;
            }
        }
        
        /// <summary>
        /// Appends one condition to a WHERE clause being built. An empty filter returns the clause
        /// unchanged, the first non-empty filter starts it with " WHERE ", and later ones are
        /// joined with " AND ". For example, adding "A" and then "B" to "" gives " WHERE A  AND B
        /// ".
        /// </summary>
        private string AddFilterString(string i_strWhere, string i_strFilter)
        {
            string v_strFilter = i_strWhere;

            if (i_strFilter == "")
            {
                return v_strFilter;
            }

            if (i_strWhere.Trim() == "")
            {
                v_strFilter = " WHERE " + i_strFilter + " ";
            }
            else
            {
                v_strFilter = v_strFilter + " AND " + i_strFilter + " ";
            }
            return v_strFilter;
        }
        
        /// <summary>
        /// Re-runs the same search and, if rows exist, hands them to the shared report page through
        /// Session. With no rows it shows IGB00R3 and stays on the page. The header dates are read
        /// with Convert.ToDateTime under the request culture and shown in its short date format,
        /// keeping "..." when a box is empty or unreadable.
        /// </summary>
        private void subPrint()
        {
            DataSet ds = new DataSet();
            ds = GetQueryData();
            if (ds == null || ds.Tables.Count <= 0 || ds.Tables[0].Rows.Count <= 0)
            {
                this.MessageBox1.Show("IGB00R3: " + clsCommon.fcnGetMessage("IGB00R3"), CITAD.Common.MessageBoxType.Error);
                return;
            }

            string[] iPara = new string[10];
            string[] strPara = new string[10];

            string strM_dTu_Ngay = "...";
            string strM_dDen_Ngay = "...";
            if (this.txtDateFrom.Text.Trim().Length > 0)
            {
                try
                {
                    DateTime tuNgay = Convert.ToDateTime(this.txtDateFrom.Text);
                    strM_dTu_Ngay = tuNgay.ToShortDateString();
                }
                catch (Exception ex)
                {
                    this.MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), CITAD.Common.MessageBoxType.Error);
                }
            }

            if (this.txtDateTo.Text.Trim().Length > 0)
            {
                try
                {
                    DateTime denNgay = Convert.ToDateTime(this.txtDateTo.Text);
                    strM_dDen_Ngay = denNgay.ToShortDateString();
                }
                catch (Exception ex)
                {
                    this.MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), CITAD.Common.MessageBoxType.Error);
                }
            }
            
            // The two arrays are paired by index: iPara holds the report parameter names and
            // strPara their localized texts from clsCommon.fcnGetMessage. Both must keep the same
            // order and length.
            iPara[0] = "pr_TieuDe";
            strPara[0] = clsCommon.fcnGetMessage("rptUserLog");

            iPara[1] = "pr_TuNgayDenNgay";
            strPara[1] = clsCommon.fcnGetMessage("rptTuNgay") + " " + strM_dTu_Ngay + " " + clsCommon.fcnGetMessage("rptDenNgay") + " " + strM_dDen_Ngay;

            iPara[2] = "pr_STT";
            strPara[2] = clsCommon.fcnGetMessage("rptSTT");

            iPara[3] = "pr_HoVaTen";
            strPara[3] = clsCommon.fcnGetMessage("rptHoVaTen");

            iPara[4] = "pr_TenDangNhap";
            strPara[4] = clsCommon.fcnGetMessage("rptTenDangNhap");

            iPara[5] = "pr_QuyenSuDung";
            strPara[5] = clsCommon.fcnGetMessage("rptQuyenSuDung");

            iPara[6] = "pr_ThoiGian";
            strPara[6] = clsCommon.fcnGetMessage("rptThoiGian");

            iPara[7] = "pr_MaySuDung";
            strPara[7] = clsCommon.fcnGetMessage("rptMaySuDung");

            iPara[8] = "pr_ChucNangSuDung";
            strPara[8] = clsCommon.fcnGetMessage("rptChucNangSuDung");

            iPara[9] = "pr_ThanhToanDienTuLienNganHang";
            strPara[9] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang");

            // The report page reads the data, the parameter arrays and the report file name from
            // these Session keys, and BACKURL holds this page's address. Redirect is called with
            // false so the current request is not ended at that point.
            Session["BACKURL"] = Request.Url.AbsoluteUri;
            Session["Data"] = ds;

            Session["TenPara"] = iPara;
            Session["GiaTriPara"] = strPara;
            Session["TenBaoCao"] = "rptUserLog.rpt";
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);   
        }

    }
}
