/*
 * Shows the outgoing gateway files that have error details and the day's unsuccessful outgoing
 * transactions, on two tabs. On the first request, Page_Load picks the date and the tab from
 * Session and calls TabContainer1_ActiveTabChanged1. For tab 0 that builds a WHERE clause and
 * calls subLoadOutgoingFileError, which binds the file grid and then calls subQueryTrans for the
 * selected file; for tab 1 it calls subLoadOutTrans_DB_NotSuccess. Session is the shared state
 * between postbacks: filter texts, selected file name and index, processing time and page indexes
 * are written by the event handlers and read back by the loaders. The toolbar handler reruns the
 * load, hands selected rows to the detail page, builds report data for the report viewer, or
 * clears this page's Session keys and leaves.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Xml.Linq;
using System.Globalization;
using CITAD.Common;
using CITAD.Data;
using System.Text.RegularExpressions;

namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmCIGateWayProcError : System.Web.UI.Page
    {
        #region Custom Event
        /// <summary>
        /// Sends the user back to Default.aspx unless function 59 appears in the menu access list
        /// for the login ID held in Session["gstrLoginID"]; it runs before Load, so no grid is
        /// queried for a user without access.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                Int32 intFunctionID = 59;
                // The list is wrapped in commas so that only a whole entry matches: a granted list
                // "5,59,60" becomes ",5,59,60," and contains ",59,", while "590,159" becomes
                // ",590,159," and does not.
                string strGranted = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strGranted.Contains("," + intFunctionID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }           
            }
            catch (Exception)
            {
                // Any failure while reading the access list, for example a missing login ID in
                // Session, is treated the same as having no access.
                Response.Redirect("~/Default.aspx");
            }
        }

        // Dua gia tri vao chuoi ky tu SQL ('...')
        private static string fcnQuoteText(string i_strValue)
        {
            // Doubles every single quote so the value can be placed between '...' in concatenated
            // SQL: O'Neil becomes O''Neil, and null becomes an empty string.
            return i_strValue == null ? "" : i_strValue.Replace("'", "''");
        }

        //Lay tham so remark, status, type
        DataSet subGetParams(string i_strStatus_Type,string i_strStatus_Code, string i_strIN)
        {
            // Reads Status_list rows for one status type. With an empty i_strIN it matches one
            // exact Status_code; otherwise i_strIN is placed as-is inside IN ( ), so the caller
            // passes an already quoted, comma separated list such as "'00','01','02'". The type
            // and code arguments are concatenated without quoting, so they must not contain
            // apostrophes.
            CIGATEWAY.clsDataAccess clsDataAccess = new CIGATEWAY.clsDataAccess();
            DataSet dstParams = new DataSet();
            string strSQL = "";
            // Trim makes an argument of only spaces count as no list, so the exact-code query is
            // used.
            if (i_strIN.Trim() == "")
            {
                strSQL = " SELECT Status_type, Status_code, Desc_VN, Desc_EN " +
                                  " FROM Status_list WHERE Status_type='" + i_strStatus_Type + "' AND Status_code ='" + i_strStatus_Code + "' ";
            }
            else
            {
                strSQL = " SELECT Status_type, Status_code, Desc_VN, Desc_EN " +
                                  " FROM Status_list WHERE Status_type='" + i_strStatus_Type + "' AND Status_code IN ( " + i_strIN + ") ";
            }            
            try
            {
                dstParams = clsDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                // The same FLmsg5 message is shown for both supported languages; with any other
                // Session language no box is shown but the error is still logged and passed on.
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", ex.Message);
                // The exception reaches the caller after the message and the log entry, so the
                // caller's own handler decides what happens next.
                throw ex;
            }
            return dstParams;
        }

        //Lay tham so status
        DataSet subGetParams(string i_strStatus_Type)
        {
            // Returns every code of one status type sorted by Desc_VN; the loaders use it as a
            // lookup table from Status_code to Desc_VN or Desc_EN.
            CIGATEWAY.clsDataAccess clsDataAccess = new CIGATEWAY.clsDataAccess();
            DataSet dstParams = new DataSet();
            string strSQL = "";
            strSQL = " SELECT Status_type, Status_code, Desc_VN, Desc_EN " +
                               " FROM Status_list WHERE Status_type='" + i_strStatus_Type + "' ORDER BY Desc_VN ";           
            try
            {
                dstParams = clsDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                // Unlike the three-argument overload, a failure here is not rethrown: a warning is
                // shown, the error logged and null returned, so a caller must check the result
                // before reading Tables[0].
                MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Warning);  
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", ex.Message);
                return null;                
            }
            return dstParams;
        }

        //Lay tham so loaidichvu.
        DataTable subGetService()
        {
            // Loads the whole service list; the loaders compare each grid row's TRX_TYPE label
            // with the TRX_TYPE column here to show the service name instead of the code.
            DataTable dttService = new DataTable();

            string strSQL = " SELECT SERV_CODE, TRX_TYPE, NAME_E, NAME_V FROM TBLSERVICE_LIST order by NAME_V";

            CIGATEWAY.clsDataAccess clsDataAccess = new CIGATEWAY.clsDataAccess();
            DataSet dstService = new DataSet();
            try
            {
                // Only the first table of the result is returned; a failure shows FLmsg5, is
                // logged and is rethrown to the caller.
                dstService = clsDataAccess.ExecuteDataSet(strSQL);
                dttService = dstService.Tables[0];
                return dttService;
            }
            catch (Exception ex)
            {
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", ex.Message);
                throw ex;
            }
        }
        
        //******************************************************* Load Tab1 & Tab2: Load File va giao dich di

        // Load danh sach file di theo dieu kien tra ve
        void subLoadOutgoingFileError(string i_strWhere, int i_intPageIndex)
        {
            // Lists gateway files for the date and filters in i_strWhere and binds them to the
            // file grid, fills the three total labels, restores the page and selected row from
            // Session and then loads the selected file's failed transactions through
            // subQueryTrans.
            string strSQL = "SELECT GTW.FILE_NAME,GTW.TRX_DATE,GTW.CREATE_TIME,GTW.FILE_STATUS,GTW.FILE_TYPE, " +
                " GTW.TRX_CNT, GTW.SUCC_CNT, GTW.ERR_CNT, GTW.FileErrorMsg, GTW.ProcessingTime FROM TBLFILES_GTW GTW ";
            // Every caller in this page passes a clause that starts with WHERE, so the extra
            // conditions below can start with AND.
            if (i_strWhere.Length > 0)
            {
                strSQL = strSQL + i_strWhere;
            }
            // The file type follows the radio button: rdbOutgoingFiles adds FILE_TYPE '01' and
            // rdbOutgoingFilesResult adds '02'. A WHERE is only opened here when i_strWhere is
            // empty.
            if (rdbOutgoingFiles.Checked && i_strWhere.Length > 0)
            {
                strSQL = strSQL + " AND GTW.FILE_TYPE = '01' ";
            }
            else if (rdbOutgoingFiles.Checked && i_strWhere.Length == 0)
            {
                strSQL = strSQL + " WHERE GTW.FILE_TYPE = '01' ";
            }
            if (rdbOutgoingFilesResult.Checked && i_strWhere.Length > 0)
            {
                strSQL = strSQL + " AND GTW.FILE_TYPE = '02' ";
            }
            else if (rdbOutgoingFilesResult.Checked && i_strWhere.Length == 0)
            {
                strSQL = strSQL + " WHERE GTW.FILE_TYPE = '02' ";
            }
            // Keeps only files that have at least one row in fileerrordetail with the same file
            // name and transaction date, so files without error detail never appear.
            strSQL = strSQL + " AND GTW.File_Name in (SELECT ERR.FILE_NAME FROM fileerrordetail ERR WHERE GTW.Trx_Date = ERR.TRX_DATE AND GTW.File_Name = ERR.FILE_NAME) ";
            // Newest processing time first, so index 0 after a fresh load is the most recently
            // processed file.
            strSQL = strSQL + " ORDER BY GTW.ProcessingTime DESC ";

            DataSet dstOutgoingFiles = new DataSet();
            CIGATEWAY.clsDataAccess clsDataAccess = new CIGATEWAY.clsDataAccess();
            try
            {
                dstOutgoingFiles = clsDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Warning);  
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subLoadOutgoingFile", ex.Message);
                return;                
            }
            // A null data set leaves all three totals at zero and skips binding, so the grid keeps
            // what it showed before.
            if (dstOutgoingFiles == null)
            {
                lblTotalOutFile.Text = " 0";
                lblTotalSucc_Trx.Text = " 0";
                lblTotalErr_Trx.Text = " 0";

            }
            else
            {
                // The totals cover every returned row, not only the visible page: files with
                // SUCC_CNT 3 and 5 show 8 successful transactions even if they sit on different
                // pages.
                lblTotalOutFile.Text = " " + dstOutgoingFiles.Tables[0].Rows.Count;
                long SucceedCount = 0;
                // Each value is parsed with long.Parse from its text, so the column must hold a
                // whole number for every row.
                for (int i = 0; i < dstOutgoingFiles.Tables[0].Rows.Count; i++)
                {
                    SucceedCount = SucceedCount + long.Parse(dstOutgoingFiles.Tables[0].Rows[i]["SUCC_CNT"].ToString());
                }
                lblTotalSucc_Trx.Text = SucceedCount.ToString();

                // ERR_CNT is summed the same way as SUCC_CNT, e.g. 2 + 0 + 4 gives 6.
                long ErrCnt = 0;
                for (int i = 0; i < dstOutgoingFiles.Tables[0].Rows.Count; i++)
                {
                    ErrCnt = ErrCnt + long.Parse(dstOutgoingFiles.Tables[0].Rows[i]["ERR_CNT"].ToString());
                }
                lblTotalErr_Trx.Text = ErrCnt.ToString();
            }
            if (dstOutgoingFiles != null)
            {
                // An empty result gets one blank row so the grid still renders a header row; the
                // header holds the file name filter box that later requests read through
                // HeaderRow, and that is only reached when Rows.Count is above zero.
                if (dstOutgoingFiles.Tables[0].Rows.Count == 0)
                {
                    dstOutgoingFiles.Tables[0].Rows.Add(dstOutgoingFiles.Tables[0].NewRow());
                }
                // The page index argument is applied before binding so the grid shows the
                // requested page of the full table.
                dgvOutgoingFileError.DataSource = dstOutgoingFiles.Tables[0];
                dgvOutgoingFileError.PageIndex = i_intPageIndex;
                dgvOutgoingFileError.DataBind();
                // After binding, a page index saved in Session replaces the one just used; the
                // paging handler saves e.NewPageIndex there before calling this method, so both
                // values agree on that path.
                if (Session["intPageIndex_OutgoingFile"] != null)
                {
                    dgvOutgoingFileError.PageIndex = int.Parse(Session["intPageIndex_OutgoingFile"].ToString());
                }
                // The saved row index is reused only if it exists on the rebound page: a saved
                // index 7 with 4 rows on the page falls back to row 0.
                if (Session["strOutSelectedFILE_INDEX"] != null)
                {
                    if (int.Parse(Session["strOutSelectedFILE_INDEX"].ToString()) < (dgvOutgoingFileError.Rows.Count))
                    {
                        dgvOutgoingFileError.SelectedIndex = int.Parse( Session["strOutSelectedFILE_INDEX"].ToString());
                    }
                    else
                        dgvOutgoingFileError.SelectedIndex = 0;
                }
                else
                {
                    dgvOutgoingFileError.SelectedIndex = 0;
                }
                // The selected file's PROCESSINGTIME is written to Session before subQueryTrans
                // runs, because that method reads it to pick the transactions of this exact
                // processing run.
                if (dgvOutgoingFileError.Rows.Count > 0)
                {
                    Session["ProcessingTime_TRX"] = dgvOutgoingFileError.SelectedDataKey["PROCESSINGTIME"].ToString();
                }
                string strFILE_NAME = "";
                if (dgvOutgoingFileError.Rows.Count > 0)
                {
                    strFILE_NAME = dgvOutgoingFileError.SelectedDataKey["FILE_NAME"].ToString();
                }
                // The WHERE argument is empty because subQueryTrans builds its filter from the
                // transaction grid header and Session; with the blank placeholder row the file
                // name is empty.
                subQueryTrans(strFILE_NAME, "", 0);
            }

            // The placeholder row is recognised by a blank file name link on the only row; its
            // controls in cell 5 are hidden and cell 0 is cleared because the row-bound handler
            // numbered it as row 1.
            if (dgvOutgoingFileError.Rows.Count == 1 && ((LinkButton)dgvOutgoingFileError.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text.Trim() == "")
            {
                for (int i = 0; i < dgvOutgoingFileError.Rows[0].Cells[5].Controls.Count; i++)
                {
                   dgvOutgoingFileError.Rows[0].Cells[5].Controls[i].Visible = false;
                }
                dgvOutgoingFileError.Rows[0].Cells[0].Text = "";
            }
        }

        // Load danh sach giao dich di trong ngay khong thanh cong
        void subLoadOutTrans_DB_NotSuccess(string i_strWhereForm, int i_intPageIndex)
        {
            // Unsuccessful outgoing transactions of the selected date whose originator is this
            // bank (Application["gstrCI_ID"]); STATUS is the Vietnamese response description
            // looked up per row from tbllistresponsecode.
            string strSQL = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_ID, AMOUNT, O_CI_ID, SERV_CODE, SERIAL_NO, "+
                " service.TRX_TYPE, TRX_DATE, " +
                " (select t2.description_v from tbllistresponsecode t2 where t2.response_code=trans.response_code) STATUS " +
                " FROM TBLSERVICE_LIST  service JOIN TBLTRANSACTIONMSG_ORG  trans  ON service.TRX_TYPE = trans.TRX_TYPE " +
                " WHERE trans.TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(txtDate.Text)) + "' AND " +
                " O_CI_ID = '" + Application["gstrCI_ID"].ToString() + "' ";
            // rdbCreatingByFile keeps input types H and M, rdbCreatingByCITAD keeps rows with no
            // input type, and rdbAll adds no input type condition at all.
            if (rdbCreatingByFile.Checked)
            {
                strSQL = strSQL + " AND trans.INPUT_TYPE in ('H','M')  ";
            }
            else if (rdbCreatingByCITAD.Checked)
            {
                strSQL = strSQL + " AND trans.INPUT_TYPE IS NULL  ";
            }

            // Values saved in Session are written into the header filter boxes of the grid as it
            // stood before this call, so the boxes and the query below start from the same filter
            // text.
            if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0)
            {
                if (Session["RelationNo_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["RelationNo_OutgoingProcessByDB"].ToString();
                }
                if (Session["RCICode_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[4].FindControl("txtRCICode")).Text = Session["RCICode_OutgoingProcessByDB"].ToString();
                }
                if (Session["AMT_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text = Session["AMT_OutgoingProcessByDB"].ToString();
                }
                if (Session["TrxStatus_OutgoingProcessByDB"] != null)
                {
                    ((DropDownList)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex = int.Parse(Session["TrxStatus_OutgoingProcessByDB"].ToString());
                }
            }

            // Filters are read from the header boxes and then overridden by any Session value, so
            // Session wins: header "123" with Session "45" filters on "45".
            string txtOutRelationNo = "";
            string txtRCICode = "";
            string txtOutAMT = "";
            if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0)
            {
                txtOutRelationNo = ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                txtRCICode = ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                txtOutAMT = ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
            }
            if (Session["RelationNo_OutgoingProcessByDB"] != null)
            {
                txtOutRelationNo = Session["RelationNo_OutgoingProcessByDB"].ToString();
            }
            if (Session["RCICode_OutgoingProcessByDB"] != null)
            {
                txtRCICode = Session["RCICode_OutgoingProcessByDB"].ToString();
            }
            if (Session["AMT_OutgoingProcessByDB"] != null)
            {
                txtOutAMT = Session["AMT_OutgoingProcessByDB"].ToString();
            }
            // A relation number or receiver code that contains an apostrophe is left out of the
            // filter entirely, so the list is then not narrowed by that field.
            if (txtOutRelationNo != "" && txtOutRelationNo.IndexOf("'") < 0)
            {
                i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + txtOutRelationNo + "%' ";
            }
            if (txtRCICode != "" && txtRCICode.IndexOf("'") < 0)
            {
                i_strWhereForm = i_strWhereForm + " AND R_CI_ID LIKE '%" + txtRCICode + "%' ";
            }
            if (txtOutAMT != "")
            {
                // ^\d*$ accepts only digits: "1500" is used, "1,500" or "12a" adds no amount
                // condition. The match uses LIKE on the amount, so "500" also matches 1500000.
                Regex objNotNumberPattern = new Regex("^\\d*$");
                if (objNotNumberPattern.IsMatch(txtOutAMT))
                {
                    i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + txtOutAMT + "%' ";
                }
            }
            // The fragments start with AND because the base query above already opened the WHERE
            // clause with the date and bank conditions.
            strSQL = strSQL + i_strWhereForm;
            clsDAL clsdal = new clsDAL();
            // Only on Oracle is the service group narrowed, by the first two characters of
            // TRX_TYPE: rdbGTCDiBangDB keeps '20' and '30', rdbGTTDiBangDB keeps '10'. Whatever
            // the filter string holds, the same condition is added. On MSSQL and for rdbTCDiBangDB
            // no type condition is added.
            if (clsdal.DataBaseType != eDataBaseType.MSSQL)
            {
                if (clsdal.DataBaseType == eDataBaseType.ORACLE)
                {
                    if (i_strWhereForm != "")
                    {
                        if (rdbGTCDiBangDB.Checked)
                        {
                            strSQL = strSQL + " and SUBSTR(service.TRX_TYPE,1,2) IN ('20','30') ";
                        }
                        if (rdbGTTDiBangDB.Checked)
                        {
                            strSQL = strSQL + " and SUBSTR(service.TRX_TYPE,1,2) IN ('10') ";
                        }
                    }
                    else if (i_strWhereForm == "")
                    {
                        if (rdbGTCDiBangDB.Checked)
                        {
                            strSQL = strSQL + " AND SUBSTR(service.TRX_TYPE,1,2) IN ('20','30') ";
                        }
                        if (rdbGTTDiBangDB.Checked)
                        {
                            strSQL = strSQL + " AND SUBSTR(service.TRX_TYPE,1,2) IN ('10') ";
                        }
                    }
                }
            }
            // Rows whose RESPONSE_CODE ends in 000 or is null are excluded, which is what leaves
            // only the unsuccessful transactions in this grid.
            strSQL = strSQL + " AND RESPONSE_CODE not like '%000' AND RESPONSE_CODE IS NOT NULL ";
            strSQL = strSQL + " ORDER BY RELATION_NO ";

            DataSet Tran = new DataSet();
            try
            {
                // This query goes through clsDAL.fcnExecQuery, the same object whose DataBaseType
                // chose the Oracle-only filter above, not through the gateway data access class
                // used by the file grid.
                Tran = clsdal.fcnExecQuery(strSQL);
            }
            catch (Exception ex)
            {
                MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Warning);  
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subLoadOutTrans_DB", ex.Message);
                return;                
            }

            if (Tran == null)
            {
                lblTotalOutTrx.Text = " 0";
            }
            else
            {
                lblTotalOutTrx.Text = " " + Tran.Tables[0].Rows.Count;
            }

            // As in the file grid, an empty result gets one blank row so the header filter boxes
            // still render and can be read on the next postback.
            if (Tran.Tables[0].Rows.Count == 0)
            {
                Tran.Tables[0].Rows.Add(Tran.Tables[0].NewRow());
            }
            for (int i = 0; i < Tran.Tables[0].Rows.Count; i++)
            {
                // The receiver CI ID is replaced by its CI code for display; the blank placeholder
                // row has an empty value and is skipped.
                if (!string.IsNullOrEmpty(Tran.Tables[0].Rows[i]["R_CI_ID"].ToString()))
                {
                    Tran.Tables[0].Rows[i]["R_CI_ID"] = clsCommon.fcnGetCICode_ByCI_ID(Tran.Tables[0].Rows[i]["R_CI_ID"].ToString());
                }

                // A real row (non-empty RELATION_NO) with a null amount shows "0" unformatted; a
                // non-null amount is formatted with fcnFormatAmountGTW. The placeholder row has a
                // null RELATION_NO, whose text is "", so its amount stays null.
                if (Convert.IsDBNull(Tran.Tables[0].Rows[i]["AMOUNT"]) && Tran.Tables[0].Rows[i]["RELATION_NO"].ToString() != "")
                {
                    Tran.Tables[0].Rows[i]["AMOUNT"] = "0";
                }
                else if (!Convert.IsDBNull(Tran.Tables[0].Rows[i]["AMOUNT"]))
                {
                    Tran.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFormatAmountGTW(Tran.Tables[0].Rows[i]["AMOUNT"].ToString());
                }
            }

            // The page size comes from the GRID_SIZE environment setting, e.g. "20" gives 20 rows
            // per page; an empty setting gives 10.
            string strGridSize = CITAD.Common.clsCommon.fcnGetENVControl("GRID_SIZE");
            if (strGridSize == "")
            {
                grvOutgoingProcessByDBNotSuccess.PageSize = 10;
            }
            else
            {
                grvOutgoingProcessByDBNotSuccess.PageSize = int.Parse(strGridSize);
            }

            grvOutgoingProcessByDBNotSuccess.DataSource = Tran.Tables[0];
            grvOutgoingProcessByDBNotSuccess.PageIndex = i_intPageIndex;
            grvOutgoingProcessByDBNotSuccess.DataBind();
            // A page index already saved in Session replaces the one just bound; with none saved,
            // 0 is stored so later loads have a value to read.
            if (Session["intPageIndex_grvOutgoingProcessByDB"] != null)
            {
                grvOutgoingProcessByDBNotSuccess.PageIndex = int.Parse(Session["intPageIndex_grvOutgoingProcessByDB"].ToString());            
            }
            else
            {
                Session["intPageIndex_grvOutgoingProcessByDB"] = 0;
            } 
            // The placeholder row is found by its blank relation number link; every control in its
            // checkbox cell 0 is hidden so it cannot be picked for view or print.
            if (grvOutgoingProcessByDBNotSuccess.Rows.Count == 1 && ((LinkButton)grvOutgoingProcessByDBNotSuccess.Rows[0].Cells[3].FindControl("lblRELATION_NO")).Text == "")
            {
                for (int i = 0; i < grvOutgoingProcessByDBNotSuccess.Rows[0].Cells[0].Controls.Count; i++)
                {
                    grvOutgoingProcessByDBNotSuccess.Rows[0].Cells[0].Controls[i].Visible = false;
                }
            }


            // Each bound row's type label is compared with every service row and, on a match,
            // shows NAME_V; the status label is compared with the Status_list codes of type "03".
            DataTable Service = new DataTable();
            DataSet TransStatus = new DataSet();
            Service = subGetService();
            TransStatus = subGetParams("03");

            if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0)
            {
                Label txtTRX_TYPE = new Label();
                System.Web.UI.WebControls.Label txtStatus = new Label();

                foreach (GridViewRow grdRowTmp in grvOutgoingProcessByDBNotSuccess.Rows)
                {
                    txtTRX_TYPE = (Label)grdRowTmp.Cells[2].FindControl("lblTRX_TYPE");
                    txtStatus = (Label)grdRowTmp.Cells[6].FindControl("lblCHECK_CODE");
                    // The loop does not stop at the first match; after the label becomes a service
                    // name it no longer equals any TRX_TYPE code, so later rows leave it alone.
                    for (int j = 0; j < Service.Rows.Count; j++)
                    {
                        if (txtTRX_TYPE.Text == Service.Rows[j]["TRX_TYPE"].ToString())
                        {
                            txtTRX_TYPE.Text = Service.Rows[j]["NAME_V"].ToString();
                        }
                    }
                    // The status description follows the Session language: Desc_VN for vi-VN,
                    // Desc_EN for en-US, and the code stays as it is for any other language.
                    for (int j = 0; j < TransStatus.Tables[0].Rows.Count; j++)
                    {
                        if (txtStatus == null)
                        {
                            txtStatus.Text = "";
                        }
                        else if (txtStatus.Text == TransStatus.Tables[0].Rows[j]["Status_code"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                txtStatus.Text = TransStatus.Tables[0].Rows[j]["Desc_VN"].ToString();
                            }
                            else if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                txtStatus.Text = TransStatus.Tables[0].Rows[j]["Desc_EN"].ToString();
                            }
                        }
                    }
                }
            }

            DropDownList cboOutTrxStatus = new DropDownList();
            if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0)
            {
                cboOutTrxStatus.DataSource = null;
                cboOutTrxStatus.DataSource = subGetParams("03", "", "'00','01','02','03','04'").Tables[0];
                cboOutTrxStatus.DataValueField = "Status_code";
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    cboOutTrxStatus.DataTextField = "Desc_VN";
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    cboOutTrxStatus.DataTextField = "Desc_EN";
                }
                cboOutTrxStatus.DataBind();
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    cboOutTrxStatus.Items.Insert(0, new ListItem("Tất cả", "All"));
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    cboOutTrxStatus.Items.Insert(0, new ListItem("All", "All"));
                }
                if (Session["intTrxStatus_Tab2"] != null)
                {
                    cboOutTrxStatus.SelectedIndex = int.Parse(Session["intTrxStatus_Tab2"].ToString());
                }
                else
                {
                    cboOutTrxStatus.SelectedIndex = 3;
                }
            }

            //Load lai Textbox Tren Header
            if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0)
            {
                // DataBind rebuilt the header row, so the saved Session filters are written again
                // into the new header boxes; without this the boxes would show empty while the
                // grid is still filtered.
                if (Session["RelationNo_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["RelationNo_OutgoingProcessByDB"].ToString();
                }
                if (Session["RCICode_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[4].FindControl("txtRCICode")).Text = Session["RCICode_OutgoingProcessByDB"].ToString();
                }
                if (Session["AMT_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text = Session["AMT_OutgoingProcessByDB"].ToString();
                }
                if (Session["TrxStatus_OutgoingProcessByDB"] != null)
                {
                    ((DropDownList)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex = int.Parse(Session["TrxStatus_OutgoingProcessByDB"].ToString());
                }
            }
        }

        // Ham xoa cac Session lien quan
        void fcnRemoveSession()
        {
            // Clears this page's Session keys for the date, tab, file and transaction filters,
            // selections, page indexes and the hand-over lists for the detail page, so the next
            // visit starts on the application date and tab 0.
            Session.Remove("arlO_CI_CODE");
            Session.Remove("arlRELATION_NO");
            Session.Remove("arlTRX_DATE");

            Session.Remove("strDateCIGTW");
            Session.Remove("intPageIndex_OutgoingFile");
            Session.Remove("intSelectedIndex_OutgoingFile");
            Session.Remove("ProcessingTime_TRX");

            Session.Remove("txtInFileName_I");
            Session.Remove("cboInTrxType_I");
            Session.Remove("txtSerianNo_I");
            Session.Remove("txtInRelationNo_I");
            Session.Remove("txtOCICode_I");
            Session.Remove("txtInAMT_I");
            Session.Remove("cboInTrxStatus_I");

            Session.Remove("txtOutFile_O");
            Session.Remove("cboFileStatus_O");
            Session.Remove("cboOutTrxType_O");
            Session.Remove("txtOutRelationNo_O");
            Session.Remove("txtRCICode_O");
            Session.Remove("txtOutAMT_O");
            Session.Remove("cboOutTrxStatus_O");

            Session.Remove("strOutSelectedFILE_INDEX");
            Session.Remove("strOutSelectedFILE_NAME");

            Session.Remove("intSelectedTab");
            Session.Remove("intTrxStatus_Tab2");

            Session.Remove("intPageIndex_grvOutgoingProcessByDB");
            Session.Remove("RelationNo_OutgoingProcessByDB");
            Session.Remove("RCICode_OutgoingProcessByDB");
            Session.Remove("AMT_OutgoingProcessByDB");
            Session.Remove("TrxStatus_OutgoingProcessByDB");

            Session.Remove("SerianNo_IncomingProcessByDB");
            Session.Remove("RelationNo_IncomingProcessByDB");
            Session.Remove("OCICODE_IncomingProcessByDB");
            Session.Remove("Amount_IncomingProcessByDB");

            Session.Remove("intSelectedPageIndex_Tab4");
            Session.Remove("intSelectedPageIndex_Tab4_Trans");

            Session.Remove("strSelectedFILE_NAME_RESULT");
            Session.Remove("intSelectedFILE_INDEX_RESULT");

            Session.Remove("strRELATION_NO_ByOutgoingFileResult");
            Session.Remove("strR_CI_CODE_ByOutgoingFileResult");
        }

        //view chi tiet Giao dich
        void fcnView(int i_intActiveTab)
        {
            // Only tabs 0 and 1 are handled; for any other tab index nothing happens.
            switch (i_intActiveTab)
            {
                case 0:
                    int intChoice = 0;
                    //Check xem co thang nao duoc chon khong => k co bao thong bao, khong phai lam gi ca
                    if (dgvOutgoingTransaction.Rows.Count > 0)
                    {
                        // Counts the ticked chkOneOutTrans boxes first; when none is ticked the
                        // method leaves without a message and without redirecting.
                        for (int i = 0; i < dgvOutgoingTransaction.Rows.Count; i++)
                        {
                            if (((HtmlInputCheckBox)dgvOutgoingTransaction.Rows[i].Cells[0].FindControl("chkOneOutTrans")).Checked == true)
                            {
                                intChoice = intChoice + 1;
                            }
                        }
                    }
                    if (intChoice == 0)
                    {
                        break;
                    }

                    // Three parallel lists are built, one entry per ticked row, so index i in each
                    // list describes the same transaction; ticking rows 0 and 2 gives lists of two
                    // entries.
                    _ArrayListTRX_DATE = new ArrayList();
                    _ArrayListO_CI_CODE = new ArrayList();
                    _ArrayListRELATION_NO = new ArrayList();

                    if (dgvOutgoingTransaction.Rows.Count > 0)
                    {
                        foreach (GridViewRow row in dgvOutgoingTransaction.Rows)
                        {
                            if (((HtmlInputCheckBox)row.FindControl("chkOneOutTrans")).Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(dgvOutgoingTransaction.DataKeys[row.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(dgvOutgoingTransaction.DataKeys[row.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListRELATION_NO.Add(dgvOutgoingTransaction.DataKeys[row.RowIndex]["RELATION_NO"].ToString());
                            }
                        }
                    }
                    // The lists are handed to frmTrxCore_View.aspx through Session, since they
                    // cannot travel in the redirect URL.
                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

                    // Redirect with false does not end the current response at once, so the break
                    // and the rest of the page life cycle still run.
                    Response.Redirect("frmTrxCore_View.aspx", false);
                    break;
                case 1:
                    int intChoice1 = 0;
                    //Check xem co thang nao duoc chon khong => k co bao thong bao, khong phai lam gi ca
                    if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0)
                    {
                        for (int i = 0; i < grvOutgoingProcessByDBNotSuccess.Rows.Count; i++)
                        {
                            if (((HtmlInputCheckBox)grvOutgoingProcessByDBNotSuccess.Rows[i].Cells[0].FindControl("chkOneOutTrans")).Checked == true)
                            {
                                intChoice1 = intChoice1 + 1;
                            }
                        }
                    }
                    if (intChoice1 == 0)
                    {
                        break;
                    }

                    _ArrayListTRX_DATE = new ArrayList();
                    _ArrayListO_CI_CODE = new ArrayList();
                    _ArrayListRELATION_NO = new ArrayList();

                    if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0)
                    {
                        foreach (GridViewRow row in grvOutgoingProcessByDBNotSuccess.Rows)
                        {
                            if (((HtmlInputCheckBox)row.FindControl("chkOneOutTrans")).Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(grvOutgoingProcessByDBNotSuccess.DataKeys[row.RowIndex]["TRX_DATE"].ToString());
                                // The DB tab stores the originator's O_CI_ID under the same
                                // arlO_CI_CODE key that tab 0 fills from O_CI_CODE, so the detail
                                // page receives either through one key.
                                _ArrayListO_CI_CODE.Add(grvOutgoingProcessByDBNotSuccess.DataKeys[row.RowIndex]["O_CI_ID"].ToString());
                                _ArrayListRELATION_NO.Add(grvOutgoingProcessByDBNotSuccess.DataKeys[row.RowIndex]["RELATION_NO"].ToString());
                            }
                        }
                    }
                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

                    Response.Redirect("frmTrxCore_View.aspx", false);
                    break;
            }
        }

        //in 
        void fcnPrint(int i_intActiveTab)
        {
            // Builds report data for the active tab, stores it in Session with parallel parameter
            // name and value arrays and the report file name, then redirects to XemBaoCao.aspx,
            // which reads those keys; BACKURL holds this page's address.
            clsDAL clsdal = new clsDAL();
            DataSet ddsPrint = new DataSet();

            string[] str = new string[8];
            string[] str1 = new string[8];
            string strSQL = "";
            string strIN = "";
            string strRelationNo = "";
            string substring = "SUBSTRING";
            // Oracle uses SUBSTR and other databases SUBSTRING; the chosen name is put into the
            // tab 1 MSG_KEY prefix condition.
            if (clsdal.DataBaseType == eDataBaseType.ORACLE)
            {
                substring = "SUBSTR";
            }
            switch (i_intActiveTab)
            {
                case 0:
                    {
                        #region Outgoing File Error tab
                        //Khoi tao cac tham so in
                        string cond = " WHERE GTW.FILE_TYPE='01' AND GTW.TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(this.txtDate.Text)) + "' ";
                        // The condition repeats the one the file tab uses for display: same date,
                        // file status list and ERR_CNT above zero, so the report holds the same
                        // files as the grid.
                        cond = cond + " AND GTW.FILE_STATUS IN ('01','02','03','04','05','09') AND GTW.ERR_CNT>0 ";

                        string strTextBox_FileName = "";
                        // The file name filter is taken only from Session["txtOutFile_O"], which
                        // the tab query stores from the grid header box, not from the box's
                        // current text.
                        if (Session["txtOutFile_O"] != null)
                        {
                            strTextBox_FileName = Session["txtOutFile_O"].ToString();
                        }
                        if (strTextBox_FileName != "")
                        {
                            cond = cond + " AND GTW.FILE_NAME like '%" + strTextBox_FileName.Replace("'", "''") + "%' ";
                        }

                         strSQL = "SELECT GTW.TRX_DATE A1, GTW.FILE_NAME A2, ";
                         // ROWNUM<=1 limits each subquery to one fileerrordetail row, so A3 and A4
                         // carry the first message and content found for a file, not every error
                         // line.
                         strSQL = strSQL + "(SELECT E.ERRORMSG FROM fileerrordetail E WHERE GTW.Trx_Date = E.TRX_DATE AND GTW.File_Name = E.FILE_NAME AND ROWNUM<=1) A3,";
                         strSQL = strSQL + "(SELECT E.MSGCONTENT FROM fileerrordetail E WHERE GTW.Trx_Date = E.TRX_DATE AND GTW.File_Name = E.FILE_NAME AND ROWNUM<=1) A4 ";
                         strSQL = strSQL + "FROM TBLFILES_GTW GTW ";
                        if (cond.Length > 0)
                        {
                            strSQL = strSQL + cond;
                        }
                        if (rdbOutgoingFiles.Checked == true && cond.Length > 0)
                        {
                            strSQL = strSQL + " AND GTW.FILE_TYPE = '01' ";
                        }
                        else if (rdbOutgoingFiles.Checked && cond.Length == 0)
                        {
                            strSQL = strSQL + " WHERE GTW.FILE_TYPE = '01' ";
                        }
                        if (rdbOutgoingFilesResult.Checked == true && cond.Length > 0)
                        {
                            strSQL = strSQL + " AND GTW.FILE_TYPE = '02' ";
                        }
                        else if (rdbOutgoingFilesResult.Checked && cond.Length == 0)
                        {
                            strSQL = strSQL + " WHERE GTW.FILE_TYPE = '02' ";
                        }
                        strSQL = strSQL + " AND GTW.File_Name in (SELECT ERR.FILE_NAME FROM fileerrordetail ERR WHERE GTW.Trx_Date = ERR.TRX_DATE AND GTW.File_Name = ERR.FILE_NAME) ";
                        strSQL = strSQL + " ORDER BY GTW.ProcessingTime DESC ";
                        CIGATEWAY.clsDataAccess objCIGTW = new CIGATEWAY.clsDataAccess();
                        ddsPrint = objCIGTW.ExecuteDataSet(strSQL);
                        // A1 is turned from the stored date string into display form with
                        // subStringToDate before the data set is handed to the report.
                        foreach (DataRow drTmp in ddsPrint.Tables[0].Rows)
                        {
                            drTmp["A1"] = clsCommon.subStringToDate(drTmp["A1"].ToString());
                           
                        }

                        // The eight-entry arrays are replaced by two-entry ones, because this
                        // report takes only the date and bank name parameters; names and values
                        // must stay in the same order.
                        str = new string[2];
                        str1 = new string[2];
                        str[0] = "strNgayGiaoDich";
                        str[1] = "strNganHang";

                        str1[0] = this.txtDate.Text; //Ngay giao dịch
                        str1[1] = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID((string)Application["gstrCI_ID"]);//Ngan hang

                        // The data set itself is placed in Session, so it stays in server memory
                        // until those keys are replaced or the session ends.
                        Session["BACKURL"] = Request.Url.AbsoluteUri;
                        Session["Data"] = ddsPrint;
                        Session["TenPara"] = str;
                        Session["GiaTriPara"] = str1;
                        Session["TenBaoCao"] = "rptTrxOutFileError.rpt";
                        Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
                        break;
                        #endregion
                    }                    


                case 1:
                    {
                        #region Giao dich đi trong ngày không thành công
                        //Khoi tao cac tham so in
                        foreach (GridViewRow row in grvOutgoingProcessByDBNotSuccess.Rows)
                        {
                            HtmlInputCheckBox chk = (HtmlInputCheckBox)row.FindControl("chkOneOutTrans");
                            if (chk.Checked)
                            {
                                strRelationNo = grvOutgoingProcessByDBNotSuccess.DataKeys[row.RowIndex]["RELATION_NO"].ToString();
                                // Ticked rows' relation numbers are collected as a quoted list
                                // with a leading comma each, e.g. ",'A1','B2'"; each value goes
                                // through fcnQuoteText so an apostrophe is doubled.
                                strIN = strIN + ",'" + fcnQuoteText(strRelationNo) + "'";
                            }
                        }
                        // With nothing ticked the report is not built and warning MORG114 is shown
                        // instead.
                        if (strIN != "")
                        {
                            // Removing the first character drops the leading comma: ",'A1','B2'"
                            // becomes "'A1','B2'", ready for IN ( ).
                            strIN = strIN.Substring(1);

                            strSQL = "SELECT O.SERIAL_NO A1, o.relation_no A2, " +
                           "o.sd_name A3, o.rv_name A4, o.rv_accnt A5, " +
                           "To_Char(o.r_ci_id) A6, To_number(O.AMOUNT) C1, service.NAME_V  A7, " +
                           "(select t2.description_v from tbllistresponsecode t2 where t2.response_code=o.response_code) A8 " +
                           " FROM TBLSERVICE_LIST  service JOIN TBLTRANSACTIONMSG_ORG  O " +
                           " ON service.TRX_TYPE = O.TRX_TYPE ";
                            // Only the ticked relation numbers on the selected date and for this
                            // bank are printed, not every row the grid could show.
                            strSQL = strSQL + " WHERE O.TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(txtDate.Text)) + "' AND " +
                                            " O.relation_no IN (" + strIN + ") AND " +
                                            " O_CI_ID = '" + Application["gstrCI_ID"].ToString() + "' ";


                            // The input type conditions are the same as in
                            // subLoadOutTrans_DB_NotSuccess, so the report follows the radio
                            // buttons on screen.
                            if (rdbCreatingByFile.Checked)
                            {
                                strSQL = strSQL + " AND O.INPUT_TYPE in ('H','M')  ";
                            }
                            else if (rdbCreatingByCITAD.Checked)
                            {
                                strSQL = strSQL + " AND O.INPUT_TYPE IS NULL  ";
                            }

                            // Here the service group is chosen by the first two characters of
                            // MSG_KEY, and this works on any database type because the SUBSTR or
                            // SUBSTRING name was picked above; rdbTCDiBangDB adds no condition.
                            if (rdbGTTDiBangDB.Checked)
                            {
                                strSQL = strSQL + "  AND " + substring + "(MSG_KEY, 1,2) IN ('LF', 'LN', 'PA') ";
                            }
                            else if (rdbGTCDiBangDB.Checked)
                            {
                                strSQL = strSQL + "  AND " + substring + "(MSG_KEY, 1,2) IN ('HF', 'HN', 'HP', 'PN') ";
                            }

                            // The response code condition matches the one the grid uses, so a
                            // ticked row that no longer has a failing code is left out of the
                            // report.
                            strSQL = strSQL + " AND RESPONSE_CODE not like '%000' AND RESPONSE_CODE IS NOT NULL ";

                            ddsPrint = clsdal.fcnExecQuery(strSQL);
                            // A6 is turned from the CI ID into its CI code for the report, in the
                            // same way as the grid does.
                            foreach (DataRow drTmp in ddsPrint.Tables[0].Rows)
                            {
                                drTmp["A6"] = clsCommon.fcnGetCICode_ByCI_ID(drTmp["A6"].ToString());
                            }

                            // Names in str and values in str1 are matched by position, so an entry
                            // added to one array needs its partner at the same index in the other.
                            str[0] = "strNgayGiaoDich";
                            str[1] = "strLoaiDichVu";
                            str[2] = "strNganHang";
                            str[3] = "strHeader";
                            str[4] = "strPara1";
                            str[5] = "strPara2";
                            str[6] = "strPara3";
                            str[7] = "strPara4";

                            // str1[1] holds the Vietnamese label for the checked service radio
                            // button; when none of the three is checked it stays null.
                            str1[0] = this.txtDate.Text; //Ngay giao dịch
                            if (rdbGTTDiBangDB.Checked)
                            {
                                str1[1] = "Giao dịch giá trị thấp";
                            }
                            else if (rdbGTCDiBangDB.Checked)
                            {
                                str1[1] = "Giao dịch giá trị cao";
                            }
                            else if (rdbTCDiBangDB.Checked)
                            {
                                str1[1] = "Tổng hợp (LV, HV)";
                            }
                            str1[2] = CITAD.Common.clsCommon.fcnGetCIName_ByCI_ID((string)Application["gstrCI_ID"]);
                            str1[3] = "BÁO CÁO GIAO DỊCH ĐI TRONG NGÀY KHÔNG THÀNH CÔNG";
                            str1[4] = "Tên khách hàng";
                            str1[5] = "Tên ĐVH";
                            str1[6] = "Số TK ĐVH";
                            str1[7] = "Ngân hàng ĐVH";

                            // Same hand-over as tab 0, but with the rptTrxIn_Out.rpt report and
                            // eight parameters.
                            Session["BACKURL"] = Request.Url.AbsoluteUri;
                            Session["Data"] = ddsPrint;
                            Session["TenPara"] = str;
                            Session["GiaTriPara"] = str1;
                            Session["TenBaoCao"] = "rptTrxIn_Out.rpt";
                            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
                        }
                        else
                        {
                            MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);   
                        }
                        #endregion
                    }
                    break;
            }
        }

        // Query 1 file bat ky, neu tham so i_strFileName la "" thi load ra tat ca GD
        void subQueryTrans(string i_strFileName, string i_strWhereForm, int i_iPageIndex)
        {
            // Loads the transactions of one file, filtered by the grid header boxes, and binds
            // them to dgvOutgoingTransaction with the service and status codes replaced by names
            // in the session language.
            CIGATEWAY.clsDataAccess clsDataAccess = new CIGATEWAY.clsDataAccess();
            string ProcessingTime = "";
            // The processing time saved by the file grid selects which processing run of the file
            // to show; with none saved, it matches FileProcessingTime = ''.
            if (Session["ProcessingTime_TRX"] != null)
            {
                ProcessingTime = Session["ProcessingTime_TRX"].ToString();
            }
            string strSQL = "";
            // With rdbOutgoingFiles the file is matched on FILE_NAME and its processing time;
            // DISTINCT merges identical joined rows.
            if (rdbOutgoingFiles.Checked)
            {
                strSQL = "SELECT distinct NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, O_CI_CODE, CHECK_CODE, "+
                   " SERV_CODE, SERIAL_NO, service.TRX_TYPE, trans.TRX_DATE, FileProcessingTime, " +
                   " LinePosition  FROM TBLSERVICE_LIST  service JOIN TBLTRANSACTIONMSG_GTW  trans  ON service.TRX_TYPE = trans.TRX_TYPE  " +
                   "  WHERE trans.FILE_NAME = '" + fcnQuoteText(i_strFileName) + "'   AND trans.FileProcessingTime = '" + fcnQuoteText(ProcessingTime) + "' ";
            }
            else if (rdbOutgoingFilesResult.Checked)
            {
                // With rdbOutgoingFilesResult the transactions are found through FILE_NAME_RESULT,
                // and the processing time is not used.
                strSQL = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, O_CI_CODE, CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE " +
                " FROM TBLSERVICE_LIST  service JOIN TBLTRANSACTIONMSG_GTW  trans  ON service.TRX_TYPE = trans.TRX_TYPE " +
                " WHERE trans.FILE_NAME_RESULT = '" + fcnQuoteText(i_strFileName) + "' ";
            }
            
            // The argument is replaced here: the filter is always rebuilt from the header boxes
            // and Session below, so every caller passes an empty string.
            i_strWhereForm = "";
            // Each header box is first set from Session or cleared, and then read back, so the
            // filter used is the Session value; a file change that removed those keys clears the
            // boxes.
            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                if (Session["txtOutRelationNo_O"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["txtOutRelationNo_O"].ToString();
                }
                else
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = "";
                }
                if (Session["txtRCICode_O"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text = Session["txtRCICode_O"].ToString();
                }
                else
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text = "";
                }
                if (Session["txtOutAMT_O"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text = Session["txtOutAMT_O"].ToString();
                }
                else
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text = "";
                }

                string txtOutRelationNo = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                string txtRCICode = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                string txtOutAMT = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
                // A relation number with an apostrophe adds 1<>1, which returns no rows rather
                // than ignoring the filter: "O'1" gives an empty grid.
                if (txtOutRelationNo != "")
                {
                    if (txtOutRelationNo.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + txtOutRelationNo + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }

                if (txtRCICode != "")
                {
                    if (txtRCICode.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND R_CI_CODE LIKE '%" + txtRCICode + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }

                // An amount that is not only digits also adds 1<>1, so "1,000" shows no rows,
                // while "1000" becomes a LIKE match on the amount text.
                if (txtOutAMT != "")
                {
                    Regex objNotNumberPattern = new Regex("^\\d*$");
                    if (objNotNumberPattern.IsMatch(txtOutAMT))
                    {
                        i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + txtOutAMT + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }
            }

            // The filter fragments start with AND because both base queries end with their own
            // WHERE condition.
            strSQL = strSQL + i_strWhereForm;
            // Only CHECK_CODE values '02' and '03' are kept, together with TYPE_FLAG '0' and the
            // transaction date typed in the date box.
            strSQL = strSQL + "  AND CHECK_CODE IN ('02','03') ";
            strSQL = strSQL + "  AND TYPE_FLAG = '0' AND trans.TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(this.txtDate.Text.Trim())) + "'";
            strSQL = strSQL + " ORDER BY LinePosition  ";

            DataSet dstTrans = new DataSet();

            // A query failure is not shown on the page here; it goes to the caller.
            try
            {
                dstTrans = clsDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                throw ex;
            }

            // One blank row keeps the header filter boxes rendered when the file has no matching
            // transactions.
            if (dstTrans.Tables[0].Rows.Count == 0)
            {
                dstTrans.Tables[0].Rows.Add(dstTrans.Tables[0].NewRow());
            }
            // DataSource holds a reference to this table, so the amount changes made below still
            // appear when DataBind runs later.
            dgvOutgoingTransaction.DataSource = dstTrans.Tables[0];

            // A null amount on a row with a relation number becomes "0" and then, since the second
            // check is not an else, is also formatted; the placeholder row has both null and is
            // left untouched.
            for (int i = 0; i < dstTrans.Tables[0].Rows.Count; i++)
            {
                if (Convert.IsDBNull(dstTrans.Tables[0].Rows[i]["AMOUNT"]) && !Convert.IsDBNull(dstTrans.Tables[0].Rows[i]["RELATION_NO"]))
                {
                    dstTrans.Tables[0].Rows[i]["AMOUNT"] = "0";
                }
                if (!Convert.IsDBNull(dstTrans.Tables[0].Rows[i]["AMOUNT"]))
                {
                    dstTrans.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFormatAmountGTW(dstTrans.Tables[0].Rows[i]["AMOUNT"].ToString());
                }
            }

            dgvOutgoingTransaction.PageIndex = i_iPageIndex;
            dgvOutgoingTransaction.DataBind();

            // Same lookups as in subLoadOutTrans_DB_NotSuccess, but here the service name follows
            // the language: NAME_V for vi-VN, NAME_E for en-US.
            DataTable Service = new DataTable();
            DataSet TransStatus = new DataSet();
            Service = subGetService();
            TransStatus = subGetParams("03");

            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                Label txtTRX_TYPE = new Label();
                System.Web.UI.WebControls.Label txtStatus = new Label();

                foreach (GridViewRow grdRowTmp in dgvOutgoingTransaction.Rows)
                {
                    txtTRX_TYPE = (Label)grdRowTmp.Cells[2].FindControl("lblTRX_TYPE");
                    txtStatus = (Label)grdRowTmp.Cells[6].FindControl("lblCHECK_CODE");
                    for (int j = 0; j < Service.Rows.Count; j++)
                    {
                        if (txtTRX_TYPE.Text == Service.Rows[j]["TRX_TYPE"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                txtTRX_TYPE.Text = Service.Rows[j]["NAME_V"].ToString();
                            }
                            if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                txtTRX_TYPE.Text = Service.Rows[j]["NAME_E"].ToString();
                            }
                        }

                    }
                    // subGetParams returns null on a failed query, so status codes are left
                    // untranslated rather than stopping the load.
                    if (TransStatus != null)
                    {
                        for (int j = 0; j < TransStatus.Tables[0].Rows.Count; j++)
                        {
                            if (txtStatus == null)
                            {
                                txtStatus.Text = "";
                            }
                            else if (txtStatus.Text == TransStatus.Tables[0].Rows[j]["Status_code"].ToString())
                            {
                                if (Session["gstrLanguage"].ToString() == "vi-VN")
                                {
                                    txtStatus.Text = TransStatus.Tables[0].Rows[j]["Desc_VN"].ToString();
                                }
                                else if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    txtStatus.Text = TransStatus.Tables[0].Rows[j]["Desc_EN"].ToString();
                                }
                            }
                        }
                    }
                }
            }

            DropDownList cboOutTrxType = new DropDownList();
            DropDownList cboOutTrxStatus = new DropDownList();

            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                if (Session["cboOutTrxType_O"] != null)
                {
                    cboOutTrxType.SelectedIndex = (int)Session["cboOutTrxType_O"];
                }

                if (Session["txtOutRelationNo_O"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["txtOutRelationNo_O"].ToString();
                }
                if (Session["txtRCICode_O"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text = Session["txtRCICode_O"].ToString();
                }
                if (Session["txtOutAMT_O"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text = Session["txtOutAMT_O"].ToString();
                }

            }
        }

        #endregion

        #region Event

        #region Toolbar Event

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            CITAD.Common.clsCommon.subDateToString(this.txtDate.Text);
            // Query reloads the active tab, View and Report act on the ticked rows of the active
            // tab, and Close clears this page's Session keys before going to Default.aspx.
            switch (e.Item.Value)
            {
                case "tsbQuery":
                    // The query reuses the tab-change handler, so a manual refresh and a tab
                    // switch build the same filters.
                    this.TabContainer1_ActiveTabChanged1(sender, e);
                    break;
                case "tsbView":
                    this.fcnView(this.TabContainer1.ActiveTabIndex);
                    break;
                case "tsbReport":
                    this.fcnPrint(this.TabContainer1.ActiveTabIndex);
                    break;
                case "tsbClose":
                    this.fcnRemoveSession();
                    Response.Redirect("~/Default.aspx", false);
                    break;
            }
        }

        #endregion

        #region Control Event
        //Thay đổi ngày hiển 
        protected void txtDate_TextChanged(object sender, EventArgs e)
        {
            //Save value textbox date to Session
            if (this.txtDate.Text.Trim() != "")
            {
                // The date is saved for Page_Load, which reads it on the next first request; it
                // does not reload the grids by itself.
                Session["strDateCIGTW"] = this.txtDate.Text;
            }
            else
            {
                // An empty box falls back to the application's CI date in dd/MM/yyyy form, the
                // same default Page_Load uses.
                Session["strDateCIGTW"] = clsCommon.fcnShortDateExact((string)Application["gstrCI_Date"]).ToString("dd/MM/yyyy");
            }
        }

        /// <summary>
        /// Remembers the chosen tab in Session and loads its grid; the same path is used by the
        /// Query button and by Page_Load.
        /// </summary>
        protected void TabContainer1_ActiveTabChanged1(object sender, EventArgs e)
        {
            int intActiveTab = this.TabContainer1.ActiveTabIndex;
            switch (intActiveTab)
            {
                case 0:
                    Session["intSelectedTab"] = 0;
                    string strTextBox_FileName = "";
                    // A new, unplaced TextBox stands in when the file grid has no rows, so its
                    // empty Text can be read below without a null check.
                    TextBox txtOutFile = new TextBox();
                    if (this.dgvOutgoingFileError.Rows.Count > 0)
                    {
                        txtOutFile = (TextBox)dgvOutgoingFileError.HeaderRow.Cells[1].FindControl("txtOutFile");
                        if (dgvOutgoingFileError.SelectedRow.Cells[1].FindControl("lblFILE_NAME") != null)
                        {
                            strTextBox_FileName = ((LinkButton)dgvOutgoingFileError.SelectedRow.Cells[1].FindControl("lblFILE_NAME")).Text;
                        }
                    }
                    // Date, file status list and ERR_CNT above zero form the base clause; it
                    // starts with WHERE, as subLoadOutgoingFileError expects.
                    string cond = " WHERE GTW.FILE_TYPE='01' AND GTW.TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(this.txtDate.Text)) + "' ";
                    cond = cond + " AND GTW.FILE_STATUS IN ('01','02','03','04','05','09') AND GTW.ERR_CNT>0 ";
                    // The header box text is stored in Session and then read back, so the file
                    // name filter is the header box text and the selected row's name read above
                    // does not take part: "ABC" gives FILE_NAME like '%ABC%', and an empty box
                    // gives no name filter.
                    Session["txtOutFile_O"] = txtOutFile.Text;
                    if (Session["txtOutFile_O"] != null)
                    {
                        strTextBox_FileName = Session["txtOutFile_O"].ToString();
                    }
                    if (strTextBox_FileName != "")
                    {
                        cond = cond + " AND GTW.FILE_NAME like '%" + strTextBox_FileName.Replace("'", "''") + "%' ";
                    }

                    //Load du lieu vao luoi
                    subLoadOutgoingFileError(cond, 0);

                    //Tra lai Textbox FileName tren grid Outgoing File
                    if (Session["txtOutFile_O"] != null)
                    {
                        ((TextBox)dgvOutgoingFileError.HeaderRow.Cells[1].FindControl("txtOutFile")).Text = Session["txtOutFile_O"].ToString();
                    }
                    break;
                case 1:
                    // The DB tab takes its filters from its own header boxes and Session inside
                    // the loader, so no clause is passed.
                    Session["intSelectedTab"] = 1;
                    //Load du lieu vao luoi
                    subLoadOutTrans_DB_NotSuccess("", 0);
                    break;
            }
        }

        protected void rdbOutgoingFiles_CheckedChanged(object sender, EventArgs e)
        {
        }

        #endregion

        #region Outgoing File Error Event
        //PageIndex Changing
        protected void dgvOutgoingFileError_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            #region Load lai du lieu sau khi thay doi PageIndex
            // Builds a clause from the header file name box, without the status and error
            // conditions the tab query uses, and stores the new page index and the current
            // selection before reloading.
            string strTextBox_FileName = "";
            string strDropDownList_Status = "";
            string cond = "";

            if (dgvOutgoingFileError.Rows.Count > 0)
            {
                strTextBox_FileName = ((TextBox)dgvOutgoingFileError.HeaderRow.Cells[1].FindControl("txtOutFile")).Text;
            }

            // strDropDownList_Status stays empty in this handler, so only the two branches that
            // compare it as not equal to "All" can run; either way the clause starts with WHERE.
            if (strTextBox_FileName != "" && strDropDownList_Status != "All")
            {
                cond = " WHERE FILE_NAME like '%" + strTextBox_FileName.Replace("'", "''") + "%' AND FILE_STATUS = '" + fcnQuoteText(strDropDownList_Status) + "' " +
                    " AND TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(this.txtDate.Text)) + "' ";
            }
            if (strTextBox_FileName != "" && strDropDownList_Status == "All")
            {
                cond = " WHERE FILE_NAME like '%" + strTextBox_FileName.Replace("'", "''") + "%' " +
                    " AND TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(this.txtDate.Text)) + "' ";
            }
            if (strTextBox_FileName == "" && strDropDownList_Status != "All")
            {
                cond = " WHERE FILE_STATUS = '" + fcnQuoteText(strDropDownList_Status) + "' " +
                    " AND TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(this.txtDate.Text)) + "'   ";
            }
            if (strTextBox_FileName == "" && strDropDownList_Status == "All")
            {
                cond = " WHERE   TRX_DATE = '" + fcnQuoteText(clsCommon.subDateToString(this.txtDate.Text)) + "'   ";
            }
            #endregion

            // The new page index is saved before the reload, because subLoadOutgoingFileError lets
            // the Session value replace the page index after binding.
            Session["intPageIndex_OutgoingFile"] = e.NewPageIndex;
            string strSelectedFILE_NAME = "";
            // The selection is read before rebinding, while SelectedDataKey still refers to the
            // page being left; the _EL keys keep the file, date and processing time in Session.
            if (dgvOutgoingFileError.Rows.Count > 0)
            {
                strSelectedFILE_NAME = dgvOutgoingFileError.SelectedDataKey["FILE_NAME"].ToString();
                Session["strOutSelectedFILE_NAME"] = strSelectedFILE_NAME;
                Session["strOutSelectedFILE_INDEX"] = dgvOutgoingFileError.SelectedIndex;
                Session["strFILE_NAME_EL"] = strSelectedFILE_NAME;
                Session["strTRX_DATE_EL"] = clsCommon.subDateToString(this.txtDate.Text);
                Session["ProcessingTime_EL"] = dgvOutgoingFileError.SelectedDataKey["PROCESSINGTIME"].ToString();
            }

            subLoadOutgoingFileError(cond, e.NewPageIndex);
        }

        //Xu ly su kien RowDataBound
        protected void dgvOutgoingFileError_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            // Numbers each data row across pages: page size 10, page index 2 and row 3 give 10 × 2
            // + 4 = 24 in cell 0.
            int intStt = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                GridViewRow grdTbdRow = e.Row;
                System.Web.UI.WebControls.Label lblStatus = (System.Web.UI.WebControls.Label)grdTbdRow.Cells[2].FindControl("lblFILE_STATUS");
                // The error link gets its text only when ERR_CNT is not "0"; on the blank
                // placeholder row the value reads as "", so cell 5 is hidden later by the loader.
                if (DataBinder.Eval(e.Row.DataItem, "ERR_CNT").ToString() != "0")
                {
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        ((LinkButton)e.Row.FindControl("lbtErrorList")).Text = "Chi tiết lỗi";
                    }
                    else if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        ((LinkButton)e.Row.FindControl("lbtErrorList")).Text = "Error detail";
                    }

                }

                intStt = e.Row.RowIndex + 1;
                Int64 intSTT = ((dgvOutgoingFileError.PageSize) * (dgvOutgoingFileError.PageIndex)) + intStt;
                e.Row.Cells[0].Text = intSTT.ToString();
                // A non-empty processing time is parsed with fcnDateExact and shown in cell 6 as
                // dd/MM/yyyy HH:mm:ss.
                if (DataBinder.Eval(e.Row.DataItem, "ProcessingTime").ToString() != "")
                {
                    string strProcessingTime = DataBinder.Eval(e.Row.DataItem, "ProcessingTime").ToString();
                    e.Row.Cells[6].Text = clsCommon.fcnDateExact(strProcessingTime).ToString("dd/MM/yyyy HH:mm:ss");
                }
            }
        }

        //Selected Change
        protected void dgvOutgoingFileError_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Keeps the previously selected file name so the transaction filters can be reset when
            // a different file is picked.
            string strSelectedFILE_NAME_old = "";
            if (Session["strOutSelectedFILE_NAME"] != null && Session["strOutSelectedFILE_NAME"].ToString() != "")
            {
                strSelectedFILE_NAME_old = Session["strOutSelectedFILE_NAME"].ToString();
            }
            // The current transaction header filters are saved to Session before they are rebuilt,
            // and cell 6 is cleared for file rows whose error count label reads "0".
            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                Session["cboOutTrxType_O"] = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedIndex;
                Session["txtOutRelationNo_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                Session["txtRCICode_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                Session["txtOutAMT_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;

                foreach (GridViewRow grdRow in dgvOutgoingFileError.Rows)
                {
                    Label lblOutStatus = (Label)grdRow.Cells[5].FindControl("lblERR_CNT");
                    if (lblOutStatus.Text == "0")
                    {
                        grdRow.Cells[6].Text = "";
                    }
                }
            }
            {
                if (dgvOutgoingFileError.Rows.Count > 0)
                {
                    string strSelectedFILE_NAME = dgvOutgoingFileError.SelectedDataKey["FILE_NAME"].ToString();
                    // Picking a different file removes the saved transaction filters and
                    // processing time, so the new file's transactions start unfiltered; picking
                    // the same file keeps them.
                    if (strSelectedFILE_NAME_old != strSelectedFILE_NAME)
                    {
                        Session.Remove("cboOutTrxType_O");
                        Session.Remove("txtOutRelationNo_O");
                        Session.Remove("txtRCICode_O");
                        Session.Remove("txtOutAMT_O");
                        Session.Remove("ProcessingTime_TRX");
                    }
                    // Selected name and index are saved so subLoadOutgoingFileError can select the
                    // same row again after later reloads.
                    Session["strOutSelectedFILE_NAME"] = strSelectedFILE_NAME;
                    Session["strOutSelectedFILE_INDEX"] = dgvOutgoingFileError.SelectedIndex;

                    //*** Private Session
                    Session["strFILE_NAME_EL"] = strSelectedFILE_NAME;
                    Session["strTRX_DATE_EL"] = clsCommon.subDateToString(this.txtDate.Text);
                    Session["ProcessingTime_EL"] = dgvOutgoingFileError.SelectedDataKey["PROCESSINGTIME"].ToString();

                    // The processing time is stored after the removal above and before
                    // subQueryTrans, which needs it to find this run's transactions.
                    Session["ProcessingTime_TRX"] = dgvOutgoingFileError.SelectedDataKey["PROCESSINGTIME"].ToString();
                    subQueryTrans(strSelectedFILE_NAME, "", 0);
                }
            }
        }

        //SelectedIndexChanging
        protected void dgvOutgoingFileError_SelectedIndexChanging(object sender, GridViewSelectEventArgs e)
        {
        }

        //Error List button Click_phần lỗi File
        protected void lbtErrorList_Click(object sender, EventArgs e)
        {
            // The value 3 is stored in Session for frmErrorList.aspx before redirecting there.
            Session["intErrorPageParent"] = 3;
            Response.Redirect("frmErrorList.aspx", false);
        }


        #endregion

        #region Tran out
        // PageIndex Changing
        protected void dgvOutgoingTransaction_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            //Load lai
            string strFILE_NAME = "";
            // The file name is read from the link in the selected file row, and the transactions
            // are reloaded at the new page with the processing time already in Session.
            if (dgvOutgoingFileError.Rows.Count > 0)
            {
                strFILE_NAME = ((LinkButton)dgvOutgoingFileError.SelectedRow.Cells[1].FindControl("lblFILE_NAME")).Text;
            }

            //Load lai lich su Tran Info
            subQueryTrans(strFILE_NAME, "", e.NewPageIndex);
        }

        //Xu ly su kien RowDataBound
        protected void dgvOutgoingTransaction_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // A row with a blank relation number link is the placeholder row, so its checkbox
                // is hidden to keep it out of View and Report.
                if (((LinkButton)e.Row.Cells[3].FindControl("lblRELATION_NO")).Text == "")
                {
                    ((HtmlInputCheckBox)e.Row.Cells[0].FindControl("chkOneOutTrans")).Visible = false;
                }
                else
                {
                    // Each real row renders its key values as attributes of its HTML table row.
                    e.Row.Attributes.Add("TRX_DATE", DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString());
                    e.Row.Attributes.Add("RELATION_NO", DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString());
                    e.Row.Attributes.Add("O_CI_CODE", DataBinder.Eval(e.Row.DataItem, "O_CI_CODE").ToString());
                }
            }
        }

       //Selected Change
        protected void dgvOutgoingTransaction_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Selecting one transaction replaces any earlier hand-over lists with lists of one
            // entry each, then opens the detail page.
            Session["arlTRX_DATE"] = null;
            Session["arlO_CI_CODE"] = null;
            Session["arlRELATION_NO"] = null;

            _ArrayListTRX_DATE = new ArrayList();
            _ArrayListO_CI_CODE = new ArrayList();
            _ArrayListRELATION_NO = new ArrayList();
            _ArrayListTRX_DATE.Add(dgvOutgoingTransaction.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(dgvOutgoingTransaction.SelectedDataKey["O_CI_CODE"].ToString());
            _ArrayListRELATION_NO.Add(dgvOutgoingTransaction.SelectedDataKey["RELATION_NO"].ToString());

            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

            Response.Redirect("frmTrxCore_View.aspx", false);
        }

        //Text Changed
        protected void OutgoingTransaction_TextChanged(object sender, EventArgs e)
        {
            try
            {
                // Saves the header filters (relation number trimmed, the others as typed) and the
                // status choice in Session; subQueryTrans then reads them back as the filter.
                if (dgvOutgoingTransaction.Rows.Count > 0)
                {
                    Session["txtOutRelationNo_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                    Session["txtRCICode_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                    Session["txtOutAMT_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
                    Session["cboOutTrxStatus_O"] = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex;
                }

                // The selected file, its index and its processing time are saved again and its
                // transactions reloaded from page 0 with the new filters.
                if (dgvOutgoingFileError.Rows.Count > 0)
                {
                    string strFILE_NAME = dgvOutgoingFileError.SelectedDataKey["FILE_NAME"].ToString();
                    Session["strOutSelectedFILE_NAME"] = strFILE_NAME;
                    Session["strOutSelectedFILE_INDEX"] = dgvOutgoingFileError.SelectedIndex;
                    Session["ProcessingTime_TRX"] = dgvOutgoingFileError.SelectedDataKey["PROCESSINGTIME"].ToString();
                    subQueryTrans(strFILE_NAME, "", 0);
                }
                // Rebinding recreated the header boxes, so focus is moved to the new box with the
                // same ID as the sender; a DropDownList sender is skipped because it cannot be
                // cast to TextBox.
                dgvOutgoingTransaction.Focus();
                if (dgvOutgoingTransaction.Rows.Count > 0 && sender.GetType().ToString() != "System.Web.UI.WebControls.DropDownList")
                {
                    if (dgvOutgoingTransaction.HeaderRow.FindControl(((TextBox)sender).ID) != null)
                    {
                        ScriptManager1.SetFocus(((TextBox)dgvOutgoingTransaction.HeaderRow.FindControl(((TextBox)sender).ID)));
                    }
                }
            }
            catch (Exception)
            {
                throw new Exception("The method or operation is not implemented.");
            }
        }

        #endregion

        #region Outgoing Process By DB Not Success
        //PageIndex Changing
        protected void grvOutgoingProcessByDBNotSuccess_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // The index is saved in Session before the reload, because the loader lets the Session
            // value replace the page index after binding.
            Session["intPageIndex_grvOutgoingProcessByDB"] = e.NewPageIndex;
            subLoadOutTrans_DB_NotSuccess("", e.NewPageIndex);
        }

        //Xu ly su kien RowDataBound
        protected void grvOutgoingProcessByDBNotSuccess_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int intStt = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Only real rows are numbered, in cell 1: page size 10, page index 1 and row 0
                // give 11; the placeholder row keeps an empty cell.
                if (DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString() != "")
                {
                    intStt = e.Row.RowIndex + 1;
                    Int64 intSTT = ((grvOutgoingProcessByDBNotSuccess.PageSize) * (grvOutgoingProcessByDBNotSuccess.PageIndex)) + intStt;
                    e.Row.Cells[1].Text = intSTT.ToString();
                }
            }
        }

        //Selected Change
        protected void grvOutgoingProcessByDBNotSuccess_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Hands a single transaction to the detail page, with the originator's O_CI_ID stored
            // under the arlO_CI_CODE key as fcnView does for this tab.
            _ArrayListTRX_DATE = new ArrayList();
            _ArrayListO_CI_CODE = new ArrayList();
            _ArrayListRELATION_NO = new ArrayList();

            _ArrayListTRX_DATE.Add(grvOutgoingProcessByDBNotSuccess.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(grvOutgoingProcessByDBNotSuccess.SelectedDataKey["O_CI_ID"].ToString());
            _ArrayListRELATION_NO.Add(grvOutgoingProcessByDBNotSuccess.SelectedDataKey["RELATION_NO"].ToString());

            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

            Response.Redirect("frmTrxCore_View.aspx", false);
        }


        //Text changed
        protected void OutgoingProcessByDBNotSuccess_TextChanged(object sender, EventArgs e)
        {
            // Saves the trimmed header filters to Session and reloads the grid; the loader prefers
            // Session values over the header boxes, so this is what makes the new filter apply.
            if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0)
            {
                Session["RelationNo_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                Session["RCICode_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[4].FindControl("txtRCICode")).Text.Trim();
                Session["AMT_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text.Trim();
                subLoadOutTrans_DB_NotSuccess("", 0);

                grvOutgoingProcessByDBNotSuccess.Focus();
                // Same focus restore as for the transaction grid: the rebuilt header box with the
                // sender's ID gets focus, and a DropDownList sender is skipped.
                if (grvOutgoingProcessByDBNotSuccess.Rows.Count > 0 && sender.GetType().ToString() != "System.Web.UI.WebControls.DropDownList")
                {
                    if (grvOutgoingProcessByDBNotSuccess.HeaderRow.FindControl(((TextBox)sender).ID) != null)
                    {
                        ScriptManager1.SetFocus(((TextBox)grvOutgoingProcessByDBNotSuccess.HeaderRow.FindControl(((TextBox)sender).ID)));
                    }
                }
            }
        }
        #endregion

        #endregion

        #region Member Variables
        private Common.CITADSession m_objCITADSession;

        /// <summary>
        /// These three lists are rebuilt before each use and handed to the detail page through
        /// Session; they are parallel, so index i in each describes the same transaction.
        /// </summary>
        private ArrayList _ArrayListTRX_DATE; 
        private ArrayList _ArrayListO_CI_CODE;
        private ArrayList _ArrayListRELATION_NO;
        #endregion

        #region Page Event
        /// <summary>
        /// Handle Load
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Only the first request sets up the page; postbacks keep the bound grids and let
                // the event handlers reload what changed.
                if (!IsPostBack)
                {
                    //Load du lieu cho Textbox Ngay on FORM
                    if (Session["strDateCIGTW"] != null && Session["strDateCIGTW"].ToString() != "")
                    {
                        // A date saved by txtDate_TextChanged is reused; otherwise the
                        // application's CI date is shown in dd/MM/yyyy form.
                        txtDate.Text = Session["strDateCIGTW"].ToString();
                    }
                    else
                    {
                        txtDate.Text = CITAD.Common.clsCommon.fcnShortDateExact((string)Application["gstrCI_Date"]).ToString("dd/MM/yyyy");
                    }
                    // The tab chosen on an earlier visit is restored from Session, otherwise tab
                    // 0, and the same handler as a tab switch loads its grid.
                    if (Session["intSelectedTab"] != null)
                    {
                        TabContainer1.ActiveTabIndex = int.Parse(Session["intSelectedTab"].ToString());
                    }
                    else
                    {
                        TabContainer1.ActiveTabIndex = 0;
                    }
                    TabContainer1_ActiveTabChanged1(sender,e);
                }
            }
            catch(Exception ex)
            {
                // A failure during the first load is only logged, so the page still renders with
                // whatever was bound before the error.
                clsCommon.fcnWriteLogFile("CITAD.Modules.CIGATEWAY_Monitoring.Web.frmCIGateWayProcError.Page_Load", ex.Message);
            }
        }
        #endregion

        #region Overridden Methods

        /// <summary>
        /// Su dung cho viec noi dia hoa
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                // Sets both the formatting culture and the UI culture of the request thread from
                // the Session language, e.g. "vi-VN" or "en-US", the two values the rest of the
                // page compares with; with no language in Session the defaults stay.
                if (Session["gstrLanguage"] != null)
                {
                    string culture = (string)Session["gstrLanguage"];
                    // A culture name that .NET does not recognise makes the constructor throw, and
                    // the exception is passed on from this method.
                    CultureInfo ci = new CultureInfo(culture);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        #endregion
    }
}
