/*
 * Builds an in-day transaction listing page for one institution. The page reads a trade date, the
 * rdbDi/rdbDen radios, the data-source radios rdbInBank, rdbInRPC and rdbReport, a service type
 * and, for head-office users, a member branch. From these it builds SQL strings, runs them through
 * clsDAL and turns the rows into an eight-column table bound to grvListTrans. The inquiry menu
 * calls fcnLoadGrid or fcnLoadListGrid. Each takes either the SONGBIEN path (subLoadSongBien or
 * subLoadSongBien_HO, then LoadGridSongBien) or the general path built by fcnCreateSQL or
 * fcnCreateSQL_PrintList. Loading leaves the table in Session["dts"], the No/Co totals in
 * Session["TONG_NO"]/["TONG_CO"] and, in report mode, a BM18_PART2 summary in
 * Session["BM18_RPC_2"]. The print menu item, enabled only after a load, reads those keys in
 * subPrintReport or subPrintDoiChieu, adds running totals from TBLPROGRESS and passes everything
 * through Session to XemBaoCao.aspx.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using System.Threading;
using CITAD.Web;
using CITAD.Data;
using CITAD.Common;
using CITAD.Core.Domain;

namespace CITAD.Modules.BangKeGiaoDichTrongNgay.Web
{
    public partial class BangKeGiaoDichTrongNgay : System.Web.UI.Page
    {
        /// <summary>
        /// Page-wide data access object used by subUpLoadList, LoadGridSongBien, subLoadSongBien_HO
        /// and the DataBaseType checks in fcnCreateSql and fcnCreateSqlHO; most other methods
        /// declare a local clsDAL of the same name that hides this field inside their body.
        /// </summary>
        private clsDAL objDAL = new clsDAL();

        # region Declare variable
        /// <summary>
        /// Filled from Application["gstrCI_ID"] at the start of every Page_Load, because a new page
        /// instance is created per request and private fields do not survive postbacks; every SQL
        /// builder that filters on the own institution depends on this having been set first.
        /// </summary>
        private string strCI_ID;
        /// <summary>
        /// Filled from Application["gstrCI_Date"] on each Page_Load; the print methods slice it as
        /// yyyyMMdd, so Substring(6,2) is the day, Substring(4,2) the month and Substring(0,4) the
        /// year when it is turned back into dd/MM/yyyy for the report header.
        /// </summary>
        private string strCI_Date;
        # endregion

        #region Private functions========================
        /// <summary>
        /// Load list branch
        /// </summary>
        private void subUploadListBranch()
        {
            try
            {
                string sSql = "";
                // The inner query finds the CI_SYSTEM_ID of the row that is both CI_TYPE 'H' and
                // the logged-in institution, and the outer query returns every institution sharing
                // that system ID; if the logged-in institution is not of type 'H' the inner set is
                // empty and the combo ends up with no items.
                sSql += " SELECT CI_ID, CI_CODE ";
                sSql += " FROM TBLCI_LIST ";
                sSql += " WHERE CI_SYSTEM_ID IN ";
                sSql += "   (SELECT CI_SYSTEM_ID ";
                sSql += "   FROM TBLCI_LIST ";
                sSql += "   WHERE (CI_TYPE = 'H') AND (CI_ID = '" + Application["gstrCI_ID"] + "')) ";
                clsDAL objDAL = new clsDAL();
                DataSet dts = objDAL.fcnExecQuery(sSql);
                // The combo shows CI_CODE but its value is CI_ID, so cboThanhVien.SelectedValue is
                // an ID; the loaders run long.Parse on it before passing it to the head-office SQL
                // builders.
                this.cboThanhVien.DataSource = dts;
                this.cboThanhVien.DataTextField = "CI_CODE";
                this.cboThanhVien.DataValueField = "CI_ID";
                this.cboThanhVien.DataBind();
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }
        /// <summary>
        /// Load cbo service type
        /// </summary>
        private void subUploadService()
        {
            try
            {
                // Clearing first keeps the list at exactly four entries even if this method runs
                // more than once on the same page.
                cboServiceType.Items.Clear();
                cboServiceType.Items.Add(new ListItem(CITAD.Common.clsCommon.fcnGetMessage("SVMSG1"), "LV"));
                cboServiceType.Items.Add(new ListItem(CITAD.Common.clsCommon.fcnGetMessage("SVMSG2"), "HV"));
                cboServiceType.Items.Add(new ListItem(CITAD.Common.clsCommon.fcnGetMessage("SVMSG14"), "SONGBIEN"));
                // Item order is relied on elsewhere: index 3 holds "ALL", and several methods read
                // cboServiceType.Items[3].Value to mean every service when the combo is disabled.
                cboServiceType.Items.Add(new ListItem(CITAD.Common.clsCommon.fcnGetMessage("SVMSG3"), "ALL"));
                // Index 0 makes "LV" the default selection on first load.
                cboServiceType.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Valid Date
        /// </summary>
        /// <param name="v_sDate"></param>
        /// <returns></returns>
        private bool fcnValidDate(string v_sDate)
        {
            // Returns true only for a non-empty string in exact dd/MM/yyyy form; in both failure
            // cases it also shows the VMSG20 message box itself, so callers only need to return on
            // false.
            bool blnResult = false;
            if (v_sDate != "")
            {
                try
                {
                    // ParseExact with a fresh DateTimeFormatInfo uses the invariant Gregorian
                    // rules, so single-digit days or months (5 instead of 05) and impossible days
                    // such as 31 in a 30-day month throw and land in the catch branch.
                    DateTime.ParseExact(v_sDate, "dd/MM/yyyy", new System.Globalization.DateTimeFormatInfo());
                    blnResult = true;
                }
                catch (Exception)
                {
                    MessageBox1.Show("VMSG20: " + CITAD.Common.clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                    blnResult = false;
                }

            }
            else
            {
                // An empty string never reaches ParseExact; blnResult keeps its initial false and
                // the same message is shown.
                MessageBox1.Show("VMSG20: " + CITAD.Common.clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
            }
            return blnResult;
        }
        /// <summary>
        /// Get service code incase of Credit (Co)
        /// </summary>
        /// <param name="i_strARR_TRX_TYPE"></param>
        /// <returns></returns>
        private string fcnGetARR_TRX_TYPE(string i_strARR_TRX_TYPE)
        {
            // Turns a list of SERV_CODE literals into a comma-separated list of TBLSERVICE_LIST
            // IDs; the result is used as a lookup set against each row's TRX_TYPE text by the
            // loaders and summary methods.
            string strResult = "";

            TBLSERVICE_LISTModule objTBLSERV = new TBLSERVICE_LISTModule();
            // The argument is spliced straight into IN (...), so callers must pass already-quoted
            // literals such as 'LF','HN','LN','HF'.
            string strWhere = "FROM TBLSERVICE_LIST WHERE SERV_CODE IN (" + i_strARR_TRX_TYPE + ")";
            IList<TBLSERVICE_LIST> listTBLSERV = objTBLSERV.GetByQueryString(strWhere);
            foreach (TBLSERVICE_LIST item_TBLSERV in listTBLSERV)
            {
                // Each ID is followed by a comma, for example IDs 3 and 17 build "3,17," before
                // the trailing comma is cut.
                strResult += item_TBLSERV.ID + ",";
            }
            // When no service matched, the string stays empty and is returned as "", so every
            // later membership test fails and all rows fall into the non-matching branch.
            if (strResult.Length > 0)
            {
                strResult = strResult.Substring(0, strResult.Length - 1);
            }

            return strResult;
        }
        /// <summary>
        /// Check No Response
        /// </summary>
        /// <param name="i_strCI_Date"></param>
        /// <returns></returns>
        private bool fcnCheckNoResponse(string i_strCI_Date)
        {
            try
            {
                // Counts rows sent by the logged-in institution on the given TRX_DATE whose
                // PROCESS is not 14, whose eighth TRX_STATUS character is not '0' and whose
                // RESPONSE_CODE is one of the four listed values; returns true when at least one
                // exists.
                string strSql = "";

                strSql += " SELECT COUNT(MSG_KEY) FROM TBLTRANSACTIONMSG_ORG ";
                strSql += " WHERE TRX_DATE = '" + i_strCI_Date + "' ";
                strSql += "     AND O_CI_ID = " + Application["gstrCI_ID"].ToString() + " ";
                strSql += "     AND PROCESS <> 14  ";
                // SQL SUBSTRING is 1-based, so (TRX_STATUS, 8, 1) is the eighth character of the
                // status string.
                strSql += "     AND SUBSTRING(TRX_STATUS, 8,1) <> '0' ";
                strSql += "     AND RESPONSE_CODE IN ('????', 'zzzz', '2230', '1230') ";


                clsDAL objDAL = new clsDAL();

                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    // Oracle has no SUBSTRING function but takes the same arguments in SUBSTR, so
                    // a plain text replace is enough; String.Replace is case-sensitive, so only
                    // the uppercase token is rewritten.
                    strSql = strSql.Replace("SUBSTRING", "SUBSTR");
                }

                DataSet dts = objDAL.fcnExecQuery(strSql);

                // COUNT always yields exactly one row, so reading Rows[0][0] is safe; comparing
                // its text with "0" turns the count into a yes/no.
                return (dts.Tables[0].Rows[0][0].ToString() != "0");
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }
        /// <summary>
        /// Income approve
        /// </summary>
        /// <param name="strTrxDate"></param>
        /// <returns></returns>
        private bool fcnIncomeApprove(string strTrxDate)
        {
            try
            {
                // Counts rows received by the logged-in institution on the given date whose sixth
                // Trx_Status character is '0', and returns true when there is at least one.
                string strSql = "";

                strSql += " SELECT COUNT(*) FROM TBLTRANSACTIONMSG_ORG ";
                strSql += " WHERE TRX_DATE = '" + strTrxDate + "' ";
                strSql += "     AND R_CI_ID = " + Application["gstrCI_ID"].ToString() + " ";
                strSql += "     AND SUBSTRING(Trx_Status, 6,1) = '0' ";


                clsDAL objDAL = new clsDAL();

                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    // Only the uppercase SUBSTRING token is replaced; the lowercase column name
                    // Trx_Status is left untouched, as the SQL needs.
                    strSql = strSql.Replace("SUBSTRING", "SUBSTR");

                }

                DataSet dts = objDAL.fcnExecQuery(strSql);

                return (dts.Tables[0].Rows[0][0].ToString() != "0");
            }

            catch (Exception ex)
            {

                throw ex;
            }
        }
        /// <summary>
        /// Load List
        /// </summary>
        /// <param name="iPageIndex"></param>
        private void subUpLoadList(int iPageIndex)
        {
            // Builds the grid through the older per-row path: fcnCreateSql or fcnCreateSqlHO for
            // the SQL, then one fcnGetCICode, one name lookup and one fcnServiceDescription query
            // for every result row.
            if (!clsCommon.fcnValidDate(txtTrxDate.Text))
            {
                MessageBox1.Show("VMSG20: " + CITAD.Common.clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                return;
            }
            // The previous result is dropped first, so an early return below leaves no stale table
            // in Session for printing.
            Session.Remove("dts");
            bool blnSend = true;
            DataSet dts = new DataSet();
            DataSet dtsData = new DataSet();
            DataSet dscode = new DataSet();
            DataRow dr;
            Object[] objParaValue = new Object[8];

            string TrxDateFrom;
            string TrxDateTo;
            string strSQL = "";
            string DBPos = "CI";
            int intCountIndex;
            decimal decSumDebit = 0;
            decimal decSumCredit = 0;
            decimal decAMT = 0;
            // blnSend is true when rdbDi is checked; it chooses which side of each message is
            // shown as NGANHANG_ID and which amount column gets the value.
            blnSend = rdbDi.Checked;
            // DBPos "CI" reads TBLTRANSACTIONMSG_ORG; any other choice ("RPC") reads the LV/HV
            // compare tables in fcnCreateSql.
            if (rdbInBank.Checked)
                DBPos = "CI";
            else
                DBPos = "RPC";
            //reset value
            grvListTrans.DataSource = null;
            // Binding a null source empties the grid at once, so a failed or empty query never
            // shows the previous result.
            grvListTrans.DataBind();
            lblCountTran.Text = "0";
            lblSumCredit.Text = "0";
            lblSumDebit.Text = "0";
            fcnGetCICode(strCI_ID);

            if (txtTrxDate.Text != "")
            {
                TrxDateFrom = txtTrxDate.Text;
                // Rearranges dd/MM/yyyy into yyyyMMdd by taking characters 6–9, 3–4 and 0–1, for
                // example "DD/MM/YYYY" becomes "YYYYMMDD", the form TRX_DATE is compared with in
                // SQL.
                TrxDateTo = TrxDateFrom.Substring(6, 4) + TrxDateFrom.Substring(3, 2) + TrxDateFrom.Substring(0, 2);
            }
            else
                TrxDateTo = "";
            string strService = "";
            // A disabled combo (report mode) means every service: Items[3] is "ALL" by the order
            // set in subUploadService.
            if (cboServiceType.Enabled)
                strService = cboServiceType.SelectedValue;
            else
                strService = cboServiceType.Items[3].Value;

            // SONGBIEN rows need joins or per-row checks that the plain SQL builders do not
            // produce, so they go to the dedicated loaders, which bind the grid themselves.
            if (strService.ToUpper() == "SONGBIEN")
            {
                if (cboThanhVien.Enabled)
                    subLoadSongBien_HO(blnSend, long.Parse(cboThanhVien.SelectedValue), strService, TrxDateTo);
                else
                    subLoadSongBien(blnSend, DBPos, strService, TrxDateTo);
            }
            else
            {
                // An enabled cboThanhVien means the head-office checkbox is on, so the selected
                // member branch ID replaces the own institution and the head-office compare tables
                // are used.
                if (cboThanhVien.Enabled)
                    strSQL = fcnCreateSqlHO(blnSend, long.Parse(cboThanhVien.SelectedValue), strService, TrxDateTo);
                else
                    strSQL = fcnCreateSql(blnSend, DBPos, strService, TrxDateTo);

                dtsData = null;
                dtsData = objDAL.fcnExecQuery(strSQL);
                // fcnCreateDts returns a new DataSet, so its return value must be kept; the empty
                // structure goes into Session before the early returns so a later print finds a
                // table with the right columns.
                dscode = fcnCreateDts(dscode);
                Session["dts"] = dscode;

                // Any of these three empty cases returns with the grid cleared and the labels left
                // at "0".
                if (dtsData == null)
                    return;
                if (dtsData.Tables.Count == 0)
                    return;
                if (dtsData.Tables[0].Rows.Count == 0)
                {
                    return;
                }
                else
                {
                    // Resolved once before the loop so the row loop does not repeat the
                    // TBLSERVICE_LIST lookup.
                    string strTrxTypeLVDi = fcnGetARR_TRX_TYPE("'LF','HN','LN','HF'");
                    for (intCountIndex = 0; intCountIndex < dtsData.Tables[0].Rows.Count; intCountIndex++)
                    {
                        // Slots 0–7 line up with the columns TT, SoHieu, MaNganHang, TenNganHang,
                        // No, Co, DichVu and NGANHANG_ID created by fcnCreateDts, because
                        // ItemArray assigns by position.
                        objParaValue[0] = intCountIndex + 1;
                        objParaValue[1] = dtsData.Tables[0].Rows[intCountIndex]["SERIAL_NO"];
                        objParaValue[2] = fcnGetCICode(dtsData.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString());
                        objParaValue[3] = clsCommon.fcnGetCIName_ByCI_ID(dtsData.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString());
                        if (blnSend)
                        {
                            // Wrapping both the list and the value in commas makes the test
                            // whole-item only: with list "3,17" and TRX_TYPE "1", ",3,17," does
                            // not contain ",1,", while TRX_TYPE "17" matches.
                            if (("," + strTrxTypeLVDi + ",").Contains("," + dtsData.Tables[0].Rows[intCountIndex]["TRX_TYPE"].ToString() + ","))
                            {
                                objParaValue[4] = "0";
                                objParaValue[5] = clsCommon.fcnFomatAmount(dtsData.Tables[0].Rows[intCountIndex]["AMOUNT"]);

                            }
                            else
                            {
                                decAMT = Convert.ToDecimal(Convert.ToDecimal(decAMT) + Convert.ToDecimal(dtsData.Tables[0].Rows[intCountIndex]["AMOUNT"].ToString()));
                                objParaValue[4] = clsCommon.fcnFomatAmount(decAMT);
                                objParaValue[5] = "0";
                            }
                        }
                        else
                        {
                            if (("," + strTrxTypeLVDi + ",").Contains("," + dtsData.Tables[0].Rows[intCountIndex]["TRX_TYPE"].ToString() + ","))
                            {
                                decAMT = Convert.ToDecimal(Convert.ToDecimal(decAMT) + Convert.ToDecimal(dtsData.Tables[0].Rows[intCountIndex]["AMOUNT"].ToString()));

                                objParaValue[4] = clsCommon.fcnFomatAmount(decAMT);
                                objParaValue[5] = "0";
                            }
                            else
                            {
                                objParaValue[4] = "0";
                                objParaValue[5] = clsCommon.fcnFomatAmount(dtsData.Tables[0].Rows[intCountIndex]["AMOUNT"]);
                            }
                        }
                        objParaValue[6] = fcnServiceDescription(dtsData.Tables[0].Rows[intCountIndex]["TRX_TYPE"].ToString());
                        objParaValue[7] = dtsData.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString();
                        dr = dscode.Tables[0].NewRow();
                        dr.ItemArray = objParaValue;
                        dscode.Tables[0].Rows.Add(dr);
                        // The grid holds formatted text, so separators are stripped before
                        // converting back, for example "1,500,000" becomes 1500000.
                        decSumDebit = decSumDebit + Convert.ToDecimal(dscode.Tables[0].Rows[intCountIndex]["No"].ToString().Replace(",", "").Replace(".", ""));
                        decSumCredit = decSumCredit + Convert.ToDecimal(dscode.Tables[0].Rows[intCountIndex]["Co"].ToString().Replace(",", "").Replace(".", ""));
                    }
                    Session["dts"] = dscode;
                    grvListTrans.DataSource = dscode.Tables[0];
                    // PageIndex has to be set before DataBind so the grid renders the requested
                    // page of the freshly bound table.
                    grvListTrans.PageIndex = iPageIndex;
                    grvListTrans.DataBind();
                    lblCountTran.Text = dscode.Tables[0].Rows.Count.ToString();
                    lblSumDebit.Text = clsCommon.fcnFomatAmount(decSumDebit);
                    lblSumCredit.Text = clsCommon.fcnFomatAmount(decSumCredit);
                    int pagecount = grvListTrans.PageCount;
                    // The page-count labels are only made visible when there is more than one
                    // page.
                    if (pagecount > 1)
                    {
                        lblCountTrang.Visible = true;
                        lblTongSoTrang.Visible = true;
                        lblCountTrang.Text = pagecount.ToString();
                    }
                }
            }

        }
        /// <summary>
        /// Get Institution Code,  (fcnGetCICode)
        /// </summary>
        /// <param name="i_strCI_ID"></param>
        /// <returns></returns>
        private string fcnGetCICode(string i_strCI_ID)
        {
            try
            {
                // Returns the CI_Code of the given CI_ID, or "" when no row matches.
                string strResult = "";
                string strSql;
                clsDAL objDAL = new clsDAL();

                // The ID is placed unquoted, so it must be numeric text; an empty ID produces
                // invalid SQL and the exception is rethrown to the caller.
                strSql = " SELECT CI_Code FROM TBLCI_LIST WHERE CI_ID = " + i_strCI_ID + " ";

                DataSet dts = objDAL.fcnExecQuery(strSql);

                if (dts.Tables[0].Rows.Count > 0)
                {
                    strResult = dts.Tables[0].Rows[0]["CI_Code"].ToString();
                }

                return strResult;
            }

            catch (Exception ex)
            {

                throw ex;
            }
        }
        /// <summary>
        /// Check song bien by message key
        /// </summary>
        /// <param name="strMsgKey"></param>
        /// <param name="strTableName"></param>
        /// <returns></returns>
        private bool fcnIsSongBien(string strMsgKey, string strTableName)
        {
            try
            {
                // Returns true only when the message with this MSG_KEY in strTableName passes
                // three checks in turn; each query must return at least one row, and the first
                // empty result ends with false.
                clsDAL objDAL = new clsDAL();
                DataSet dts = new DataSet();
                eDataBaseType typeDB = eDataBaseType.MSSQL;
                switch (typeDB)
                {
                    case eDataBaseType.MSSQL:
                        break;
                    case eDataBaseType.ORACLE:
                        break;
                    default:
                        break;
                }

                //1. Giao dich thu cong (Connect_Type = 1 con lai la 0)
                string Sql = " SELECT * FROM TBLPROVINCE_LIST WHERE PROVINCE_ID IN ";
                // Joins the message's R_Indirect_ID to tblCI_List to find its province, then
                // requires that province to have CONNECT_TYPE '0'.
                Sql += " (SELECT PROVINCE_ID FROM tblCI_List CL INNER JOIN " + strTableName + " A ON A.R_Indirect_ID = CL.CI_ID ";
                Sql += " WHERE A.MSG_KEY = '" + strMsgKey + "')";
                Sql += " AND CONNECT_TYPE = '0'";
                dts = null;
                dts = objDAL.fcnExecQuery(Sql);
                // Stopping at the first failing check avoids the remaining queries.
                if (dts.Tables[0].Rows.Count <= 0)
                    return false;
                //2.Hoi so phan bo
                Sql = " SELECT * FROM tblCI_List CL INNER JOIN " + strTableName + " A ON A.O_CI_ID = CL.CI_ID ";
                // The originating institution (O_CI_ID) must be of CI_Type 'H'.
                Sql += " WHERE A.MSG_KEY = '" + strMsgKey + "'";
                Sql += " AND CL.CI_Type = 'H' ";
                dts = null;
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)
                    return false;
                //3.Received CI_CLASS='S'
                Sql = " SELECT * FROM tblCI_List CL INNER JOIN " + strTableName + " A ON A.R_CI_ID = CL.CI_ID ";
                // The receiving institution (R_CI_ID) must be of CI_Type 'H' and CI_CLASS 'S'.
                Sql += " WHERE A.MSG_KEY = '" + strMsgKey + "'";
                Sql += " AND CL.CI_Type = 'H' AND CL.CI_CLASS='S'";
                dts = null;
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)
                    return false;

                return true;
            }
            catch
            {
                // Any exception, such as an unknown table name, is reported as not matching rather
                // than raised.
                return false;
            }
        }
        /// <summary>
        /// Check song bien by transaction date and serial number
        /// </summary>
        /// <param name="Trx_Date"></param>
        /// <param name="Serial_No"></param>
        /// <param name="strTableName"></param>
        /// <returns></returns>
        private bool fcnIsSongBien(string Trx_Date, string Serial_No, string strTableName)
        {
            try
            {
                // Same three checks as the MSG_KEY overload, but the message is found by SERIAL_NO
                // plus the first eight characters of TRX_DATE; subLoadSongBien_HO calls this once
                // for each candidate row.
                clsDAL objDAL = new clsDAL();
                DataSet dts = new DataSet();
                string Fomat_Date = "substring";

                eDataBaseType typeDB = eDataBaseType.MSSQL;
                switch (typeDB)
                {
                    case eDataBaseType.MSSQL:
                        Fomat_Date = "substring";
                        break;
                    case eDataBaseType.ORACLE:
                        Fomat_Date = "substr";
                        break;
                    default:
                        break;
                }


                //1. Giao dich thu cong (Connect_Type = 1 con lai la 0)
                string Sql = " SELECT * FROM TBLPROVINCE_LIST WHERE PROVINCE_ID IN ";
                Sql += " (SELECT PROVINCE_ID FROM tblCI_List CL INNER JOIN " + strTableName + " A ON A.R_Indirect_ID = CL.CI_ID ";
                // The caller passes the row's own TRX_DATE, which was selected with TRX_DATE equal
                // to a yyyyMMdd value, so its first eight characters equal the whole value and the
                // comparison matches the row.
                Sql += " WHERE A.SERIAL_NO = '" + Serial_No + "' AND " + Fomat_Date + " (A.TRX_DATE,1,8) = '" + Trx_Date + "' )";
                Sql += " AND CONNECT_TYPE = '0'";
                dts = null;
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)
                    return false;
                //2.Hoi so phan bo
                Sql = " SELECT * FROM tblCI_List CL INNER JOIN " + strTableName + " A ON A.O_CI_ID = CL.CI_ID ";
                Sql += " WHERE A.SERIAL_NO = '" + Serial_No + "' AND " + Fomat_Date + " (A.TRX_DATE,1,8) = '" + Trx_Date + "'";
                Sql += " AND CL.CI_Type = 'H' ";
                dts = null;
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)
                    return false;
                //3.Received CI_CLASS='S'
                Sql = " SELECT * FROM tblCI_List CL INNER JOIN " + strTableName + " A ON A.R_CI_ID = CL.CI_ID ";
                Sql += " WHERE A.SERIAL_NO = '" + Serial_No + "' AND " + Fomat_Date + " (A.TRX_DATE,1,8) = '" + Trx_Date + "'";
                Sql += " AND CL.CI_Type = 'H' AND CL.CI_CLASS='S'";
                dts = null;
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)
                    return false;

                // Reached only when all three queries returned rows.
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// fcnIsSongBienOLD
        /// </summary>
        /// <param name="Trx_Date"></param>
        /// <param name="Serial_No"></param>
        /// <param name="strTableName"></param>
        /// <returns></returns>
        private bool fcnIsSongBienOLD(string Trx_Date, string Serial_No, string strTableName)
        {
            try
            {
                clsDAL objDAL = new clsDAL();
                DataSet dts = new DataSet();
                string Fomat_Date = "substring";

                eDataBaseType typeDB = eDataBaseType.MSSQL;
                switch (typeDB)
                {
                    case eDataBaseType.MSSQL:
                        Fomat_Date = "substring";
                        break;
                    case eDataBaseType.ORACLE:
                        Fomat_Date = "substr";
                        break;
                    default:
                        break;
                }
                string Sql = "";

                //1.Getway
                Sql = "";
                Sql = " SELECT Province_ID FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON TM.R_CI_ID = CL.CI_ID WHERE Province_ID not in ";
                Sql += " (SELECT Province_ID FROM tblServer_List) ";
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)//Chua co
                    return false;
                //2.Connect
                Sql = "";
                Sql = " SELECT Province_ID FROM tblCI_List CL INNER JOIN " + strTableName + " TM ";
                Sql += " ON TM.R_Indirect_ID = CL.CI_ID WHERE Province_ID not in (SELECT Province_ID FROM tblServer_List) ";
                dts = null;
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)//Chua co
                {
                    //3.Check RECEIVED
                    Sql = "";
                    Sql = " SELECT * FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON TM.R_CI_ID = CL.CI_ID WHERE CI_Type = 'H' AND CI_Class = 'S' ";
                    dts = null;
                    dts = objDAL.fcnExecQuery(Sql);
                    if (dts.Tables[0].Rows.Count < 0)
                        return false;

                    //4.Check SENDING
                    Sql = "";
                    Sql = " SELECT * FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON TM.O_CI_ID = CL.CI_ID WHERE CI_Type = 'H' ";
                    dts = null;
                    dts = objDAL.fcnExecQuery(Sql);
                    if (dts.Tables[0].Rows.Count <= 0)
                        return false;

                    //5.Check HO_ID of sending = HO_ID of NH received hoi so chinh va nh chuyen phai cung 1 hoi so
                    Sql = "";
                    Sql = " SELECT HO_ID FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON CL.CI_ID = TM.O_Indirect_ID ";
                    Sql += " WHERE " + Fomat_Date + " (Trx_Date, 1, 8) ='" + Trx_Date + "'";
                    Sql += "AND Serial_No = ' " + Serial_No + " ' ";
                    Sql += " AND Serial_No = '" + Serial_No + "' AND HO_ID = ";
                    Sql += " (SELECT CI_ID FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON CL.CI_ID = TM.O_CI_ID ";
                    Sql += " WHERE " + Fomat_Date + " (Trx_Date, 1, 8) ='" + Trx_Date + "' AND Serial_No = ' " + Serial_No + " ' ";
                    dts = null;
                    dts = objDAL.fcnExecQuery(Sql);
                    if (dts.Tables[0].Rows.Count <= 0)
                        return false;

                    //7.Check service LF, LN, HF, HN
                    Sql = "";
                    Sql = " SELECT     S.CAT_ID ";
                    Sql += "  FROM       TBLSERVICE_LIST S INNER JOIN ";
                    Sql += " " + strTableName + " A ON S.TRX_TYPE = A.TRX_TYPE ";
                    Sql += " WHERE " + Fomat_Date + " (Trx_Date, 1, 8) ='" + Trx_Date + "' AND Serial_No = '" + Serial_No + "' AND CAT_ID = '2' ";
                    dts = null;
                    dts = objDAL.fcnExecQuery(Sql);
                    if (dts.Tables[0].Rows.Count <= 0)
                        return false;

                    return true;
                }
                return false;
            }
            catch
            {
                return false;
            }

        }
        /// <summary>
        /// Loc cac giao dich song bien
        /// </summary>
        /// <param name="strMsgKey"></param>
        /// <param name="strTableName"></param>
        /// <returns></returns>
        private bool fcnIsSongBienOLD(string strMsgKey, string strTableName)
        {
            try
            {
                clsDAL objDAL = new clsDAL();
                DataSet dts = new DataSet();
                string Sql = "";

                //1.Getway
                Sql = "";
                Sql = " SELECT Province_ID FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON TM.R_CI_ID = CL.CI_ID WHERE Province_ID not in ";
                Sql += " (SELECT Province_ID FROM tblServer_List) ";
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)
                    return false;
                //2.Connect
                eDataBaseType typeDB = eDataBaseType.MSSQL;
                switch (typeDB)
                {
                    case eDataBaseType.MSSQL:
                        break;
                    case eDataBaseType.ORACLE:
                        break;
                    default:
                        break;
                }
                Sql = "";
                Sql = " SELECT Province_ID FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON TM.R_Indirect_ID = CL.CI_ID WHERE Province_ID not in ";
                Sql += " (SELECT Province_ID FROM tblServer_List) ";
                dts = null;
                dts = objDAL.fcnExecQuery(Sql);
                if (dts.Tables[0].Rows.Count <= 0)
                {
                    //3.Check RECEIVED
                    Sql = "";
                    Sql = " SELECT * FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON TM.R_CI_ID = CL.CI_ID WHERE CI_Type = 'H' AND CI_Class = 'S' ";
                    dts = null;
                    dts = objDAL.fcnExecQuery(Sql);
                    if (dts.Tables[0].Rows.Count < 0)
                        return false;

                    //4.Check SENDING
                    Sql = "";
                    Sql = " SELECT * FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON TM.O_CI_ID = CL.CI_ID WHERE CI_Type = 'H' ";
                    dts = null;
                    dts = objDAL.fcnExecQuery(Sql);
                    if (dts.Tables[0].Rows.Count <= 0)
                        return false;

                    //5.Check HO_ID of sending = HO_ID of NH received hoi so chinh va nh chuyen phai cung 1 hoi so
                    Sql = "";
                    Sql = " SELECT HO_ID FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON CL.CI_ID = TM.O_Indirect_ID WHERE Msg_Key ='" + strMsgKey + "' AND HO_ID = ";
                    Sql += " (SELECT CI_ID FROM tblCI_List CL INNER JOIN " + strTableName + " TM ON CL.CI_ID = TM.O_CI_ID WHERE Msg_Key ='" + strMsgKey + "')";
                    dts = null;
                    dts = objDAL.fcnExecQuery(Sql);
                    if (dts.Tables[0].Rows.Count <= 0)
                        return false;


                    Sql = "";
                    Sql = " SELECT * FROM tblService_List WHERE Serv_Code = SUBSTRING('" + strMsgKey + "', 1, 2) ";
                    if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                    {
                        Sql = Sql.Replace("SUBSTRING", "SUBSTR");
                    }
                    dts = null;
                    dts = objDAL.fcnExecQuery(Sql);
                    if (dts.Tables[0].Rows.Count <= 0)//service is not in the definition list so that it will not be song bien
                        return false;


                    return true;
                }
                return false;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Create sql for listing
        /// </summary>
        /// <param name="Way"></param>
        /// <param name="DBPos"></param>
        /// <param name="Service"></param>
        /// <param name="TrxDate"></param>
        /// <returns></returns>
        private string fcnCreateSql(bool Way, string DBPos, string Service, string TrxDate)
        {
            try
            {
                // Any empty input yields "", which the caller then runs as a query.
                if (DBPos == "" || Service == "" || strCI_ID == "")
                    return "";

                string strSql = "";
                string strSqlDet = "";
                string strSqlLV = "";
                string strSqlHV = "";
                string strSqlSelect = "";

                // "CI" reads the institution's own message table; the else branch builds the
                // compare-table query.
                if (DBPos.ToUpper() == "CI")
                {
                    if (Way)
                    {
                        // For sent rows the other party is R_CI_ID, so it is exposed as
                        // NGANHANG_ID while O_CI_ID filters for the own institution.
                        strSql = "SELECT R_CI_ID AS NGANHANG_ID, SERIAL_NO, AMOUNT, TRX_TYPE FROM TBLTRANSACTIONMSG_ORG ";
                        strSqlDet = " WHERE O_CI_ID ='" + strCI_ID + "' ";
                        strSqlDet += " AND SUBSTRING(TRX_STATUS, 8, 1) <> '0' ";
                        strSqlDet += " AND SUBSTRING(RESPONSE_CODE,2,3) = '000' ";
                    }
                    else
                    {
                        // For received rows the roles swap: O_CI_ID is the other party, and the
                        // rows must have '1' as the sixth TRX_STATUS character and PROCESS other
                        // than 13.
                        strSql = " SELECT O_CI_ID AS NGANHANG_ID, SERIAL_NO, AMOUNT, TRX_TYPE FROM TBLTRANSACTIONMSG_ORG ";
                        strSqlDet = " WHERE SUBSTRING(TRX_STATUS, 6, 1) = '1' AND R_CI_ID = '" + strCI_ID + "' ";
                        strSqlDet += " AND SUBSTRING(RESPONSE_CODE, 2,3) = '000' ";
                        strSqlDet += " AND PROCESS <> 13 ";
                    }

                    // Together with the '000' test on characters 2–4, this keeps codes whose first
                    // character is not '0': "1000" passes, "0000" is removed, "1230" fails the
                    // '000' test.
                    strSqlDet += " AND RESPONSE_CODE <> '0000' "; 
                    // The date filter is added only when a date was given; without it the CI query
                    // spans every date.
                    if (TrxDate != "")
                        strSqlDet += " AND TRX_DATE ='" + TrxDate + "'";
                    // Only LV and HV add a MSG_KEY prefix filter; ALL adds none, and values not
                    // listed also add none.
                    switch (Service.ToUpper())
                    {
                        case "ALL":
                            break;
                        case "LV":
                            strSqlDet += " AND SUBSTRING(MSG_KEY, 1,2) IN ('LF', 'LN', 'PA')";
                            break;
                        case "HV":
                            strSqlDet += " AND SUBSTRING(MSG_KEY, 1,2) IN ('HF', 'HN', 'HP', 'PN')";
                            break;
                        case "SONGBIEN":
                            // SONGBIEN cannot be expressed here, so the builder returns "";
                            // subUpLoadList routes SONGBIEN elsewhere before calling this.
                            return "";
                    }
                    strSql += strSqlDet;
                }
                else// RPC
                {
                    strSqlLV = "";
                    strSqlHV = "";
                    strSqlSelect = "";
                    if (Way)
                    {
                        strSqlSelect = " SELECT R_CI_ID AS NGANHANG_ID, SERIAL_NO, AMOUNT, TRX_TYPE ";
                        // In the compare tables the date filter is always written, so an empty
                        // TrxDate gives TRX_DATE = '' rather than no date filter.
                        strSqlDet += "WHERE TRX_DATE ='" + TrxDate + "' AND O_CI_ID = '" + strCI_ID + "' AND SUBSTRING(RESPONSE_CODE, 2,3) = '000' ";
                    }
                    else
                    {
                        strSqlSelect = " SELECT O_CI_ID AS NGANHANG_ID, SERIAL_NO, AMOUNT, TRX_TYPE ";
                        strSqlDet += "WHERE TRX_DATE ='" + TrxDate + "' AND R_CI_ID = '" + strCI_ID + "' AND SUBSTRING(RESPONSE_CODE, 2,3) = '000' ";
                    }

                    strSqlDet += " AND RESPONSE_CODE <> '0000' "; 
                    // A service other than LV, HV or ALL (including SONGBIEN) leaves strSql empty,
                    // so "" is returned.
                    switch (Service.ToUpper())
                    {
                        case "LV":
                            strSql = strSqlSelect + " FROM TBLLV_COMPARE " + strSqlDet;
                            break;
                        case "HV":
                            strSql = strSqlSelect + " FROM TBLHV_COMPARE " + strSqlDet;
                            break;
                        case "ALL":
                            strSqlLV = strSqlSelect + " FROM TBLLV_COMPARE " + strSqlDet;
                            strSqlHV = strSqlSelect + " FROM TBLHV_COMPARE " + strSqlDet;
                            // UNION removes duplicates, so a row identical in all four selected
                            // columns in both tables appears once.
                            strSql = strSqlLV + " UNION " + strSqlHV;
                            break;
                    }
                }
                // Done once on the finished text so every SUBSTRING in any branch becomes SUBSTR
                // for Oracle.
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    strSql = strSql.Replace("SUBSTRING", "SUBSTR");
                }
                return strSql;
            }
            catch
            {
                // Errors become "", the same value used for invalid input.
                return "";
            }
        }
        /// <summary>
        /// Create sql if HO
        /// </summary>
        /// <param name="Way"></param>
        /// <param name="BranchID"></param>
        /// <param name="Service"></param>
        /// <param name="TrxDate"></param>
        /// <returns></returns>
        private string fcnCreateSqlHO(bool Way, long BranchID, string Service, string TrxDate)
        {
            try
            {
                // Same shape as the RPC branch of fcnCreateSql, but filtered on a chosen member
                // branch ID and reading TBLHLV_COMPARE/TBLHHV_COMPARE.
                string strSql = "";
                string strSqlLV = "";
                string strSqlHV = "";
                string strSqlDet = "";
                if (Way)
                {
                    strSql = " SELECT R_CI_ID AS NGANHANG_ID, SERIAL_NO, AMOUNT, TRX_TYPE ";
                    // The long branch ID is quoted as text in the WHERE clause.
                    strSqlDet = " WHERE TRX_DATE ='" + TrxDate + "' AND O_CI_ID = '" + BranchID + "' ";
                }
                else
                {
                    strSql = " SELECT O_CI_ID AS NGANHANG_ID, SERIAL_NO, AMOUNT, TRX_TYPE ";
                    strSqlDet = " WHERE TRX_DATE ='" + TrxDate + "' AND R_CI_ID = '" + BranchID + "' ";
                }
                // Same response-code rule as elsewhere: characters 2–4 equal '000' and the whole
                // code is not '0000'.
                strSqlDet += " AND SUBSTRING(RESPONSE_CODE, 2,3) = '000' AND RESPONSE_CODE <> '0000' ";
                switch (Service.ToUpper())
                {
                    case "LV":
                        strSql = strSql + " FROM TBLHLV_COMPARE " + strSqlDet;
                        break;
                    case "HV":
                        strSql = strSql + " FROM TBLHHV_COMPARE " + strSqlDet;
                        break;
                    case "ALL":
                        strSqlLV = strSqlLV + strSql + " FROM TBLHLV_COMPARE " + strSqlDet;
                        strSqlHV = strSqlHV + strSql + " FROM TBLHHV_COMPARE " + strSqlDet;
                        // UNION merges the two compare tables and removes identical rows.
                        strSql = strSqlLV + " UNION " + strSqlHV;
                        break;
                    case "SONGBIEN":
                        strSql += "";
                        break;
                }
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    strSql = strSql.Replace("SUBSTRING", "SUBSTR");
                }
                return strSql;
            }
            catch
            {
                return "";
            }
        }
        /// <summary>
        /// Get service description
        /// </summary>
        /// <param name="strTrxType"></param>
        /// <returns></returns>
        private string fcnServiceDescription(string strTrxType)
        {
            try
            {
                // Maps a TRX_TYPE to a localized label: the first matching tblService_List row
                // supplies Serv_Code, and each known code selects one message key.
                string strResult = "";
                string strServiceCode = "";

                string strSql = "";
                // TRX_TYPE is quoted here, so the comparison works whether the column holds text
                // or digits.
                strSql = " SELECT * FROM tblService_List WHERE Trx_Type = '" + strTrxType + "'";
                clsDAL objDAL = new clsDAL();
                DataSet dts = objDAL.fcnExecQuery(strSql);
                if (dts.Tables[0].Rows.Count > 0)
                {
                    strServiceCode = dts.Tables[0].Rows[0]["Serv_Code"].ToString();
                    // Codes other than the seven listed, or no matching row at all, leave the
                    // result "".
                    switch (strServiceCode)
                    {
                        case "LF":
                            strResult = clsCommon.fcnGetMessage("SVMSG4");
                            break;
                        case "PA":
                            strResult = clsCommon.fcnGetMessage("SVMSG6");
                            break;
                        case "HF":
                            strResult = clsCommon.fcnGetMessage("SVMSG5");
                            break;
                        case "HP":
                            strResult = clsCommon.fcnGetMessage("SVMSG7");
                            break;
                        case "HN":
                            strResult = clsCommon.fcnGetMessage("SVMSG11");
                            break;
                        case "LN":
                            strResult = clsCommon.fcnGetMessage("SVMSG12");
                            break;
                        case "PN":
                            strResult = clsCommon.fcnGetMessage("SVMSG13");
                            break;
                    }
                }
                else
                {
                    strResult = "";
                }
                return strResult;
            }

            catch (Exception ex)
            {

                throw ex;
            }
        }
        /// <summary>
        /// Load song bien transactions
        /// </summary>
        /// <param name="Way"></param>
        /// <param name="DBPos"></param>
        /// <param name="Service"></param>
        /// <param name="TrxDate"></param>
        private void subLoadSongBien(bool Way, string DBPos, string Service, string TrxDate)
        {
            try
            {
                // Loads SONGBIEN rows with one query and passes the result to LoadGridSongBien,
                // which fills the grid, labels and Session.
                clsDAL objDAL = new clsDAL();
                string strSql = "";
                string strSqlDet = "";
                string strFrom = "";

                string strSqlLV = "";
                string strFromLV = "";
                string strSqlHV = "";
                string strFromHV = "";

                #region LV HV
                if (DBPos.ToUpper() == "CI")
                {
                    if (Way)
                    {
                        // The CI query also selects MSG_KEY, the indirect receiver's name and
                        // province, so the joined columns can be checked.
                        strSql = " SELECT O.MSG_KEY, O.R_CI_ID AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, T.CI_NAME, T.PROVINCE_ID, O.R_INDIRECT_ID,P.PROVINCE_NAME ";
                        strSqlDet = " WHERE O.TRX_DATE ='" + TrxDate + "' ";
                        strSqlDet += " AND O.O_CI_ID ='" + strCI_ID + "' ";
                        strSqlDet += " AND SUBSTRING(O.TRX_STATUS, 8, 1) <> '0' ";
                        strSqlDet += " AND SUBSTRING(O.RESPONSE_CODE, 2, 3) = '000' ";
                        strSqlDet += " AND O.RESPONSE_CODE <> '0000' ";
                    }
                    else
                    {
                        strSql = " SELECT O.MSG_KEY, O.O_CI_ID AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, T.CI_NAME, T.PROVINCE_ID, O.R_INDIRECT_ID,P.PROVINCE_NAME ";
                        strSqlDet = " WHERE O.TRX_DATE ='" + TrxDate + "' ";
                        strSqlDet += " AND O.R_CI_ID = '" + strCI_ID + "' ";
                        strSqlDet += " AND SUBSTRING(O.Trx_Status, 6, 1) = '1' ";
                        strSqlDet += " AND SUBSTRING(O.RESPONSE_CODE, 2,3) = '000' ";
                        strSqlDet += " AND O.PROCESS <> 13 ";
                        strSqlDet += " AND O.RESPONSE_CODE <> '0000' "; 
                    }

                    // Four inner joins attach the indirect receiver (T), the receiving institution
                    // (RCI), T's province (P) and the originating institution (OCI); a row missing
                    // any of these parties drops out.
                    strFrom += " FROM TBLTRANSACTIONMSG_ORG O ";
                    strFrom += "  INNER JOIN TBLCI_LIST T ON O.R_INDIRECT_ID = T.CI_ID ";
                    strFrom += "  INNER JOIN TBLCI_LIST RCI ON O.R_CI_ID = RCI.CI_ID ";
                    strFrom += "  INNER JOIN TBLPROVINCE_LIST P ON T.PROVINCE_ID = P.PROVINCE_ID ";
                    strFrom += "  INNER JOIN TBLCI_LIST OCI ON O.O_CI_ID = OCI.CI_ID";

                    // These are the same three conditions fcnIsSongBien checks one message at a
                    // time, applied here to the whole day in one query.
                    strSqlDet += " AND (P.CONNECT_TYPE = '0') AND (RCI.CI_CLASS = 'S') AND (RCI.CI_TYPE = 'H') AND (OCI.CI_TYPE = 'H')";

                    strSql = strSql + strFrom + strSqlDet;
                   
                    // ORDER BY may name a column that is not selected here because this is a
                    // single SELECT, not a UNION.
                    strSql += " ORDER BY O.RELATION_NO ";
                    if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                    {
                        strSql = strSql.Replace("SUBSTRING", "SUBSTR");
                    }
                }
                else
                {
                    if (Way)
                    {
                        // RELATION_NO is selected in the compare-table query because the ORDER BY
                        // that follows the UNION can only refer to selected columns.
                        strSql = " SELECT O.R_CI_ID AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, O.TRX_DATE, O.RELATION_NO ";
                        strSqlDet = " WHERE O.TRX_DATE ='" + TrxDate + "' ";
                        strSqlDet += " AND O.O_CI_ID ='" + strCI_ID + "' ";
                        strSqlDet += " AND SUBSTRING(O.RESPONSE_CODE, 2, 3) = '000' ";
                        strSqlDet += " AND O.RESPONSE_CODE <> '0000' "; 
                    }
                    else
                    {
                        strSql = " SELECT O.O_CI_ID AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, O.TRX_DATE, O.RELATION_NO ";
                        strSqlDet = " WHERE O.TRX_DATE ='" + TrxDate + "' ";
                        strSqlDet += " AND O.R_CI_ID = '" + strCI_ID + "' ";
                        strSqlDet += " AND SUBSTRING(O.RESPONSE_CODE, 2,3) = '000' ";
                        strSqlDet += " AND O.RESPONSE_CODE <> '0000' "; 
                    }

                    // The LV compare table is joined the same way as the CI query so the same
                    // SONGBIEN conditions apply.
                    strFromLV += " FROM TBLLV_COMPARE O ";
                    strFromLV += " INNER JOIN TBLCI_LIST T ON O.R_INDIRECT_ID = T.CI_ID ";
                    strFromLV += " INNER JOIN TBLCI_LIST RCI ON O.R_CI_ID = RCI.CI_ID ";
                    strFromLV += " INNER JOIN TBLPROVINCE_LIST P ON T.PROVINCE_ID = P.PROVINCE_ID ";
                    strFromLV += " INNER JOIN TBLCI_LIST OCI ON O.O_CI_ID = OCI.CI_ID";

                    strSqlDet += " AND (P.CONNECT_TYPE = '0') AND (RCI.CI_CLASS = 'S') AND (RCI.CI_TYPE = 'H') AND (OCI.CI_TYPE = 'H')";

                    strSqlLV = strSql + strFromLV + strSqlDet;

                    // strSql and strSqlDet are rebuilt from scratch because strSqlDet already
                    // carries the join conditions from the LV part, and reusing it would append
                    // them a second time.
                    if (Way)
                    {
                        strSql = " SELECT O.R_CI_ID AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, O.TRX_DATE, O.RELATION_NO ";
                        strSqlDet = " WHERE O.TRX_DATE ='" + TrxDate + "' ";
                        strSqlDet += " AND O.O_CI_ID ='" + strCI_ID + "' ";
                        strSqlDet += " AND SUBSTRING(O.RESPONSE_CODE, 2, 3) = '000' ";
                        strSqlDet += " AND O.RESPONSE_CODE <> '0000' "; 
                    }
                    else
                    {
                        strSql = " SELECT O.O_CI_ID AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, O.TRX_DATE, O.RELATION_NO ";
                        strSqlDet = " WHERE O.TRX_DATE ='" + TrxDate + "' ";
                        strSqlDet += " AND O.R_CI_ID = '" + strCI_ID + "' ";
                        strSqlDet += " AND SUBSTRING(O.RESPONSE_CODE, 2,3) = '000' ";
                        strSqlDet += " AND O.RESPONSE_CODE <> '0000' "; 
                    }

                    strFromHV += " FROM TBLHV_COMPARE O ";
                    strFromHV += " INNER JOIN TBLCI_LIST T ON O.R_INDIRECT_ID = T.CI_ID ";
                    strFromHV += " INNER JOIN TBLCI_LIST RCI ON O.R_CI_ID = RCI.CI_ID ";
                    strFromHV += " INNER JOIN TBLPROVINCE_LIST P ON T.PROVINCE_ID = P.PROVINCE_ID ";
                    strFromHV += " INNER JOIN TBLCI_LIST OCI ON O.O_CI_ID = OCI.CI_ID";

                    strSqlDet += " AND (P.CONNECT_TYPE = '0') AND (RCI.CI_CLASS = 'S') AND (RCI.CI_TYPE = 'H') AND (OCI.CI_TYPE = 'H')";

                    strSqlHV = strSql + strFromHV + strSqlDet;

                    // Both halves select the same six columns, as a UNION requires.
                    strSql = strSqlLV + " UNION " + strSqlHV;
                    
                    // Appended after the UNION, so it sorts the combined LV and HV rows by
                    // RELATION_NO.
                    strSql += " ORDER BY RELATION_NO ";
                }
                #endregion
                // The CI branch already replaced SUBSTRING; repeating the replace finds nothing
                // more there and converts the compare-table text.
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    strSql = strSql.Replace("SUBSTRING", "SUBSTR");
                }
                
                DataSet dtsList = new DataSet();
                dtsList = objDAL.fcnExecQuery(strSql);
                // LoadGridSongBien resets the grid and labels itself, so an empty result clears
                // the display.
                LoadGridSongBien(dtsList);

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }    
        /// <summary>
        /// Load grid SongBien
        /// </summary>
        /// <param name="dts"></param>
        private void LoadGridSongBien(DataSet dts)
        {
            #region Variable
            // Turns a SONGBIEN result into grid rows, binds the grid, fills the count and sum
            // labels and stores the table and totals in Session.
            bool blnSend = true;
            DataSet dscode = new DataSet();
            DataSet dstemp = new DataSet();
            DataRow dr;
            Object[] objParaValue = new Object[8];

            string FromDate;
            string strCodeServ = "";
            string strSql = "";
            int intCountIndex = 0;
            // rdbDi picks the branch below, although both branches place amounts the same way.
            blnSend = rdbDi.Checked;
            strCodeServ = cboServiceType.SelectedValue;
            if (txtTrxDate.Text != "")
            {
                FromDate = txtTrxDate.Text;
                FromDate = FromDate.Substring(6, 4) + FromDate.Substring(3, 2) + FromDate.Substring(0, 2);
            }
            else
                FromDate = "";

            //reset value
            lblCountTran.Text = "0";
            lblSumCredit.Text = "0";
            lblSumDebit.Text = "0";
            // Resetting the grid first means each early return leaves an empty grid with zero
            // labels.
            grvListTrans.DataSource = null;
            grvListTrans.DataBind();
            #endregion

            // An empty structure goes into Session before the null and empty checks, so printing
            // after an empty load still finds a table with the right columns.
            dscode = fcnCreateDts(dscode);
            Session["dts"] = dscode;
            // These returns skip the Session["TONG_NO"]/["TONG_CO"] writes at the end, so the
            // totals stay absent after an empty load.
            if (dts == null)
                return;
            if (dts.Tables.Count == 0)
                return;
            if (dts.Tables[0].Rows.Count == 0)
                return;

            for (intCountIndex = 0; intCountIndex < dts.Tables[0].Rows.Count; intCountIndex++)
            {
                // Slots 0–7 match the fcnCreateDts column order, because ItemArray assigns by
                // position.
                objParaValue[0] = intCountIndex + 1;
                objParaValue[1] = dts.Tables[0].Rows[intCountIndex]["SERIAL_NO"];
                objParaValue[2] = fcnGetCICode(dts.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString());
                objParaValue[3] = clsCommon.fcnGetCIName_ByCI_ID(dts.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString());
                if (blnSend)
                {
                    // One query per row tests whether this TRX_Type belongs to LF, HN, LN or HF;
                    // TRX_Type is spliced unquoted, so it must be numeric text.
                    strSql = "SELECT SERV_Code FROM tblService_List WHERE (SERV_Code = 'LF' OR SERV_Code = 'HN' OR  SERV_Code = 'LN' OR SERV_Code = 'HF') ";
                    // DataRow lookup by name falls back to a case-insensitive match, so "TRX_Type"
                    // finds the TRX_TYPE column.
                    strSql += " AND TRX_Type = " + dts.Tables[0].Rows[intCountIndex]["TRX_Type"] + "";
                    dstemp = null;
                    dstemp = objDAL.fcnExecQuery(strSql);
                    // A matching service puts the amount in Co (slot 5) and "0" in No; any other
                    // service does the reverse.
                    if (dstemp.Tables[0].Rows.Count > 0)
                    {
                        objParaValue[4] = "0";
                        objParaValue[5] = clsCommon.fcnFomatAmount(dts.Tables[0].Rows[intCountIndex]["AMOUNT"]);

                    }
                    else
                    {
                        objParaValue[4] = clsCommon.fcnFomatAmount(dts.Tables[0].Rows[intCountIndex]["AMOUNT"]);
                        objParaValue[5] = "0";
                    }
                }
                else
                {
                    strSql = " SELECT SERV_CODE FROM TBLSERVICE_LIST WHERE SERV_CODE IN ('LF','HN','LN','HF') ";
                    strSql += " AND TRX_TYPE = " + dts.Tables[0].Rows[intCountIndex]["TRX_TYPE"] + "";
                    dstemp = null;
                    dstemp = objDAL.fcnExecQuery(strSql);
                    // Same rule as the other branch: matching services go to Co, the rest to No.
                    if (dstemp.Tables[0].Rows.Count > 0)
                    {
                        objParaValue[5] = clsCommon.fcnFomatAmount(dts.Tables[0].Rows[intCountIndex]["AMOUNT"]);
                        objParaValue[4] = "0";
                    }
                    else
                    {
                        objParaValue[4] = clsCommon.fcnFomatAmount(dts.Tables[0].Rows[intCountIndex]["AMOUNT"]);
                        objParaValue[5] = "0";
                    }
                }

                dts.Tables[0].DefaultView.RowFilter = "TRX_TYPE ='" + dts.Tables[0].Rows[intCountIndex]["TRX_TYPE"] + "' ";
                DataView dvw = new DataView();
                dvw = dts.Tables[0].DefaultView;
                // The label comes from a further lookup in tblService_List for each row.
                objParaValue[6] = fcnServiceDescription(dts.Tables[0].Rows[intCountIndex]["TRX_TYPE"].ToString());
                objParaValue[7] = dts.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString();
                dr = dscode.Tables[0].NewRow();
                dr.ItemArray = objParaValue;
                dscode.Tables[0].Rows.Add(dr);
            }

            // The filled table replaces the empty one stored earlier, so printing sees these rows.
            Session["dts"] = dscode;
            grvListTrans.DataSource = dscode.Tables[0];
            grvListTrans.DataBind();

            lblCountTran.Text = dscode.Tables[0].Rows.Count.ToString();

            decimal intSumDebit = 0;
            decimal intSumCredit = 0;
            // Totals are computed from the formatted cells after binding, stripping separators
            // first, for example "2,000" and "3,000" in Co give intSumCredit 5000.
            for (intCountIndex = 0; intCountIndex < dscode.Tables[0].Rows.Count; intCountIndex++)
            {
                intSumDebit = intSumDebit + Convert.ToDecimal(dscode.Tables[0].Rows[intCountIndex]["No"].ToString().Replace(",", "").Replace(".", ""));
                intSumCredit = intSumCredit + Convert.ToDecimal(dscode.Tables[0].Rows[intCountIndex]["Co"].ToString().Replace(",", "").Replace(".", ""));
            }
            lblSumDebit.Text = clsCommon.fcnFomatAmount(intSumDebit);
            lblSumCredit.Text = clsCommon.fcnFomatAmount(intSumCredit);
            // Both print methods read these keys, so they must exist whenever the grid has rows.
            Session["TONG_NO"] = intSumDebit;
            Session["TONG_CO"] = intSumCredit;
        }
        /// <summary>
        /// Load Song Bien of HO
        /// </summary>
        /// <param name="Way"></param>
        /// <param name="BranchID"></param>
        /// <param name="Service"></param>
        /// <param name="TrxDate"></param>
        private void subLoadSongBien_HO(bool Way, long BranchID, string Service, string TrxDate)
        {
            try
            {
                // Two queries read the branch's head-office LV and HV compare tables, then each
                // row is kept only if fcnIsSongBien confirms it against its own table.
                string strSql = "";
                string strSqlLV = "";
                string strSqlHV = "";
                string strSqlDet = "";
                if (Way)
                {
                    strSql = " SELECT R_CI_ID AS NGANHANG_ID, SERIAL_NO, AMOUNT, TRX_TYPE, TRX_DATE ";
                    // Unlike fcnCreateSqlHO, the branch is matched on the indirect party columns
                    // O_InDirect_ID or R_InDirect_ID.
                    strSqlDet = " WHERE TRX_DATE ='" + TrxDate + "' AND O_InDirect_ID = '" + BranchID + "' ";
                }
                else
                {
                    strSql = " SELECT O_CI_ID AS NGANHANG_ID, SERIAL_NO, AMOUNT, TRX_TYPE, TRX_DATE ";
                    strSqlDet = " WHERE TRX_DATE ='" + TrxDate + "' AND R_InDirect_ID = '" + BranchID + "' ";
                }

                // Same response-code rule as the other builders: characters 2–4 equal '000' and
                // the whole code is not '0000'.
                strSqlDet += " AND SUBSTRING(RESPONSE_CODE, 2,3) = '000' AND RESPONSE_CODE <> '0000' ";
                strSqlLV = strSqlLV + strSql + " FROM TBLHLV_COMPARE " + strSqlDet;
                strSqlHV = strSqlHV + strSql + " FROM TBLHHV_COMPARE " + strSqlDet;
                
                // Each query is rewritten separately because they run as two statements, not a
                // UNION.
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    strSqlLV = strSqlLV.Replace("SUBSTRING", "SUBSTR");
                    strSqlHV = strSqlHV.Replace("SUBSTRING", "SUBSTR");
                }
                
                DataSet dtsLV = objDAL.fcnExecQuery(strSqlLV);
                DataSet dtsHV = objDAL.fcnExecQuery(strSqlHV);

                DataSet dtsSongBien = new DataSet();
                // Clone copies only the schema, giving an empty table with the LV result's columns
                // to collect matching rows.
                dtsSongBien.Tables.Add(dtsLV.Tables[0].Clone());

                int i;
                DataRow dr;
                for (i = 0; i < dtsLV.Tables[0].Rows.Count; i++)
                {
                    // Each row costs up to three more queries in fcnIsSongBien, and any error
                    // there counts as not matching.
                    if (fcnIsSongBien(dtsLV.Tables[0].Rows[i]["Trx_Date"].ToString(), dtsLV.Tables[0].Rows[i]["Serial_No"].ToString(), "tblHLV_Compare"))
                    {
                        dr = dtsLV.Tables[0].Rows[i];
                        // ImportRow copies the values into the target table; AcceptChanges marks
                        // the added row as unchanged.
                        dtsSongBien.Tables[0].ImportRow(dr);
                        dtsSongBien.Tables[0].AcceptChanges();
                    }
                }

                // HV rows go into the table cloned from the LV schema; this works because both
                // queries select the same columns by name.
                for (i = 0; i < dtsHV.Tables[0].Rows.Count; i++)
                {
                    if (fcnIsSongBien(dtsHV.Tables[0].Rows[i]["Trx_Date"].ToString(), dtsHV.Tables[0].Rows[i]["Serial_No"].ToString(), "tblHHV_Compare"))
                    {
                        dr = dtsHV.Tables[0].Rows[i];
                        dtsSongBien.Tables[0].ImportRow(dr);
                        dtsSongBien.Tables[0].AcceptChanges();
                    }
                }

                // An empty dtsSongBien still has one table, so LoadGridSongBien stops at its
                // row-count check.
                LoadGridSongBien(dtsSongBien);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Create structure of list DataSet
        /// </summary>
        /// <param name="dts"></param>
        /// <returns></returns>
        private DataSet fcnCreateDts(DataSet dts)
        {
            // Clearing the passed set has no effect on the result because the variable is replaced
            // with a new DataSet; callers must use the returned object.
            dts.Clear();
            dts = new DataSet("ods");
            dts.Tables.Add("tbl");
            DataColumnCollection dtscol = dts.Tables["tbl"].Columns;
            // The eight columns are added without types, so they are string columns and the ints
            // or decimals placed in them are stored as text; their order is the slot order used by
            // every loader.
            dtscol.Add("TT");
            dtscol.Add("SoHieu");
            dtscol.Add("MaNganHang");
            dtscol.Add("TenNganHang");
            dtscol.Add("No");
            dtscol.Add("Co");
            dtscol.Add("DichVu");
            dtscol.Add("NGANHANG_ID");

            return dts;

        }
        /// <summary>
        /// Ket qua doi chieu
        /// </summary>
        /// <returns></returns>
        private DataSet fcnKetQuaDoiChieu()
        {
            // Builds a two-row summary table with fcnCreateDts_DoiChieu: the first row counts and
            // sums the CI query, the second the compare-table query, each split by whether
            // TRX_TYPE is in the LF/HN/LN/HF set.
            DataSet dtsRPC = new DataSet();
            DataSet dtsCI = new DataSet();
            string strTrxDate = "";

            string strCISql = "";
            string strRPCSql = "";
            string strARR_TRX_TYPE = "";


            DataSet dtsResult = new DataSet();
            DataRow dr;
            object[] objParaValue = new Object[5];

            // The matching set is resolved once and used for both summary rows.
            strARR_TRX_TYPE = fcnGetARR_TRX_TYPE("'LF','HN','LN','HF'");
            bool Way = rdbDi.Checked;

            clsDAL objDAL = new clsDAL();
            string strBankCode = fcnGetCICode(strCI_ID);
            if (txtTrxDate.Text != "")
            {
                strTrxDate = txtTrxDate.Text;
                strTrxDate = strTrxDate.Substring(6, 4) + strTrxDate.Substring(3, 2) + strTrxDate.Substring(0, 2);
            }

            // Items[3] is "ALL", so both queries cover every service regardless of the combo
            // selection.
            strCISql = fcnCreateSql(Way, "CI", cboServiceType.Items[3].Value, strTrxDate);
            strRPCSql = fcnCreateSql(Way, "RPC", cboServiceType.Items[3].Value, strTrxDate);

            DataSet dts = new DataSet();
            dts = fcnCreateDts_DoiChieu(dts);

            // This result is named dtsRPC but comes from the CI query string; it fills the first
            // summary row.
            dtsRPC = objDAL.fcnExecQuery(strCISql);
            DataSet dtsError1 = new DataSet();
            objParaValue[0] = clsCommon.fcnGetMessage("rptSLBaoCaoChuyenTien");
            objParaValue[1] = 0;
            objParaValue[2] = 0;
            objParaValue[3] = 0;
            objParaValue[4] = 0;
            foreach (DataRow drItem in dtsRPC.Tables[0].Rows)
            {
                // The comma padding makes this an exact item match; matching types are counted in
                // slots 3–4 and the rest in slots 1–2.
                bool LV = ("," + strARR_TRX_TYPE + ",").Contains("," + drItem["TRX_TYPE"].ToString() + ",");
                if (LV)
                {
                    // The slot holds a boxed int, so the (int) cast unboxes it; the amount slots
                    // switch to boxed decimal after their first addition.
                    objParaValue[3] = (int)objParaValue[3] + 1;
                    objParaValue[4] = Convert.ToDecimal(objParaValue[4]) + decimal.Parse(drItem["Amount"].ToString());
                }
                else
                {
                    objParaValue[1] = (int)objParaValue[1] + 1;
                    objParaValue[2] = Convert.ToDecimal(objParaValue[2]) + decimal.Parse(drItem["Amount"].ToString());
                }
            }
            // The row is added to the table, so the counters can be reset for the second summary
            // row.
            dr = dts.Tables[0].NewRow();
            dr.ItemArray = objParaValue;
            dts.Tables[0].Rows.Add(dr);

            // This result is named dtsCI but comes from the compare-table query; it fills the
            // second summary row.
            dtsCI = objDAL.fcnExecQuery(strRPCSql);
            dtsError1.Clear();
            objParaValue[0] = clsCommon.fcnGetMessage("rptSLBaoCaoDoiChieu");
            objParaValue[1] = 0;
            objParaValue[2] = 0;
            objParaValue[3] = 0;
            objParaValue[4] = 0;
            foreach (DataRow drItem in dtsCI.Tables[0].Rows)
            {
                bool LV = ("," + strARR_TRX_TYPE + ",").Contains("," + drItem["TRX_TYPE"].ToString() + ",");
                if (LV)
                {
                    objParaValue[3] = (int)objParaValue[3] + 1;
                    objParaValue[4] = Convert.ToDecimal(objParaValue[4]) + decimal.Parse(drItem["Amount"].ToString());
                }
                else
                {
                    objParaValue[1] = (int)objParaValue[1] + 1;
                    objParaValue[2] = Convert.ToDecimal(objParaValue[2]) + decimal.Parse(drItem["Amount"].ToString());
                }
            }
            dr = dts.Tables[0].NewRow();
            dr.ItemArray = objParaValue;
            dts.Tables[0].Rows.Add(dr);
            return dts;
        }
        /// <summary>
        /// Doi chieu
        /// </summary>
        /// <returns></returns>
        private DataSet fcnDoiChieu()
        {
            #region Variable
            // Builds a grid-shaped table for the chosen direction and source, classifying each row
            // with two tblService_List queries (one for LF/HN/LN/HF and one for PN/PA/HP) and
            // returning the filled DataSet.
            bool blnSend = true;
            DataSet dscode = new DataSet();
            DataSet dts = new DataSet();
            DataSet dstemp;

            DataRow dr;
            Object[] objParaValue = new Object[8];

            string TrxDateFrom;
            string TrxDateTo;
            string codeDBPos = "CI";
            string strService = "";
            string strSQL = "";
            string Sql = "";
            int intCountIndex;
            decimal decAMOUNT = 0;

            // With rdbDi checked blnSend ends true; with rdbDen checked it ends false.
            if (rdbDen.Checked)
            {
                blnSend = false;
            }
            if (rdbDi.Checked)
            {
                blnSend = true;
            }
            if (rdbInBank.Checked)
                codeDBPos = "CI";
            if (rdbInRPC.Checked)
                codeDBPos = "RPC";
            #endregion

            clsDAL objDAL = new clsDAL();
            string strBankCode = fcnGetCICode(strCI_ID);

            TrxDateFrom = txtTrxDate.Text;
            TrxDateTo = TrxDateFrom.Substring(6, 4) + TrxDateFrom.Substring(3, 2) + TrxDateFrom.Substring(0, 2);
            strService = cboServiceType.SelectedValue;
            // A head-office institution reads the member branch from cboThanhVien; any other uses
            // fcnCreateSql with the selected source.
            if (CITAD.Common.clsCommon.fcnCheckCIHO(strBankCode))
            {
                strSQL = fcnCreateSqlHO(blnSend, long.Parse(cboThanhVien.SelectedValue), strService, TrxDateTo);
            }
            else
            {
                strSQL = fcnCreateSql(blnSend, codeDBPos, strService, TrxDateTo);
            }
            dts = null;
            dts = objDAL.fcnExecQuery(strSQL);
            // When the query returns nothing, dscode stays the plain DataSet created at the top,
            // with no tables.
            if (dts != null && dts.Tables.Count > 0 && dts.Tables[0].Rows.Count > 0)
            {

                dscode = fcnCreateDts(dscode);

                for (intCountIndex = 0; intCountIndex < dts.Tables[0].Rows.Count; intCountIndex++)
                {
                    objParaValue[0] = intCountIndex + 1;
                    objParaValue[1] = dts.Tables[0].Rows[intCountIndex]["SERIAL_NO"];
                    objParaValue[2] = fcnGetCICode(dts.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString());
                    objParaValue[3] = clsCommon.fcnGetCIName_ByCI_ID(dts.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString());

                    // Reset per row so the amount shown is this row's amount alone.
                    decAMOUNT = 0;
                    if (blnSend)
                    {
                        Sql = "SELECT SERV_Code FROM tblService_List WHERE (SERV_Code = 'LF' OR SERV_Code = 'HN' OR  SERV_Code = 'LN' OR SERV_Code = 'HF') ";
                        Sql += " AND TRX_Type = " + dts.Tables[0].Rows[intCountIndex]["TRX_Type"] + "";
                        dstemp = null;
                        dstemp = objDAL.fcnExecQuery(Sql);
                        if (dstemp.Tables[0].Rows.Count > 0)
                        {
                            objParaValue[4] = "0";
                            objParaValue[5] = clsCommon.fcnFomatAmount(dts.Tables[0].Rows[intCountIndex]["AMOUNT"]);

                        }
                        Sql = "SELECT SERV_Code FROM tblService_List WHERE (SERV_Code = 'PN' OR SERV_Code = 'PA' OR  SERV_Code = 'HP' ) ";
                        Sql += " AND TRX_Type = " + dts.Tables[0].Rows[intCountIndex]["TRX_Type"] + "";
                        dstemp = null;
                        dstemp = objDAL.fcnExecQuery(Sql);
                        if (dstemp.Tables[0].Rows.Count > 0)
                        {
                            decAMOUNT = Convert.ToDecimal(Convert.ToDecimal(decAMOUNT) + Convert.ToDecimal(dts.Tables[0].Rows[intCountIndex]["AMOUNT"].ToString()));
                            objParaValue[4] = clsCommon.fcnFomatAmount(decAMOUNT);
                            objParaValue[5] = "0";
                        }
                    }
                    else
                    {
                        Sql = "SELECT SERV_Code FROM tblService_List WHERE (SERV_Code = 'LF' OR SERV_Code = 'HN' OR  SERV_Code = 'LN' OR SERV_Code = 'HF') ";
                        Sql += " AND TRX_Type = " + dts.Tables[0].Rows[intCountIndex]["TRX_Type"] + "";
                        dstemp = null;
                        dstemp = objDAL.fcnExecQuery(Sql);
                        if (dstemp.Tables[0].Rows.Count > 0)
                        {
                            decAMOUNT = Convert.ToDecimal(Convert.ToDecimal(decAMOUNT) + Convert.ToDecimal(dts.Tables[0].Rows[intCountIndex]["AMOUNT"].ToString()));
                            objParaValue[4] = clsCommon.fcnFomatAmount(decAMOUNT);
                            objParaValue[5] = "0";
                        }
                        Sql = "SELECT SERV_Code FROM tblService_List WHERE (SERV_Code = 'PN' OR SERV_Code = 'PA' OR  SERV_Code = 'HP' ) ";
                        Sql += " AND TRX_Type = " + dts.Tables[0].Rows[intCountIndex]["TRX_Type"] + "";
                        dstemp = null;
                        dstemp = objDAL.fcnExecQuery(Sql);
                        if (dstemp.Tables[0].Rows.Count > 0)
                        {
                            objParaValue[4] = "0";
                            objParaValue[5] = clsCommon.fcnFomatAmount(dts.Tables[0].Rows[intCountIndex]["AMOUNT"]);
                        }
                    }
                    // The label and the raw counterparty ID fill the last two slots.
                    objParaValue[6] = fcnServiceDescription(dts.Tables[0].Rows[intCountIndex]["TRX_TYPE"].ToString());
                    objParaValue[7] = dts.Tables[0].Rows[intCountIndex]["NGANHANG_ID"].ToString();
                    dr = dscode.Tables[0].NewRow();
                    dr.ItemArray = objParaValue;
                    dscode.Tables[0].Rows.Add(dr);

                }
            }

            return dscode;
        }
        /// <summary>
        /// Tao cau truc DataSet doi chieu
        /// </summary>
        /// <param name="dts"></param>
        /// <returns></returns>
        private DataSet fcnCreateDts_DoiChieu(DataSet dts)
        {
            // Returns a new DataSet with one string table holding the label, debit count and
            // total, and credit count and total; as with fcnCreateDts, only the returned object is
            // filled.
            dts.Clear();
            dts = new DataSet("ods");
            dts.Tables.Add("tbl");
            DataColumnCollection dtscol = dts.Tables["tbl"].Columns;
            dtscol.Add("NoiDungDoiChieu");
            dtscol.Add("SM_LenhChuyenNo");
            dtscol.Add("TongTien_LenhChuyenNo");
            dtscol.Add("SM_LenhChuyenCo");
            dtscol.Add("TongTien_LenhChuyenCo");

            return dts;

        }

        #endregion
        /// <summary>
        /// Update UI
        /// </summary>
        private void subUpdateUI()
        {
            // Report mode fixes the service to ALL, turns off and disables the head-office option,
            // and disables both combos so the summary always covers the own institution.
            if (rdbReport.Checked)
            {
                chkHoiSoChinh.Checked = false;
                cboServiceType.Enabled = false;
                cboThanhVien.Enabled = false;
                chkHoiSoChinh.Enabled = false;

                // SelectedValue is set as well as disabling the combo because fcnCreateSQL
                // switches on SelectedValue directly.
                cboServiceType.SelectedValue = "ALL";
            }
            else
            {
                cboServiceType.Enabled = true;
                cboThanhVien.Enabled = false;

                // Outside report mode the head-office checkbox is enabled only when fcnCheckCIHO
                // reports the logged-in institution as head office; cboThanhVien stays disabled
                // until the checkbox is ticked.
                chkHoiSoChinh.Enabled = clsCommon.fcnCheckCIHO(long.Parse(Application["gstrCI_ID"].ToString()));
            }
            // Any mode change disables the print item at Items[1], so a new inquiry is needed
            // before printing.
            Menu1.Items[1].Enabled = false;
        }
        #region Load DataList Normal
        /// <summary>
        /// Create sql for listing
        /// </summary>
        /// <param name="i_strTRX_DATE"></param>
        /// <param name="i_strCI_ID"></param>
        /// <returns></returns>
        private string fcnCreateSQL(string i_strTRX_DATE, string i_strCI_ID)
        {
            // Builds the grid query for fcnLoadGrid: the institution's own message table for
            // direct in-bank listing, otherwise the LV/HV compare tables, with counterparty code,
            // name and localized service name joined in.
            string strBankIDField = "";
            string strBankIDORField = "";
            string strSQL = "";
            string FNCName = "SUBSTRING";

            clsDAL objDAL = new clsDAL();
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                FNCName = "SUBSTR";
            }

            // By default rows sent by i_strCI_ID are listed and R_CI_ID is the counterparty;
            // rdbDen swaps the two columns.
            strBankIDORField = "O_CI_ID";
            strBankIDField = "R_CI_ID";
            if (rdbDen.Checked)
            {
                strBankIDORField = "R_CI_ID";
                strBankIDField = "O_CI_ID";
            }

            string lvNAME = "NAME_V";
            // The service name column follows the session language: NAME_E for "en-US", NAME_V for
            // any other value.
            if (Session["gstrLanguage"].ToString() == "en-US") lvNAME = "NAME_E";

            //Case: trực tiếp tại NH
            if (rdbInBank.Checked && !cboThanhVien.Enabled)
            {

                // The direct table is used only when rdbInBank is checked and no member branch is
                // chosen; head-office member queries always go to the compare tables.
                strSQL += " SELECT O." + strBankIDField + " AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, ";
                strSQL += " C.CI_CODE, C.CI_NAME, S." + lvNAME + " AS SERVICE_NAME ";
                strSQL += " FROM TBLTRANSACTIONMSG_ORG O ";
                // LEFT JOINs keep a transaction even when its counterparty or TRX_TYPE has no
                // matching list row, giving empty CI_CODE, CI_NAME or SERVICE_NAME.
                strSQL += "   LEFT JOIN TBLCI_LIST C ON O." + strBankIDField + " = C.CI_ID ";
                strSQL += "   LEFT JOIN TBLSERVICE_LIST S ON O.TRX_TYPE = S.TRX_TYPE ";
                strSQL += " WHERE TRX_DATE ='" + i_strTRX_DATE + "' ";
                // The institution ID is appended unquoted, so it must be numeric text.
                strSQL += "   AND " + strBankIDORField + " = " + i_strCI_ID;
                // ALL matches neither case and adds no prefix filter; SONGBIEN never reaches this
                // builder because fcnLoadGrid routes it elsewhere.
                switch (cboServiceType.SelectedValue)
                {
                    case "LV":
                        strSQL += "  AND " + FNCName + "(MSG_KEY, 1,2) IN ('LF', 'LN', 'PA') ";
                        break;
                    case "HV":
                        strSQL += "  AND " + FNCName + "(MSG_KEY, 1,2) IN ('HF', 'HN', 'HP', 'PN') ";
                        break;

                }
                // Sent rows need a non-'0' eighth TRX_STATUS character; received rows need '1' as
                // the sixth and PROCESS other than 13; both need '000' in response-code characters
                // 2–4.
                if (rdbDi.Checked)
                {
                    strSQL += " AND " + FNCName + "(TRX_STATUS, 8, 1) <> '0' ";
                    strSQL += " AND " + FNCName + "(RESPONSE_CODE,2,3) = '000' ";
                }
                else
                {
                    strSQL += " AND " + FNCName + "(RESPONSE_CODE,2,3) = '000' ";
                    strSQL += " AND " + FNCName + "(TRX_STATUS,6,1) = '1' AND PROCESS <> 13 ";
                }
                if (!string.IsNullOrEmpty(txtRelation.Text))
                {
                    // Single quotes are doubled so the text stays inside the literal, for example
                    // ab'c becomes ab''c, and % on both sides matches it anywhere in RELATION_NO.
                    strSQL += " AND RELATION_NO LIKE '%" + txtRelation.Text.Trim().Replace("'", "''") + "%' ";
                }
                // This excludes the code "0000", which also passes the '000' test.
                strSQL += " AND RESPONSE_CODE <> '0000' "; 
            }
            else
            {
                string strHV = "TBLHV_COMPARE";
                string strLV = "TBLLV_COMPARE";
                // A chosen member branch switches to the head-office compare tables.
                if (cboThanhVien.Enabled)
                {
                    strHV = "TBLHHV_COMPARE";
                    strLV = "TBLHLV_COMPARE";
                }

                string strSQLLV = "";
                string strSQLHV = "";
                strSQL += " SELECT O." + strBankIDField + " AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, ";
                strSQL += " C.CI_CODE, C.CI_NAME, S." + lvNAME + " AS SERVICE_NAME ";

                string strFromSQL = "";
                string strWhereSQL = "";
                // The joins and WHERE clause are built once and attached to either table, keeping
                // both UNION halves identical.
                strFromSQL += " LEFT JOIN TBLCI_LIST C ON O." + strBankIDField + " = C.CI_ID ";
                strFromSQL += " LEFT JOIN TBLSERVICE_LIST S ON O.TRX_TYPE = S.TRX_TYPE ";
                strWhereSQL += " WHERE TRX_DATE ='" + i_strTRX_DATE + "' ";
                strWhereSQL += "   AND " + strBankIDORField + " = " + i_strCI_ID;
                strWhereSQL += "   AND " + FNCName + "(O.RESPONSE_CODE, 2,3) = '000' ";
                strWhereSQL += "   AND O.RESPONSE_CODE <> '0000' ";
                switch (cboServiceType.SelectedValue.ToUpper())
                {
                    case "LV":
                        strSQL = strSQL + " FROM " + strLV + " O " + strFromSQL + strWhereSQL;
                        break;
                    case "HV":
                        strSQL = strSQL + " FROM " + strHV + " O " + strFromSQL + strWhereSQL;
                        break;
                    case "ALL":
                        strSQLLV = strSQL + " FROM " + strLV + " O " + strFromSQL + strWhereSQL;
                        strSQLHV = strSQL + " FROM " + strHV + " O " + strFromSQL + strWhereSQL;
                        // UNION removes rows identical across the two tables.
                        strSQL = strSQLLV + " UNION " + strSQLHV;
                        break;
                }

            }
            return strSQL;
        }
        /// <summary>
        /// fcnCreateSQL_PrintList
        /// </summary>
        /// <param name="i_strTRX_DATE"></param>
        /// <param name="i_strCI_ID"></param>
        /// <returns></returns>
        private string fcnCreateSQL_PrintList(string i_strTRX_DATE, string i_strCI_ID)
        {
            // Same as fcnCreateSQL except that the direct in-bank branch has no TRX_STATUS,
            // PROCESS or response-code filters, so the printable list includes every status for
            // the day.
            string strBankIDField = "";
            string strBankIDORField = "";
            string strSQL = "";
            string FNCName = "SUBSTRING";

            clsDAL objDAL = new clsDAL();
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                FNCName = "SUBSTR";
            }

            strBankIDORField = "O_CI_ID";
            strBankIDField = "R_CI_ID";
            if (rdbDen.Checked)
            {
                strBankIDORField = "R_CI_ID";
                strBankIDField = "O_CI_ID";
            }

            string lvNAME = "NAME_V";
            if (Session["gstrLanguage"].ToString() == "en-US") lvNAME = "NAME_E";

            //Case: trực tiếp tại NH
            if (rdbInBank.Checked && !cboThanhVien.Enabled)
            {

                strSQL += " SELECT O." + strBankIDField + " AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, ";
                strSQL += " C.CI_CODE, C.CI_NAME, S." + lvNAME + " AS SERVICE_NAME ";
                strSQL += " FROM TBLTRANSACTIONMSG_ORG O ";
                strSQL += "   LEFT JOIN TBLCI_LIST C ON O." + strBankIDField + " = C.CI_ID ";
                strSQL += "   LEFT JOIN TBLSERVICE_LIST S ON O.TRX_TYPE = S.TRX_TYPE ";
                strSQL += " WHERE TRX_DATE ='" + i_strTRX_DATE + "' ";
                strSQL += "   AND " + strBankIDORField + " = " + i_strCI_ID;
                switch (cboServiceType.SelectedValue)
                {
                    case "LV":
                        strSQL += "  AND " + FNCName + "(MSG_KEY, 1,2) IN ('LF', 'LN', 'PA') ";
                        break;
                    case "HV":
                        strSQL += "  AND " + FNCName + "(MSG_KEY, 1,2) IN ('HF', 'HN', 'HP', 'PN') ";
                        break;

                }
                // The relation filter applies only in the direct branch; the compare-table branch
                // ignores txtRelation.
                if (!string.IsNullOrEmpty(txtRelation.Text))
                {
                    strSQL += " AND RELATION_NO LIKE '%" + txtRelation.Text.Trim().Replace("'", "''") + "%' ";
                }
            }
            else
            {
                // The compare-table branch keeps the response-code filters, unlike the direct
                // branch above.
                string strHV = "TBLHV_COMPARE";
                string strLV = "TBLLV_COMPARE";
                if (cboThanhVien.Enabled)
                {
                    strHV = "TBLHHV_COMPARE";
                    strLV = "TBLHLV_COMPARE";
                }

                string strSQLLV = "";
                string strSQLHV = "";
                strSQL += " SELECT O." + strBankIDField + " AS NGANHANG_ID, O.SERIAL_NO, O.AMOUNT, O.TRX_TYPE, ";
                strSQL += " C.CI_CODE, C.CI_NAME, S." + lvNAME + " AS SERVICE_NAME ";

                string strFromSQL = "";
                string strWhereSQL = "";
                strFromSQL += " LEFT JOIN TBLCI_LIST C ON O." + strBankIDField + " = C.CI_ID ";
                strFromSQL += " LEFT JOIN TBLSERVICE_LIST S ON O.TRX_TYPE = S.TRX_TYPE ";
                strWhereSQL += " WHERE TRX_DATE ='" + i_strTRX_DATE + "' ";
                strWhereSQL += "   AND " + strBankIDORField + " = " + i_strCI_ID;
                strWhereSQL += "   AND " + FNCName + "(O.RESPONSE_CODE, 2,3) = '000' ";
                strWhereSQL += "   AND O.RESPONSE_CODE <> '0000' ";
                switch (cboServiceType.SelectedValue.ToUpper())
                {
                    case "LV":
                        strSQL = strSQL + " FROM " + strLV + " O " + strFromSQL + strWhereSQL;
                        break;
                    case "HV":
                        strSQL = strSQL + " FROM " + strHV + " O " + strFromSQL + strWhereSQL;
                        break;
                    case "ALL":
                        strSQLLV = strSQL + " FROM " + strLV + " O " + strFromSQL + strWhereSQL;
                        strSQLHV = strSQL + " FROM " + strHV + " O " + strFromSQL + strWhereSQL;
                        strSQL = strSQLLV + " UNION " + strSQLHV;
                        break;
                }

            }
            return strSQL;
        }
        /// <summary>
        /// Load grid song bien
        /// </summary>
        /// <param name="i_strTRX_DATE"></param>
        private void fcnLoadGridSongBien(string i_strTRX_DATE)
        {
        }
        /// <summary>
        /// Hien thi danh sach
        /// </summary>
        /// <param name="i_intPageIndex"></param>
        private void fcnLoadGrid(int i_intPageIndex)
        {
            // fcnValidDate shows its own message, so a bad date simply returns here with the
            // previous grid still on screen.
            if (!fcnValidDate(txtTrxDate.Text.Trim()))
                return;

            lblCountTran.Text = "0";
            lblSumDebit.Text = "0";
            lblSumCredit.Text = "0";

            DataSet dtempty = new DataSet();
            // Storing an empty table and dropping the totals and summary keys first means a failed
            // or empty load leaves nothing stale for the print methods.
            dtempty = fcnCreateDts(dtempty);
            Session["dts"] = dtempty;
            grvListTrans.DataSource = null;
            grvListTrans.DataBind();
            Session.Remove("BM18_RPC_2");
            Session.Remove("TONG_NO");
            Session.Remove("TONG_CO");

            string strTrxDate = txtTrxDate.Text;
            // Rearranges dd/MM/yyyy into the yyyyMMdd form used for TRX_DATE in SQL.
            strTrxDate = strTrxDate.Substring(6, 4) + strTrxDate.Substring(3, 2) + strTrxDate.Substring(0, 2);

            bool blnSend = true;
            string DBPos = "CI";
            string strService = "";
            blnSend = rdbDi.Checked;
            if (rdbInBank.Checked)
                DBPos = "CI";
            else
                DBPos = "RPC";
            // A disabled combo means report mode, which reads Items[3], "ALL".
            if (cboServiceType.Enabled)
                strService = cboServiceType.SelectedValue;
            else
                strService = cboServiceType.Items[3].Value; ;

            // SONGBIEN rows go to the dedicated loaders, which bind the grid and set Session
            // themselves.
            if (strService.ToUpper() == "SONGBIEN")
            {
                if (cboThanhVien.Enabled)
                    subLoadSongBien_HO(blnSend, long.Parse(cboThanhVien.SelectedValue), strService, strTrxDate);
                else
                    subLoadSongBien(blnSend, DBPos, strService, strTrxDate);
            }
            else
            {
                string strSelPos = "";
                // The member branch ID, parsed to check it is numeric, replaces the own
                // institution when a branch is selected.
                if (cboThanhVien.Enabled)
                    strSelPos = long.Parse(cboThanhVien.SelectedValue).ToString();
                else
                    strSelPos = Application["gstrCI_ID"].ToString();
                string strSQL = fcnCreateSQL(strTrxDate, strSelPos);
                clsDAL objDAL = new clsDAL();
                DataSet dtempdata = new DataSet();
                dtempdata = objDAL.fcnExecQuery(strSQL);
                // Each empty case returns with the grid empty, labels at "0" and no Session
                // totals.
                if (dtempdata == null)
                    return;
                if (dtempdata.Tables.Count == 0)
                    return;
                if (dtempdata.Tables[0].Rows.Count == 0)
                    return;

                // The set of TBLSERVICE_LIST IDs for LF, HN, LN and HF, matched against each row's
                // TRX_TYPE.
                string strTrxTypeLVDi = fcnGetARR_TRX_TYPE("'LF','HN','LN','HF'");
                decimal decSumDebit = 0;
                decimal decSumCredit = 0;
                int LVDi = 0;
                int LVDen = 0;

                int intCount = 0;
                string strAmount = "0";
                object[] objParaValue = new Object[8];
                DataRow dr;
                foreach (DataRow item in dtempdata.Tables[0].Rows)
                {
                    // Row numbers start at 1 because intCount is incremented before it is read.
                    objParaValue[0] = ++intCount;
                    objParaValue[1] = item["SERIAL_NO"];
                    objParaValue[2] = item["CI_CODE"].ToString();
                    objParaValue[3] = item["CI_NAME"].ToString();
                    strAmount = clsCommon.fcnFomatAmount(item["AMOUNT"]);
                    // With rdbDi, matching types go to Co and add to LVDi, the rest to No and
                    // LVDen; with rdbDen it is reversed. In both directions LVDi counts rows in
                    // the Co column and LVDen rows in the No column.
                    if (rdbDi.Checked)
                    {
                        if (("," + strTrxTypeLVDi + ",").Contains("," + item["TRX_TYPE"].ToString() + ","))
                        {
                            // An int 0 is stored, but the string column turns it into "0", which
                            // the summing below reads back as zero.
                            objParaValue[4] = 0;
                            objParaValue[5] = strAmount;
                            LVDi++;
                        }
                        else
                        {
                            objParaValue[4] = strAmount;
                            objParaValue[5] = 0;
                            LVDen++;
                        }
                    }
                    else
                        if (("," + strTrxTypeLVDi + ",").Contains("," + item["TRX_TYPE"].ToString() + ","))
                        {
                            objParaValue[4] = strAmount;
                            objParaValue[5] = 0;
                            LVDen++;
                        }
                        else
                        {
                            objParaValue[4] = 0;
                            objParaValue[5] = strAmount;
                            LVDi++;
                        }

                    objParaValue[6] = item["SERVICE_NAME"].ToString();
                    objParaValue[7] = item["NGANHANG_ID"].ToString();
                    dr = dtempty.Tables[0].NewRow();
                    dr.ItemArray = objParaValue;
                    dtempty.Tables[0].Rows.Add(dr);
                    // Sums are taken from the formatted cell text after removing separators, for
                    // example "1.250.000" becomes 1250000.
                    decSumDebit += System.Convert.ToDecimal(dr["No"].ToString().Replace(".", "").Replace(",", ""));
                    decSumCredit += System.Convert.ToDecimal(dr["Co"].ToString().Replace(".", "").Replace(",", ""));
                }

                Session["dts"] = dtempty;
                grvListTrans.DataSource = dtempty;
                // PageIndex is set before DataBind so paging reloads land on the requested page.
                grvListTrans.PageIndex = i_intPageIndex;
                grvListTrans.DataBind();
                lblCountTran.Text = dtempty.Tables[0].Rows.Count.ToString();
                lblSumDebit.Text = clsCommon.fcnFomatAmount(decSumDebit);
                lblSumCredit.Text = clsCommon.fcnFomatAmount(decSumCredit);
                // Stored for the print methods, which read them without a null check.
                Session["TONG_NO"] = decSumDebit;
                Session["TONG_CO"] = decSumCredit;

                // Only report mode builds the summary, which fcnKQDoiChieu later returns instead
                // of querying the compare tables.
                if (rdbReport.Checked)
                {
                    BM18_PART2 BM18_RPC_2 = new BM18_PART2();
                    if (rdbDi.Checked)
                    {
                        // With rdbDi, the Co column already holds the LF/HN/LN/HF rows, so Co
                        // counts and sums go straight into the CO fields.
                        BM18_RPC_2.SO_MON_CO = LVDi;
                        BM18_RPC_2.SO_MON_NO = LVDen;

                        BM18_RPC_2.TONG_CO = decSumCredit;
                        BM18_RPC_2.TONG_NO = decSumDebit;
                    }
                    else
                    {
                        // With rdbDen the matching rows sit in No, so the No figures are moved
                        // into the CO fields; in both directions CO holds the LF/HN/LN/HF rows.
                        // For example, one matching received row of 500,000 gives SO_MON_CO 1 and
                        // TONG_CO 500000.
                        BM18_RPC_2.SO_MON_CO = LVDen;
                        BM18_RPC_2.SO_MON_NO = LVDi;

                        BM18_RPC_2.TONG_CO = decSumDebit;
                        BM18_RPC_2.TONG_NO = decSumCredit;
                    }
                    Session["BM18_RPC_2"] = BM18_RPC_2;
                }
            }
        }
        #endregion

        #region Load DataList Print
        /// <summary>
        /// Load list for printing
        /// </summary>
        /// <param name="i_intPageIndex"></param>
        private void fcnLoadListGrid(int i_intPageIndex)
        {
            // Same flow as fcnLoadGrid, but the SQL comes from fcnCreateSQL_PrintList, whose
            // direct branch has no status or response filters.
            if (!fcnValidDate(txtTrxDate.Text.Trim()))
                return;

            lblCountTran.Text = "0";
            lblSumDebit.Text = "0";
            lblSumCredit.Text = "0";

            DataSet dtempty = new DataSet();
            dtempty = fcnCreateDts(dtempty);
            Session["dts"] = dtempty;
            grvListTrans.DataSource = null;
            grvListTrans.DataBind();
            Session.Remove("BM18_RPC_2");
            Session.Remove("TONG_NO");
            Session.Remove("TONG_CO");

            string strTrxDate = txtTrxDate.Text;
            strTrxDate = strTrxDate.Substring(6, 4) + strTrxDate.Substring(3, 2) + strTrxDate.Substring(0, 2);

            bool blnSend = true;
            string DBPos = "CI";
            string strService = "";
            blnSend = rdbDi.Checked;
            if (rdbInBank.Checked)
                DBPos = "CI";
            else
                DBPos = "RPC";
            if (cboServiceType.Enabled)
                strService = cboServiceType.SelectedValue;
            else
                strService = cboServiceType.Items[3].Value; ;

            if (strService.ToUpper() == "SONGBIEN")
            {
                if (cboThanhVien.Enabled)
                    subLoadSongBien_HO(blnSend, long.Parse(cboThanhVien.SelectedValue), strService, strTrxDate);
                else
                    subLoadSongBien(blnSend, DBPos, strService, strTrxDate);
            }
            else
            {
                string strSelPos = "";
                if (cboThanhVien.Enabled)
                    strSelPos = long.Parse(cboThanhVien.SelectedValue).ToString();
                else
                    strSelPos = Application["gstrCI_ID"].ToString();
                // Only this call differs from fcnLoadGrid; the classification and Session writes
                // below are the same.
                string strSQL = fcnCreateSQL_PrintList(strTrxDate, strSelPos);
                clsDAL objDAL = new clsDAL();
                DataSet dtempdata = new DataSet();
                dtempdata = objDAL.fcnExecQuery(strSQL);
                if (dtempdata == null)
                    return;
                if (dtempdata.Tables.Count == 0)
                    return;
                if (dtempdata.Tables[0].Rows.Count == 0)
                    return;

                string strTrxTypeLVDi = fcnGetARR_TRX_TYPE("'LF','HN','LN','HF'");
                decimal decSumDebit = 0;
                decimal decSumCredit = 0;
                int LVDi = 0;
                int LVDen = 0;

                int intCount = 0;
                string strAmount = "0";
                object[] objParaValue = new Object[8];
                DataRow dr;
                foreach (DataRow item in dtempdata.Tables[0].Rows)
                {
                    objParaValue[0] = ++intCount;
                    objParaValue[1] = item["SERIAL_NO"];
                    objParaValue[2] = item["CI_CODE"].ToString();
                    objParaValue[3] = item["CI_NAME"].ToString();
                    strAmount = clsCommon.fcnFomatAmount(item["AMOUNT"]);
                    // Same direction mapping as fcnLoadGrid: LVDi always counts Co-column rows and
                    // LVDen No-column rows.
                    if (rdbDi.Checked)
                    {
                        if (("," + strTrxTypeLVDi + ",").Contains("," + item["TRX_TYPE"].ToString() + ","))
                        {
                            objParaValue[4] = 0;
                            objParaValue[5] = strAmount;
                            LVDi++;
                        }
                        else
                        {
                            objParaValue[4] = strAmount;
                            objParaValue[5] = 0;
                            LVDen++;
                        }
                    }
                    else
                        if (("," + strTrxTypeLVDi + ",").Contains("," + item["TRX_TYPE"].ToString() + ","))
                        {
                            objParaValue[4] = strAmount;
                            objParaValue[5] = 0;
                            LVDen++;
                        }
                        else
                        {
                            objParaValue[4] = 0;
                            objParaValue[5] = strAmount;
                            LVDi++;
                        }

                    objParaValue[6] = item["SERVICE_NAME"].ToString();
                    objParaValue[7] = item["NGANHANG_ID"].ToString();
                    dr = dtempty.Tables[0].NewRow();
                    dr.ItemArray = objParaValue;
                    dtempty.Tables[0].Rows.Add(dr);
                    decSumDebit += System.Convert.ToDecimal(dr["No"].ToString().Replace(".", "").Replace(",", ""));
                    decSumCredit += System.Convert.ToDecimal(dr["Co"].ToString().Replace(".", "").Replace(",", ""));
                }

                Session["dts"] = dtempty;
                grvListTrans.DataSource = dtempty;
                grvListTrans.PageIndex = i_intPageIndex;
                grvListTrans.DataBind();
                lblCountTran.Text = dtempty.Tables[0].Rows.Count.ToString();
                lblSumDebit.Text = clsCommon.fcnFomatAmount(decSumDebit);
                lblSumCredit.Text = clsCommon.fcnFomatAmount(decSumCredit);
                Session["TONG_NO"] = decSumDebit;
                Session["TONG_CO"] = decSumCredit;

                // The report-mode summary is built the same way, so subPrintDoiChieu gets the same
                // figures whichever inquiry ran.
                if (rdbReport.Checked)
                {
                    BM18_PART2 BM18_RPC_2 = new BM18_PART2();
                    if (rdbDi.Checked)
                    {
                        BM18_RPC_2.SO_MON_CO = LVDi;
                        BM18_RPC_2.SO_MON_NO = LVDen;

                        BM18_RPC_2.TONG_CO = decSumCredit;
                        BM18_RPC_2.TONG_NO = decSumDebit;
                    }
                    else
                    {
                        BM18_RPC_2.SO_MON_CO = LVDen;
                        BM18_RPC_2.SO_MON_NO = LVDi;

                        BM18_RPC_2.TONG_CO = decSumDebit;
                        BM18_RPC_2.TONG_NO = decSumCredit;
                    }
                    Session["BM18_RPC_2"] = BM18_RPC_2;
                }
            }
        }
        #endregion

        #region Load Kết quả đối chiếu lên grid
        /// <summary>
        /// Create sql for reconciliation result
        /// </summary>
        /// <param name="i_strCI_Date"></param>
        /// <param name="i_strCI_ID"></param>
        /// <param name="i_blInCI"></param>
        /// <returns></returns>
        private string fcnCreatSQL_DOICHIEU(string i_strCI_Date, string i_strCI_ID, bool i_blInCI)
        {
            // Builds a per-TRX_TYPE count and amount total, either from the own message table
            // (i_blInCI) or from the LV and HV compare tables.
            clsDAL objDAL = new clsDAL();
            string FNCName = "SUBSTRING";
            string strConvertVDNToDecimal = "";
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                // AMOUNT is converted to a number before summing (TO_NUMBER on Oracle, BIGINT on
                // SQL Server), and a null sum becomes 0.
                strConvertVDNToDecimal = " NVL(SUM(TO_NUMBER(AMOUNT)),0) AS TOTAL ";
                FNCName = "SUBSTR";
            }
            else
            {
                strConvertVDNToDecimal = " ISNULL(SUM(CONVERT(BIGINT, AMOUNT)),0) AS TOTAL ";
            }
            // The own institution is matched as sender by default and as receiver when rdbDen is
            // checked.
            string strBankIDORField = "O_CI_ID";
            if (rdbDen.Checked)
            {
                strBankIDORField = "R_CI_ID";
            }
            String strSQL = "";
            if (i_blInCI)
            {
                // The CI filters repeat fcnCreateSQL's direct-branch filters, so the counts match
                // the direct grid for the same settings.
                strSQL += " SELECT  COUNT(MSG_KEY) AS SO_MON, TRX_TYPE, " + strConvertVDNToDecimal;
                strSQL += " FROM TBLTRANSACTIONMSG_ORG ";
                strSQL += " WHERE TRX_DATE ='" + i_strCI_Date + "' ";
                strSQL += "    AND " + strBankIDORField + " = " + i_strCI_ID;
                if (rdbDi.Checked)
                {
                    strSQL += " AND " + FNCName + "(TRX_STATUS, 8, 1) <> '0' ";
                    strSQL += " AND " + FNCName + "(RESPONSE_CODE,2,3) = '000' ";
                }
                else
                {
                    strSQL += " AND " + FNCName + "(RESPONSE_CODE,2,3) = '000' ";
                    strSQL += " AND " + FNCName + "(TRX_STATUS,6,1) = '1' AND PROCESS <> 13 ";
                }

                strSQL += " AND RESPONSE_CODE <> '0000' ";
                // GROUP BY gives one row per TRX_TYPE; no qualifying rows gives an empty result
                // rather than a zero row.
                strSQL += " GROUP BY TRX_TYPE ";
            }
            else
            {
                strSQL += " SELECT  COUNT(SERIAL_NO) AS SO_MON, TRX_TYPE, " + strConvertVDNToDecimal;
                strSQL += " FROM TBLLV_COMPARE ";
                strSQL += " WHERE TRX_DATE = '" + i_strCI_Date + "' ";
                strSQL += "    AND " + strBankIDORField + " = " + i_strCI_ID;
                strSQL += "    AND " + FNCName + "(RESPONSE_CODE,2,3) = '000' ";
                strSQL += "    AND RESPONSE_CODE <> '0000' ";
                strSQL += " GROUP BY TRX_TYPE ";
                // UNION removes identical rows, so if both tables have TRX_TYPE 5 with SO_MON 2
                // and TOTAL 1000, only one such row remains.
                strSQL += " UNION ";
                strSQL += " SELECT  COUNT(SERIAL_NO) AS SO_MON, TRX_TYPE, " + strConvertVDNToDecimal;
                strSQL += " FROM TBLHV_COMPARE ";
                strSQL += " WHERE TRX_DATE = '" + i_strCI_Date + "' ";
                strSQL += "    AND " + strBankIDORField + " = " + i_strCI_ID;
                strSQL += "    AND " + FNCName + "(RESPONSE_CODE,2,3) = '000' ";
                strSQL += "    AND RESPONSE_CODE <> '0000' ";
                strSQL += " GROUP BY TRX_TYPE ";
            }
            return strSQL;

        }

        /// <summary>
        /// Kết quả đối chiếu bao gồm 2 gia tri là Khoan Mục "Số món" và "Tổng tiền" theo lệnh chuyển nợ và lệnh chuyển có
        /// Xâu dkLV : "LF, HN, LN, HF",
        /// </summary>
        /// <param name="i_strCI_Date"></param>
        /// <param name="i_strCI_ID"></param>
        /// <param name="i_blInCI"></param>
        /// <returns></returns>
        private BM18_PART2 fcnKQDoiChieu(string i_strCI_Date, string i_strCI_ID, bool i_blInCI)
        {
            // The compare-table side reuses the summary fcnLoadGrid or fcnLoadListGrid stored in
            // report mode; only when that key is missing does it query.
            if (!i_blInCI)
                if (Session["BM18_RPC_2"] != null)
                    return (BM18_PART2)Session["BM18_RPC_2"];

            // All four fields start at zero, so an empty query result returns zeros.
            BM18_PART2 fcnKQDoiChieu_Result = new BM18_PART2();
            fcnKQDoiChieu_Result.SO_MON_CO = 0;
            fcnKQDoiChieu_Result.SO_MON_NO = 0;
            fcnKQDoiChieu_Result.TONG_CO = 0;
            fcnKQDoiChieu_Result.TONG_NO = 0;

            clsDAL objDAL = new clsDAL();
            DataSet dts = new DataSet();
            string strSQL = fcnCreatSQL_DOICHIEU(i_strCI_Date, i_strCI_ID, i_blInCI);
            dts = objDAL.fcnExecQuery(strSQL);
            if (dts == null)
                return fcnKQDoiChieu_Result;
            if (dts.Tables.Count == 0)
                return fcnKQDoiChieu_Result;
            if (dts.Tables[0].Rows.Count == 0)
                return fcnKQDoiChieu_Result;

            // The same LF/HN/LN/HF ID set the loaders use, so the split here matches theirs.
            string strDKLV = fcnGetARR_TRX_TYPE("'LF','HN','LN','HF'");

            decimal tongCODichVu = 0;
            decimal tongNODichVu = 0;
            long CODichVu = 0;
            long NODichVu = 0;
            foreach (DataRow item in dts.Tables[0].Rows)
            {
                // Matching types add to the CO fields and others to NO, for example groups
                // (LF-type, 3, 900) and (other, 2, 400) give SO_MON_CO 3, TONG_CO 900, SO_MON_NO
                // 2, TONG_NO 400.
                if (("," + strDKLV + ",").Contains("," + item["TRX_TYPE"].ToString() + ","))
                {
                    tongCODichVu += System.Convert.ToDecimal(item["TOTAL"]);
                    CODichVu += System.Convert.ToInt64(item["SO_MON"]);
                }
                else
                {
                    tongNODichVu += System.Convert.ToDecimal(item["TOTAL"]);
                    NODichVu += System.Convert.ToInt64(item["SO_MON"]);
                }
            }
            fcnKQDoiChieu_Result.SO_MON_CO = CODichVu;
            fcnKQDoiChieu_Result.SO_MON_NO = NODichVu;
            fcnKQDoiChieu_Result.TONG_CO = tongCODichVu;
            fcnKQDoiChieu_Result.TONG_NO = tongNODichVu;
            return fcnKQDoiChieu_Result;
        }
        #endregion
        /// <summary>
        /// Save query Session
        /// </summary>
        private void fcnSaveQuerySession()
        {
            // Copies the current filters into Session keys: date text, "IN" when rdbDi is checked
            // else "OUT", and the service code.
            Session["BAOCAO_BANGKE_TRX_DATE"] = txtTrxDate.Text;
            Session["BAOCAO_BANGKE_IN_OUT"] = rdbDi.Checked == true ? "IN" : "OUT";
            Session["BAOCAO_BANGKE_SERV_CODE"] = cboServiceType.SelectedValue;

            // The source is stored as "CI", "RPC", or "BAOCAO_DOISOAT" when neither radio is
            // checked.
            if (rdbInBank.Checked)
                Session["BAOCAO_BANGKE_CI_RPC"] = "CI";
            else
                if (rdbInRPC.Checked)
                Session["BAOCAO_BANGKE_CI_RPC"] = "RPC";
            else
                Session["BAOCAO_BANGKE_CI_RPC"] = "BAOCAO_DOISOAT";


            // The member key is removed first so it exists only while the head-office checkbox is
            // ticked.
            Session.Remove("BAOCAO_BANGKE_CI_MEMBER");
            if (chkHoiSoChinh.Checked)
                Session["BAOCAO_BANGKE_CI_MEMBER"] = cboThanhVien.SelectedValue;
        }
        /// <summary>
        /// Print bang ke giao dich trong ngay IN/OUT
        /// </summary>
        private void subPrintReport()
        {
            // Prints the grid data: fills matching arrays of report parameter names (arrays) and
            // values (arrays1), adds month- and year-to-date totals from TBLPROGRESS and passes
            // everything to the viewer page through Session.
            DataSet dstemp = (DataSet)Session["dts"];

            int intCountIndex = 0;
            // Thirty slots pair a parameter name with the value at the same index; slots not
            // filled below are set to "" before handoff.
            String[] arrays = new string[30];
            String[] arrays1 = new string[30];
            // The version value comes from the environment control table through fcnGetENVControl.
            arrays[27] = "CI_VERSION";
            arrays1[27] = clsCommon.fcnGetENVControl("CI_VERSION");
            arrays[0] = "TieuDe";
            if (rdbDi.Checked)
            {
                arrays1[0] = clsCommon.fcnGetMessage("rptBCChuyenTenDiTrongNgay").ToUpper();
            }
            else
            {
                arrays1[0] = clsCommon.fcnGetMessage("rptBCChuyenTenDenTrongNgay").ToUpper();
            }
            arrays[1] = "ViTriDatDuLieu";
            if (rdbInBank.Checked)
                arrays1[1] = clsCommon.fcnGetMessage("SVMSG20");
            else
                arrays1[1] = clsCommon.fcnGetMessage("SVMSG21");

            arrays[2] = "LoaiDichVu";
            arrays1[2] = clsCommon.fcnGetMessage("SVMSG22");
            arrays[3] = "NganHang";
            arrays1[3] = clsCommon.fcnGetMessage("rptNganHang");
            arrays[4] = "ThanhToanDienTuLienNganHang";
            arrays1[4] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
            arrays[5] = "NgayGiaoDich";
            arrays1[5] = clsCommon.fcnGetMessage("IGB00L1");
            arrays[6] = "SoTT";
            arrays1[6] = clsCommon.fcnGetMessage("rptSTT");
            arrays[7] = "SoLenh";
            arrays1[7] = clsCommon.fcnGetMessage("rptSoLenh");
            arrays[8] = "DichVu";
            arrays1[8] = clsCommon.fcnGetMessage("rptDichVu");
            arrays[9] = "DoanhSoPhatSinh";
            arrays1[9] = clsCommon.fcnGetMessage("rptDoanhSoPhatSinh");
            arrays[10] = "No";
            arrays1[10] = clsCommon.fcnGetMessage("rptNo");
            arrays[11] = "Co";
            arrays1[11] = clsCommon.fcnGetMessage("rptCo");
            arrays[12] = "TongSoGiaoDich";
            arrays1[12] = clsCommon.fcnGetMessage("rptTongSoGiaoDich");
            arrays[13] = "LuyKeDauNam";
            arrays1[13] = clsCommon.fcnGetMessage("rptLuyKeDauNam");
            arrays[14] = "LuyKeDauThang";
            arrays1[14] = clsCommon.fcnGetMessage("rptLuyKeDauThang");
            arrays[15] = "LapBang";
            arrays1[15] = clsCommon.fcnGetMessage("rptLapBang").ToUpper();
            arrays[16] = "KiemSoat";
            arrays1[16] = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper();
            arrays[17] = "BieuMau";
            // The form code printed on the report depends only on the direction radio.
            if (rdbDi.Checked)
            {
                arrays1[17] = "TTLNH-16";
            }
            else
            {
                arrays1[17] = "TTLNH-17";
            }
            arrays[18] = "GTNgayGiaoDich";
            string strTrxDateFrom = "";
            string strTrxDateTo = "";
            // With an empty date box, the Application date (yyyyMMdd) is shown reformatted as
            // dd/MM/yyyy and used for the TBLPROGRESS ranges.
            if (txtTrxDate.Text != "")
            {
                arrays1[18] = txtTrxDate.Text;
                strTrxDateFrom = txtTrxDate.Text;
                strTrxDateTo = strTrxDateFrom.Substring(6, 4) + strTrxDateFrom.Substring(3, 2) + strTrxDateFrom.Substring(0, 2);
            }
            else
            {
                arrays1[18] = strCI_Date.Substring(6, 2) + "/" + strCI_Date.Substring(4, 2) + "/" + strCI_Date.Substring(0, 4);
                strTrxDateTo = strCI_Date;
            }

            arrays[19] = "GTViTriDatDuLieu";
            // In report mode neither radio is checked, so slot 19 stays null here and becomes ""
            // in the loop before handoff.
            if (rdbInBank.Checked)
                arrays1[19] = clsCommon.fcnGetMessage("SVMSG20");
            else
                if (rdbInRPC.Checked)
                arrays1[19] = clsCommon.fcnGetMessage("SVMSG21");

            arrays[20] = "GTLoaiDichVu";
            arrays1[20] = cboServiceType.SelectedItem.Text;
            arrays[21] = "GTMaTenNHChuyen";
            arrays[26] = "CI_CODE";
            // With a member branch selected, slot 21 shows its value plus the name looked up from
            // the selected item's text; otherwise the own institution's code and name are used.
            if (cboThanhVien.Enabled)
            {
                if (cboThanhVien.SelectedValue != "")
                {
                    arrays1[21] = cboThanhVien.SelectedValue + " - " + CITAD.Common.clsCommon.fcnGetCIName_ByCICode(cboThanhVien.SelectedItem.Text);
                    arrays1[26] = cboThanhVien.SelectedValue;
                }
                else
                {
                    arrays1[21] = "";
                    arrays1[26] = "";
                }
            }
            else
            {
                string strBankCode = fcnGetCICode(strCI_ID);
                arrays1[21] = strBankCode + " - " + CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(strCI_ID);
                arrays1[26] = strBankCode;
            }

            #region Cac lenh sinh ra DATA
            string sqlThangno = "";
            string sqlThangco = "";

            #endregion
            DataSet dsBalance, dsBalance1;

            clsDAL objDAL = new clsDAL();
            string lvNVL = "ISNULL";
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                lvNVL = "NVL";
            }
            // Session["TONG_NO"] is the No-column total and Session["TONG_CO"] the Co-column
            // total; they are added to the DR and CR sums respectively. Both keys exist whenever
            // the grid has rows, which the print menu requires.
            string strTotalCo = Session["TONG_NO"].ToString();
            string strTotalDi = Session["TONG_CO"].ToString();
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                // yyyy followed by "0000" sorts before every yyyyMMdd of that year, so TODATE >=
                // it starts the year range.
                string strLikeFromDate = strTrxDateTo.Substring(0, 4) + "0000";
                if (rdbDi.Checked)
                {
                    // On Oracle the day's grid totals are added inside the SQL, to the OUT columns
                    // for rdbDi and to the IN columns for rdbDen; the SQL Server branch sums
                    // TBLPROGRESS alone.
                    sqlThangno += " SELECT    TO_CHAR(NVL(SUM(CONVERT(float,CR_OUT)),0) + " + strTotalDi + ") AS CR_OUT, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float,DR_OUT)),0)+ " + strTotalCo + ") AS DR_OUT, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float,CR_IN)),0)) AS CR_IN, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_IN)),0)) AS DR_IN ";
                    sqlThangno += " FROM         TBLPROGRESS ";
                    // The month range is strictly after yyyyMM00 and strictly before the trade
                    // date, so it covers the earlier days of the month and excludes the trade date
                    // itself.
                    sqlThangno += " WHERE     TODATE > '" + strTrxDateTo.Substring(0, 6) + "00' AND TODATE < '" + strTrxDateTo + "' ";

                    sqlThangco += " SELECT    TO_CHAR(NVL(SUM(CONVERT(float, CR_OUT)),0) + " + strTotalDi + ") AS CR_OUT, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_OUT)),0)+ " + strTotalCo + ") AS DR_OUT, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, CR_IN)),0)) AS CR_IN, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_IN)),0)) AS DR_IN ";
                    sqlThangco += " FROM         TBLPROGRESS ";
                    // The year range starts at yyyy0000 inclusive and also stops before the trade
                    // date.
                    sqlThangco += " WHERE TODATE >= '" + strLikeFromDate + "' AND TODATE < '" + strTrxDateTo + "' ";
                }
                else
                {
                    sqlThangno += " SELECT    TO_CHAR(NVL(SUM(CONVERT(float,CR_OUT)),0)) AS CR_OUT, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float,DR_OUT)),0)) AS DR_OUT, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float,CR_IN)),0) + " + strTotalDi + ") AS CR_IN, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_IN)),0)+ " + strTotalCo + ") AS DR_IN ";
                    sqlThangno += " FROM         TBLPROGRESS ";
                    sqlThangno += " WHERE     TODATE > '" + strTrxDateTo.Substring(0, 6) + "00' AND TODATE < '" + strTrxDateTo + "' ";

                    sqlThangco += " SELECT    TO_CHAR(NVL(SUM(CONVERT(float, CR_OUT)),0)) AS CR_OUT, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_OUT)),0)) AS DR_OUT, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, CR_IN)),0) + " + strTotalDi + ") AS CR_IN, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_IN)),0)+ " + strTotalCo + ") AS DR_IN ";
                    sqlThangco += " FROM         TBLPROGRESS ";
                    sqlThangco += " WHERE TODATE >= '" + strLikeFromDate + "' AND TODATE < '" + strTrxDateTo + "' ";
                }
            }
            else
            {
                string strLikeFromDate = strTrxDateTo.Substring(0, 4) + "0000";

                sqlThangno += " SELECT    " + lvNVL + "(SUM(CONVERT(float,CR_OUT)),0) AS CR_OUT, ";
                sqlThangno += "     " + lvNVL + "(SUM(CONVERT(float,DR_OUT)),0) AS DR_OUT, ";
                sqlThangno += "     " + lvNVL + "(SUM(CONVERT(float,CR_IN)),0) AS CR_IN, ";
                sqlThangno += "     " + lvNVL + "(SUM(CONVERT(float, DR_IN)),0) AS DR_IN ";
                sqlThangno += " FROM         TBLPROGRESS ";
                sqlThangno += " WHERE     TODATE > '" + strTrxDateTo.Substring(0, 6) + "00' AND TODATE < '" + strTrxDateTo + "' ";
                sqlThangco += " SELECT    " + lvNVL + "(SUM(CONVERT(float, CR_OUT)),0) AS CR_OUT, ";
                sqlThangco += "     " + lvNVL + "(SUM(CONVERT(float, DR_OUT)),0) AS DR_OUT, ";
                sqlThangco += "     " + lvNVL + "(SUM(CONVERT(float, CR_IN)),0) AS CR_IN, ";
                sqlThangco += "     " + lvNVL + "(SUM(CONVERT(float, DR_IN)),0) AS DR_IN ";
                sqlThangco += " FROM         TBLPROGRESS ";
                sqlThangco += " WHERE TODATE >= '" + strLikeFromDate + "' AND TODATE < '" + strTrxDateTo + "' ";
            }
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                // Replacing the prefix keeps the closing parenthesis, so
                // "SUM(CONVERT(float,CR_OUT))" becomes "SUM(TO_NUMBER(CR_OUT))".
                sqlThangno = sqlThangno.Replace("CONVERT(float,", "TO_NUMBER(");
                sqlThangco = sqlThangco.Replace("CONVERT(float,", "TO_NUMBER(");
            }

            // The service filter is appended after the WHERE clause: LV limits to SERVICE 'LF', HV
            // and SONGBIEN to 'HF', ALL adds nothing.
            switch (cboServiceType.SelectedValue.ToString().ToUpper())
            {
                case "ALL":
                    break;
                case "LV":
                    sqlThangno += " AND SERVICE = 'LF' ";
                    sqlThangco += " AND SERVICE = 'LF' ";
                    break;
                case "HV":
                case "SONGBIEN":
                    sqlThangno += " AND SERVICE = 'HF' ";
                    sqlThangco += " AND SERVICE = 'HF' ";
                    break;
            }

            dsBalance = objDAL.fcnExecQuery(sqlThangno);
            dsBalance1 = objDAL.fcnExecQuery(sqlThangco);

            arrays[22] = "GTLKeDThangNo";
            arrays[23] = "GTLKeDThangCo";
            // Without a WHERE match, SUM still returns one row, so the else branch is the fallback
            // if no row comes back.
            if (dsBalance.Tables[0].Rows.Count > 0)
            {
                // rdbDi reads the OUT columns and rdbDen the IN columns; DR feeds the No parameter
                // and CR the Co parameter.
                if (rdbDi.Checked)
                {
                    //Chieu di lay DevitOut, CreditOut
                    arrays1[22] = clsCommon.fcnFomatAmount(dsBalance.Tables[0].Rows[0]["DR_OUT"]);
                    arrays1[23] = clsCommon.fcnFomatAmount(dsBalance.Tables[0].Rows[0]["CR_OUT"]);
                }
                else
                {
                    //Chieu in lay In
                    arrays1[22] = clsCommon.fcnFomatAmount(dsBalance.Tables[0].Rows[0]["DR_IN"]);
                    arrays1[23] = clsCommon.fcnFomatAmount(dsBalance.Tables[0].Rows[0]["CR_IN"]);
                }
            }
            else
            {
                arrays1[22] = "0";
                arrays1[23] = "0";
            }

            arrays[24] = "GTLKeDNamNo";
            arrays[25] = "GTLKeDNamCo";
            if (dsBalance1.Tables[0].Rows.Count > 0)
            {
                if (rdbDi.Checked)
                {
                    //Chieu di lay DevitOut, CreditOut
                    arrays1[24] = clsCommon.fcnFomatAmount(dsBalance1.Tables[0].Rows[0]["DR_OUT"]);
                    arrays1[25] = clsCommon.fcnFomatAmount(dsBalance1.Tables[0].Rows[0]["CR_OUT"]);
                }
                else
                {
                    //Chieu in lay In
                    arrays1[24] = clsCommon.fcnFomatAmount(dsBalance1.Tables[0].Rows[0]["DR_IN"]);
                    arrays1[25] = clsCommon.fcnFomatAmount(dsBalance1.Tables[0].Rows[0]["CR_IN"]);
                }
            }
            else
            {
                arrays1[24] = "0";
                arrays1[25] = "0";
            }
            // A formatted empty string is replaced with "0" so the report never shows a blank
            // running total.
            if (arrays1[25] == "")
                arrays1[25] = "0";
            if (arrays1[24] == "")
                arrays1[24] = "0";
            if (arrays1[23] == "")
                arrays1[23] = "0";
            if (arrays1[22] == "")
                arrays1[22] = "0";
            arrays[28] = "TongSoCo";
            arrays[29] = "TongSoNo";
            // The day's Co total (from TONG_CO) goes to TongSoCo and the No total to TongSoNo.
            arrays1[28] = CITAD.Common.clsCommon.fcnFomatAmount(strTotalDi);
            arrays1[29] = CITAD.Common.clsCommon.fcnFomatAmount(strTotalCo);

            // Every remaining null slot becomes "", so the viewer receives no null values.
            for (intCountIndex = 0; intCountIndex < arrays1.Length; intCountIndex++)
            {
                if (arrays1[intCountIndex] == null) arrays1[intCountIndex] = "";
            }

            // BACKURL lets the viewer return here; Data, TenPara, GiaTriPara and TenBaoCao carry
            // the table, parameter names, values and report file.
            Session["BACKURL"] = Request.Url.AbsoluteUri;
            Session["Data"] = dstemp;
            Session["TenPara"] = arrays;
            Session["GiaTriPara"] = arrays1;
            Session["TenBaoCao"] = "rptBangKeChuyenTienDiDen.rpt";
            // Passing false skips Response.End, so the rest of the page life cycle finishes before
            // the client follows the redirect.
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
        }
        /// <summary>
        /// Print bang ke giao dich trong ngay Doi Chieu
        /// </summary>
        private void subPrintDoiChieu()
        {
            // Prints the reconciliation report: 44 name/value slots, running totals as in
            // subPrintReport, plus a comparison of own-table figures against compare-table figures
            // from fcnKQDoiChieu.
            string strCodeBank = Application["gstrCI_ID"].ToString();
            string strTrxDateTo = txtTrxDate.Text;
            strTrxDateTo = strTrxDateTo.Substring(6, 4) + strTrxDateTo.Substring(3, 2) + strTrxDateTo.Substring(0, 2);
            DataSet dts = (DataSet)Session["dts"];
            // Slots are matched by index between the two arrays, in the same way as subPrintReport
            // but with a different layout.
            string[] arrays = new String[44];
            string[] arrays1 = new String[44];

            
            arrays[41] = "CI_VERSION";
            arrays1[41] = clsCommon.fcnGetENVControl("CI_VERSION");
            arrays[0] = "TieuDe";
            if (rdbDi.Checked)
            {
                arrays1[0] = clsCommon.fcnGetMessage("SVMSG31").ToUpper();
            }
            else
            {
                arrays1[0] = clsCommon.fcnGetMessage("SVMSG32").ToUpper();
            }

            arrays[1] = "NganHang";
            arrays1[1] = clsCommon.fcnGetMessage("rptNganHang");
            arrays[2] = "ThanhToanDienTuLienNganHang";
            arrays1[2] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
            arrays[3] = "NgayGiaoDich";
            arrays1[3] = clsCommon.fcnGetMessage("IGB00L1");
            arrays[4] = "SoTT";
            arrays1[4] = clsCommon.fcnGetMessage("rptSTT");
            arrays[5] = "SoLenh";
            arrays1[5] = clsCommon.fcnGetMessage("rptSoLenh");
            arrays[6] = "DichVu";
            arrays1[6] = clsCommon.fcnGetMessage("rptDichVu");
            arrays[7] = "DoanhSoPhatSinh";
            arrays1[7] = clsCommon.fcnGetMessage("rptDoanhSoPhatSinh");
            arrays[8] = "No";
            arrays1[8] = clsCommon.fcnGetMessage("rptNo");
            arrays[9] = "Co";
            arrays1[9] = clsCommon.fcnGetMessage("rptCo");
            arrays[10] = "TongSoGiaoDich";
            arrays1[10] = clsCommon.fcnGetMessage("rptTongSoGiaoDich");
            arrays[11] = "LuyKeDauNam";
            arrays1[11] = clsCommon.fcnGetMessage("rptLuyKeDauNam");
            arrays[12] = "LuyKeDauThang";
            arrays1[12] = clsCommon.fcnGetMessage("rptLuyKeDauThang");
            arrays[13] = "LapBang";
            arrays1[13] = clsCommon.fcnGetMessage("rptLapBang").ToUpper();
            arrays[14] = "KiemSoat";
            arrays1[14] = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper();
            arrays[15] = "BieuMau";
            if (rdbDi.Checked)
            {
                arrays1[15] = clsCommon.fcnGetMessage("rptBM18");
            }
            else
            {
                arrays1[15] = clsCommon.fcnGetMessage("rptBM19");
            }
            arrays[16] = "GTNgayGiaoDich";
            string strTrxDateFrom = "";
            string strTrxDateFromTo = "";
            // With an empty date box the Application date (yyyyMMdd) supplies both the header text
            // and the range end.
            if (txtTrxDate.Text != "")
            {
                arrays1[16] = txtTrxDate.Text;
                strTrxDateFrom = txtTrxDate.Text;
                strTrxDateFromTo = strTrxDateFrom.Substring(6, 4) + strTrxDateFrom.Substring(3, 2) + strTrxDateFrom.Substring(0, 2);
            }
            else
            {
                arrays1[16] = strCI_Date.Substring(6, 2) + "/" + strCI_Date.Substring(4, 2) + "/" + strCI_Date.Substring(0, 4);
                strTrxDateFromTo = strCI_Date;
            }
            
            arrays[17] = "GTMaTenNHChuyen";
            arrays[40] = "CI_CODE";
            if (cboThanhVien.Enabled)
            {
                if (cboThanhVien.SelectedValue != "")
                {
                    arrays1[17] = cboThanhVien.SelectedValue + " - " + CITAD.Common.clsCommon.fcnGetCIName_ByCICode(cboThanhVien.SelectedItem.Text);
                    arrays1[40] = cboThanhVien.SelectedValue;
                }
                else
                {
                    arrays1[17] = "";
                    arrays1[40] = "";
                }
            }
            else
            {
                string strBankCode = fcnGetCICode(strCI_ID);
                arrays1[17] = strBankCode + " - " + CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID(strCI_ID);
                arrays1[40] = strBankCode;
            }

            #region Cac lenh sinh ra DATA
            string sqlThangno = "";
            string sqlThangco = "";
            
            #endregion
            DataSet dsBalance, dsBalance1;

            clsDAL objDAL = new clsDAL();
            string lvNVL = "ISNULL";
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                lvNVL = "NVL";
            }
            // Same mapping as subPrintReport: TONG_NO is added to DR sums and TONG_CO to CR sums,
            // here with no service filter appended.
            string strTotalCo = Session["TONG_NO"].ToString();
            string strTotalDi = Session["TONG_CO"].ToString();
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                // The year range starts at yyyy0000 and the month range after yyyyMM00, both
                // ending before the trade date.
                string strLikeFromDate = strTrxDateFromTo.Substring(0, 4) + "0000";
                if (rdbDi.Checked)
                {
                    sqlThangno += " SELECT    TO_CHAR(NVL(SUM(CONVERT(float,CR_OUT)),0) + " + strTotalDi + ") AS CR_OUT, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float,DR_OUT)),0)+ " + strTotalCo + ") AS DR_OUT, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float,CR_IN)),0)) AS CR_IN, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_IN)),0)) AS DR_IN ";
                    sqlThangno += " FROM         TBLPROGRESS ";
                    sqlThangno += " WHERE     TODATE > '" + strTrxDateFromTo.Substring(0, 6) + "00' AND TODATE < '" + strTrxDateFromTo + "' ";

                    sqlThangco += " SELECT    TO_CHAR(NVL(SUM(CONVERT(float, CR_OUT)),0) + " + strTotalDi + ") AS CR_OUT, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_OUT)),0)+ " + strTotalCo + ") AS DR_OUT, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, CR_IN)),0)) AS CR_IN, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_IN)),0)) AS DR_IN ";
                    sqlThangco += " FROM         TBLPROGRESS ";
                    sqlThangco += " WHERE TODATE >= '" + strLikeFromDate + "' AND TODATE < '" + strTrxDateFromTo + "' ";
                }
                else
                {
                    sqlThangno += " SELECT    TO_CHAR(NVL(SUM(CONVERT(float,CR_OUT)),0)) AS CR_OUT, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float,DR_OUT)),0)) AS DR_OUT, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float,CR_IN)),0) + " + strTotalDi + ") AS CR_IN, ";
                    sqlThangno += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_IN)),0)+ " + strTotalCo + ") AS DR_IN ";
                    sqlThangno += " FROM         TBLPROGRESS ";
                    sqlThangno += " WHERE     TODATE > '" + strTrxDateFromTo.Substring(0, 6) + "00' AND TODATE < '" + strTrxDateFromTo + "' ";

                    sqlThangco += " SELECT    TO_CHAR(NVL(SUM(CONVERT(float, CR_OUT)),0)) AS CR_OUT, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_OUT)),0)) AS DR_OUT, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, CR_IN)),0) + " + strTotalDi + ") AS CR_IN, ";
                    sqlThangco += "     TO_CHAR(NVL(SUM(CONVERT(float, DR_IN)),0)+ " + strTotalCo + ") AS DR_IN ";
                    sqlThangco += " FROM         TBLPROGRESS ";
                    sqlThangco += " WHERE TODATE >= '" + strLikeFromDate + "' AND TODATE < '" + strTrxDateFromTo + "' ";
                }
            }
            else
            {
                string strLikeFromDate = strTrxDateFromTo.Substring(0, 4) + "0000";

                sqlThangno += " SELECT    " + lvNVL + "(SUM(CONVERT(float,CR_OUT)),0) AS CR_OUT, ";
                sqlThangno += "     " + lvNVL + "(SUM(CONVERT(float,DR_OUT)),0) AS DR_OUT, ";
                sqlThangno += "     " + lvNVL + "(SUM(CONVERT(float,CR_IN)),0) AS CR_IN, ";
                sqlThangno += "     " + lvNVL + "(SUM(CONVERT(float, DR_IN)),0) AS DR_IN ";
                sqlThangno += " FROM         TBLPROGRESS ";
                sqlThangno += " WHERE     TODATE > '" + strTrxDateFromTo.Substring(0, 6) + "00' AND TODATE < '" + strTrxDateFromTo + "' ";
                sqlThangco += " SELECT    " + lvNVL + "(SUM(CONVERT(float, CR_OUT)),0) AS CR_OUT, ";
                sqlThangco += "     " + lvNVL + "(SUM(CONVERT(float, DR_OUT)),0) AS DR_OUT, ";
                sqlThangco += "     " + lvNVL + "(SUM(CONVERT(float, CR_IN)),0) AS CR_IN, ";
                sqlThangco += "     " + lvNVL + "(SUM(CONVERT(float, DR_IN)),0) AS DR_IN ";
                sqlThangco += " FROM         TBLPROGRESS ";
                sqlThangco += " WHERE TODATE >= '" + strLikeFromDate + "' AND TODATE < '" + strTrxDateFromTo + "' ";
            }
            if (objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                sqlThangno = sqlThangno.Replace("CONVERT(float,", "TO_NUMBER(");
                sqlThangco = sqlThangco.Replace("CONVERT(float,", "TO_NUMBER(");
            }
            // Each query returns the four TBLPROGRESS totals; only the two for the chosen
            // direction are shown.
            dsBalance = objDAL.fcnExecQuery(sqlThangno);
            dsBalance1 = objDAL.fcnExecQuery(sqlThangco);

            arrays[18] = "GTLKeDThangNo";
            arrays[19] = "GTLKeDThangCo";
            if (dsBalance.Tables[0].Rows.Count > 0)
            {
                if (rdbDi.Checked)
                {
                    //Chieu di lay DevitOut, CreditOut
                    arrays1[18] = clsCommon.fcnFomatAmount(dsBalance.Tables[0].Rows[0]["DR_OUT"]);
                    arrays1[19] = clsCommon.fcnFomatAmount(dsBalance.Tables[0].Rows[0]["CR_OUT"]);
                }
                else
                {
                    //Chieu in lay In
                    arrays1[18] = clsCommon.fcnFomatAmount(dsBalance.Tables[0].Rows[0]["DR_IN"]);
                    arrays1[19] = clsCommon.fcnFomatAmount(dsBalance.Tables[0].Rows[0]["CR_IN"]);
                }
            }
            else
            {
                arrays1[18] = "0";
                arrays1[19] = "0";
            }

            arrays[20] = "GTLKeDNamNo";
            arrays[21] = "GTLKeDNamCo";
            if (dsBalance1.Tables[0].Rows.Count > 0)
            {
                if (rdbDi.Checked)
                {
                    //Chieu di lay DevitOut, CreditOut
                    arrays1[20] = clsCommon.fcnFomatAmount(dsBalance1.Tables[0].Rows[0]["DR_OUT"]);
                    arrays1[21] = clsCommon.fcnFomatAmount(dsBalance1.Tables[0].Rows[0]["CR_OUT"]);
                }
                else
                {
                    //Chieu in lay In
                    arrays1[20] = clsCommon.fcnFomatAmount(dsBalance1.Tables[0].Rows[0]["DR_IN"]);
                    arrays1[21] = clsCommon.fcnFomatAmount(dsBalance1.Tables[0].Rows[0]["CR_IN"]);
                }
            }
            else
            {
                arrays1[20] = "0";
                arrays1[21] = "0";
            }

            // A blank formatted value is shown as "0".
            if (arrays1[18] == "")
                arrays1[18] = "0";
            if (arrays1[19] == "")
                arrays1[19] = "0";
            if (arrays1[20] == "")
                arrays1[20] = "0";
            if (arrays1[21] == "")
                arrays1[21] = "0";


            arrays[22] = "Phan1";
            arrays1[22] = clsCommon.fcnGetMessage("rptSoLieuDCTrungTamXL");
            arrays[23] = "Phan2";
            arrays1[23] = clsCommon.fcnGetMessage("rptKetQuaDoiChieu");
            arrays[24] = "NoiDungDoiChieu";

            if (rdbDen.Checked)
            {
                arrays1[24] = clsCommon.fcnGetMessage("rptNoiDungDoiChieuDen");
            }
            else
            {
                arrays1[24] = clsCommon.fcnGetMessage("rptNoiDungDoiChieuDi");
            }
            arrays[25] = "LenhChuyenNo";
            arrays1[25] = clsCommon.fcnGetMessage("XBCLenhChuyenNo");
            arrays[26] = "LenhChuyenCo";
            arrays1[26] = clsCommon.fcnGetMessage("XBCLenhChuyenCo");
            arrays[27] = "SoMon";
            arrays1[27] = clsCommon.fcnGetMessage("rptSoMon");
            arrays[28] = "TongTien";
            arrays1[28] = clsCommon.fcnGetMessage("rptTongSoTien");
            arrays[29] = "ChenhLech";
            arrays1[29] = clsCommon.fcnGetMessage("rptChenhLech");
            arrays[30] = "SLieuBCChuyenTienCuaDV";
            if (rdbDen.Checked)
            {
                arrays1[30] = clsCommon.fcnGetMessage("rptSLBaoCaoChuyenTienDenCuaDV");
            }
            else
            {
                arrays1[30] = clsCommon.fcnGetMessage("rptSLBaoCaoChuyenTienDiCuaDV");
            }

            arrays[31] = "SLieuBCTrungTamXL";
            arrays1[31] = clsCommon.fcnGetMessage("rptSLBaoCaoDoiChieu");

            BM18_PART2 BM18_RPC_2 = new BM18_PART2();
            BM18_PART2 BM18_CI_2 = new BM18_PART2();
            // The true call counts the own message table and fills the DonVi slots; the false call
            // uses the compare tables, or the summary cached in Session by the last report-mode
            // load, and fills the TrungTam slots.
            BM18_RPC_2 = fcnKQDoiChieu(strTrxDateTo, strCodeBank, true);
            BM18_CI_2 = fcnKQDoiChieu(strTrxDateTo, strCodeBank, false);

            // Each figure appears as a DonVi/TrungTam pair so the report can show both sides of
            // the comparison.
            arrays[32] = "SM_ChNo_DonVi";
            arrays1[32] = BM18_RPC_2.SO_MON_NO.ToString();
            arrays[33] = "SM_ChNo_TrungTam";
            arrays1[33] = BM18_CI_2.SO_MON_NO.ToString();

            arrays[34] = "TongTien_ChNo_DonVi";
            arrays1[34] = clsCommon.fcnFomatAmount(BM18_RPC_2.TONG_NO);
            arrays[35] = "TongTien_ChNo_TrungTam";
            arrays1[35] = clsCommon.fcnFomatAmount(BM18_CI_2.TONG_NO);

            arrays[36] = "SM_ChCo_DonVi";
            arrays1[36] = BM18_RPC_2.SO_MON_CO.ToString();
            arrays[37] = "SM_ChCo_TrungTam";
            arrays1[37] = BM18_CI_2.SO_MON_CO.ToString();

            arrays[38] = "TongTien_ChCo_DonVi";
            arrays1[38] = clsCommon.fcnFomatAmount(BM18_RPC_2.TONG_CO);
            arrays[39] = "TongTien_ChCo_TrungTam";
            arrays1[39] = clsCommon.fcnFomatAmount(BM18_CI_2.TONG_CO);
            arrays[42] = "TONG_CO";
            arrays[43] = "TONG_NO";
            arrays1[42] = CITAD.Common.clsCommon.fcnFomatAmount(strTotalDi);
            arrays1[43] = CITAD.Common.clsCommon.fcnFomatAmount(strTotalCo);

            // All unset slots are turned into "" before handoff.
            for (int intCountIndex = 0; intCountIndex < arrays1.Length; intCountIndex++)
            {
                if (arrays1[intCountIndex] == null) arrays1[intCountIndex] = "";
            }
            Session["BACKURL"] = Request.Url.AbsoluteUri;
            Session["Data"] = dts;
            Session["TenPara"] = arrays;
            Session["GiaTriPara"] = arrays1;
            Session["TenBaoCao"] = "rptBangKeBaoCaoDoiChieu.rpt";
            // This one-argument Redirect ends the response at once, so nothing after it in the
            // request runs.
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");
        }
        #region Event Handle
        /// <summary>
        /// Handle event when form load
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Page_Load(object sender, EventArgs e)
        {
            // The message box needs the page's script manager on every request, including partial
            // postbacks.
            MessageBox1.ScriptManager1 = ScriptManager1;
            // Both Application values are read on every request because the fields they fill do
            // not survive between requests.
            strCI_Date = Application["gstrCI_Date"].ToString();
            strCI_ID = Application["gstrCI_ID"].ToString();
            // Everything inside runs only on first load so postbacks keep the user's date, service
            // and branch choices.
            if (!IsPostBack)
            {
                ScriptManager1.AsyncPostBackTimeout = 999;
                grvListTrans.PageSize = clsCommon.fcnGetGRID_SIZE();
                Menu1.Items[1].Enabled = false;
                // The date box starts at the Application date in dd/MM/yyyy form.
                txtTrxDate.Text = clsCommon.fcnShortDateExact(strCI_Date).ToString("dd/MM/yyyy");
                subUploadService();
                string strBankCode = fcnGetCICode(strCI_ID);
                // Only a head-office institution gets the checkbox enabled and the branch list
                // loaded; the branch combo stays disabled until the checkbox is ticked.
                if (clsCommon.fcnCheckCIHO(strBankCode))
                {
                    chkHoiSoChinh.Enabled = true;
                    subUploadListBranch();
                    cboThanhVien.Enabled = false;
                }
                txtTrxDate.Focus();
            }
        }
        /// <summary>
        /// Check menu access before load
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                // The page's menu ID is looked for in the user's comma-separated access list; any
                // miss or error sends the user to Default.aspx.
                int intMenuID = (int)CitadMenuID.BangKeGiaoDichTrongNgay;
                // Wrapping the list in commas makes the test whole-item only, for example
                // ",3,12,40," contains ",12," but not ",1,".
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strMenuAccess.Contains("," + intMenuID + ","))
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
        /// Handle event check head office
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void chkHoiSoChinh_CheckedChanged(object sender, EventArgs e)
        {
            // Ticking the head-office box enables the member combo, which switches the loaders to
            // the branch and head-office compare tables.
            cboThanhVien.Enabled = chkHoiSoChinh.Checked;
            Menu1.Items[1].Enabled = false;
        }
        /// <summary>
        /// Handle event click menu
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // The menu item value picks the action: close, inquiry (fcnLoadGrid), print, or list
            // inquiry (fcnLoadListGrid).
            switch (e.Item.Value)
            {
                case "mnuClose":
                    Response.Redirect("~/Default.aspx", false);
                    break;
                case "mnuIquiry":
                    Menu1.Items[1].Enabled = false;
                    if (!clsCommon.fcnValidDate(txtTrxDate.Text))
                    {
                        MessageBox1.Show("VMSG20: " + CITAD.Common.clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    if (rdbReport.Checked)
                    {
                        // Report mode keeps the service combo disabled so loaders read Items[3],
                        // "ALL"; other modes enable it.
                        cboServiceType.Enabled = false;
                        fcnLoadGrid(0);
                    }
                    else
                    {
                        cboServiceType.Enabled = true;
                        fcnLoadGrid(0);
                    }
                    // Printing is enabled after a load only when the user holds the PRINT right
                    // for action 52.
                    Menu1.Items[1].Enabled = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), 52, "PRINT");
                    break;
                case "mnuPrint":
                    // Printing runs only when the grid shows rows, which guarantees
                    // Session["TONG_NO"] and ["TONG_CO"] were set by the load.
                    if (grvListTrans.Rows.Count > 0)
                    {
                        if (!clsCommon.fcnValidDate(txtTrxDate.Text))
                        {
                            MessageBox1.Show("VMSG20: " + CITAD.Common.clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                            return;
                        }
                        // Report mode prints the reconciliation layout; other modes print the
                        // listing.
                        if (rdbReport.Checked)
                            subPrintDoiChieu();
                        else
                            subPrintReport();
                    }
                    break;
                case "mnuIquiryList":
                    Menu1.Items[1].Enabled = false;
                    if (!clsCommon.fcnValidDate(txtTrxDate.Text))
                    {
                        MessageBox1.Show("VMSG20: " + CITAD.Common.clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                        return;
                    }
                    if (rdbReport.Checked)
                    {
                        cboServiceType.Enabled = false;
                        fcnLoadListGrid(0);
                    }
                    else
                    {
                        cboServiceType.Enabled = true;
                        fcnLoadListGrid(0);
                    }
                    Menu1.Items[1].Enabled = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), 52, "PRINT");
                    break;
            }
        }
        /// <summary>
        /// Handle event row data bound
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void grvListTrans_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                // Only data rows get the hover handlers; header, footer and pager rows are
                // skipped.
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Handle event change page
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void grvListTrans_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                // Changing page reruns the full fcnLoadGrid query with the new index rather than
                // rebinding from Session.
                fcnLoadGrid(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        protected void rdbInBank_CheckedChanged(object sender, EventArgs e)
        {
            // After the mode switch the print item is enabled again only if the grid still has
            // rows.
            subUpdateUI();
            if (grvListTrans.Rows.Count > 0)
                Menu1.Items[1].Enabled = true;
            else
                Menu1.Items[1].Enabled = false;
        }
        protected void rdbInRPC_CheckedChanged(object sender, EventArgs e)
        {
            // Switching to the compare-table source requires a new inquiry before printing.
            subUpdateUI();
            Menu1.Items[1].Enabled = false;
        }
        protected void rdbReport_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI();
            Menu1.Items[1].Enabled = false;
        }
        /// <summary>
        /// Each filter control below disables printing, so the report always matches a load run
        /// with the current settings.
        /// </summary>
        protected void rdbDi_CheckedChanged(object sender, EventArgs e)
        {
            Menu1.Items[1].Enabled = false;
        }
        protected void rdbDen_CheckedChanged(object sender, EventArgs e)
        {
            Menu1.Items[1].Enabled = false;
        }
        protected void cboServiceType_SelectedIndexChanged(object sender, EventArgs e)
        {
            Menu1.Items[1].Enabled = false;
        }
        protected void cboThanhVien_SelectedIndexChanged(object sender, EventArgs e)
        {
            Menu1.Items[1].Enabled = false;
        }
        protected void txtTrxDate_TextChanged(object sender, EventArgs e)
        {
            Menu1.Items[1].Enabled = false;
        }
        /// <summary>
        /// Set culture from session language
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                // The session language, such as "en-US", becomes both the formatting culture and
                // the UI culture before controls parse input; with no language set the defaults
                // stay.
                if (Session["gstrLanguage"] != null)
                {
                    string strLanguage = (string)Session["gstrLanguage"];
                    CultureInfo objCulture = new CultureInfo(strLanguage);
                    Thread.CurrentThread.CurrentCulture = objCulture;
                    Thread.CurrentThread.CurrentUICulture = objCulture;
                }
                // The base call keeps the page's own culture handling after the thread culture is
                // set.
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
