/*
 * Loads, edits and saves per-date totals in TBLPROGRESS, one row per TODATE and SERVICE ("HF" or
 * "LF"), each row holding DR_IN, DR_OUT, CR_IN and CR_OUT. The day, month and year radio buttons
 * decide which TODATE keys fncLoadData sums into the eight text boxes and which keys
 * subAddNewNhapLuyKe deletes and rewrites on save, so the two methods must follow the same key
 * rules. Dates are dd/MM/yyyy in dtpDate and yyyyMMdd strings in queries and keys, and
 * Application["gstrCI_Date"] is the fallback date. A second tab takes a date range, and
 * fcnUpdateProgressAuto rebuilds the rows for that range from per-TRX_DATE sums in tblHV_COMPARE
 * and tblLV_COMPARE. Session supplies the culture, the login and the language, and the login
 * decides both menu access and whether btnSave is enabled.
 */
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using System;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using System.Collections.Generic;
using System.Globalization;

namespace CITAD.Modules.NhapLuyKe.Web
{
    public partial class NhapLuyKe : System.Web.UI.Page
    {
        #region "Form level declare"
        clsDAL objDAL = new clsDAL();
        /// <summary>
        /// Applies the culture named in Session["gstrLanguage"] to the request thread. Every
        /// decimal.Parse and ToString in this page then follows that culture, and so does the
        /// DateTimeFormatInfo-free parsing of amounts. With no session value the default culture
        /// stays. An unknown culture name makes CultureInfo throw, and the error is rethrown with
        /// only its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string c = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo newCulture = new System.Globalization.CultureInfo(c);
                    System.Threading.Thread.CurrentThread.CurrentCulture = newCulture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = newCulture;
                }
                // The base call runs after the thread culture is set, so the page starts with the
                // culture chosen above.
                base.InitializeCulture();
            }
            catch (Exception exp)
            {
                throw new Exception(exp.Message);
            }
        }
        #endregion
        #region "Get/Set Session/Application variable"

        /// <summary>
        /// Refreshes lblThongBao for the selected mode, then turns btnSave on or off from the
        /// user's action rights. Any failure in the label part is swallowed by the outer catch,
        /// which leaves the label unchanged. The rights check sits after that try block, so it runs
        /// even when the label step fails.
        /// </summary>
        private void subSetButtons()
        {
            try
            {
                string strDate = dtpDate.Text;
                DateTime date = default(DateTime);
                try
                {
                    // When dtpDate does not parse as dd/MM/yyyy, date stays default(DateTime) and
                    // the year label below is built from that value.
                    date = DateTime.ParseExact(dtpDate.Text, "dd/MM/yyyy", new DateTimeFormatInfo());

                }
                catch (Exception e)
                {
                }
                // If dtpDate holds fewer than 10 characters, these Substring calls throw and
                // control jumps to the outer catch, so no label text is set.
                int iYear = Convert.ToInt16(strDate.Substring(6, 4));
                iYear.ToString();
                int iMonth1 = Convert.ToInt16(strDate.Substring(3, 2)) - 1;
                iMonth1.ToString();
                if (rdbYear.Checked == true)
                {
                    // Year mode describes the month before the chosen date. For example,
                    // 15/03/2024 becomes 15/02/2024, and the label reads from 01/01/2024 to the
                    // end of month 2 of 2024. A January date moves the label into the previous
                    // year.
                    date = date.AddMonths(-1);
                    lblThongBao.Text = "Nhập lũy kế từ ngày 01/01/" + date.Year.ToString() + " đến ngày cuối tháng " + date.Month.ToString() + " năm " + date.Year.ToString();
                }
                else if (rdbMonth.Checked == true)
                {
                    lblThongBao.Text = "Nhập lũy kế từ ngày đầu tháng đến ngày " + dtpDate.Text;
                }

                else
                {
                    // Reached only when neither month nor year is checked. A missing
                    // Session["gstrLanguage"] throws here and is swallowed by the outer catch.
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        lblThongBao.Text = "Hiển thị lũy kế ngày " + dtpDate.Text;
                    }
                    else
                    {
                        lblThongBao.Text = "Display progress " + dtpDate.Text;
                    }
                }


            }
            catch (Exception Exp)
            {

            }

            string Strresult;
            // This line is outside the try, so a missing Session["gstrLoginID"] throws from this
            // method and from every caller of it, Page_Load included.
            string strLogin = Session["gstrLoginID"].ToString();
            int intMenuId = (int)CitadMenuID.NhapLuyKe;

            Strresult = clsCommon.fcnGetActionRight(strLogin, intMenuId);

            // The rights value is tested with a substring search, so any occurrence of "SAVE" in
            // the returned text enables saving.
            if (Strresult.IndexOf("SAVE") > -1)
            {
                btnSave.Enabled = true;
            }
            else
            {
                btnSave.Enabled = false;
            }

        }
        /// <summary>
        /// Normalises the eight amount boxes before saving. Each box has every "." and "," removed,
        /// is parsed as a decimal and is written back, so "1.234.567" and "1,234,567" both become
        /// "1234567". An empty box becomes "0". Text that is still not a number makes decimal.Parse
        /// throw FormatException, which leaves the remaining boxes untouched.
        /// </summary>
        private void subReplaceTextbox()
        {
            if (txtDR_Out_HF.Text != "")
            {
                txtDR_Out_HF.Text = txtDR_Out_HF.Text.Replace(".", "").Replace(",", "");
                txtDR_Out_HF.Text = decimal.Parse(txtDR_Out_HF.Text.Trim()).ToString();
            }
            else
            {
                // An empty box is stored as "0" rather than blank, so the saved row always carries
                // four numeric strings.
                txtDR_Out_HF.Text = "0";
            }
            if (txtDR_In_HF.Text != "")
            {
                txtDR_In_HF.Text = txtDR_In_HF.Text.Replace(".", "").Replace(",", "");
                txtDR_In_HF.Text = decimal.Parse(txtDR_In_HF.Text.Trim()).ToString();
            }
            else
            {
                txtDR_In_HF.Text = "0";
            }
            if (txtCR_Out_HF.Text != "")
            {
                txtCR_Out_HF.Text = txtCR_Out_HF.Text.Replace(".", "").Replace(",", "");
                txtCR_Out_HF.Text = decimal.Parse(txtCR_Out_HF.Text.Trim()).ToString();
            }
            else
            {
                txtCR_Out_HF.Text = "0";
            }
            if (txtCr_In_HF.Text != "")
            {
                txtCr_In_HF.Text = txtCr_In_HF.Text.Replace(".", "").Replace(",", "");
                txtCr_In_HF.Text = decimal.Parse(txtCr_In_HF.Text.Trim()).ToString();
            }
            else
            {
                txtCr_In_HF.Text = "0";
            }
            //LF
            if (txtDR_Out_LF.Text != "")
            {
                txtDR_Out_LF.Text = txtDR_Out_LF.Text.Replace(".", "").Replace(",", "");
                txtDR_Out_LF.Text = decimal.Parse(txtDR_Out_LF.Text.Trim()).ToString();
            }
            else
            {
                txtDR_Out_LF.Text = "0";
            }
            if (txtDR_In_LF.Text != "")
            {
                txtDR_In_LF.Text = txtDR_In_LF.Text.Replace(".", "").Replace(",", "");
                txtDR_In_LF.Text = decimal.Parse(txtDR_In_LF.Text.Trim()).ToString();
            }
            else
            {
                txtDR_In_LF.Text = "0";
            }
            if (txtCR_Out_LF.Text != "")
            {
                txtCR_Out_LF.Text = txtCR_Out_LF.Text.Replace(".", "").Replace(",", "");
                txtCR_Out_LF.Text = decimal.Parse(txtCR_Out_LF.Text.Trim()).ToString();
            }
            else
            {
                txtCR_Out_LF.Text = "0";
            }
            if (txtCr_In_LF.Text != "")
            {
                txtCr_In_LF.Text = txtCr_In_LF.Text.Replace(".", "").Replace(",", "");
                txtCr_In_LF.Text = decimal.Parse(txtCr_In_LF.Text.Trim()).ToString();
            }
            else
            {
                txtCr_In_LF.Text = "0";
            }
        }
        /// <summary>
        /// Fills dtpDate from the application date on the first load and shows the totals for that
        /// date.
        /// </summary>
        private void subInitClientEvent()
        {
            string strToDate = "";
            // Application["gstrCI_Date"] is read as yyyyMMdd. For example, "20240315" becomes
            // "15/03/2024" here and is turned back into "20240315" for fncLoadData. A value
            // shorter than 8 characters makes Substring throw.
            dtpDate.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);
            strToDate = dtpDate.Text;
            string sDate = strToDate.Substring(6, 4) + strToDate.Substring(3, 2) + strToDate.Substring(0, 2);
            fncLoadData(sDate);
        }
        /// <summary>
        /// Returns true when the text has "/" at positions 2 and 5. For example, "12/03/2024"
        /// passes, while "2024-03-12" and "1/3/2024" fail. It does not check the digits, the ranges
        /// or the length beyond those two positions. An empty value shows MORG143 and returns
        /// false.
        /// </summary>
        private bool fcnValidDate(String v_sDate)
        {

            bool blnCheck = false;
            if (v_sDate != "")
            {
                try
                {
                    if (v_sDate.Substring(2, 1) == "/" && v_sDate.Substring(5, 1) == "/")
                    {
                        blnCheck = true;
                    }
                    else
                    {
                        blnCheck = false;
                    }

                }
                catch (Exception ex)
                {
                    // Text shorter than 6 characters makes Substring throw. That case shows Vmsg20
                    // and returns false.
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), CITAD.Common.MessageBoxType.Error);
                    blnCheck = false;
                }
            }
            else
            {
                blnCheck = false;
                MessageBox1.Show("MORG143: " + clsCommon.fcnGetMessage("MORG143"), CITAD.Common.MessageBoxType.Error);
            }
            return blnCheck;
        }
        #endregion
        #region All Subroutines

        /// <summary>
        /// Checks that a date was entered, turns dtpDate into a yyyyMMdd key and hands it to
        /// subAddNewNhapLuyKe. An empty date shows NLK0003, or the built-in Vietnamese text when
        /// that message is missing, and nothing is saved.
        /// </summary>
        private void subSave()
        {
            string strTemp;
            string strServiceID = "";
            string strMessage = "";
            string strMessageBind = "";
            if (dtpDate.Text.Trim() == String.Empty || dtpDate.Text.Trim() == null)
            {
                if (clsCommon.fcnGetMessage("NLK0003") == null)
                {
                    strMessage += ", Phải nhập đến ngày lũy kế ";
                }
                else
                {
                    strMessage = clsCommon.fcnGetMessage("NLK0003");
                }
            }
            if (strMessage != String.Empty)
            {
                strMessageBind += strMessage;
                MessageBox1.Show(strMessageBind);
                return;
            }
            // The date text is assumed to be dd/MM/yyyy, which btnSave_Click has already checked
            // when it is not empty. For example, "15/03/2024" becomes "20240315".
            strServiceID = dtpDate.Text;
            if (rdbYear.Checked == true)
            {
                // The year branch also produces yyyyMMdd. Convert.ToInt16 only drops leading zeros
                // from the year, and subAddNewNhapLuyKe derives the yearly key from dtpDate
                // itself.
                int iYear = Convert.ToInt16(strServiceID.Substring(6, 4));
                strTemp = (iYear.ToString() + strServiceID.Substring(3, 2) + strServiceID.Substring(0, 2));
            }
            else
            {
                strTemp = (strServiceID.Substring(6, 4) + strServiceID.Substring(3, 2) + strServiceID.Substring(0, 2));
            }

            subAddNewNhapLuyKe(strTemp);
        }
        /// <summary>
        /// Sums the TBLPROGRESS rows selected by the current mode into the eight boxes, one set of
        /// four for "HF" and one for every other SERVICE value. sDate must be yyyyMMdd. No matching
        /// rows clears the boxes, and a result with no tables leaves them as they are.
        /// </summary>
        private void fncLoadData(string sDate)
        {
            string strSQL = "";
            string strPro = "";
            // The default yearly key is the year of sDate followed by "0000". For example,
            // "20240315" gives "20240000".
            string strTempDate = sDate.Substring(0, 4).ToString() + "0000";
            if (rdbYear.Checked == true)
            {
                string strDate = dtpDate.Text;
                DateTime date = default(DateTime);
                try
                {
                    // Year mode keys on the year of the month before dtpDate, matching
                    // subAddNewNhapLuyKe. For example, 15/01/2024 becomes 15/12/2023, which gives
                    // "20230000". If the parse fails, the key above from sDate is kept.
                    date = DateTime.ParseExact(dtpDate.Text, "dd/MM/yyyy", new DateTimeFormatInfo());
                    date = date.AddMonths(-1);
                    strTempDate = date.Year.ToString() + "0000";
                }
                catch (Exception e)
                {
                }
            }
            decimal _DR_IN_HF = 0;
            decimal _DR_OUT_HF = 0;
            decimal _CR_IN_HF = 0;
            decimal _CR_OUT_HF = 0;

            decimal _DR_IN_LF = 0;
            decimal _DR_OUT_LF = 0;
            decimal _CR_IN_LF = 0;
            decimal _CR_OUT_LF = 0;


            // When no radio button is checked, no WHERE clause is added and every row in the table
            // is summed.
            strSQL = "SELECT CR_IN, CR_OUT, DR_IN, DR_OUT, SERVICE FROM TBLPROGRESS ";
            if (rdbMonth.Checked == true)
            {
                // Month mode takes every key from day "00" of the month up to sDate. For example,
                // "20240315" selects TODATE between '20240300' and '20240315'.
                strPro = "AND TODATE BETWEEN '" + sDate.Substring(0, 6).ToString() + "00' AND '" + sDate + "'";
            }
            else if (rdbYear.Checked == true)
            {
                // The subquery returns strTempDate when a row with that key exists, so in effect
                // this selects the rows stored under the yearly key.
                strPro = "AND TODATE=(SELECT MAX(tbl1Pro.TODATE) FROM TBLPROGRESS tbl1Pro WHERE tbl1Pro.TODATE ='" + strTempDate + "')";
            }
            else if (rdbDay.Checked == true)
            {
                strPro = "AND TODATE = '" + sDate + "'";
            }

            if (strPro != String.Empty)
            {
                // Each fragment starts with "AND", and Substring(3) strips it. For example, "AND
                // TODATE = '20240315'" becomes " TODATE = '20240315'", which gives "WHERE TODATE =
                // ...".
                strPro = strPro.Substring(3);
                strSQL += "WHERE" + strPro + " ";
            }
            clsDAL source = new clsDAL();
            DataSet dsData = new DataSet();
            dsData = source.fcnExecQuery(strSQL);


            if (dsData.Tables.Count > 0)
            {
                if (dsData.Tables[0].Rows.Count > 0)
                {
                    DataTable dt = dsData.Tables[0];

                    foreach (DataRow dr in dt.Rows)
                    {
                        // Only SERVICE "HF" goes into the HF totals. Any other value, not only
                        // "LF", is added to the LF totals.
                        if (dr["SERVICE"].ToString() == "HF")
                        {
                            // A null or empty column counts as 0. A non-numeric value makes
                            // decimal.Parse throw out of this method.
                            string CR_IN = string.IsNullOrEmpty(dr["CR_IN"].ToString()) ? "0" : dr["CR_IN"].ToString();
                            string CR_OUT = string.IsNullOrEmpty(dr["CR_OUT"].ToString()) ? "0" : dr["CR_OUT"].ToString();
                            string DR_IN = string.IsNullOrEmpty(dr["DR_IN"].ToString()) ? "0" : dr["DR_IN"].ToString();
                            string DR_OUT = string.IsNullOrEmpty(dr["DR_OUT"].ToString()) ? "0" : dr["DR_OUT"].ToString();


                            // Several rows of one service add up. For example, in month mode, HF
                            // rows with DR_IN 100 on 20240301 and DR_IN 50 on 20240310 show as 150
                            // in txtDR_In_HF.
                            _DR_IN_HF = _DR_IN_HF + decimal.Parse(DR_IN);
                            _DR_OUT_HF = _DR_OUT_HF + decimal.Parse(DR_OUT);
                            _CR_IN_HF = _CR_IN_HF + decimal.Parse(CR_IN);
                            _CR_OUT_HF = _CR_OUT_HF + decimal.Parse(CR_OUT);
                        }
                        else
                        {
                            string CR_IN = string.IsNullOrEmpty(dr["CR_IN"].ToString()) ? "0" : dr["CR_IN"].ToString();
                            string CR_OUT = string.IsNullOrEmpty(dr["CR_OUT"].ToString()) ? "0" : dr["CR_OUT"].ToString();
                            string DR_IN = string.IsNullOrEmpty(dr["DR_IN"].ToString()) ? "0" : dr["DR_IN"].ToString();
                            string DR_OUT = string.IsNullOrEmpty(dr["DR_OUT"].ToString()) ? "0" : dr["DR_OUT"].ToString();

                            _DR_IN_LF = _DR_IN_LF + decimal.Parse(DR_IN);
                            _DR_OUT_LF = _DR_OUT_LF + decimal.Parse(DR_OUT);
                            _CR_IN_LF = _CR_IN_LF + decimal.Parse(CR_IN);
                            _CR_OUT_LF = _CR_OUT_LF + decimal.Parse(CR_OUT);
                        }
                    }
                    // All eight boxes are written whenever any row matched. A service with no rows
                    // shows "0" rather than blank.
                    txtCr_In_HF.Text = _CR_IN_HF.ToString();

                    txtCR_Out_HF.Text = _CR_OUT_HF.ToString();
                    txtDR_In_HF.Text = _DR_IN_HF.ToString();
                    txtDR_Out_HF.Text = _DR_OUT_HF.ToString();

                    txtCr_In_LF.Text = _CR_IN_LF.ToString();
                    txtCR_Out_LF.Text = _CR_OUT_LF.ToString();
                    txtDR_In_LF.Text = _DR_IN_LF.ToString();
                    txtDR_Out_LF.Text = _DR_OUT_LF.ToString();
                }
                else
                {
                    // With no rows the boxes are emptied rather than set to zero, so saving
                    // afterwards stores zeros through subReplaceTextbox.
                    subClearAll();
                }
            }
        }
        /// <summary>
        /// Blanks all eight amount boxes for both services at once.
        /// </summary>
        private void subClearAll()
        {
            txtCr_In_HF.Text = "";
            txtCr_In_LF.Text = "";
            txtCR_Out_HF.Text = "";
            txtCR_Out_LF.Text = "";
            txtDR_In_HF.Text = "";
            txtDR_In_LF.Text = "";
            txtDR_Out_HF.Text = "";
            txtDR_Out_LF.Text = "";
        }
        /// <summary>
        /// Replaces the stored rows for the selected mode with one HF row and one LF row built from
        /// the boxes. It first deletes every row whose key the mode covers and then saves fresh
        /// rows. Each delete and each save runs in its own transaction, so a failure rolls back
        /// only the step in progress and earlier commits stay. MORG144 is shown after each save.
        /// When no radio button is checked, nothing is deleted or saved.
        /// </summary>
        private void subAddNewNhapLuyKe(string strToDate)
        {
            string strTempDate;
            string strSevice = "";
            // Default yearly key from strToDate. Year mode replaces it with the key derived from
            // dtpDate.
            strTempDate = strToDate.Substring(0, 4).ToString() + "0000";
            // This runs before the try, so a FormatException from an amount box reaches
            // btnSave_Click directly, with no rollback needed and nothing yet deleted.
            subReplaceTextbox();
            TBLPROGRESSModule obj = new TBLPROGRESSModule();
            TBLPROGRESS oTBLProgress = null;
            try
            {
                if (rdbMonth.Checked == true)
                {
                    rdbYear.Checked = false;
                    // Deletes both services' rows from the start of the month up to the given day.
                    // For example, "20240315" matches TODATE values of the form '202403__' that
                    // are not after '20240315'. The new rows are then keyed on that day.
                    string qry = "FROM TBLPROGRESS WHERE TODATE <='" + strToDate + "' AND TODATE LIKE '" + strToDate.Substring(0, 6) + "__'";
                    List<TBLPROGRESS> lstTBLProgress = obj.GetByQueryString(qry);
                    for (int i = 0; i < lstTBLProgress.Count; i++)
                    {
                        TBLPROGRESS tblProgress = new TBLPROGRESS();
                        tblProgress = lstTBLProgress[i];
                        obj.BeginTransaction();
                        obj.Delete(tblProgress);
                        obj.Commit();
                    }
                    // Any non-empty HF box sends the row through with the box values. Only when
                    // all four are empty does the zero row below get saved.
                    if (txtDR_In_HF.Text.Trim() != string.Empty || txtDR_Out_HF.Text.Trim() != string.Empty || txtCr_In_HF.Text.Trim() != string.Empty || txtCR_Out_HF.Text.Trim() != string.Empty || (txtCr_In_HF.Text.Trim()!= "" || txtCR_Out_HF.Text.Trim()!= "" || txtDR_In_HF.Text.Trim()!= "" || txtDR_Out_HF.Text.Trim()!= ""))
                    {
                        strSevice = "HF";
                        obj.BeginTransaction();
                        // The key is the date plus the service. Together with the delete above,
                        // this keeps a single HF row for the day.
                        TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strToDate, strSevice);
                        oTBLProgress = new TBLPROGRESS(dID);

                        oTBLProgress.DR_IN = txtDR_In_HF.Text;
                        oTBLProgress.DR_OUT = txtDR_Out_HF.Text;
                        oTBLProgress.CR_IN = txtCr_In_HF.Text;
                        oTBLProgress.CR_OUT = txtCR_Out_HF.Text;

                        obj.Save(oTBLProgress);
                        obj.Commit();
                        MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);
                    }
                    else if (txtDR_In_HF.Text.Trim() == string.Empty || txtDR_Out_HF.Text.Trim() == string.Empty || txtCr_In_HF.Text.Trim() == string.Empty || txtCR_Out_HF.Text.Trim() == string.Empty || (txtCr_In_HF.Text.Trim()== "" || txtCR_Out_HF.Text.Trim()== "" || txtDR_In_HF.Text.Trim()== "" || txtDR_Out_HF.Text.Trim()== ""))
                    {
                        strSevice = "HF";
                        obj.BeginTransaction();
                        TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strToDate, strSevice);
                        oTBLProgress = new TBLPROGRESS(dID);

                        oTBLProgress.DR_IN = "0";
                        oTBLProgress.DR_OUT = "0";
                        oTBLProgress.CR_IN = "0";
                        oTBLProgress.CR_OUT = "0";

                        obj.Save(oTBLProgress);
                        obj.Commit();
                        MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);

                    }

                    // Same rule for the LF boxes, saved as a separate row with the same date.
                    if (txtDR_In_LF.Text.Trim() != string.Empty || txtDR_Out_LF.Text.Trim() != string.Empty || txtCr_In_LF.Text.Trim() != string.Empty || txtCR_Out_LF.Text.Trim() != string.Empty || (txtCr_In_LF.Text.Trim()!= "" || txtCR_Out_LF.Text.Trim()!= "" || txtDR_In_LF.Text.Trim()!= "" || txtDR_Out_LF.Text.Trim()!= ""))
                    {
                        strSevice = "LF";
                        obj.BeginTransaction();
                        TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strToDate, strSevice);
                        oTBLProgress = new TBLPROGRESS(dID);

                        oTBLProgress.DR_IN = txtDR_In_LF.Text;
                        oTBLProgress.DR_OUT = txtDR_Out_LF.Text;
                        oTBLProgress.CR_IN = txtCr_In_LF.Text;
                        oTBLProgress.CR_OUT = txtCR_Out_LF.Text;

                        obj.Save(oTBLProgress);
                        obj.Commit();
                        MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);
                    }
                    else if (txtDR_In_LF.Text.Trim() == string.Empty || txtDR_Out_LF.Text.Trim() == string.Empty || txtCr_In_LF.Text.Trim() == string.Empty || txtCR_Out_LF.Text.Trim() == string.Empty || (txtCr_In_LF.Text.Trim()== "" || txtCR_Out_LF.Text.Trim()== "" || txtDR_In_LF.Text.Trim()== "" || txtDR_Out_LF.Text.Trim()== ""))
                    {
                        strSevice = "LF";
                        obj.BeginTransaction();
                        TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strToDate, strSevice);
                        oTBLProgress = new TBLPROGRESS(dID);

                        oTBLProgress.DR_IN = "0";
                        oTBLProgress.DR_OUT = "0";
                        oTBLProgress.CR_IN = "0";
                        oTBLProgress.CR_OUT = "0";

                        obj.Save(oTBLProgress);
                        obj.Commit();
                        MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);

                    }
                }
                else
                {
                    // Year mode stores both services under the yearly key alone, not under the
                    // chosen day.
                    if (rdbYear.Checked == true)
                    {
                        string strDate = dtpDate.Text;
                        DateTime date = default(DateTime);
                        try
                        {
                            // For example, 15/01/2024 gives key "20230000", the same key
                            // fncLoadData reads back in year mode.
                            date = DateTime.ParseExact(dtpDate.Text, "dd/MM/yyyy", new DateTimeFormatInfo());
                            date = date.AddMonths(-1);
                            strTempDate = date.Year.ToString() + "0000";
                        }
                        catch (Exception e)
                        {
                        }

                        // Only rows stored under the exact yearly key are removed. Daily and
                        // monthly rows of that year stay.
                        string qry2 = " FROM TBLPROGRESS WHERE TODATE = '" + strTempDate + "'";
                        List<TBLPROGRESS> lstTBLProgress2 = obj.GetByQueryString(qry2);
                        for (int i = 0; i < lstTBLProgress2.Count; i++)
                        {
                            TBLPROGRESS tblProgress2 = new TBLPROGRESS();
                            tblProgress2 = lstTBLProgress2[i];
                            obj.BeginTransaction();
                            obj.Delete(tblProgress2);
                            obj.Commit();
                        }
                        if (txtDR_In_HF.Text.Trim() != string.Empty || txtDR_Out_HF.Text.Trim() != string.Empty || txtCr_In_HF.Text.Trim() != string.Empty || txtCR_Out_HF.Text.Trim() != string.Empty || (txtCr_In_HF.Text.Trim()!= "" || txtCR_Out_HF.Text.Trim()!= "" || txtDR_In_HF.Text.Trim()!= "" || txtDR_Out_HF.Text.Trim()!= ""))
                        {
                            strSevice = "HF";
                            obj.BeginTransaction();
                            TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strTempDate, strSevice);
                            oTBLProgress = new TBLPROGRESS(dID);
                            oTBLProgress.DR_IN = txtDR_In_HF.Text;
                            oTBLProgress.DR_OUT = txtDR_Out_HF.Text;
                            oTBLProgress.CR_IN = txtCr_In_HF.Text;
                            oTBLProgress.CR_OUT = txtCR_Out_HF.Text;
                            obj.Save(oTBLProgress);
                            obj.Commit();
                            MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);
                        }
                        else if (txtDR_In_HF.Text.Trim() == string.Empty || txtDR_Out_HF.Text.Trim() == string.Empty || txtCr_In_HF.Text.Trim() == string.Empty || txtCR_Out_HF.Text.Trim() == string.Empty || (txtCr_In_HF.Text.Trim()== "" || txtCR_Out_HF.Text.Trim()== "" || txtDR_In_HF.Text.Trim()== "" || txtDR_Out_HF.Text.Trim()== ""))
                        {
                            strSevice = "HF";
                            obj.BeginTransaction();
                            TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strTempDate, strSevice);
                            oTBLProgress = new TBLPROGRESS(dID);
                            oTBLProgress.DR_IN = "0";
                            oTBLProgress.DR_OUT = "0";
                            oTBLProgress.CR_IN = "0";
                            oTBLProgress.CR_OUT = "0";
                            obj.Save(oTBLProgress);
                            obj.Commit();
                            MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);
                        }
                        if (txtDR_In_LF.Text.Trim() != string.Empty || txtDR_Out_LF.Text.Trim() != string.Empty || txtCr_In_LF.Text.Trim() != string.Empty || txtCR_Out_LF.Text.Trim() != string.Empty || (txtCr_In_LF.Text.Trim()!= "" || txtCR_Out_LF.Text.Trim()!= "" || txtDR_In_LF.Text.Trim()!= "" || txtDR_Out_LF.Text.Trim()!= ""))
                        {
                            strSevice = "LF";
                            obj.BeginTransaction();
                            TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strTempDate, strSevice);
                            oTBLProgress = new TBLPROGRESS(dID);

                            oTBLProgress.DR_IN = txtDR_In_LF.Text;
                            oTBLProgress.DR_OUT = txtDR_Out_LF.Text;
                            oTBLProgress.CR_IN = txtCr_In_LF.Text;
                            oTBLProgress.CR_OUT = txtCR_Out_LF.Text;

                            obj.Save(oTBLProgress);
                            obj.Commit();
                            MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);

                        }
                        else if (txtDR_In_LF.Text.Trim() == string.Empty || txtDR_Out_LF.Text.Trim() == string.Empty || txtCr_In_LF.Text.Trim() == string.Empty || txtCR_Out_LF.Text.Trim() == string.Empty || (txtCr_In_LF.Text.Trim()== "" || txtCR_Out_LF.Text.Trim()== "" || txtDR_In_LF.Text.Trim()== "" || txtDR_Out_LF.Text.Trim()== ""))
                        {
                            strSevice = "LF";
                            obj.BeginTransaction();
                            TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strTempDate, strSevice);
                            oTBLProgress = new TBLPROGRESS(dID);

                            oTBLProgress.DR_IN = "0";
                            oTBLProgress.DR_OUT = "0";
                            oTBLProgress.CR_IN = "0";
                            oTBLProgress.CR_OUT = "0";

                            obj.Save(oTBLProgress);
                            obj.Commit();

                            MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);
                        }
                    }
                    else if (rdbDay.Checked == true)
                    {
                        // Day mode replaces only the rows stored under the exact day key.
                        List<TBLPROGRESS> lstTBLProgress = obj.GetByQueryString("FROM TBLPROGRESS WHERE TODATE ='" + strToDate + "'");
                        for (int i = 0; i < lstTBLProgress.Count; i++)
                        {
                            TBLPROGRESS tblProgress = new TBLPROGRESS();
                            tblProgress = lstTBLProgress[i];
                            obj.BeginTransaction();
                            obj.Delete(tblProgress);
                            obj.Commit();
                        }
                        if (txtDR_In_HF.Text.Trim() != string.Empty || txtDR_Out_HF.Text.Trim() != string.Empty || txtCr_In_HF.Text.Trim() != string.Empty || txtCR_Out_HF.Text.Trim() != string.Empty || (txtCr_In_HF.Text.Trim()!= "" || txtCR_Out_HF.Text.Trim()!= "" || txtDR_In_HF.Text.Trim()!= "" || txtDR_Out_HF.Text.Trim()!= ""))
                        {
                            strSevice = "HF";
                            obj.BeginTransaction();
                            TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strToDate, strSevice);
                            oTBLProgress = new TBLPROGRESS(dID);
                            oTBLProgress.DR_IN = txtDR_In_HF.Text;
                            oTBLProgress.DR_OUT = txtDR_Out_HF.Text;
                            oTBLProgress.CR_IN = txtCr_In_HF.Text;
                            oTBLProgress.CR_OUT = txtCR_Out_HF.Text;
                            obj.Save(oTBLProgress);
                            obj.Commit();
                            MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"), CITAD.Common.MessageBoxType.Info);
                        }
                        else if (txtDR_In_HF.Text.Trim() == string.Empty || txtDR_Out_HF.Text.Trim() == string.Empty || txtCr_In_HF.Text.Trim() == string.Empty || txtCR_Out_HF.Text.Trim() == string.Empty || (txtCr_In_HF.Text.Trim()== "" || txtCR_Out_HF.Text.Trim()== "" || txtDR_In_HF.Text.Trim()== "" || txtDR_Out_HF.Text.Trim()== ""))
                        {
                            strSevice = "HF";
                            obj.BeginTransaction();
                            TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strToDate, strSevice);
                            oTBLProgress = new TBLPROGRESS(dID);
                            oTBLProgress.DR_IN = "0";
                            oTBLProgress.DR_OUT = "0";
                            oTBLProgress.CR_IN = "0";
                            oTBLProgress.CR_OUT = "0";
                            obj.Save(oTBLProgress);
                            obj.Commit();
                            MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"), CITAD.Common.MessageBoxType.Info);
                        }

                        if (txtDR_In_LF.Text.Trim() != string.Empty || txtDR_Out_LF.Text.Trim() != string.Empty || txtCr_In_LF.Text.Trim() != string.Empty || txtCR_Out_LF.Text.Trim() != string.Empty || (txtCr_In_LF.Text.Trim()!= "" || txtCR_Out_LF.Text.Trim()!= "" || txtDR_In_LF.Text.Trim()!= "" || txtDR_Out_LF.Text.Trim()!= ""))
                        {
                            strSevice = "LF";
                            obj.BeginTransaction();
                            TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strToDate, strSevice);
                            oTBLProgress = new TBLPROGRESS(dID);

                            oTBLProgress.DR_IN = txtDR_In_LF.Text;
                            oTBLProgress.DR_OUT = txtDR_Out_LF.Text;
                            oTBLProgress.CR_IN = txtCr_In_LF.Text;
                            oTBLProgress.CR_OUT = txtCR_Out_LF.Text;

                            obj.Save(oTBLProgress);
                            obj.Commit();
                            MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);
                        }
                        else if (txtDR_In_LF.Text.Trim() == string.Empty || txtDR_Out_LF.Text.Trim() == string.Empty || txtCr_In_LF.Text.Trim() == string.Empty || txtCR_Out_LF.Text.Trim() == string.Empty || (txtCr_In_LF.Text.Trim()== "" || txtCR_Out_LF.Text.Trim()== "" || txtDR_In_LF.Text.Trim()== "" || txtDR_Out_LF.Text.Trim()== ""))
                        {
                            strSevice = "LF";
                            obj.BeginTransaction();
                            TBLPROGRESS.DomainObjectID dID = new TBLPROGRESS.DomainObjectID(strToDate, strSevice);
                            oTBLProgress = new TBLPROGRESS(dID);

                            oTBLProgress.DR_IN = "0";
                            oTBLProgress.DR_OUT = "0";
                            oTBLProgress.CR_IN = "0";
                            oTBLProgress.CR_OUT = "0";

                            obj.Save(oTBLProgress);
                            obj.Commit();
                            MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);

                        }

                    }
                }
            }
            catch (Exception ex)
            {
                // Any transaction still open is rolled back. The error is rethrown as a plain
                // Exception, so the FormatException handler in btnSave_Click does not catch it.
                if (obj.HaveTransaction()) obj.Rollback();
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Shows the newest stored HF and LF rows on or before strToDate, one service at a time.
        /// Setting rdbMonth first means the month branch is the one that runs, and that branch
        /// skips the yearly key.
        /// </summary>
        private void LoadNhapLuyKe(string strToDate)
        {
            string strTempDate, strService1 = "HF", strService2 = "LF";
            // Clears this session entry whenever the loader runs.
            Session.Remove("arrTrx_ID");
            // For example, "20240315" gives "20240000", which the month queries exclude, so a
            // yearly row is never taken as the latest day.
            strTempDate = strToDate.Substring(0, 4).ToString() + "0000";
            rdbMonth.Checked = true;
            if (rdbMonth.Checked == true)
            {
                rdbYear.Checked = false;
                TBLPROGRESSModule obj = new TBLPROGRESSModule();


                // HF
                string queryMonth = "FROM TBLPROGRESS WHERE TODATE=(MAX(TODATE) FROM TBLPROGRESS WHERE TODATE <='" + strToDate + "' AND TODATE <> '" + strTempDate + "' AND SERVICE='" + strService1 + "')";
                // Picks the HF rows whose TODATE equals the largest HF TODATE not after strToDate.
                // When several rows come back, only the first is shown.
                List<TBLPROGRESS> lstTBLProgress = obj.GetByQueryString(queryMonth);
                if (lstTBLProgress.Count > 0)
                {
                    txtDR_In_HF.Text = lstTBLProgress[0].DR_IN.ToString();
                    txtDR_Out_HF.Text = lstTBLProgress[0].DR_OUT.ToString();
                    txtCr_In_HF.Text = lstTBLProgress[0].CR_IN.ToString();
                    txtCR_Out_HF.Text = lstTBLProgress[0].CR_OUT.ToString();
                }
                else
                {
                    // subClearAll empties all eight boxes, LF included, before the LF values are
                    // loaded below.
                    subClearAll();
                }


                // LF
                string queryMonth_1 = "FROM TBLPROGRESS WHERE TODATE=(MAX(TODATE) FROM TBLPROGRESS WHERE TODATE <='" + strToDate + "' AND TODATE <> '" + strTempDate + "' AND SERVICE='" + strService2 + "')";
                // The LF lookup runs after HF. On a miss, subClearAll also blanks the HF values
                // loaded just above.
                List<TBLPROGRESS> lstTBLProgress2 = obj.GetByQueryString(queryMonth_1);
                if (lstTBLProgress2.Count > 0)
                {
                    txtDR_In_LF.Text = lstTBLProgress2[0].DR_IN.ToString();
                    txtDR_Out_LF.Text = lstTBLProgress2[0].DR_OUT.ToString();
                    txtCr_In_LF.Text = lstTBLProgress2[0].CR_IN.ToString();
                    txtCR_Out_LF.Text = lstTBLProgress2[0].CR_OUT.ToString();
                }
                else
                {
                    subClearAll();
                }
            }
            else if (rdbYear.Checked == true)
            {
                rdbMonth.Checked = false;
                TBLPROGRESSModule obj = new TBLPROGRESSModule();
                // The year branch uses the same lookup without excluding the yearly key.
                string queryYear = "FROM TBLPROGRESS WHERE TODATE=(MAX(TODATE) FROM TBLPROGRESS WHERE TODATE <='" + strToDate + "' AND SERVICE='" + strService1 + "')";
                List<TBLPROGRESS> lstTBLProgress = obj.GetByQueryString(queryYear);
                if (lstTBLProgress.Count > 0)
                {
                    txtDR_In_HF.Text = lstTBLProgress[0].DR_IN.ToString();
                    txtDR_Out_HF.Text = lstTBLProgress[0].DR_OUT.ToString();
                    txtCr_In_HF.Text = lstTBLProgress[0].CR_IN.ToString();
                    txtCR_Out_HF.Text = lstTBLProgress[0].CR_OUT.ToString();
                }
                else
                {
                    subClearAll();
                }
                //LF
                string queryYear1 = "FROM TBLPROGRESS WHERE TODATE=(MAX(TODATE) FROM TBLPROGRESS WHERE TODATE <='" + strToDate + "' AND SERVICE='" + strService2 + "')";
                List<TBLPROGRESS> lstTBLProgress1 = obj.GetByQueryString(queryYear1);
                if (lstTBLProgress1.Count > 0)
                {
                    txtDR_In_LF.Text = lstTBLProgress1[0].DR_IN.ToString();
                    txtDR_Out_LF.Text = lstTBLProgress1[0].DR_OUT.ToString();
                    txtCr_In_LF.Text = lstTBLProgress1[0].CR_IN.ToString();
                    txtCR_Out_LF.Text = lstTBLProgress1[0].CR_OUT.ToString();
                }
                else
                {
                    subClearAll();
                }

            }
        }
        /// <summary>
        /// Reloads the boxes after a mode change. It reads dtpDate as dd/MM/yyyy and falls back to
        /// the application date when the text cannot be turned into eight digits. Month mode always
        /// uses the application date. It then refreshes the label and the save button.
        /// </summary>
        private void fcnLoadData()
        {
            String strToDate, sDate;
            try
            {
                strToDate = dtpDate.Text.Trim();
                sDate = strToDate.Substring(6, 4) + strToDate.Substring(3, 2) + strToDate.Substring(0, 2);
                // For example, "15/03/2024" gives "20240315" and passes. "15/Ma/2024" gives
                // letters and is rejected, and text shorter than 10 characters makes Substring
                // throw before this check.
                if (!Regex.IsMatch(sDate, "^[0-9]{8}$"))
                {
                    throw new FormatException();
                }
            }
            catch (Exception ex)
            {
                // The fallback rewrites dtpDate and uses the raw Application["gstrCI_Date"] value,
                // which is already yyyyMMdd.
                dtpDate.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4); ;
                sDate = Application["gstrCI_Date"].ToString();
            }
            // Month mode ignores whatever date was typed and always shows the application date's
            // month.
            if (rdbMonth.Checked == true)
            {
                dtpDate.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4); ;
                sDate = Application["gstrCI_Date"].ToString();
            }
            // Data loads before subSetButtons, so the label describes the date that was actually
            // loaded, fallback included.
            fncLoadData(sDate);
            subSetButtons();
        }
        #endregion
        #region "Page and control events"
        /// <summary>
        /// Wires the message box to the script manager and refreshes the rights on every request.
        /// Only the first request fills the dates and loads data, so posted-back box values are not
        /// overwritten.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;
            // This runs before subInitClientEvent on the first request, so the label may not
            // reflect the date yet. The label is set explicitly below for that reason.
            subSetButtons();
            if (!(Page.IsPostBack))
            {
                subInitClientEvent();
                dtpDate.Focus();
                lblThongBao.Text = "Nhập lũy kế từ ngày đầu tháng đến ngày " + dtpDate.Text;
                // Both range boxes on the second tab start at the application date, given as
                // dd/MM/yyyy.
                txtToDate.Text = txtFromDate.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
            }
        }
        /// <summary>
        /// Sends the user to ~/Default.aspx unless the login's menu list contains this page's menu
        /// id.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {

            try
            {
                int iMenuId = (int)CitadMenuID.NhapLuyKe;
                // Commas are added around the list and the id so that only whole ids match. For
                // example, menus "5,12" become ",5,12,", and id 2 searches for ",2," and does not
                // match inside "12".
                string strMenu = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!(strMenu.Contains("," + iMenuId + ",")))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception ex)
            {
                // Any error while reading the session or the menu list also redirects, so a
                // missing login never reaches the page.
                Response.Redirect("~/Default.aspx");
            }
        }
        /// <summary>
        /// Rejects a non-empty date that is not exactly dd/MM/yyyy and shows Vmsg20. An empty date
        /// passes on to subSave, which reports it there.
        /// </summary>
        protected void btnSave_Click(object sender, EventArgs e)
        {
            DateTime result2;
            if (dtpDate.Text.Trim() != "" && !DateTime.TryParseExact(dtpDate.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out result2))
            {
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"),CITAD.Common.MessageBoxType.Error);
                return;
            }
            else
            {
                try
                {
                    subSave();
                }
                catch (FormatException)
                {
                    // A FormatException, such as a non-numeric amount from subReplaceTextbox,
                    // shows MSG001. Other exceptions from subSave are not caught here.
                    MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
                }
            }
        }
        /// <summary>
        /// All three radio buttons reload through fcnLoadData, so switching modes always redisplays
        /// the totals for the new mode.
        /// </summary>
        protected void rdbYear_CheckedChanged(object sender, EventArgs e)
        {
            fcnLoadData();
        }
        protected void rdbMonth_CheckedChanged(object sender, EventArgs e)
        {
            fcnLoadData();
        }
        protected void rdbDay_CheckedChanged(object sender, EventArgs e)
        {
            fcnLoadData();
        }
        protected void dtpDate_TextChanged(object sender, EventArgs e)
        {
            // The label and rights refresh before validation, so they update even when the new
            // text is then rejected.
            subSetButtons();
            string issue_DateFrom = dtpDate.Text.Trim();
            DateTime result;
            // An empty date skips the error and the load, so Substring below only sees a parsed
            // date.
            if (dtpDate.Text.Trim() != "" && !DateTime.TryParseExact(dtpDate.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out result))
            {
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"),CITAD.Common.MessageBoxType.Error);
                return;
            }
            else if (dtpDate.Text.Trim() != "")
            {
                // The text has already parsed as dd/MM/yyyy, so it is exactly 10 characters and
                // these Substring offsets are safe. For example, "15/03/2024" gives "20240315".
                string sDate = issue_DateFrom.Substring(6, 4) + issue_DateFrom.Substring(3, 2) + issue_DateFrom.Substring(0, 2);
                fncLoadData(sDate);
            }
        }
        /// <summary>
        /// Leaves the page for ~/Default.aspx without saving.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            Response.Redirect("~/Default.aspx");
        }
        protected void btnClose2_Click(object sender, EventArgs e)
        {
            Response.Redirect("~/Default.aspx");
        }
        /// <summary>
        /// Validates the range on the second tab and rebuilds TBLPROGRESS for it. Both dates must
        /// be present and exactly dd/MM/yyyy, and the end must not be before the start. Any error
        /// is written to the log file and shown as MSG001.
        /// </summary>
        protected void btnSave2_Click(object sender, EventArgs e)
        {
            try
            {
                DateTime dtFrom = DateTime.Now;
                DateTime dtTo = DateTime.Now;
                bool bolCheck = true;
                // The else-if chain stops at the first failure, so the end date is parsed only
                // when the start date parsed.
                if (txtFromDate.Text.Trim() == "" || txtToDate.Text.Trim() == "")
                {
                    bolCheck = false;
                }
                else if (!DateTime.TryParseExact(txtFromDate.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out dtFrom))
                {
                    bolCheck = false;
                }
                else if (!DateTime.TryParseExact(txtToDate.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out dtTo))
                {
                    bolCheck = false;
                }
                if (!bolCheck)
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"),CITAD.Common.MessageBoxType.Error);
                    return;
                }
                // An equal start and end are allowed and rebuild a single day.
                if (dtTo < dtFrom)
                {
                    MessageBox1.Show("Nhập đến ngày phải lớn hơn hoặc bằng từ ngày",CITAD.Common.MessageBoxType.Error);
                    return;
                }
                // For example, 01/03/2024 to 15/03/2024 is passed as "20240301" and "20240315".
                fcnUpdateProgressAuto(dtFrom.ToString("yyyyMMdd"), dtTo.ToString("yyyyMMdd"));
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("NhapLuyKe.NhapLuyKe.btnSave2_Click", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }
        /// <summary>
        /// Sums the compare tables per TRX_DATE within the range for this institution and writes
        /// each date's totals into TBLPROGRESS, first from tblHV_COMPARE as service "HF", then from
        /// tblLV_COMPARE as service "LF". Each date row is inserted when missing and updated when
        /// present, in its own transaction. Dates with no matching transactions produce no result
        /// row, so their stored TBLPROGRESS rows are left as they are. For example, if only 02/03
        /// has matches in a 01/03 to 03/03 range, only the 20240302 rows are written. Rows
        /// committed before an error stay committed.
        /// </summary>
        private void fcnUpdateProgressAuto(string i_strFromDate, string i_strToDate)
        {
            try
            {
                clsDAL objDAL = new clsDAL();
                // Application["gstrCI_ID"] is the id matched against both O_CI_ID and R_CI_ID. A
                // non-numeric value makes Convert.ToInt64 throw before any query runs.
                long lngCI_ID = Convert.ToInt64(Application["gstrCI_ID"]);
                // Outside Oracle, AMOUNT is cast to DECIMAL(22) before summing, and on Oracle it
                // is summed as stored.
                string strAmount = "SUM(CAST(AMOUNT AS DECIMAL(22)))";
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    strAmount = "SUM(AMOUNT)";
                }
                string qry = "";
                // Placeholders are {0} the table and column infix, {1} and {2} the yyyyMMdd
                // bounds, {3} the institution id, {4} the sum expression, and {5} and {6} the two
                // TRX_TYPE lists. Each inner select fills one of four totals and zeros the other
                // three. The outer GROUP BY then adds them into a single row per TRX_DATE. Rows
                // matched on O_CI_ID feed the O_ totals and rows matched on R_CI_ID feed the R_
                // totals. List {5} gives the O_ credit and R_ debit totals, and list {6} gives the
                // O_ debit and R_ credit totals. Only rows whose RESPONSE_CODE is one character
                // followed by "000" are counted.
                string strSQL = @"
            SELECT
                TRX_DATE, SUM(O_{0}_CR_TOTAL) AS O_{0}_CR_TOTAL ,SUM(O_{0}_DR_TOTAL) AS O_{0}_DR_TOTAL, SUM(R_{0}_CR_TOTAL) AS R_{0}_CR_TOTAL, SUM(R_{0}_DR_TOTAL) AS R_{0}_DR_TOTAL 
            FROM
            (
         	        SELECT 
		                {4} AS O_{0}_CR_TOTAL ,0 as O_{0}_DR_TOTAL, 0 AS R_{0}_CR_TOTAL, 0 as R_{0}_DR_TOTAL, TRX_DATE
		                FROM tbl{0}_COMPARE 
		                WHERE 
		                TRX_DATE BETWEEN {1} AND {2}
		                AND RESPONSE_CODE LIKE '_000'
		                AND TRX_TYPE IN ({5})
		                AND O_CI_ID = {3}
	                GROUP BY TRX_DATE
	                UNION
	                SELECT  
		                0 AS O_{0}_CR_TOTAL ,{4} AS O_{0}_DR_TOTAL  ,0 AS R_{0}_CR_TOTAL, 0 as R_{0}_DR_TOTAL, TRX_DATE
	                FROM 
		                tbl{0}_COMPARE 
	                WHERE 
		                TRX_DATE BETWEEN {1} AND {2}
		                AND RESPONSE_CODE LIKE '_000'
		                AND TRX_TYPE IN ({6})
		                AND O_CI_ID = {3}
	                GROUP BY TRX_DATE
	                UNION
	                SELECT
		                0 AS O_{0}_CR_TOTAL ,0 as O_{0}_DR_TOTAL, {4} AS R_{0}_CR_TOTAL, 0 as R_{0}_DR_TOTAL, TRX_DATE
	                FROM 
		                tbl{0}_COMPARE 
	                WHERE 
		                TRX_DATE BETWEEN {1} AND {2}
		                AND RESPONSE_CODE LIKE '_000'
		                AND TRX_TYPE IN ({6})
		                AND R_CI_ID = {3}
	                GROUP BY TRX_DATE
	                UNION
	                SELECT
		                0 AS O_{0}_CR_TOTAL ,0 as O_{0}_DR_TOTAL,0 AS R_{0}_CR_TOTAL, {4} AS R_{0}_DR_TOTAL, TRX_DATE
	                FROM
		                tbl{0}_COMPARE 
	                WHERE
		                TRX_DATE BETWEEN {1} AND {2}
		                AND RESPONSE_CODE LIKE '_000'
		                AND TRX_TYPE IN ({5})
		                AND R_CI_ID = {3}
	                GROUP BY TRX_DATE
            ) C
            GROUP BY TRX_DATE
            ";
                TBLPROGRESSModule objTBLPROGRESSModule = new TBLPROGRESSModule();
                TBLPROGRESS objTBLPROGRESS = new TBLPROGRESS();
                //Hal & VPC
                qry = string.Format(strSQL, "HV", i_strFromDate, i_strToDate, lngCI_ID.ToString(), strAmount, "'201001','302007'", "'205001','302009'");
                // With infix "HV" the query reads tblHV_COMPARE and returns columns such as
                // O_HV_CR_TOTAL, which the loop below reads by name.
                System.Data.DataSet dsTemp = objDAL.fcnExecQuery(qry);
                foreach (System.Data.DataRow atemp in dsTemp.Tables[0].Rows)
                {
                    // TRX_DATE, as returned, becomes the TODATE part of the key, so it must be in
                    // the same yyyyMMdd form that the rest of the page uses.
                    TBLPROGRESS.DomainObjectID objID = new TBLPROGRESS.DomainObjectID(atemp["TRX_DATE"].ToString(), "HF");
                    objTBLPROGRESS = objTBLPROGRESSModule.GetById(objID);
                    // GetById decides between insert and update, so running the same range again
                    // overwrites the rows instead of duplicating them.
                    if (objTBLPROGRESS == null)
                    {
                        objTBLPROGRESSModule.BeginTransaction();
                        objTBLPROGRESS = new TBLPROGRESS(objID);
                        // R_ totals go to the IN columns and O_ totals go to the OUT columns, the
                        // same mapping in both branches and in the LF pass below.
                        objTBLPROGRESS.CR_IN = atemp["R_HV_CR_TOTAL"].ToString();
                        objTBLPROGRESS.CR_OUT = atemp["O_HV_CR_TOTAL"].ToString();
                        objTBLPROGRESS.DR_IN = atemp["R_HV_DR_TOTAL"].ToString();
                        objTBLPROGRESS.DR_OUT = atemp["O_HV_DR_TOTAL"].ToString();
                        objTBLPROGRESSModule.Save(objTBLPROGRESS);
                        objTBLPROGRESSModule.Commit();
                    }
                    else
                    {
                        objTBLPROGRESSModule.BeginTransaction();
                        objTBLPROGRESS.CR_IN = atemp["R_HV_CR_TOTAL"].ToString();
                        objTBLPROGRESS.CR_OUT = atemp["O_HV_CR_TOTAL"].ToString();
                        objTBLPROGRESS.DR_IN = atemp["R_HV_DR_TOTAL"].ToString();
                        objTBLPROGRESS.DR_OUT = atemp["O_HV_DR_TOTAL"].ToString();
                        objTBLPROGRESSModule.Update(objTBLPROGRESS);
                        objTBLPROGRESSModule.Commit();
                    }
                }
                //LIMITS & MONEY CARD
                qry = string.Format(strSQL, "LV", i_strFromDate, i_strToDate, lngCI_ID.ToString(), strAmount, "'101001'", "'105001'");
                // The same template with infix "LV" reads tblLV_COMPARE and stores its results
                // under service "LF".
                dsTemp = objDAL.fcnExecQuery(qry);
                foreach (System.Data.DataRow atemp in dsTemp.Tables[0].Rows)
                {
                    TBLPROGRESS.DomainObjectID objID = new TBLPROGRESS.DomainObjectID(atemp["TRX_DATE"].ToString(), "LF");
                    objTBLPROGRESS = objTBLPROGRESSModule.GetById(objID);
                    if (objTBLPROGRESS == null)
                    {
                        objTBLPROGRESSModule.BeginTransaction();
                        objTBLPROGRESS = new TBLPROGRESS(objID);
                        objTBLPROGRESS.CR_IN = atemp["R_LV_CR_TOTAL"].ToString();
                        objTBLPROGRESS.CR_OUT = atemp["O_LV_CR_TOTAL"].ToString();
                        objTBLPROGRESS.DR_IN = atemp["R_LV_DR_TOTAL"].ToString();
                        objTBLPROGRESS.DR_OUT = atemp["O_LV_DR_TOTAL"].ToString();
                        objTBLPROGRESSModule.Save(objTBLPROGRESS);
                        objTBLPROGRESSModule.Commit();
                    }
                    else
                    {
                        objTBLPROGRESSModule.BeginTransaction();
                        objTBLPROGRESS.CR_IN = atemp["R_LV_CR_TOTAL"].ToString();
                        objTBLPROGRESS.CR_OUT = atemp["O_LV_CR_TOTAL"].ToString();
                        objTBLPROGRESS.DR_IN = atemp["R_LV_DR_TOTAL"].ToString();
                        objTBLPROGRESS.DR_OUT = atemp["O_LV_DR_TOTAL"].ToString();
                        objTBLPROGRESSModule.Update(objTBLPROGRESS);
                        objTBLPROGRESSModule.Commit();
                    }
                }
                // One success message is shown after both passes finish.
                MessageBox1.Show("MORG144: " + clsCommon.fcnGetMessage("MORG144"),CITAD.Common.MessageBoxType.Info);
            }
            catch (Exception ex)
            {
                // The message is logged here, and the exception is rethrown so that btnSave2_Click
                // can report MSG001.
                clsCommon.fcnWriteLogFile("NhapLuyKe.NhapLuyKe.fcnUpdateProgressAuto", ex.Message);
                throw (ex);
            }
        }
        #endregion
    }
}
