/*
 * Code-behind for a page that shows gateway transaction data from TBLTRANSACTIONMSG_GTW for one
 * trade date, split into outgoing and incoming tabs. Selecting a row in an incoming or outgoing
 * file grid passes its file name into a transaction query, which fills a second grid. The incoming
 * query restores its header filters from Session keys ending in "_IS", turns them into WHERE
 * clauses, binds the grid, then replaces type and status codes with Vietnamese or English names
 * chosen by Session["gstrLanguage"]. Other helpers label the distinct CHECK_CODE values, convert
 * between dd/MM/yyyy and yyyyMMdd dates, and total counts and amounts per status group for the CI
 * whose id is in Application["gstrCI_ID"].
 */
using System;
using System.Collections;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Data.SqlClient;

using CITAD.MaHoa;
using BRIVANEX.PREFIX;
using CITAD.Common;

namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmCIGateWayProc : System.Web.UI.Page
    {
        int m_intRowIndexOutgoingFile;
        int m_intRowIndexOutgoingTrans;
        int m_intRowIndexIncomingFile;
        int m_intRowIndexImcomingTrans;

        ArrayList _ArrayListTRX_DATE;
        ArrayList _ArrayListO_CI_CODE;
        ArrayList _ArrayListRELATION_NO;
        CITADSession m_objCITADSession;

        /// <summary>
        /// Protected fields are matched by ID to the server controls in the page markup, so
        /// renaming one needs the same change in the markup.
        /// </summary>
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Menu Menu1;
        protected Label lblDate;
        protected TextBox txtDate;
        protected ImageButton imgCalendar;
        protected AjaxControlToolkit.MaskedEditValidator MaskedEditValidator1;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected AjaxControlToolkit.TabContainer TabContainer1;
        protected AjaxControlToolkit.TabPanel tpgOutgoingProcess;
        protected Panel rgbOutgoingFile;
        protected RadioButton rdbOutgoingFiles;
        protected RadioButton rdbOutgoingFilesResult;
        protected Label Label7;
        protected Label lblTotalSucc_Trx;
        protected Label Label5;
        protected Label lblTotalErr_Trx;
        protected Label Label1;
        protected Label lblTotalOutFile;
        /// <summary>
        /// Its selected row's lblFILE_NAME label supplies the file name that subQuery passes on to
        /// the outgoing transaction query.
        /// </summary>
        protected GridView dgvOutgoingFile;
        protected Panel rgbOutgoingTrx;
        protected GridView dgvOutgoingTransaction;
        protected AjaxControlToolkit.TabPanel tpgIncomingProcess;
        protected Panel rgbIncomingFile;
        protected RadioButton rdbIncomingTrx;
        protected RadioButton rdbCompareTrx;
        protected Label Label2;
        protected Label lblTotalInFile;
        /// <summary>
        /// Its selected row supplies the file name for subQueryIN, and its PageIndex is reused as
        /// the page index of the incoming transaction grid.
        /// </summary>
        protected GridView dgvIncomingFileResult;
        protected Panel rgbIncomingTrx;
        /// <summary>
        /// Cells 2 to 7 of the header row hold the filter controls cboInTrxType, txtSerianNo,
        /// txtInRelationNo, txtOCICode, txtInAMT and cboInTrxStatus, which subQueryTransIN reads
        /// and refills by those cell positions.
        /// </summary>
        protected GridView dgvIncomingTransaction;
        protected AjaxControlToolkit.TabPanel tpgOutgoingProcessByDB;
        protected RadioButton rdbGTCDiBangDB;
        protected RadioButton rdbGTTDiBangDB;
        protected RadioButton rdbTCDiBangDB;
        protected Label Label3;
        protected Label lblTotalOutTrx;
        protected GridView grvOutgoingProcessByDB;
        protected AjaxControlToolkit.TabPanel tpgIncomingProcessByDB;
        protected RadioButton rdbGDChuyentien;
        protected RadioButton rdbDLDoiChieuDi;
        protected RadioButton rdbDLDoiChieuDen;
        protected RadioButton rdbGTCDenBangDB;
        protected RadioButton rdbGTTDenBangDB;
        protected RadioButton rdbTCDenBangDB;
        protected Label Label4;
        protected Label lblTotalInTrx;
        protected GridView grvIncomingProcessByDB;
        protected AjaxControlToolkit.TabPanel tpgOutgoingFileResult;
        protected Panel Panel1;
        protected GridView grvOutgoingFileResult;
        protected Panel Panel2;
        protected GridView grvTrans_OutgoingFileResult;
        protected CITAD.Controls.MessageBox MessageBox1;

        /// <summary>
        /// Fills the given dropdown with every distinct CHECK_CODE found in TBLTRANSACTIONMSG_GTW,
        /// so only statuses that occur in the table are offered, each with a Vietnamese and an
        /// English description.
        /// </summary>
        private void subLoadTrxStatus(DropDownList i_ddlTrxStatus)
        {

            CIGATEWAY.clsDataAccess objDataAccess = new CIGATEWAY.clsDataAccess();
            string strSQL = "SELECT DISTINCT CHECK_CODE FROM TBLTRANSACTIONMSG_GTW ";
            DataSet dstStatus = new DataSet();
            dstStatus = objDataAccess.ExecuteDataSet(strSQL);
            DataTable dtbTrxStatus = new DataTable();
            dtbTrxStatus.Columns.Add("CHECK_CODE");
            dtbTrxStatus.Columns.Add("DESCRIPTION");
            dtbTrxStatus.Columns.Add("DESCRIPTION_E");
            DataRow drTrxStatus;
            // A code outside "00" to "04" still gets a row, but with empty descriptions, because
            // the switch has no default case.
            foreach (DataRow dr in dstStatus.Tables[0].Rows)
            {
                drTrxStatus = dtbTrxStatus.NewRow();
                drTrxStatus["CHECK_CODE"] = dr["CHECK_CODE"].ToString();
                switch (dr["CHECK_CODE"].ToString())
                {
                    case "00":
                        drTrxStatus["DESCRIPTION"] = "Chờ xử lý";
                        drTrxStatus["DESCRIPTION_E"] = "Waiting for process";
                        break;
                    case "01":

                        drTrxStatus["DESCRIPTION"] = "Kiểm tra giao dịch lỗi";
                        drTrxStatus["DESCRIPTION_E"] = "Testing error transaction";
                        break;
                    case "02":
                        drTrxStatus["DESCRIPTION"] = "Giao dịch đã được kiểm tra hợp lệ";
                        drTrxStatus["DESCRIPTION_E"] = "Passed valid transaction";
                        break;
                    case "03":
                        drTrxStatus["DESCRIPTION"] = "Xử lý thành công";
                        drTrxStatus["DESCRIPTION_E"] = "Processing successful";
                        break;
                    case "04":
                        drTrxStatus["DESCRIPTION"] = "Xử lý không thành công";
                        drTrxStatus["DESCRIPTION_E"] = "Processing unsuccessful";
                        break;
                }
                dtbTrxStatus.Rows.Add(drTrxStatus);
            }
            i_ddlTrxStatus.DataSource = dtbTrxStatus;
            // Session["gstrLanguage"] must be set or ToString throws; any value other than "vi-VN"
            // selects the English text.
            if (Session["gstrLanguage"].ToString() == "vi-VN")
            {
                i_ddlTrxStatus.DataTextField = "DESCRIPTION";
            }
            else
            {
                i_ddlTrxStatus.DataTextField = "DESCRIPTION_E";
            }
            i_ddlTrxStatus.DataValueField = "CHECK_CODE";
            i_ddlTrxStatus.DataBind();
            // The blank item inserted at index 0 with value "" is the default, so an untouched
            // dropdown means no status chosen.
            i_ddlTrxStatus.Items.Insert(0, new ListItem("", ""));
            i_ddlTrxStatus.SelectedIndex = 0;
        }
        /// <summary>
        /// Converts "dd/MM/yyyy" to "yyyyMMdd" by fixed positions: characters 0-1 are the day, 3-4
        /// the month and 6-9 the year; the separator characters are never checked.
        /// </summary>
        private string DateToString(string _InputStringDate)
        {
            // The empty check runs before trimming, so a string of spaces is trimmed to "" and
            // then throws in Substring; any trimmed input shorter than 10 characters also throws.
            if (_InputStringDate.Length == 0)//Empty
                return "";
            _InputStringDate = _InputStringDate.Trim();
            string _strRst;
            string _Dd = _InputStringDate.Substring(0, 2);
            string _Mm = _InputStringDate.Substring(3, 2);
            string _Yyyy = _InputStringDate.Substring(6, 4);
            _strRst = _Yyyy + _Mm + _Dd;
            return _strRst;
        }
        /// <summary>
        /// Reverse of DateToString: reads year from characters 0-3, month from 4-5 and day from
        /// 6-7, and returns "dd/MM/yyyy"; trimmed input shorter than 8 characters throws.
        /// </summary>
        private string StringToDate(string _InputStringDate)
        {
            if (_InputStringDate.Length == 0)//Empty
                return "";
            _InputStringDate = _InputStringDate.Trim();
            string _strRst;
            string _Yyyy = _InputStringDate.Substring(0, 4);
            string _Mm = _InputStringDate.Substring(4, 2);
            string _Dd = _InputStringDate.Substring(6, 2);
            _strRst = _Dd + "/" + _Mm + "/" + _Yyyy;
            return _strRst;
        }

        /// <summary>
        /// Lay tong so giao dich cua tung loai
        /// </summary>
        private double subRptTrxCount(string i_strDate, string i_strTrxType, string i_strService)
        {
            #region ABC
            // Loads the CI record whose id is stored in Application["gstrCI_ID"]; its CI_CODE
            // decides which side of each transaction belongs to this CI, and a non-numeric id
            // makes long.Parse throw.
            CITAD.Data.TBLCI_LISTModule objmodule = new CITAD.Data.TBLCI_LISTModule();
            CITAD.Core.Domain.TBLCI_LIST objTBLCI_LIST = new CITAD.Core.Domain.TBLCI_LIST();

            string strCI_ID = Application["gstrCI_ID"].ToString();
            objTBLCI_LIST = objmodule.GetById(long.Parse(strCI_ID));
            #endregion

            // Counts transactions joined to TBLSERVICE_LIST for the date and service codes;
            // i_strService is placed inside IN (...) unchanged, so the caller must pass a ready
            // SQL list such as quoted codes separated by commas.
            string strSQL = "";
            strSQL += " SELECT COUNT(*) ";
            strSQL += " FROM TBLTRANSACTIONMSG_GTW  trans ";
            strSQL += " JOIN TBLSERVICE_LIST service ON trans.TRX_TYPE = service.TRX_TYPE  ";
            strSQL += " WHERE TRX_DATE = '" + fcnSqlEscape(i_strDate) + "' ";
            strSQL += " AND service.SERV_CODE IN (" + i_strService + ") ";
            // STT1 counts outgoing rows of this CI with response 3000, 4000, 5000 or 6000; STT2
            // counts its outgoing rows with any other response or NULL; STT3 counts rows this CI
            // receives, whatever the response. Any other type adds no filter, so both directions
            // are counted.
            switch (i_strTrxType)
            {
                case "STT1":
                    strSQL += " AND trans.O_CI_CODE = '" + objTBLCI_LIST.CI_CODE + "' ";
                    strSQL += " AND trans.RESPONSE_CODE IN ('3000','4000','5000','6000') ";
                    break;
                case "STT2":
                    strSQL += " AND trans.O_CI_CODE = '" + objTBLCI_LIST.CI_CODE + "' ";
                    // The empty string sits in the NOT IN list, so a row whose RESPONSE_CODE is ''
                    // falls into neither STT1 nor STT2, while a NULL code is brought back in by
                    // the OR.
                    strSQL += " AND (NOT RESPONSE_CODE IN ('3000','4000','5000','6000','') OR RESPONSE_CODE IS NULL)";
                    break;
                case "STT3":
                    strSQL += " AND trans.R_CI_CODE = '" + objTBLCI_LIST.CI_CODE + "' ";
                    break;
            }

            CIGATEWAY.clsDataAccess objDataAccess = new CIGATEWAY.clsDataAccess();
            DataSet dts = new DataSet();

            // On a query error the MORG162 message is shown, the error is logged and 0 is
            // returned, so the caller sees the same result as for no matching rows.
            try
            {
                dts = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception objException)
            {
                MessageBox1.Show("MORG162: " + CITAD.Common.clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                CITAD.Common.clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subRptTxCount", objException.Message);
                return 0;
            }
            if (dts != null)
            {
                // COUNT(*) always yields one row, so Rows[0] exists; the DBNull check still guards
                // the conversion.
                if (!Convert.IsDBNull(dts.Tables[0].Rows[0][0]))
                {

                    return Convert.ToDouble(dts.Tables[0].Rows[0][0].ToString());
                }
                else
                {
                    return 0;
                }
            }
            else
            {
                return 0;
            }
        }
        /// <summary>
        /// Lay tong tien tung loai giao dich
        /// </summary>
        private double subRptTrxAmount(string i_strDate, string i_strTrxType, string i_strService)
        {
            #region ABC
            // Same CI lookup as in subRptTrxCount; Application["gstrCI_ID"] must hold a numeric
            // id.
            CITAD.Data.TBLCI_LISTModule objmodule = new CITAD.Data.TBLCI_LISTModule();
            CITAD.Core.Domain.TBLCI_LIST objTBLCI_LIST = new CITAD.Core.Domain.TBLCI_LIST();

            string strCI_ID = Application["gstrCI_ID"].ToString();
            objTBLCI_LIST = objmodule.GetById(long.Parse(strCI_ID));
            #endregion

            string strSQL = "";
            // Selects each matching AMOUNT and adds them up in C# rather than in SQL; the WHERE
            // clause and the STT1, STT2 and STT3 cases match subRptTrxCount, so a count and an
            // amount for the same arguments cover the same rows.
            strSQL += " SELECT AMOUNT ";
            strSQL += " FROM TBLTRANSACTIONMSG_GTW  trans ";
            strSQL += " JOIN TBLSERVICE_LIST service ON trans.TRX_TYPE = service.TRX_TYPE  ";
            strSQL += " WHERE TRX_DATE = '" + fcnSqlEscape(i_strDate) + "' ";
            strSQL += " AND service.SERV_CODE IN (" + i_strService + ") ";

            switch (i_strTrxType)
            {
                case "STT1":
                    strSQL += " AND trans.O_CI_CODE = '" + objTBLCI_LIST.CI_CODE + "' ";
                    strSQL += " AND trans.RESPONSE_CODE IN ('3000','4000','5000','6000') ";
                    break;
                case "STT2":
                    strSQL += " AND trans.O_CI_CODE = '" + objTBLCI_LIST.CI_CODE + "' ";
                    strSQL += " AND (NOT RESPONSE_CODE IN ('3000','4000','5000','6000','') OR RESPONSE_CODE IS NULL)";
                    break;
                case "STT3":
                    strSQL += " AND trans.R_CI_CODE = '" + objTBLCI_LIST.CI_CODE + "' ";
                    break;
            }

            double dblAmount = 0;
            CIGATEWAY.clsDataAccess objDataAccess = new CIGATEWAY.clsDataAccess();
            DataSet dts = new DataSet();
            try
            {
                dts = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                MessageBox1.Show("MORG162: " + CITAD.Common.clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                CITAD.Common.clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subRptTrxAmount", ex.Message);
                return 0;
            }
            // A query that returns no rows gives 0 straight away.
            if (dts != null && dts.Tables[0].Rows.Count == 0)
                return 0;
            // Rows with a NULL AMOUNT are skipped, so amounts 100, NULL and 250 add up to 350.
            for (int i = 0; i < dts.Tables[0].Rows.Count; i++)
            {
                if (!Convert.IsDBNull(dts.Tables[0].Rows[i]["AMOUNT"]))
                    dblAmount += Convert.ToDouble(dts.Tables[0].Rows[i]["AMOUNT"]);
            }
            return dblAmount;
        }

        /// <summary>
        /// Shows the transactions of the file selected in dgvIncomingFileResult, and does nothing
        /// while that grid is empty.
        /// </summary>
        private void subQueryIN()
        {
            string strFileName = "";
            if (dgvIncomingFileResult.Rows.Count > 0)
            {
                // The empty string is stored before the file name is read, so
                // Session["m_CheckedFileName"] is always "" after this call.
                Session["m_CheckedFileName"] = strFileName;

                // A row must be selected, since SelectedRow is dereferenced directly; cell 2 has
                // to contain the Label lblFILE_NAME.
                strFileName = ((Label)dgvIncomingFileResult.SelectedRow.Cells[2].FindControl("lblFILE_NAME")).Text;
                subQueryTransIN(strFileName, "", dgvIncomingFileResult.PageIndex);
            }
        }
        /// <summary>
        /// Hien thi tab giao dich cua incoming
        /// </summary>
        private void subQueryTransIN(string i_strFileName, string i_strWhereForm, int i_iPageIndex)
        {
            // Fills dgvIncomingTransaction with the transactions of one file for the date in
            // txtDate, applies the header filters and shows type and status names in the session
            // language.
            CIGATEWAY.clsDataAccess objDataAccess = new CIGATEWAY.clsDataAccess();
            // The base query matches on the file name and on the date in txtDate after it passes
            // through clsCommon.subDateToString, and joins the service list to get NAME_E and
            // NAME_V.
            string strSQL = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, LinePosition," +
                             " O_CI_CODE, CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE  " +
                             " FROM TBLSERVICE_LIST  service " +
                             " JOIN TBLTRANSACTIONMSG_GTW  trans " +
                             " ON service.TRX_TYPE = trans.TRX_TYPE " +
                             " WHERE trans.FILE_NAME = '" + fcnSqlEscape(i_strFileName) + "' " +
                             " AND TRX_DATE = '" +
                             fcnSqlEscape(clsCommon.subDateToString(txtDate.Text.Trim())) + "' "
                            ;
            // The passed-in filter text is discarded; the clauses are always rebuilt from the
            // grid's header controls.
            i_strWhereForm = "";
            #region Xu li cho phan loc lay du lieu
            // The header filters exist only when the grid already has rows. Their values are first
            // restored from the "_IS" Session keys, so stored values take priority over what was
            // just posted.
            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                // The stored value is cast straight to int, so the "_IS" dropdown keys must hold
                // selected indexes, not values.
                if (Session["cboInTrxType_IS"] != null)
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedIndex = (int)Session["cboInTrxType_IS"];
                }
                else
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedIndex = 0;
                }

                if (Session["txtSerianNo_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["txtSerianNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = "";
                }
                if (Session["txtInRelationNo_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text = Session["txtInRelationNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text = "";
                }
                if (Session["txtOCICode_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["txtOCICode_IS"].ToString();
                }
                else
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = "";
                }
                if (Session["txtInAMT_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text = Session["txtInAMT_IS"].ToString();
                }
                else
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text = "";
                }
                if (Session["cboInTrxStatus_IS"] != null)
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex = (int)Session["cboInTrxStatus_IS"];
                }
                else
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex = 0;
                }

                string strInTrxType;
                string strInSerialNO;
                string strInRelationNo;
                string strInOCICode;
                string strInAMT;
                string strInTrxStatus;
                strInTrxType = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedValue;
                strInSerialNO = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                strInRelationNo = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                strInOCICode = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                strInAMT = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
                strInTrxStatus = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).Text;

                // An empty value or "All" means the transaction type is not filtered.
                if (strInTrxType != "" && strInTrxType != "All")
                {
                    i_strWhereForm = i_strWhereForm + " AND trans.TRX_TYPE='" + fcnSqlEscape(strInTrxType) + "' ";
                }
                if (strInSerialNO != "")
                {
                    // Text filters are matched as substrings with LIKE '%...%'; a value containing
                    // an apostrophe becomes " AND 1<>1 ", which matches no row, so the grid shows
                    // only the blank placeholder row.
                    if (strInSerialNO.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND SERIAL_NO LIKE '%" + strInSerialNO + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }
                if (strInRelationNo != "")
                {
                    if (strInRelationNo.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + strInRelationNo + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }
                if (strInOCICode != "")
                {
                    if (strInOCICode.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND O_CI_CODE LIKE '%" + strInOCICode + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }

                if (strInAMT != "")
                {
                    // Only digits pass ^\d*$. AMOUNT is matched as text, so "50" also matches 150,
                    // 500 or 2050; any other character empties the result through 1<>1.
                    Regex rdNumber = new Regex("^\\d*$");
                    if (rdNumber.IsMatch(strInAMT))
                    {
                        i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + strInAMT + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }

                // For a DropDownList, Text returns the selected value, so this compares the status
                // code; "All" is the value of the item inserted further down.
                if (strInTrxStatus != "" && strInTrxStatus != "All")
                {
                    i_strWhereForm = i_strWhereForm + " AND CHECK_CODE = '" + fcnSqlEscape(strInTrxStatus) + "' ";
                }
            }
            #endregion
            // The combined query is trimmed and ordered by LinePosition, so rows follow their
            // order of lines in the file.
            strSQL = strSQL + i_strWhereForm;
            strSQL = strSQL.Trim();
            strSQL = strSQL + " ORDER BY LinePosition ";
            DataSet dstTransaction = new DataSet();
            // On a query error the FLmsg5 message is shown (the same key for vi-VN and en-US;
            // other languages get no message), the error is logged and the exception is thrown
            // again.
            try
            {
                dstTransaction = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception objException)
            {
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                CITAD.Common.clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subQueryTransIn", objException.Message);
                throw objException;
            }

            // An empty result gets one blank row so the grid still has rows and a header. The
            // filter code above and below runs only when Rows.Count > 0, so without this row a
            // filter that matches nothing could not be changed back.
            if (dstTransaction.Tables[0].Rows.Count == 0)
            { dstTransaction.Tables[0].Rows.Add(dstTransaction.Tables[0].NewRow()); }

            for (int i = 0; i < dstTransaction.Tables[0].Rows.Count; i++)
            {
                // A NULL AMOUNT becomes "0" only when RELATION_NO is present, so the blank
                // placeholder row stays empty; every non-null amount is reformatted by
                // clsCommon.fcnFormatAmountGTW.
                if (Convert.IsDBNull(dstTransaction.Tables[0].Rows[i]["AMOUNT"]))
                {
                    if (!Convert.IsDBNull(dstTransaction.Tables[0].Rows[i]["RELATION_NO"]))
                    {
                        dstTransaction.Tables[0].Rows[i]["AMOUNT"] = "0";
                    }
                }
                else
                {
                    dstTransaction.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFormatAmountGTW(dstTransaction.Tables[0].Rows[i]["AMOUNT"].ToString());
                }
            }
            // The page index is set before DataBind so the requested page is the one rendered.
            dgvIncomingTransaction.DataSource = dstTransaction.Tables[0];
            dgvIncomingTransaction.PageIndex = i_iPageIndex;
            dgvIncomingTransaction.DataBind();
            DataTable dtbRoute = new DataTable();
            // The service table supplies the TRX_TYPE, NAME_V and NAME_E columns, and the "03"
            // parameters supply Status_code, Desc_VN and Desc_EN, for relabelling the rows below.
            dtbRoute = subGetService();
            DataSet dstParam = new DataSet();
            dstParam = subGetParams("03");

            //Update all
            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                Label LblTrxType = new Label();
                Label LblCheckCode = new Label();
                // Each row's type and status labels are compared as text with the lookup codes and
                // replaced by the matching name; with a language other than "vi-VN" or "en-US" the
                // raw codes stay.
                foreach (GridViewRow gvrItem in dgvIncomingTransaction.Rows)
                {
                    LblTrxType = (Label)gvrItem.Cells[2].FindControl("lblTRX_TYPE");
                    LblCheckCode = (Label)gvrItem.Cells[7].FindControl("lblCHECK_CODE");
                    for (int j = 0; j < dtbRoute.Rows.Count; j++)
                    {
                        if (LblTrxType.Text == dtbRoute.Rows[j]["TRX_TYPE"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                LblTrxType.Text = dtbRoute.Rows[j]["NAME_V"].ToString();
                            }
                            else if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                LblTrxType.Text = dtbRoute.Rows[j]["NAME_E"].ToString();
                            }
                        }
                    }
                    for (int j = 0; j < dstParam.Tables[0].Rows.Count; j++)
                    {
                        if (LblCheckCode.Text == dstParam.Tables[0].Rows[j]["Status_code"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                LblCheckCode.Text = dstParam.Tables[0].Rows[j]["Desc_VN"].ToString();
                            }
                            else if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                LblCheckCode.Text = dstParam.Tables[0].Rows[j]["Desc_EN"].ToString();
                            }

                        }
                    }
                }
            }

            // DataBind rebuilds the header row, so its dropdowns must be filled again and the
            // stored filter values put back after every bind.
            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                DropDownList ddlTrxType = new DropDownList();
                DropDownList ddlTrxStatus = new DropDownList();
                ddlTrxType = (DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType");
                ddlTrxStatus = (DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus");
                if (ddlTrxType != null)
                {
                    subLoadTrxType(ddlTrxType);
                }
                if (ddlTrxStatus != null)
                {
                    // The status list comes from subGetParams("03", "", "'05'"), with Status_code
                    // as value and the description column chosen by language; if the language is
                    // neither "vi-VN" nor "en-US", no text field is set.
                    ddlTrxStatus.DataSource = subGetParams("03", "", "'05'").Tables[0];
                    ddlTrxStatus.DataValueField = "Status_code";
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        ddlTrxStatus.DataTextField = "Desc_VN";
                    }
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        ddlTrxStatus.DataTextField = "Desc_EN";
                    }
                    ddlTrxStatus.DataBind();
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        // The item at index 0 has value "All" in both languages, which the status
                        // filter treats as no filter.
                        ddlTrxStatus.Items.Insert(0, new ListItem("Tất cả", "All"));
                    }
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        ddlTrxStatus.Items.Insert(0, new ListItem("All", "All"));
                    }
                    ddlTrxStatus.SelectedIndex = 0;
                }
                // Xu li cho viec load du lieu
                if (Session["cboInTrxType_IS"] != null)
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedIndex = (int)Session["cboInTrxType_IS"];
                }
                else
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedIndex = 0;
                }

                if (Session["txtSerianNo_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["txtSerianNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = "";
                }
                if (Session["txtInRelationNo_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text = Session["txtInRelationNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text = "";
                }
                if (Session["txtOCICode_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["txtOCICode_IS"].ToString();
                }
                else
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = "";
                }
                if (Session["txtInAMT_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text = Session["txtInAMT_IS"].ToString();
                }
                else
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text = "";
                }
                if (Session["cboInTrxStatus_IS"] != null)
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex = (int)Session["cboInTrxStatus_IS"];
                }
                else
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex = 0;
                }
            }

        }
        /// <summary>
        /// Shows the transactions of the file selected in dgvOutgoingFile, always from page 0;
        /// nothing is queried when the grid is empty or the file name label is empty.
        /// </summary>
        private void subQuery()
        {
            string strFileName = "";
            if (dgvOutgoingFile.Rows.Count > 0)
            {
                // As in subQueryIN, a row must be selected and cell 2 must contain the Label
                // lblFILE_NAME.
                strFileName = ((Label)dgvOutgoingFile.SelectedRow.Cells[2].FindControl("lblFILE_NAME")).Text;
                if (strFileName.Length > 0)
                    subQueryTrans(strFileName, "", 0);
            }
        }

        /// <summary>
        /// Returns a table of the distinct CHECK_CODE values in TBLTRANSACTIONMSG_GTW with
        /// Vietnamese and English descriptions; unlike subLoadTrxStatus it binds nothing and adds
        /// no blank item.
        /// </summary>
        private DataTable subGetTransStatus()
        {
            CIGATEWAY.clsDataAccess objDataAccess = new CIGATEWAY.clsDataAccess();
            string strSQL = "SELECT DISTINCT CHECK_CODE FROM TBLTRANSACTIONMSG_GTW ";
            DataSet dstStatus = new DataSet();
            dstStatus = objDataAccess.ExecuteDataSet(strSQL);
            DataTable dtbTrxStatus = new DataTable();
            dtbTrxStatus.Columns.Add("CHECK_CODE");
            dtbTrxStatus.Columns.Add("DESCRIPTION");
            dtbTrxStatus.Columns.Add("DESCRIPTION_E");
            DataRow drTrxStatus;
            // A row is added only for codes "00" to "04", so any other code is left out of the
            // result instead of appearing with empty descriptions.
            foreach (DataRow dr in dstStatus.Tables[0].Rows)
            {
                drTrxStatus = dtbTrxStatus.NewRow();
                if (dr["CHECK_CODE"].ToString() == "00")
                {
                    drTrxStatus["CHECK_CODE"] = "00";
                    drTrxStatus["DESCRIPTION"] = "Chờ xử lý";
                    // The English text for "00" here is "Waiting for processing", while
                    // subLoadTrxStatus uses "Waiting for process", so the two lists differ for
                    // that code.
                    drTrxStatus["DESCRIPTION_E"] = "Waiting for processing";
                    dtbTrxStatus.Rows.Add(drTrxStatus);
                }
                else if (dr["CHECK_CODE"].ToString() == "01")
                {
                    drTrxStatus["CHECK_CODE"] = "01";
                    drTrxStatus["DESCRIPTION"] = "Kiểm tra giao dịch lỗi";
                    drTrxStatus["DESCRIPTION_E"] = "Testing error transaction";
                    dtbTrxStatus.Rows.Add(drTrxStatus);
                }
                else if (dr["CHECK_CODE"].ToString() == "02")
                {
                    drTrxStatus["CHECK_CODE"] = "02";
                    drTrxStatus["DESCRIPTION"] = "Giao dịch đã được kiểm tra hợp lệ";
                    drTrxStatus["DESCRIPTION_E"] = "Passed valid transaction";
                    dtbTrxStatus.Rows.Add(drTrxStatus);
                }
                else if (dr["CHECK_CODE"].ToString() == "03")
                {
                    drTrxStatus["CHECK_CODE"] = "03";
                    drTrxStatus["DESCRIPTION"] = "Xử lý thành công";
                    drTrxStatus["DESCRIPTION_E"] = "Processing successful";
                    dtbTrxStatus.Rows.Add(drTrxStatus);
                }
                else if (dr["CHECK_CODE"].ToString() == "04")
                {
                    drTrxStatus["CHECK_CODE"] = "04";
                    drTrxStatus["DESCRIPTION"] = "Xử lý không thành công";
                    drTrxStatus["DESCRIPTION_E"] = "Processing unsuccessful";
                    dtbTrxStatus.Rows.Add(drTrxStatus);
                }
            }
            return dtbTrxStatus;
        }
    }
}
