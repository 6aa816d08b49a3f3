/*
 * Builds a one-day table of transaction results for a chosen service type, with one row per
 * counterparty CI. Each row holds debit and credit amounts, item counts and the net difference,
 * and the table can be handed to a report viewer for printing. The page runs in one of three
 * modes, held in the Enabled state of chkHoiSoChinh and cboThanhVien: head office totals for all
 * its members, head office looking at one chosen member, or a single CI looking at its own
 * counterparties. subUpLoadList picks the mode, and the matching fcnLoad method checks input files
 * and collection status, runs an OUT and an IN query built by its fcnCreatSQL partner, and folds
 * the grouped rows into the ten-column table from fcnCreateDts_BC before binding it to the grid.
 * The table is also kept in Session["dts"], which subPrint reads. Changing the date, service,
 * member or mode turns the print menu item off until the next completed load turns it back on
 * through fcnUpdateUI.
 */
namespace CITAD.Modules.BangKetQuaGiaoDichCuoiNgay
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.Threading;
    using System.Web.UI;
    using System.Web.UI.WebControls;
    using AjaxControlToolkit;
    using CITAD.Common;
    using CITAD.Controls;
    using CITAD.Core.Domain;
    using CITAD.Data;
  
    /// <summary>
    /// A new instance of the page is built for every request, so its fields live for one request
    /// only. Anything needed across postbacks comes from Application (gstrCI_ID, gstrCI_Date), from
    /// Session (gstrLoginID, dts, report parameters) or from the state the controls keep
    /// themselves.
    /// </summary>
    public class BangKetQuaGiaoDichCuoiNgay : System.Web.UI.Page
    {
        /// <summary>
        /// Shared data access object used by fcnGetCIName and fcnGetCICode; the other query methods
        /// create their own clsDAL instance locally.
        /// </summary>
        private CITAD.Data.clsDAL objDAL = new CITAD.Data.clsDAL();

        /// <summary>
        /// Set from Application["gstrCI_ID"] at the start of every request in Page_Load, so it
        /// holds a value before any event handler such as subPrint reads it.
        /// </summary>
        private string strCI_ID;
        /// <summary>
        /// Read by subPrint as a yyyyMMdd string, and only when the date box is empty.
        /// </summary>
        private string strCI_Date;

        protected ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Menu Menu1;
        protected Label Label1;
        protected TextBox txtTrxDate;
        protected ImageButton imgCalendar;
        protected Label Label5;
        protected DropDownList cboServiceType;
        protected CheckBox chkHoiSoChinh;
        protected DropDownList cboThanhVien;
        protected Label lblTongSo;
        protected Label lblCount;
        protected Label lblTongSoTrang;
        protected Label lblCountTrang;
        protected GridView grvListTrans;
        protected Label Label3;
        protected Label lblSumDebit;
        protected Label Label4;
        protected Label lblSumCredit;
        protected Label Label2;
        protected Label lblDifferent;
        protected CalendarExtender CalendarExtender1;
        protected MaskedEditExtender MaskedEditExtender1;
        protected MaskedEditValidator MaskedEditValidator1;
        protected CITAD.Controls.MessageBox MessageBox1;

        protected void Page_Load(object sender, EventArgs e)
        {
            // Hands the page's script manager to the message box control before any later code on
            // this request can call Show.
            MessageBox1.ScriptManager1 = ScriptManager1;

            // Runs on postbacks as well as the first load, because the field does not survive
            // between requests and subPrint depends on it.
            strCI_ID = Application["gstrCI_ID"].ToString();

            if (!IsPostBack)
            {
                // Grid page size comes from common settings and is set once; the grid keeps it
                // across postbacks.
                grvListTrans.PageSize = clsCommon.fcnGetGRID_SIZE();

                //Kiem tra quyen Close, Export, Query   
                Menu1.Items[2].Enabled = clsCommon.fcnGetActionRight(this.Session["gstrLoginID"].ToString(),
                    53, "QUERY");
                // Item 2 is the query entry and item 1 the print entry, both checked against form
                // 53. The PRINT check runs again in fcnUpdateUI after each completed load, while
                // subUpLoadList and the change handlers switch item 1 off.
                Menu1.Items[1].Enabled = clsCommon.fcnGetActionRight(this.Session["gstrLoginID"].ToString(),
                    53, "PRINT");

                string strNgayCN = Application["gstrCI_Date"].ToString();
                // gstrCI_Date is read as yyyyMMdd and rearranged to dd/MM/yyyy: characters 6-7
                // become the day, 4-5 the month and 0-3 the year. The load methods later slice
                // this layout back apart.
                txtTrxDate.Text = strNgayCN.Substring(6, 2) + "/" + strNgayCN.Substring(4, 2) + "/" + strNgayCN.Substring(0, 4);

                // The service list must be filled before the first load, because every SQL builder
                // and subPrint switch on cboServiceType.SelectedValue.
                subUploadService();
                

                //Kiểm tra quyền HO để hiển thị thông tin cho dữ liệu HO
                string strCI_SNAME = fcnGetCICode(Application["gstrCI_ID"].ToString());
                // Only a CI whose code passes fcnCheckCIHO gets the head office checkbox enabled.
                // With it left disabled, subUpLoadList always takes the single-CI path.
                if (clsCommon.fcnCheckCIHO(strCI_SNAME))
                {
                    this.chkHoiSoChinh.Enabled = true;
                    subUploadListBranch();
                    // The member list starts disabled, so the first load shows head office totals
                    // until the checkbox is ticked.
                    this.cboThanhVien.Enabled = false;
                }
                // Loads the table for the default date and the first service type straight away,
                // on grid page 0.
                subUpLoadList(0);
                txtTrxDate.Focus();
            }
        }

        /// <summary>
        /// Sends the user to Default.aspx unless form 53 is in their menu access list. Any
        /// exception raised while reading that list, for example with no login in Session, also
        /// ends in the same redirect.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int iForm_ID = 53;
                // Commas are added on both sides so the form ID only matches as a whole entry:
                // ",5,53,7," contains ",53," but ",153," does not.
                string strMenu_Access = "," + clsCommon.fcnGetMenuAccess((string)this.Session["gstrLoginID"])
                    + ",";
                if (!strMenu_Access.Contains("," + iForm_ID + ","))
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
        /// Load hội sở chính
        /// </summary>
        private void subUploadListBranch()
        {
            try
            {
                // Fills cboThanhVien with every TBLCI_LIST entry that shares a CI_SYSTEM_ID with
                // the current CI, but only when the current CI has CI_TYPE 'H'. Otherwise the
                // inner query finds nothing and the list stays empty. The current CI is itself
                // part of the result, which fcnCreatSQL_BRANCH handles as a special case.
                string strSQL = "";

                // LAY DANH SACH CAC THANH VIEN DEN AC CUA HOI SO
                strSQL += " SELECT CI_ID, CI_CODE ";
                strSQL += " FROM TBLCI_LIST ";
                strSQL += " WHERE CI_SYSTEM_ID IN ";
                strSQL += "   (SELECT CI_SYSTEM_ID ";
                strSQL += "   FROM TBLCI_LIST ";
                strSQL += "   WHERE (CI_TYPE = 'H') AND (CI_ID = '" + Application["gstrCI_ID"] + "')) ";


                clsDAL objDAL = new clsDAL();
                DataSet dts = objDAL.fcnExecQuery(strSQL);
                // Shows CI_CODE and posts back CI_ID; subUpLoadList passes that ID to
                // fcnLoadBRANCH as the member to report on.
                cboThanhVien.DataSource = dts;
                cboThanhVien.DataTextField = "CI_CODE";
                cboThanhVien.DataValueField = "CI_ID";
                cboThanhVien.DataBind();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Upload loại dịch vụ thanh toán
        /// </summary>
        private void subUploadService()
        {
            // Cleared first so a repeated call cannot add duplicate entries.
            cboServiceType.Items.Clear();

            ListItem item = new ListItem(clsCommon.fcnGetMessage("SVMSG1"), "LV");
            cboServiceType.Items.Add(item);

            item = new ListItem(clsCommon.fcnGetMessage("SVMSG2"), "HV");
            cboServiceType.Items.Add(item);

            // The SQL builders and subPrint compare the value after ToUpper, so "All" matches
            // their "ALL" cases. HV falls to their default branches, which keep the base table
            // names unchanged.
            item = new ListItem(clsCommon.fcnGetMessage("SVMSG3"), "All");
            cboServiceType.Items.Add(item);
            // LV is preselected, so the first automatic load in Page_Load uses it.
            cboServiceType.Items[0].Selected = true;
        }

        #region Hội sở

        /// <summary>
        /// Hàm tạo câu truy vấn cho hội sở
        /// </summary>
        /// <param name="i_strCI_Date">Ngày giao dịch</param>
        /// <param name="i_strCI_SYSTEM_ID">Hệ thống</param>
        /// <param name="v_strChieuGiaoDich">Chiều giao dịch mà muốn lập báo cáo</param>
        /// <returns></returns>
        private string fcnCreatSQL_HO(string i_strCI_Date, string i_strCI_SYSTEM_ID, string v_strChieuGiaoDich)
        {
            // Builds one aggregate query for a single direction. It returns a row per CI and
            // TRX_TYPE with the item count as TONG_SO and the summed AMOUNT as TOTAL. Only CIs of
            // the given system with USED 'U' and DIRECT_TYPE '1' are included, keyed by the
            // receiving side unless the direction is OUT.
            string SQL = "";

            clsDAL objDAL = new clsDAL();
            string strSUM_AMOUNT = "";
            string strSUBSTRING = "SUBSTRING";
            // Picks the SQL dialect. Oracle gets NVL, TO_NUMBER and SUBSTR, and any other database
            // gets ISNULL, CONVERT to BIGINT and SUBSTRING, so AMOUNT is summed as a number in
            // both.
            if (objDAL.DataBaseType == Data.eDataBaseType.ORACLE)
            {
                strSUM_AMOUNT = " NVL(SUM(TO_NUMBER(AMOUNT)),0) AS TOTAL ";
                strSUBSTRING = "SUBSTR";
            }
            else
                strSUM_AMOUNT = " ISNULL(SUM(CONVERT(BIGINT, AMOUNT)),0) AS TOTAL ";


            SQL += " SELECT O.R_CI_ID as CI_ID,";
            SQL += " O.TRX_TYPE,";
            SQL += " COUNT(O.SERIAL_NO) AS TONG_SO, ";
            SQL += strSUM_AMOUNT;
            SQL += " FROM TBLHHV_COMPARE O";
            SQL += "     RIGHT OUTER JOIN TBLCI_LIST ON O.R_CI_ID = TBLCI_LIST.CI_ID";
            SQL += " WHERE O.TRX_DATE = '" + i_strCI_Date.Replace("'", "''") + "'";
            // SQL string positions are 1-based, so this tests characters 2 to 4 of RESPONSE_CODE.
            // Together with the next line it keeps 1000 but drops both 0000 and 1001.
            SQL += "     AND " + strSUBSTRING + "(O.RESPONSE_CODE,2,3) = '000' ";
            SQL += "     AND O.RESPONSE_CODE <> '0000' ";
            // The system ID is placed unquoted, so it must be numeric text; fcnLoadHO passes
            // CI_SYSTEM_ID.ToString().
            SQL += "     AND TBLCI_LIST.CI_SYSTEM_ID = " + i_strCI_SYSTEM_ID;
            SQL += "     AND TBLCI_LIST.USED = 'U' ";
            SQL += "     AND TBLCI_LIST.DIRECT_TYPE = '1' ";
            // Grouping by TRX_TYPE means one CI can return several rows, which the load loops add
            // together.
            SQL += " GROUP BY TBLCI_LIST.CI_ID, O.R_CI_ID, O.TRX_DATE, O.TRX_TYPE ";

            // The base text names TBLHHV_COMPARE. LV swaps in TBLHLV_COMPARE, and ALL appends a
            // UNION of both versions, so one CI can come back from both halves.
            switch (cboServiceType.SelectedValue.ToUpper())
            {
                case "LV":
                    SQL = SQL.Replace("TBLHHV_COMPARE", "TBLHLV_COMPARE");
                    break;
                case "ALL":
                    SQL = SQL + " UNION " + SQL.Replace("TBLHHV_COMPARE", "TBLHLV_COMPARE");
                    break;
                default:
                    break;
            }

            // Runs after the service switch so the swap reaches both halves of a UNION. OUT
            // replaces every R_CI_ID, in the select list, the join and the GROUP BY alike, so rows
            // are keyed by the sending CI. Any other value keeps the receiving side.
            switch (v_strChieuGiaoDich.ToUpper())
            {
                case "OUT":
                    SQL = SQL.Replace("R_CI_ID", "O_CI_ID");
                    break;
                default:
                    break;
            }

            return SQL;
        }

        /// <summary>
        /// Phuong thuc cho nguoi dung xem noi dung bang ket qua giao dich tra cho hoi so
        /// </summary>
        /// <param name="i_intPageIndex"> Trang bat dau</param>
        private void fcnLoadHO(int i_intPageIndex)
        {
            // This local hides the strCI_ID field but holds the same application value.
            string strCI_ID = Application["gstrCI_ID"].ToString();

            string strTrxDate = txtTrxDate.Text;
            if (strTrxDate != "")
            {
                // Turns dd/MM/yyyy from the box into yyyyMMdd for the file checks and queries.
                // subUpLoadList has already passed the text through fcnValidDate before any load
                // gets here.
                strTrxDate = strTrxDate.Substring(6, 4) + strTrxDate.Substring(3, 2) + strTrxDate.Substring(0, 2);
            }

            clsDAL objDAL = new clsDAL();

            #region Kiểm tra dữ liệu đầu vào
            // KIỂM TRA DỮ LIỆU ĐẦU VÀO NÀO (INPUT)
            if (!clsCommon.fcnCheckExistsFile(strTrxDate, "RLV_HR"))
            {
                // The RLV_HR and RHV_HR inputs must both exist for the date. The first missing one
                // is named in the warning and nothing is loaded, so the empty table that
                // subUpLoadList stored stays in Session.
                MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23")
                    + " FILE RLV_HR ", MessageBoxType.Warning);
                return;
            }
            if (!clsCommon.fcnCheckExistsFile(strTrxDate, "RHV_HR"))
            {
                MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23")
                    + " FILE RHV_HR ", MessageBoxType.Warning);
                return;
            }
            #endregion

            if (!clsCommon.fcnCheckCollectHO(strTrxDate, strCI_ID,
                cboServiceType.SelectedValue.ToUpper(),
                "ALL"))
            {
                // The table is only built once fcnCheckCollectHO returns true for this date, CI
                // and service. Otherwise MSG400 is shown and print stays disabled.
                MessageBox1.Show("MSG400: " + clsCommon.fcnGetMessage("MSG400"), MessageBoxType.Warning);
                return;
            }

            TBLCI_LISTModule cmd = new TBLCI_LISTModule();
            TBLCI_LIST obj = new TBLCI_LIST();
            // long.Parse throws on a non-numeric ID. A CI with no TBLCI_LIST entry ends the load
            // quietly, leaving the emptied grid.
            obj = cmd.GetById(long.Parse(strCI_ID));
            if (obj == null)
                return;
            string strCI_SYSTEM_ID = obj.CI_SYSTEM_ID.ToString();

            // This member list decides which rows appear, so every active direct member of the
            // system is listed even without transactions, showing zeros. The branch and single-CI
            // loads differ: they list only CIs found in the query results.
            string strSQL = "FROM TBLCI_LIST WHERE CI_SYSTEM_ID = " + strCI_SYSTEM_ID
                + " AND USED = 'U'"
            + " AND DIRECT_TYPE = '1' ";

            List<TBLCI_LIST> lstTBLCI_LIST = cmd.GetByQueryString(strSQL);


            DataSet dts_Out;
            // The OUT totals are keyed by sender and the IN totals by receiver. Both use the same
            // date, system and service choice.
            string strSQL_Out = fcnCreatSQL_HO(strTrxDate, strCI_SYSTEM_ID, "OUT");
            dts_Out = new DataSet();
            dts_Out = objDAL.fcnExecQuery(strSQL_Out);

            DataSet dts_In;
            string strSQL_In = fcnCreatSQL_HO(strTrxDate, strCI_SYSTEM_ID, "IN");
            dts_In = new DataSet();
            dts_In = objDAL.fcnExecQuery(strSQL_In);

            ///Lay loai API phu cap
            string strARR_TRX_TYPE = fcnGetARR_TRX_TYPE("'LF','HN','LN','HF'");

            // The empty table stored by subUpLoadList is dropped here. The new table is stored
            // back only after every member has been added.
            Session.Remove("dts");
            DataSet dts = new DataSet();
            dts = fcnCreateDts_BC(dts);

            // objItemArr follows the column order of fcnCreateDts_BC: 0 sequence, 1 CI ID, 2 code,
            // 3 name, 4 DoanhSoNo, 5 DoanhSoCo, 6 ChenhLechNo, 7 ChenhLechCo, 8 SoMonNo, 9
            // SoMonCo. Setting ItemArray copies the values into the new row, so one array is
            // reused for every member.
            object[] objItemArr = new object[10];
            int iOrder = 0;

            // Running sums of indexes 4 and 5 over all members. They feed lblSumDebit,
            // lblSumCredit and the difference label.
            decimal Pay_total = new decimal(); //Khoi tao gia tri
            decimal Receipt_total = new decimal();//Khoi tao gia tri
            decimal Amount_total = new decimal();//Khoi tao gia tri
            //Duyệt qua từng tổ chức tham gia thanh toán
            DataRow[] dtrs, dtr1;
            DataRow dtr;

            foreach (TBLCI_LIST CI_Item in lstTBLCI_LIST)
            {
                objItemArr[0] = iOrder = iOrder + 1;
                objItemArr[1] = CI_Item.ID;
                objItemArr[2] = CI_Item.CI_CODE;
                objItemArr[3] = CI_Item.CI_NAME;
                objItemArr[4] = 0;
                objItemArr[5] = 0;
                objItemArr[6] = 0;
                objItemArr[7] = 0;
                objItemArr[8] = 0;
                objItemArr[9] = 0;

                // Collects every OUT row for this member: one per TRX_TYPE, and per table half
                // when ALL is chosen.
                dtrs = dts_Out.Tables[0].Select("CI_ID = " + CI_Item.ID);
                foreach (DataRow row in dtrs)
                {
                    // The ID is matched as a whole entry of the comma-joined list, so 1 does not
                    // match inside 12 or 21. For the OUT direction, ordinary
                    // types count as debit (index 4/8) and the listed types count as credit (5/9).
                    if (!("," + strARR_TRX_TYPE + ",").Contains("," + row["TRX_TYPE"].ToString() + ","))
                    {
                        // For example, an OUT row with an ordinary type, TOTAL 500 and TONG_SO 2
                        // adds 500 to index 4 and 2 to index 8.
                        objItemArr[4] = Convert.ToDecimal(objItemArr[4]) + Convert.ToDecimal(row["TOTAL"]);
                        objItemArr[8] = Convert.ToInt64(objItemArr[8]) + Convert.ToInt64(row["TONG_SO"]);
                    }
                    else
                    {
                        objItemArr[5] = Convert.ToDecimal(objItemArr[5]) + Convert.ToDecimal(row["TOTAL"]);
                        objItemArr[9] = Convert.ToInt64(objItemArr[9]) + Convert.ToInt64(row["TONG_SO"]);
                    }
                }

                dtr1 = dts_In.Tables[0].Select("CI_ID = " + CI_Item.ID);
                foreach (DataRow row1 in dtr1)
                {
                    // IN rows use the opposite sides: ordinary types add to index 5 and 9, and
                    // listed types to 4 and 8. If fcnGetARR_TRX_TYPE returned an empty string, the
                    // wrapped list is ",," and no type matches. Every OUT row then counts at index
                    // 4 and every IN row at index 5.
                    if (!("," + strARR_TRX_TYPE + ",").Contains("," + row1["TRX_TYPE"].ToString() + ","))
                    {
                        objItemArr[5] = Convert.ToDecimal(objItemArr[5]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[9] = Convert.ToInt64(objItemArr[9]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    else
                    {
                        objItemArr[4] = Convert.ToDecimal(objItemArr[4]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[8] = Convert.ToInt64(objItemArr[8]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                }

                // Net position for the member. With 500 at index 4 and 300 at index 5, the 200
                // goes to index 6 and index 7 is 0. A zero or negative result goes to index 7 as
                // its absolute value, so a member with equal sides shows 0 in both.
                Amount_total = Convert.ToDecimal(objItemArr[4]) - Convert.ToDecimal(objItemArr[5]);
                if (Amount_total > 0)
                {
                    objItemArr[6] = clsCommon.fcnFomatAmount(Amount_total);
                    objItemArr[7] = 0;
                }
                else
                {
                    objItemArr[6] = 0;
                    objItemArr[7] = clsCommon.fcnFomatAmount(Math.Abs(Amount_total));
                }

                // The totals are taken here, while indexes 4 and 5 still hold numbers. The next
                // two lines replace them with formatted text, so this order must stay.
                Pay_total += Convert.ToDecimal(objItemArr[4]);//Tong doanh so chung no
                Receipt_total += Convert.ToDecimal(objItemArr[5]);//Tong doanh so chung co

                objItemArr[4] = clsCommon.fcnFomatAmount(objItemArr[4]);
                objItemArr[5] = clsCommon.fcnFomatAmount(objItemArr[5]);
                dtr = dts.Tables[0].NewRow();
                dtr.ItemArray = objItemArr;
                dts.Tables[0].Rows.Add(dtr);
            }

            lblSumDebit.Text = clsCommon.fcnFomatAmount(Pay_total);
            lblSumCredit.Text = clsCommon.fcnFomatAmount(Receipt_total);
            // Equal totals fall into the else branch, so the label reads rptChenhLechPhaiTra with
            // a difference of 0.
            if (Pay_total > Receipt_total)
            {
                Label2.Text = clsCommon.fcnGetMessage("rptChenhLechPhaiThu");
                lblDifferent.Text = clsCommon.fcnFomatAmount(Pay_total - Receipt_total);
            }
            else
            {
                Label2.Text = clsCommon.fcnGetMessage("rptChenhLechPhaiTra");
                lblDifferent.Text = clsCommon.fcnFomatAmount(Receipt_total - Pay_total);
            }


            // Kept for subPrint, which rebuilds its totals from these formatted rows. Paging does
            // not reuse it but reloads from the database.
            Session["dts"] = dts;
            grvListTrans.DataSource = dts;
            grvListTrans.PageIndex = i_intPageIndex;
            grvListTrans.DataBind();

            //Cap nhat quyen truy cap cua User
            fcnUpdateUI();

        }
        #endregion




        #region Hội sở xem chi nhánh
        /// <summary>
        /// Hàm tạo câu truy vấn cho Chi nhanh
        /// </summary>
        /// <param name="i_strCI_ID">CIID của chi nhánh đến truy vấn kết quả giao dịch trả cho HO</param>
        /// <param name="i_strCI_Date">Ngày giao dịch</param>
        /// <param name="v_strChieuGiaoDich">Chiều giao dịch mà muốn lập báo cáo</param>
        /// <returns></returns>
        private string fcnCreatSQL_BRANCH(string i_strCI_ID, string i_strCI_Date, string v_strChieuGiaoDich)
        {
            // Builds the per-counterparty query for one chosen CI. OUT groups by the receiver
            // (R_CI_ID) among rows the chosen CI sent (O_CI_ID), and IN groups by the sender among
            // rows it received. Any other direction leaves both column names empty. CI_CODE and
            // CI_NAME come from the inner join, so the loader can label rows without a member
            // list.
            string SQL = "";
            clsDAL objDAL = new clsDAL();

            string strCI_ID = "";
            string strCI_ID_ROUT = "";
            switch (v_strChieuGiaoDich.ToUpper())
            {
                case "OUT":
                    strCI_ID = "R_CI_ID";
                    strCI_ID_ROUT = "O_CI_ID";
                    break;
                case "IN":
                    strCI_ID = "O_CI_ID";
                    strCI_ID_ROUT = "R_CI_ID";
                    break;
            }

            string strSUM_AMOUNT = "";
            string strSUBSTRING = "SUBSTRING";
            if (objDAL.DataBaseType == Data.eDataBaseType.ORACLE)
            {
                strSUM_AMOUNT = " NVL(SUM(TO_NUMBER(AMOUNT)),0) AS TOTAL ";
                strSUBSTRING = "SUBSTR";
            }
            else
                strSUM_AMOUNT = " ISNULL(SUM(CONVERT(BIGINT, AMOUNT)),0) AS TOTAL ";

            string strTable;
            string strTable1;

            strTable = "TBLHHV_COMPARE";
            strTable1 = "TBLHLV_COMPARE";

            // When the chosen member is the application's own CI, the HV and LV tables are read
            // instead of HHV and HLV. The replacement strings follow this choice, so the LV and
            // ALL cases below still swap the right names.
            if (i_strCI_ID == Application["gstrCI_ID"].ToString())
            {
                strTable = "TBLHV_COMPARE";
                strTable1 = "TBLLV_COMPARE";
            }

            SQL += " SELECT O." + strCI_ID + " as CI_ID,";
            SQL += "     O.TRX_TYPE,";
            SQL += "     TBLCI_LIST.CI_CODE,";
            SQL += "     TBLCI_LIST.CI_NAME,";
            SQL += "     COUNT(O.SERIAL_NO) AS TONG_SO, ";
            SQL += strSUM_AMOUNT;
            SQL += " FROM " + strTable + " O";
            SQL += "     INNER JOIN TBLCI_LIST ON O." + strCI_ID + " = TBLCI_LIST.CI_ID";
            SQL += " WHERE O.TRX_DATE = '" + i_strCI_Date.Replace("'", "''") + "'";
            SQL += "     AND " + strSUBSTRING + "(O.RESPONSE_CODE,2,3) = '000' ";
            SQL += "     AND O.RESPONSE_CODE <> '0000' ";
            // The ID goes through long.Parse and back to text with the invariant culture. A
            // non-numeric value throws FormatException before any query runs, and only the
            // re-formatted integer is placed in the SQL.
            SQL += "     AND O." + strCI_ID_ROUT + " = "
                + long.Parse(i_strCI_ID, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);

            SQL += " GROUP BY O." + strCI_ID + ", O.TRX_DATE, O.TRX_TYPE, TBLCI_LIST.CI_CODE, TBLCI_LIST.CI_NAME ";

            // LV switches to the second table name and ALL unions both. The direction is already
            // written into the column names, so no later replacement is needed.
            switch (cboServiceType.SelectedValue.ToUpper())
            {
                case "LV":
                    SQL = SQL.Replace(strTable, strTable1);
                    break;
                case "ALL":
                    SQL = SQL + " UNION " + SQL.Replace(strTable, strTable1);
                    break;
                default:
                    break;
            }

            return SQL;
        }

        /// <summary>
        /// Phuong thuc cho nguoi dung xem noi dung bang ket qua giao dich tra cho hoi so
        /// </summary>
        /// <param name="i_intPageIndex"> Trang bat dau</param>
        /// <param name="i_strCI_ID"> CIID cua branh can truy van</param>
        /// <param name="i_strHO_ID"> CIID cua ho so can truy van</param>
        private void fcnLoadBRANCH(int i_intPageIndex, string i_strCI_ID, string i_strHO_ID)
        {
            //Lấy ngày giao dịch từ txtTrxDate
            string strWork_Date = txtTrxDate.Text;
            if (strWork_Date != "")
            {
                // Same dd/MM/yyyy to yyyyMMdd rearrangement as fcnLoadHO.
                strWork_Date = strWork_Date.Substring(6, 4) + strWork_Date.Substring(3, 2)
                + strWork_Date.Substring(0, 2);
            }

            #region Kiểm tra dữ liệu đầu vào
            // KIỂM TRA DỮ LIỆU ĐẦU VÀO NÀO (INPUT)
            if (!clsCommon.fcnCheckExistsFile(strWork_Date, "RLV_CR"))
            {
                // Branch views require the RLV_CR and RHV_CR inputs, not the _HR files the head
                // office totals use.
                MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23")
                    + " FILE RLV_CR ", MessageBoxType.Warning);
                return;
            }
            if (!clsCommon.fcnCheckExistsFile(strWork_Date, "RHV_CR"))
            {
                MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23")
                    + " FILE RHV_CR ", MessageBoxType.Warning);
                return;
            }
            #endregion


            ///Check xem HO can kiem tra đã hoàn tất tác nghiệp hay chưa
            string strTrxType = cboServiceType.SelectedValue.ToUpper();
            // i_strHO_ID receives the application's CI, so the collection check is made for the
            // head office. The queries below use i_strCI_ID, the member chosen in cboThanhVien.
            if (!clsCommon.fcnCheckCollectHO(strWork_Date, i_strHO_ID,
                strTrxType,
                "ALL"))
            {
                MessageBox1.Show("MSG400: " + clsCommon.fcnGetMessage("MSG400"), MessageBoxType.Warning);
                return;
            }

            clsDAL objDAL = new clsDAL();

            // Both queries are filtered on the chosen member, from opposite sides: OUT lists whom
            // it sent to, IN lists who sent to it.
            string strSQL_Out = fcnCreatSQL_BRANCH(i_strCI_ID, strWork_Date, "OUT");
            DataSet dts_Out = new DataSet();
            dts_Out = objDAL.fcnExecQuery(strSQL_Out);

            string strSQL_In = fcnCreatSQL_BRANCH(i_strCI_ID, strWork_Date, "IN");
            DataSet dts_In = new DataSet();
            dts_In = objDAL.fcnExecQuery(strSQL_In);

            ///Lay loai API phu cap
            string strARR_TRX_TYPE = fcnGetARR_TRX_TYPE("'LF','HN','LN','HF'");

            // Same table setup as fcnLoadHO. Rows are numbered in the order counterparties are
            // first met in dts_Out, then dts_In.
            Session.Remove("dts");
            DataSet dts = new DataSet();
            dts = fcnCreateDts_BC(dts);

            object[] objItemArr = new object[10];
            int iOrder = 0;

            decimal Pay_total = new decimal(); //Khoi tao gia tri
            decimal Receipt_total = new decimal();//Khoi tao gia tri
            decimal Amount_total = new decimal();//Khoi tao gia tri

            //Duyệt qua từng tổ chức tham gia thanh toán
            DataRow[] dtrs, dtr1;
            DataRow dtr;
            string strCI_ID = "";
            // Consumes dts_Out. Each pass takes the CI of the first remaining row, adds up and
            // removes all OUT rows for that CI, then does the same with its IN rows, so every
            // counterparty gives one report row. The first row matches its own filter, so each
            // pass removes at least that row and the loop ends.
            while (dts_Out.Tables[0].Rows.Count > 0)
            {
                strCI_ID = dts_Out.Tables[0].Rows[0]["CI_ID"].ToString();

                objItemArr[0] = iOrder = iOrder + 1;
                objItemArr[1] = strCI_ID;
                objItemArr[2] = dts_Out.Tables[0].Rows[0]["CI_CODE"].ToString();
                objItemArr[3] = dts_Out.Tables[0].Rows[0]["CI_NAME"].ToString();
                objItemArr[4] = 0;
                objItemArr[5] = 0;
                objItemArr[6] = 0;
                objItemArr[7] = 0;
                objItemArr[8] = 0;
                objItemArr[9] = 0;


                // Select returns an array, so removing rows from the table inside the foreach does
                // not disturb the enumeration.
                dtrs = dts_Out.Tables[0].Select("CI_ID = " + strCI_ID);
                foreach (DataRow row in dtrs)
                {
                    if (!("," + strARR_TRX_TYPE + ",").Contains("," + row["TRX_TYPE"].ToString() + ","))
                    {
                        objItemArr[4] = Convert.ToDecimal(objItemArr[4]) + Convert.ToDecimal(row["TOTAL"]);
                        objItemArr[8] = Convert.ToInt64(objItemArr[8]) + Convert.ToInt64(row["TONG_SO"]);
                    }
                    else
                    {
                        objItemArr[5] = Convert.ToDecimal(objItemArr[5]) + Convert.ToDecimal(row["TOTAL"]);
                        objItemArr[9] = Convert.ToInt64(objItemArr[9]) + Convert.ToInt64(row["TONG_SO"]);
                    }
                    //xoa dong
                    dts_Out.Tables[0].Rows.Remove(row);
                }

                // Removing the matched IN rows here stops the second loop from listing this CI
                // again.
                dtr1 = dts_In.Tables[0].Select("CI_ID = " + strCI_ID);
                foreach (DataRow row1 in dtr1)
                {
                    if (!("," + strARR_TRX_TYPE + ",").Contains("," + row1["TRX_TYPE"].ToString() + ","))
                    {
                        objItemArr[5] = Convert.ToDecimal(objItemArr[5]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[9] = Convert.ToInt64(objItemArr[9]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    else
                    {
                        objItemArr[4] = Convert.ToDecimal(objItemArr[4]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[8] = Convert.ToInt64(objItemArr[8]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    //xoa dong
                    dts_In.Tables[0].Rows.Remove(row1);
                }

                // Same net rule as in fcnLoadHO: a positive result goes to index 6, zero or
                // negative to index 7 as an absolute value.
                Amount_total = Convert.ToDecimal(objItemArr[4]) - Convert.ToDecimal(objItemArr[5]);
                if (Amount_total > 0)
                {
                    objItemArr[6] = clsCommon.fcnFomatAmount(Amount_total);
                    objItemArr[7] = 0;
                }
                else
                {
                    objItemArr[6] = 0;
                    objItemArr[7] = clsCommon.fcnFomatAmount(Math.Abs(Amount_total));
                }

                // Summed before indexes 4 and 5 are turned into formatted strings below.
                Pay_total += Convert.ToDecimal(objItemArr[4]);//Tong doanh so chung no
                Receipt_total += Convert.ToDecimal(objItemArr[5]);//Tong doanh so chung co

                objItemArr[4] = clsCommon.fcnFomatAmount(objItemArr[4]);
                objItemArr[5] = clsCommon.fcnFomatAmount(objItemArr[5]);
                dtr = dts.Tables[0].NewRow();
                dtr.ItemArray = objItemArr;
                dts.Tables[0].Rows.Add(dtr);
            }

            // Whatever is left in dts_In belongs to CIs with IN rows but no OUT rows. They are
            // appended after the OUT-driven rows, continuing the numbering, with both sides
            // starting from zero.
            while (dts_In.Tables[0].Rows.Count > 0)
            {
                strCI_ID = dts_In.Tables[0].Rows[0]["CI_ID"].ToString();

                objItemArr[0] = iOrder = iOrder + 1;
                objItemArr[1] = strCI_ID;
                objItemArr[2] = dts_In.Tables[0].Rows[0]["CI_CODE"].ToString();
                objItemArr[3] = dts_In.Tables[0].Rows[0]["CI_NAME"].ToString();
                objItemArr[4] = 0;
                objItemArr[5] = 0;
                objItemArr[6] = 0;
                objItemArr[7] = 0;
                objItemArr[8] = 0;
                objItemArr[9] = 0;

                // Only IN rows remain for this CI, so ordinary types go to index 5 and 9 and
                // listed types to 4 and 8.
                dtr1 = dts_In.Tables[0].Select("CI_ID = " + strCI_ID);
                foreach (DataRow row1 in dtr1)
                {
                    if (!("," + strARR_TRX_TYPE + ",").Contains("," + row1["TRX_TYPE"].ToString() + ","))
                    {
                        objItemArr[5] = Convert.ToDecimal(objItemArr[5]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[9] = Convert.ToInt64(objItemArr[9]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    else
                    {
                        objItemArr[4] = Convert.ToDecimal(objItemArr[4]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[8] = Convert.ToInt64(objItemArr[8]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    //xoa dong
                    dts_In.Tables[0].Rows.Remove(row1);
                }

                Amount_total = Convert.ToDecimal(objItemArr[4]) - Convert.ToDecimal(objItemArr[5]);
                if (Amount_total > 0)
                {
                    objItemArr[6] = clsCommon.fcnFomatAmount(Amount_total);
                    objItemArr[7] = 0;
                }
                else
                {
                    objItemArr[6] = 0;
                    objItemArr[7] = clsCommon.fcnFomatAmount(Math.Abs(Amount_total));
                }

                Pay_total += Convert.ToDecimal(objItemArr[4]);//Tong doanh so chung no
                Receipt_total += Convert.ToDecimal(objItemArr[5]);//Tong doanh so chung co

                objItemArr[4] = clsCommon.fcnFomatAmount(objItemArr[4]);
                objItemArr[5] = clsCommon.fcnFomatAmount(objItemArr[5]);
                dtr = dts.Tables[0].NewRow();
                dtr.ItemArray = objItemArr;
                dts.Tables[0].Rows.Add(dtr);
            }


            lblSumDebit.Text = clsCommon.fcnFomatAmount(Pay_total);
            lblSumCredit.Text = clsCommon.fcnFomatAmount(Receipt_total);

            // As in the head office load, equal totals show rptChenhLechPhaiTra with 0.
            if (Pay_total > Receipt_total)
            {
                Label2.Text = clsCommon.fcnGetMessage("rptChenhLechPhaiThu");
                lblDifferent.Text = clsCommon.fcnFomatAmount(Pay_total - Receipt_total);
            }
            else
            {
                Label2.Text = clsCommon.fcnGetMessage("rptChenhLechPhaiTra");
                lblDifferent.Text = clsCommon.fcnFomatAmount(Receipt_total - Pay_total);
            }

            // Replaces the empty table subUpLoadList stored, so subPrint prints this member's
            // rows.
            Session["dts"] = dts;
            grvListTrans.DataSource = dts;
            grvListTrans.PageIndex = i_intPageIndex;
            grvListTrans.DataBind();

            //Cap nhat quyen truy cap cua User
            fcnUpdateUI();

        }
        #endregion

        #region Chi nhánh

        /// <summary>
        /// Hàm tạo câu truy vấn cho CHI NHANH
        /// </summary>
        /// <param name="i_strCI_ID">CIID của chi nhánh đến truy vấn kết quả giao dịch trả cho HO</param>
        /// <param name="i_strCI_Date">Ngày giao dịch</param>
        /// <param name="v_strChieuGiaoDich">Chiều giao dịch mà muốn lập báo cáo</param>
        /// <returns string></returns>
        private string fcnCreatSQL_CI(string i_strCI_ID, string i_strCI_Date, string v_strChieuGiaoDich)
        {
            // Same shape as fcnCreatSQL_BRANCH but always starts from TBLHV_COMPARE. LV swaps it
            // for TBLLV_COMPARE and ALL unions both. fcnLoadCI passes the application's CI as the
            // ID, which is placed directly after the equals sign.
            string SQL = "";
            clsDAL objDAL = new clsDAL();

            string strCI_ID = "";
            string strCI_ID_ROUT = "";
            // OUT keys rows by receiver among rows this CI sent, and IN keys them by sender among
            // rows it received.
            switch (v_strChieuGiaoDich.ToUpper())
            {
                case "OUT":
                    strCI_ID = "R_CI_ID";
                    strCI_ID_ROUT = "O_CI_ID";
                    break;
                case "IN":
                    strCI_ID = "O_CI_ID";
                    strCI_ID_ROUT = "R_CI_ID";
                    break;
            }

            string strSUM_AMOUNT = "";
            string strSUBSTRING = "SUBSTRING";
            if (objDAL.DataBaseType == Data.eDataBaseType.ORACLE)
            {
                strSUM_AMOUNT = " NVL(SUM(TO_NUMBER(AMOUNT)),0) AS TOTAL ";
                strSUBSTRING = "SUBSTR";
            }
            else
                strSUM_AMOUNT = " ISNULL(SUM(CONVERT(BIGINT, AMOUNT)),0) AS TOTAL ";


            SQL += " SELECT O." + strCI_ID + " as CI_ID,";
            SQL += "     O.TRX_TYPE,";
            SQL += "     TBLCI_LIST.CI_CODE,";
            SQL += "     TBLCI_LIST.CI_NAME,";
            SQL += "     COUNT(O.SERIAL_NO) AS TONG_SO, ";
            SQL += strSUM_AMOUNT;
            SQL += " FROM TBLHV_COMPARE O";
            SQL += "     INNER JOIN TBLCI_LIST ON O." + strCI_ID + " = TBLCI_LIST.CI_ID";
            SQL += " WHERE O.TRX_DATE = '" + i_strCI_Date.Replace("'", "''") + "'";
            SQL += "     AND " + strSUBSTRING + "(O.RESPONSE_CODE,2,3) = '000' ";
            SQL += "     AND O.RESPONSE_CODE <> '0000' ";
            SQL += "     AND O." + strCI_ID_ROUT + " = " + i_strCI_ID;

            SQL += " GROUP BY O." + strCI_ID + ", O.TRX_DATE, O.TRX_TYPE, TBLCI_LIST.CI_CODE, TBLCI_LIST.CI_NAME ";

            switch (cboServiceType.SelectedValue.ToUpper())
            {
                case "LV":
                    SQL = SQL.Replace("TBLHV_COMPARE", "TBLLV_COMPARE");
                    break;
                case "ALL":
                    SQL = SQL + " UNION " + SQL.Replace("TBLHV_COMPARE", "TBLLV_COMPARE");
                    break;
                default:
                    break;
            }

            return SQL;
        }

        /// <summary>
        /// Phuong thuc cho nguoi dung xem noi dung bang ket qua giao dich tra cho hoi so
        /// </summary>
        /// <param name="i_intPageIndex"> Trang bat dau</param>
        /// <param name="i_strCI_ID"> CI_ID cua branh can tra cuu</param>
        private void fcnLoadCI(int i_intPageIndex, string i_strCI_ID)
        {

            //Lấy ngày giao dịch từ txtTrxDate
            string strWork_Date = txtTrxDate.Text;
            if (strWork_Date != "")
            {
                // Same date rearrangement as the other loads, applied to text already checked by
                // fcnValidDate.
                strWork_Date = strWork_Date.Substring(6, 4) + strWork_Date.Substring(3, 2)
                + strWork_Date.Substring(0, 2);
            }

            #region Kiểm tra dữ liệu đầu vào
            // KIỂM TRA DỮ LIỆU ĐẦU VÀO NÀO (INPUT)
            if (!clsCommon.fcnCheckExistsFile(strWork_Date, "RLV_CR"))
            {
                MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23")
                    + " FILE RLV_CR ", MessageBoxType.Warning);
                return;
            }
            if (!clsCommon.fcnCheckExistsFile(strWork_Date, "RHV_CR"))
            {
                MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23")
                    + " FILE RHV_CR ", MessageBoxType.Warning);
                return;
            }
            #endregion




            ///Check xem branh co tac nghiep hay chua
            string strTrxType = cboServiceType.SelectedValue.ToUpper();
            // Checks collection with fcnCheckCollect for the CI itself, whereas both head office
            // paths call fcnCheckCollectHO.
            if (!clsCommon.fcnCheckCollect(strWork_Date, i_strCI_ID, strTrxType,
                "ALL"))
            {
                MessageBox1.Show("MSG400: " + clsCommon.fcnGetMessage("MSG400"), MessageBoxType.Warning);
                return;
            }

            clsDAL objDAL = new clsDAL();

            // The OUT and IN queries both filter on the application's CI, so every resulting row
            // describes one of its counterparties.
            string strSQL_Out = fcnCreatSQL_CI(i_strCI_ID, strWork_Date, "OUT");
            DataSet dts_Out = new DataSet();
            dts_Out = objDAL.fcnExecQuery(strSQL_Out);

            string strSQL_In = fcnCreatSQL_CI(i_strCI_ID, strWork_Date, "IN");
            DataSet dts_In = new DataSet();
            dts_In = objDAL.fcnExecQuery(strSQL_In);

            ///Lay loai API phu cap
            string strARR_TRX_TYPE = fcnGetARR_TRX_TYPE("'LF','HN','LN','HF'");

            Session.Remove("dts");
            DataSet dts = new DataSet();
            dts = fcnCreateDts_BC(dts);

            object[] objItemArr = new object[10];
            int iOrder = 0;

            decimal Pay_total = new decimal(); //Khoi tao gia tri
            decimal Receipt_total = new decimal();//Khoi tao gia tri
            decimal Amount_total = new decimal();//Khoi tao gia tri

            //Duyệt qua từng tổ chức tham gia thanh toán
            DataRow[] dtrs, dtr1;
            DataRow dtr;
            string strCI_ID = "";
            // Same OUT-then-IN consumption as fcnLoadBRANCH. Each counterparty of the
            // application's own CI gives exactly one report row.
            while (dts_Out.Tables[0].Rows.Count > 0)
            {
                strCI_ID = dts_Out.Tables[0].Rows[0]["CI_ID"].ToString();

                objItemArr[0] = iOrder = iOrder + 1;
                objItemArr[1] = strCI_ID;
                objItemArr[2] = dts_Out.Tables[0].Rows[0]["CI_CODE"].ToString();
                objItemArr[3] = dts_Out.Tables[0].Rows[0]["CI_NAME"].ToString();
                objItemArr[4] = 0;
                objItemArr[5] = 0;
                objItemArr[6] = 0;
                objItemArr[7] = 0;
                objItemArr[8] = 0;
                objItemArr[9] = 0;


                // Select returns a snapshot array, so the removals in this loop are safe for the
                // enumeration and shrink the while condition.
                dtrs = dts_Out.Tables[0].Select("CI_ID = " + strCI_ID);
                foreach (DataRow row in dtrs)
                {
                    if (!("," + strARR_TRX_TYPE + ",").Contains("," + row["TRX_TYPE"].ToString() + ","))
                    {
                        objItemArr[4] = Convert.ToDecimal(objItemArr[4]) + Convert.ToDecimal(row["TOTAL"]);
                        objItemArr[8] = Convert.ToInt64(objItemArr[8]) + Convert.ToInt64(row["TONG_SO"]);
                    }
                    else
                    {
                        objItemArr[5] = Convert.ToDecimal(objItemArr[5]) + Convert.ToDecimal(row["TOTAL"]);
                        objItemArr[9] = Convert.ToInt64(objItemArr[9]) + Convert.ToInt64(row["TONG_SO"]);
                    }

                    //xoa dong
                    dts_Out.Tables[0].Rows.Remove(row);
                }

                // Matching IN rows are folded into the same report row and removed, so the
                // leftover loop below skips this CI.
                dtr1 = dts_In.Tables[0].Select("CI_ID = " + strCI_ID);
                foreach (DataRow row1 in dtr1)
                {
                    if (!("," + strARR_TRX_TYPE + ",").Contains("," + row1["TRX_TYPE"].ToString() + ","))
                    {
                        objItemArr[5] = Convert.ToDecimal(objItemArr[5]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[9] = Convert.ToInt64(objItemArr[9]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    else
                    {
                        objItemArr[4] = Convert.ToDecimal(objItemArr[4]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[8] = Convert.ToInt64(objItemArr[8]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    //xoa dong
                    dts_In.Tables[0].Rows.Remove(row1);
                }

                // Positive net goes to ChenhLechNo, otherwise the absolute value goes to
                // ChenhLechCo.
                Amount_total = Convert.ToDecimal(objItemArr[4]) - Convert.ToDecimal(objItemArr[5]);
                if (Amount_total > 0)
                {
                    objItemArr[6] = clsCommon.fcnFomatAmount(Amount_total);
                    objItemArr[7] = 0;
                }
                else
                {
                    objItemArr[6] = 0;
                    objItemArr[7] = clsCommon.fcnFomatAmount(Math.Abs(Amount_total));
                }

                // Must run while indexes 4 and 5 still hold decimals, before the formatting lines
                // replace them.
                Pay_total += Convert.ToDecimal(objItemArr[4]);//Tong doanh so chung no
                Receipt_total += Convert.ToDecimal(objItemArr[5]);//Tong doanh so chung co

                objItemArr[4] = clsCommon.fcnFomatAmount(objItemArr[4]);
                objItemArr[5] = clsCommon.fcnFomatAmount(objItemArr[5]);
                dtr = dts.Tables[0].NewRow();
                dtr.ItemArray = objItemArr;
                dts.Tables[0].Rows.Add(dtr);
            }

            // Leftover IN rows belong to counterparties that only sent to this CI. They are listed
            // last, continuing the sequence.
            while (dts_In.Tables[0].Rows.Count > 0)
            {
                strCI_ID = dts_In.Tables[0].Rows[0]["CI_ID"].ToString();

                objItemArr[0] = iOrder = iOrder + 1;
                objItemArr[1] = strCI_ID;
                objItemArr[2] = dts_In.Tables[0].Rows[0]["CI_CODE"].ToString();
                objItemArr[3] = dts_In.Tables[0].Rows[0]["CI_NAME"].ToString();
                objItemArr[4] = 0;
                objItemArr[5] = 0;
                objItemArr[6] = 0;
                objItemArr[7] = 0;
                objItemArr[8] = 0;
                objItemArr[9] = 0;

                dtr1 = dts_In.Tables[0].Select("CI_ID = " + strCI_ID);
                foreach (DataRow row1 in dtr1)
                {
                    if (!("," + strARR_TRX_TYPE + ",").Contains("," + row1["TRX_TYPE"].ToString() + ","))
                    {
                        objItemArr[5] = Convert.ToDecimal(objItemArr[5]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[9] = Convert.ToInt64(objItemArr[9]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    else
                    {
                        objItemArr[4] = Convert.ToDecimal(objItemArr[4]) + Convert.ToDecimal(row1["TOTAL"]);
                        objItemArr[8] = Convert.ToInt64(objItemArr[8]) + Convert.ToInt64(row1["TONG_SO"]);
                    }
                    //xoa dong
                    dts_In.Tables[0].Rows.Remove(row1);
                }

                // With only IN rows, a positive net here comes from listed types at index 4.
                Amount_total = Convert.ToDecimal(objItemArr[4]) - Convert.ToDecimal(objItemArr[5]);
                if (Amount_total > 0)
                {
                    objItemArr[6] = clsCommon.fcnFomatAmount(Amount_total);
                    objItemArr[7] = 0;
                }
                else
                {
                    objItemArr[6] = 0;
                    objItemArr[7] = clsCommon.fcnFomatAmount(Math.Abs(Amount_total));
                }

                Pay_total += Convert.ToDecimal(objItemArr[4]);//Tong doanh so chung no
                Receipt_total += Convert.ToDecimal(objItemArr[5]);//Tong doanh so chung co

                objItemArr[4] = clsCommon.fcnFomatAmount(objItemArr[4]);
                objItemArr[5] = clsCommon.fcnFomatAmount(objItemArr[5]);
                dtr = dts.Tables[0].NewRow();
                dtr.ItemArray = objItemArr;
                dts.Tables[0].Rows.Add(dtr);
            }


            lblSumDebit.Text = clsCommon.fcnFomatAmount(Pay_total);
            lblSumCredit.Text = clsCommon.fcnFomatAmount(Receipt_total);
            // Equal totals fall into the else branch and show rptChenhLechPhaiTra with 0.
            if (Pay_total > Receipt_total)
            {
                Label2.Text = clsCommon.fcnGetMessage("rptChenhLechPhaiThu");
                lblDifferent.Text = clsCommon.fcnFomatAmount(Pay_total - Receipt_total);
            }
            else
            {
                Label2.Text = clsCommon.fcnGetMessage("rptChenhLechPhaiTra");
                lblDifferent.Text = clsCommon.fcnFomatAmount(Receipt_total - Pay_total);
            }

            // Replaces the empty placeholder in Session so printing uses this table.
            Session["dts"] = dts;
            grvListTrans.DataSource = dts;
            grvListTrans.PageIndex = i_intPageIndex;
            grvListTrans.DataBind();

            //Cap nhat quyen truy cap cua User
            fcnUpdateUI();

        }
        #endregion

        /// <summary>
        /// Cap nhat giao dien chuong trinh
        /// </summary>
        private void fcnUpdateUI()
        {
            // Called only at the end of a completed load, so the print item comes back only when a
            // table was built. Every early return leaves it disabled as subUpLoadList set it.
            Menu1.Items[1].Enabled = clsCommon.fcnGetActionRight(this.Session["gstrLoginID"].ToString(),
                53, "PRINT");
        }

        private void subUpLoadList(int iPageIndex)
        {
            // A date that fcnValidDate rejects stops the load before anything is reset, so the
            // previous grid, totals and Session table stay in place.
            if (!clsCommon.fcnValidDate(this.txtTrxDate.Text))
            {
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                return;
            }

            /// Khoi gan lai gia tri rong
            Session.Remove("dts");
            // Clears totals, grid and print access first, so a load that stops at a file or
            // collection check shows an empty result rather than the previous one.
            lblSumCredit.Text = "0";
            lblSumDebit.Text = "0";
            lblTongSo.Text = "0";
            lblDifferent.Text = "0";
            grvListTrans.DataSource = null;
            grvListTrans.DataBind();

            lblCount.Visible = false;
            lblTongSo.Visible = false;
            Menu1.Items[1].Enabled = false;

            DataSet dts = new DataSet();
            // An empty ten-column table is put in Session before loading, so Session["dts"] holds
            // a table even when the chosen load returns early. Each load replaces it on success.
            dts = fcnCreateDts_BC(dts);
            Session["dts"] = dts;

            //Kiem tra xem HO hay Branch
            if (chkHoiSoChinh.Enabled) //HO
            {
                // The mode comes from the Enabled flags, which the controls keep across postbacks.
                // Checkbox enabled with the member list disabled means head office totals, both
                // enabled means one member seen by the head office, and checkbox disabled means
                // the single-CI view.
                if (!cboThanhVien.Enabled) //HO
                {
                    fcnLoadHO(iPageIndex);
                }
                else
                {
                    string strCI_ID = Application["gstrCI_ID"].ToString();

                    //Kiểm tra quyền HO+Thành viên Click để hiển thị thông tin cho dữ liệu HO và chi nhánh
                    string strHO_ID = cboThanhVien.SelectedValue;
                    // The member chosen in the list goes first as the CI to report on, and the
                    // application's CI second as the head office whose collection status is
                    // checked.
                    fcnLoadBRANCH(iPageIndex, strHO_ID, strCI_ID);
                }
            }
            else //branh
            {
                string strCI_ID = Application["gstrCI_ID"].ToString();
                // The single-CI view always reports on the application's own CI; no member choice
                // is involved.
                fcnLoadCI(iPageIndex, strCI_ID);
            }
        }

        /// <summary>
        /// Returns the CI_Name for an ID, or an empty string when TBLCI_LIST has no such row. Uses
        /// the shared objDAL field.
        /// </summary>
        private string fcnGetCIName(string i_strCI_ID)
        {
            try
            {
                string CI_Name = "";
                string strSql = " SELECT CI_Name FROM TBLCI_LIST WHERE CI_ID = '" + i_strCI_ID + "' ";
                DataSet dts = objDAL.fcnExecQuery(strSql);
                if (dts.Tables[0].Rows.Count > 0)
                {
                    CI_Name = dts.Tables[0].Rows[0]["CI_Name"].ToString();
                }
                return CI_Name;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Same lookup as fcnGetCIName but returns CI_Code, or an empty string when there is no
        /// row. Page_Load passes the result to fcnCheckCIHO.
        /// </summary>
        private string fcnGetCICode(string i_strCI_ID)
        {
            try
            {
                string CI_Name = "";
                string strSql = " SELECT CI_Code FROM TBLCI_LIST WHERE CI_ID = '" + i_strCI_ID + "' ";
                DataSet dts = objDAL.fcnExecQuery(strSql);
                if (dts.Tables[0].Rows.Count > 0)
                {
                    CI_Name = dts.Tables[0].Rows[0]["CI_Code"].ToString();
                }
                return CI_Name;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #region Create Data Set

        /// <summary>
        /// Builds an eight-column table named tbl inside a DataSet named ods. The passed set is
        /// cleared and then replaced by a new one, so callers must use the returned set.
        /// </summary>
        private DataSet fcnCreateDts(DataSet dts)
        {
            dts.Clear();
            dts = new DataSet("ods");
            dts.Tables.Add("tbl");

            System.Data.DataColumnCollection columns = dts.Tables["tbl"].Columns;
            columns.Add("TT");
            columns.Add("NGANHANG_ID");
            columns.Add("MaNganHang");
            columns.Add("TenNganHang");
            columns.Add("DoanhSoNo");
            columns.Add("DoanhSoCo");
            columns.Add("ChenhLechNo");
            columns.Add("ChenhLechCo");

            return dts;
        }

        /// <summary>
        /// Same as fcnCreateDts plus SoMonNo and SoMonCo; the load methods' objItemArr indexes 0 to
        /// 9 depend on this column order. The columns are added without a type, so they take the
        /// DataColumn default of string and the stored amounts and counts are text.
        /// </summary>
        private DataSet fcnCreateDts_BC(DataSet dts)
        {
            dts.Clear();
            dts = new DataSet("ods");
            dts.Tables.Add("tbl");

            System.Data.DataColumnCollection columns = dts.Tables["tbl"].Columns;
            columns.Add("TT");
            columns.Add("NGANHANG_ID");
            columns.Add("MaNganHang");
            columns.Add("TenNganHang");
            columns.Add("DoanhSoNo");
            columns.Add("DoanhSoCo");
            columns.Add("ChenhLechNo");
            columns.Add("ChenhLechCo");
            columns.Add("SoMonNo");
            columns.Add("SoMonCo");

            return dts;
        }

        #endregion

        /// <summary>
        /// Looks up the TBLSERVICE_LIST rows whose SERV_CODE is in the given list, which must
        /// already be quoted and comma-separated SQL. Returns their IDs joined by commas: IDs 3 and
        /// 8 give "3,8", and no match gives an empty string.
        /// </summary>
        private string fcnGetARR_TRX_TYPE(string i_strARR_TRX_TYPE)
        {
            string strARR_TRX_TYPE = "";
            TBLSERVICE_LISTModule objTBLSERVICE_LISTModule = new TBLSERVICE_LISTModule();

            string strSQL = "FROM TBLSERVICE_LIST WHERE SERV_CODE IN (" + i_strARR_TRX_TYPE + ")";
            List<TBLSERVICE_LIST> lstTBLSERVICE_LIST = objTBLSERVICE_LISTModule.GetByQueryString(strSQL);
            foreach (TBLSERVICE_LIST SERVICE_LIST in lstTBLSERVICE_LIST)
            {
                strARR_TRX_TYPE += SERVICE_LIST.ID + ",";
            }
            // Trims the trailing comma added after the last ID; with no rows there is nothing to
            // trim.
            if (strARR_TRX_TYPE.Length > 0)
                strARR_TRX_TYPE = strARR_TRX_TYPE.Substring(0, strARR_TRX_TYPE.Length - 1);

            return strARR_TRX_TYPE;
        }

        private void subPrint()
        {
            try
            {
                // The table from the last load, or the empty placeholder if the last load stopped
                // early. Its amount and count cells are formatted strings.
                DataSet dts = (DataSet)this.Session["dts"];

                // gửi tên parameter dưới dạng chuỗi
                string[] arrPara = new string[32];
                //khởi tạo chuỗi giá trị cùng với tên của parameter ở trên
                string[] arrParaValue = new string[32];

                // arrPara and arrParaValue pair each report parameter name with its value by
                // index. The report viewer receives both arrays together.
                arrPara[31] = "CI_VERSION";
                arrParaValue[31] = clsCommon.fcnGetENVControl("CI_VERSION");

                arrPara[0] = "TieuDe";
                arrPara[23] = "BieuMau";

                // Head office totals mode gets the rptBangKetQuaTTChoHO title and form code
                // TTLNH-21; the other two modes share TTLNH-20.
                if (this.chkHoiSoChinh.Enabled && !this.cboThanhVien.Enabled)
                {
                    arrParaValue[0] = clsCommon.fcnGetMessage("rptBangKetQuaTTChoHO").ToUpper();
                    arrParaValue[23] = "TTLNH-21";
                }
                else
                {
                    arrParaValue[0] = clsCommon.fcnGetMessage("rptBangKetQuaTTCuaDVThanhVien").ToUpper();
                    arrParaValue[23] = "TTLNH-20";
                }

                arrPara[1] = "LoaiGiaoDich";
                // The service label follows the same LV, HV and ALL values used by the queries;
                // any other value leaves slot 1 unset.
                switch (this.cboServiceType.SelectedValue.ToString().ToUpper())
                {
                    case "LV":
                        arrParaValue[1] = clsCommon.fcnGetMessage("Trxmsg47");
                        break;
                    case "HV":
                        arrParaValue[1] = clsCommon.fcnGetMessage("Trxmsg48");
                        break;
                    case "ALL":
                        arrParaValue[1] = clsCommon.fcnGetMessage("rptTatCa");
                        break;
                    default:
                        break;
                }

                arrPara[2] = "NganHang";
                arrParaValue[2] = "";

                arrPara[30] = "CI_CODE";

                if (this.cboThanhVien.Enabled) //Là chế độ HO xem cho chi nhánh
                {
                    // When the member list is enabled, the bank line uses the chosen member's code
                    // and its name from fcnGetCIName_ByCI_ID. An empty selection leaves slot 2 as
                    // an empty string.
                    if (this.cboThanhVien.SelectedValue != "")
                    {
                        arrParaValue[2] = this.cboThanhVien.SelectedItem.Text + " - " + 
                            clsCommon.fcnGetCIName_ByCI_ID(this.cboThanhVien.SelectedValue);
                        arrParaValue[30] = this.cboThanhVien.SelectedItem.Text;
                    }

                }
                else
                {
                    TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                    TBLCI_LIST objTBLCI_LIST = objTBLCI_LISTModule.GetById(long.Parse(strCI_ID));
                    arrParaValue[30] = objTBLCI_LIST.CI_CODE;

                    if (this.chkHoiSoChinh.Enabled) //Là chế độ HO xem giao dịch HO
                    {
                        // For the head office's own report, a CI with CI_CLASS S is named by its
                        // own code and name. Any other class is named by its TBLCI_SYSTEM record,
                        // falling back to the CI itself when that record is missing.
                        if (objTBLCI_LIST.CI_CLASS.ToUpper() == "S")
                        {
                            arrParaValue[2] = objTBLCI_LIST.CI_CODE + " - " + objTBLCI_LIST.CI_NAME;
                        }
                        else
                        {
                            TBLCI_SYSTEMModule objTBLCI_SYSTEMModule = new TBLCI_SYSTEMModule();
                            TBLCI_SYSTEM objTBLCI_SYSTEM = objTBLCI_SYSTEMModule.GetById((long)objTBLCI_LIST.CI_SYSTEM_ID);

                            if (objTBLCI_SYSTEM != null)
                                arrParaValue[2] = objTBLCI_SYSTEM.ID + " - " + objTBLCI_SYSTEM.CI_SYSTEM_NAME;
                            else
                                arrParaValue[2] = objTBLCI_LIST.CI_CODE + " - " + objTBLCI_LIST.CI_NAME;
                        }
                    }
                    else //Là chế độ Chi nhánh xem GD Chi nhánh
                    {
                        arrParaValue[2] = objTBLCI_LIST.CI_CODE + " - " + objTBLCI_LIST.CI_NAME;
                    }

                }

                arrPara[3] = "ThanhToanDienTuLienNganHang";
                arrParaValue[3] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();

                arrPara[4] = "lblNgayGiaoDich";
                arrParaValue[4] = clsCommon.fcnGetMessage("IGB00L1");

                arrPara[5] = "lblDichVu";
                arrParaValue[5] = clsCommon.fcnGetMessage("rptDichVu");

                arrPara[6] = "lblNganHang";
                arrParaValue[6] = clsCommon.fcnGetMessage("rptNganHang");

                arrPara[7] = "SoTT";
                arrParaValue[7] = clsCommon.fcnGetMessage("rptSTT");

                arrPara[8] = "MaNganHang";
                arrParaValue[8] = clsCommon.fcnGetMessage("rptMaNH");

                arrPara[9] = "TenNH";
                arrParaValue[9] = clsCommon.fcnGetMessage("rptTenNH");

                arrPara[10] = "DoanhSo";
                arrParaValue[10] = clsCommon.fcnGetMessage("rptDoanhSo");

                arrPara[11] = "ChenhLech";
                arrParaValue[11] = clsCommon.fcnGetMessage("rptChenhLech");

                arrPara[12] = "No";
                arrParaValue[12] = clsCommon.fcnGetMessage("rptNo");

                arrPara[13] = "Co";
                arrParaValue[13] = clsCommon.fcnGetMessage("rptCo");

                arrPara[14] = "SM";
                arrParaValue[14] = clsCommon.fcnGetMessage("rptSoMon");

                arrPara[15] = "TongCong";
                arrParaValue[15] = clsCommon.fcnGetMessage("rptTongCong");

                arrPara[16] = "lblChenhLechPhaiTra";
                arrParaValue[16] = this.Label2.Text;

                arrPara[17] = "lblSoTienBangChu";
                arrParaValue[17] = clsCommon.fcnGetMessage("rptSoTienBangChu");

                arrPara[18] = "ChenhLechPhaiTra";
                arrParaValue[18] = this.lblDifferent.Text;

                arrPara[19] = "SoTienBangChu"; //Số tiền bằng chữ

                // Both comma and dot are stripped before parsing, so a label of 1,234,500 becomes
                // 1234500 for the amount in words. Either character is treated as a grouping mark.
                decimal SODU_DAUKY = Convert.ToDecimal(lblDifferent.Text.Replace(",", "").Replace(".", ""));
                string ddd1 = "";
                string dongso = "";

                // Vietnamese sessions get the default word conversion with the đồng suffix. Any
                // other language uses the ENG conversion with VND.
                if (Session["gstrlanguage"].ToString() == "vi-VN")
                {
                    ddd1 = NumberToChar.NumberToChar.fcnToChar(SODU_DAUKY) + "";
                    dongso = " đồng";
                }
                else
                {
                    dongso = " VND";
                    ddd1 = NumberToChar.NumberToChar.fcnToChar(SODU_DAUKY, "ENG") + "";
                }

                // An empty word conversion leaves the parameter as an empty string, without a
                // currency suffix.
                if (ddd1.Trim().Length > 0)
                {
                    arrParaValue[19] = clsCommon.fcnFormatMoneyChar(ddd1) + dongso;
                }
                else
                {
                    arrParaValue[19] = "";
                }

                arrPara[20] = "LapBang";
                arrParaValue[20] = clsCommon.fcnGetMessage("rptLapBang").ToUpper();

                arrPara[21] = "KiemSoat";
                arrParaValue[21] = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper();

                arrPara[22] = "NgayGiaoDich";
                // The date box is used when filled; otherwise strCI_Date is rearranged from
                // yyyyMMdd to dd/MM/yyyy.
                if (txtTrxDate.Text != "")
                {
                    arrParaValue[22] = txtTrxDate.Text;
                }
                else
                {
                    arrParaValue[22] = strCI_Date.Substring(6, 2) + "/" + strCI_Date.Substring(4, 2) + "/" + strCI_Date.Substring(0, 4);
                }

                #region
                // xác định các giá trị cho tổng trên BC
                int SOMONNO = 0;
                int SOMONCO = 0;
                decimal DOANHSONO = 0;
                decimal DOANHSOCO = 0;
                decimal CHENHLECHNO = 0;
                decimal CHENHLECHCO = 0;

                // The report totals are recomputed from the stored rows rather than read from the
                // labels, stripping separators the same way. For example, SoMonNo values 2 and 5
                // give 7.
                foreach (DataRow dtr in dts.Tables[0].Rows)
                {
                    SOMONNO += int.Parse(dtr["SoMonNo"].ToString().Replace(",", "").Replace(".", ""));
                    SOMONCO += int.Parse(dtr["SoMonCo"].ToString().Replace(",", "").Replace(".", ""));
                    DOANHSONO += decimal.Parse(dtr["DoanhSoNo"].ToString().Replace(",", "").Replace(".", ""));
                    DOANHSOCO += decimal.Parse(dtr["DoanhSoCo"].ToString().Replace(",", "").Replace(".", ""));
                    CHENHLECHNO += decimal.Parse(dtr["ChenhLechNo"].ToString().Replace(",", "").Replace(".", ""));
                    CHENHLECHCO += decimal.Parse(dtr["ChenhLechCo"].ToString().Replace(",", "").Replace(".", ""));
                }

                arrPara[24] = "TongSoMonNo";
                arrParaValue[24] = SOMONNO.ToString();

                arrPara[25] = "TongSoMonCo";
                arrParaValue[25] = SOMONCO.ToString();

                arrPara[26] = "TongDoanhSoNo";
                arrParaValue[26] = clsCommon.fcnFomatAmount(DOANHSONO);


                arrPara[27] = "TongDoanhSoCo";
                arrParaValue[27] = clsCommon.fcnFomatAmount(DOANHSOCO);

                arrPara[28] = "TongChenhLechNo";
                arrParaValue[28] = clsCommon.fcnFomatAmount(CHENHLECHNO);

                arrPara[29] = "TongChenhLechCo";
                arrParaValue[29] = clsCommon.fcnFomatAmount(CHENHLECHCO);

                #endregion

                // The report viewer page reads these Session entries, and BACKURL records this
                // page's address. Redirect with false lets the request finish without aborting the
                // thread, so the catch below does not see a thread abort.
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Session["Data"] = dts;
                Session["TenPara"] = arrPara;
                Session["GiaTriPara"] = arrParaValue;
                Session["TenBaoCao"] = "rptBangKQGiaoDich.rpt";
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
            }
            catch (Exception ex)
            {
                // Logs under the method name and rethrows; Menu1_MenuItemClick then catches the
                // exception and shows MSG001.
                clsCommon.fcnWriteLogFile("BangKetQuaGiaoDichCuoiNgay.fcnPrint", ex.Message);
                throw ex;
            }

        }

        protected void chkHoiSoChinh_CheckedChanged(object sender, EventArgs e)
        {
            // Ticking the checkbox enables the member list, sending subUpLoadList down the
            // per-member path, and unticking returns to head office totals. Print stays off until
            // a new query matches the new mode.
            this.cboThanhVien.Enabled = this.chkHoiSoChinh.Checked;
            Menu1.Items[1].Enabled = false;
        }

        protected void grvListTrans_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                //Xử lý sự kiện di chuyển chuột trên GridView
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // Only data rows get the mouse handlers; header, footer and pager rows are
                    // left unchanged.
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            try
            {
                // Close returns to Default.aspx, print hands off to subPrint, and query reloads
                // from page 0. Any exception from these actions is logged and shown as MSG001
                // instead of reaching the page.
                switch (e.Item.Value)
                {
                    case "mnuClose":
                        Response.Redirect("~/Default.aspx", false);
                        break;
                    case "mnuPrint":
                        subPrint();
                        break;
                    case "mnuIquiry": //Query
                        subUpLoadList(0);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("BangKetQuaGiaoDichCuoiNgay.Menu1_MenuItemClick", ex.Message);

                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"), Common.MessageBoxType.Warning);
            }

        }

        protected void grvListTrans_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                // Paging reruns the whole load for the new page index, querying the database again
                // rather than reusing Session["dts"]. Any failure shows MSG001.
                subUpLoadList(e.NewPageIndex);
            }
            catch (Exception)
            {
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"), Common.MessageBoxType.Warning);
            }
        }

        #region Session
        protected override void InitializeCulture()
        {
            try
            {
                // Applies the session language to both culture settings of the current thread
                // before the base call. Without a language in Session, the culture is left
                // unchanged.
                if (Session["gstrLanguage"] != null)
                {
                    string culture = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(culture);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;

                }

                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                // Failures, such as an unknown culture name, are rethrown as a plain Exception
                // that carries the original message.
                throw new Exception(ex.Message);
            }
        }
        #endregion

        protected void txtTrxDate_TextChanged(object sender, EventArgs e)
        {
            // A new date makes the shown table stale, so print is off until the next query.
            Menu1.Items[1].Enabled = false;
        }

        protected void cboServiceType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Changing the service changes which tables the queries read, so print waits for a
            // fresh query.
            Menu1.Items[1].Enabled = false;
        }

        protected void cboThanhVien_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Selecting another member disables print until a query loads that member's table into
            // Session.
            Menu1.Items[1].Enabled = false;
        }
    }
}
