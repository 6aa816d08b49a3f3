/*
 * Lists the gateway's files from TBLFILES_GTW and the transaction messages of the selected file,
 * translating stored codes into Vietnamese or English text. subLoadOutgoingFile and
 * subLoadOutgoingFileNotTrans fill dgvOutgoingFile and then call subQueryTrans, which fills
 * dgvOutgoingTransaction for the chosen file. State passes between these methods and across
 * postbacks through Session keys: filter values and selected indexes,
 * Session["ProcessingTime_TRX"] for the selected file, and Session["gstrLanguage"], which picks
 * the text column. The subGetParams overloads, subGetService, subLoadFileStatus and subLoadTrxType
 * supply lookup rows for the labels and for the header filter dropdowns.
 */
using System;
using System.Data; //Include thư viện mã nguồn System.Data
using System.Data.SqlClient; //Include thư viện mã nguồn System.Data.SqlClient
using System.Text.RegularExpressions;//Thêm vào đầu pgm 
using System.Web.UI.WebControls;
using CIGATEWAY;

using CITAD.Modules.CIGATEWAY_Monitoring.Web;

using CITAD.Common;

namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmCIGateWayProc : System.Web.UI.Page
    {
        //Escape a value placed inside a quoted SQL literal
        private static string fcnSqlEscape(string i_strValue)
        {
            // Doubles each single quote so the value can sit between quotes in a SQL literal, e.g.
            // a'b becomes a''b; a null value becomes an empty string.
            return i_strValue == null ? "" : i_strValue.Replace("'", "''");
        }

        //Load list outgoing files:
        private void subLoadOutgoingFile(string i_strWhere, int i_intPageIndex)
        {
            // Builds the file-list query, binds it to dgvOutgoingFile, shows totals, and then
            // loads the selected file's transactions through subQueryTrans.
            string strQuery = "SELECT FILE_NAME,TRX_DATE,CREATE_TIME,FILE_STATUS,FILE_TYPE, TRX_CNT, SUCC_CNT, ERR_CNT, FileErrorMsg, ProcessingTime FROM TBLFILES_GTW ";
            // A non-empty i_strWhere is appended straight after the table name, so it must be a
            // complete clause starting with WHERE; the FILE_TYPE filters below then join it with
            // AND.
            if (i_strWhere.Length > 0)
            {
                strQuery = strQuery + i_strWhere;
            }
            // The radio buttons choose the FILE_TYPE code. If neither is checked, no FILE_TYPE
            // condition is added and every file type matching i_strWhere is listed.
            if (rdbOutgoingFiles.Checked && i_strWhere.Length > 0)
            {
                strQuery = strQuery + " AND FILE_TYPE = '01' ";
            }
            else if (rdbOutgoingFiles.Checked && i_strWhere.Length == 0)
            {
                strQuery = strQuery + " WHERE FILE_TYPE = '01' ";
            }

            if (rdbOutgoingFilesResult.Checked && i_strWhere.Length > 0)
            {
                strQuery = strQuery + " AND FILE_TYPE = '02' ";
            }
            else if (rdbOutgoingFilesResult.Checked && i_strWhere.Length == 0)
            {
                strQuery = strQuery + " WHERE FILE_TYPE = '02' ";
            }

            // Newest processing runs come first, so index 0 of an unfiltered list is the latest
            // file.
            strQuery = strQuery + " ORDER BY ProcessingTime DESC ";
            DataSet dstRef = new DataSet();
            clsDataAccess objDA = new clsDataAccess();
            try
            {
                dstRef = objDA.ExecuteDataSet(strQuery);
            }
            catch (Exception exp)
            {
                // On a query failure the user sees MORG162, the error is logged, and the grids and
                // totals keep their previous contents.
                MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), CITAD.Common.MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subLoadOutgoingFile", exp.Message);
                return;
            }
            if (dstRef == null)
            {
                lblTotalOutFile.Text = " 0"; lblTotalSucc_Trx.Text = " 0"; lblTotalErr_Trx.Text = " 0";
            }
            else
            {
                // The count is taken before any blank placeholder row is added below, so an empty
                // result shows 0 files.
                lblTotalOutFile.Text = " " + dstRef.Tables[0].Rows.Count;


                //sum successful trx
                Int64 intSucc = 0;
                // Sums SUCC_CNT over every returned row, not just the visible page; e.g. rows with
                // 3 and 5 give 8.
                for (int i = 0; i < dstRef.Tables[0].Rows.Count; i++)
                {
                    intSucc = intSucc + Int64.Parse(dstRef.Tables[0].Rows[i]["SUCC_CNT"].ToString());
                }
                lblTotalSucc_Trx.Text = Convert.ToString(intSucc);

                //sum error trx
                Int64 intFileg = 0;
                for (Int64 i = 0; i < dstRef.Tables[0].Rows.Count; i++)
                {
                    // Same summing for ERR_CNT; e.g. rows with 1, 0 and 2 give 3.
                    intFileg = Int64.Parse(intFileg.ToString()) + Int64.Parse(dstRef.Tables[0].Rows[(int)i]["ERR_CNT"].ToString());

                }
                lblTotalErr_Trx.Text = Convert.ToString(intFileg);

            }
            if (dstRef != null)
            {

                // An empty result gets one blank row so the grid still renders its header row,
                // which holds the filter controls read later.
                if (dstRef.Tables[0].Rows.Count == 0)
                {
                    dstRef.Tables[0].Rows.Add(dstRef.Tables[0].NewRow());
                }
                dgvOutgoingFile.DataSource = dstRef.Tables[0];
                dgvOutgoingFile.PageIndex = i_intPageIndex;
                dgvOutgoingFile.DataBind();

                // A page index saved in session is applied after the bind and takes precedence
                // over i_intPageIndex.
                if (Session["intPageIndex_OutgoingFile"] != null)
                {
                    dgvOutgoingFile.PageIndex = Int32.Parse(Session["intPageIndex_OutgoingFile"].ToString());
                }

                if (Session["strOutSelectedFILE_INDEX"] != null)
                {
                    // The saved selection is used only if it exists among the rows of the current
                    // page; e.g. a saved 12 on a page of 10 rows falls back to row 0.
                    if (Int32.Parse(Session["strOutSelectedFILE_INDEX"].ToString()) < dgvOutgoingFile.Rows.Count)
                    {
                        dgvOutgoingFile.SelectedIndex = Int32.Parse(Session["strOutSelectedFILE_INDEX"].ToString());
                    }
                    else
                    {
                        dgvOutgoingFile.SelectedIndex = 0;
                    }
                }
                else
                {
                    dgvOutgoingFile.SelectedIndex = 0;
                }

                // Must be stored before subQueryTrans runs, because subQueryTrans reads this key
                // to match transactions to the selected file's processing run.
                if (dgvOutgoingFile.Rows.Count > 0)
                {
                    Session["ProcessingTime_TRX"] = dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();
                }

                string strKeyFileName = "";
                if (dgvOutgoingFile.Rows.Count > 0)
                {
                    strKeyFileName = dgvOutgoingFile.SelectedDataKey["FILE_NAME"].ToString();
                }
                // Transactions always start on page 0 after the file list is reloaded; for the
                // blank placeholder row the file name is empty.
                subQueryTrans(strKeyFileName, "", 0);

                Label lblFILE_STATUS = new Label();
                //load label file status
                foreach (GridViewRow rowOutU in dgvOutgoingFile.Rows)
                {
                    // Cell 2 holds the raw FILE_STATUS code, which is replaced by its description
                    // from status type 01, with one lookup per row.
                    lblFILE_STATUS = (Label)rowOutU.Cells[2].FindControl("lblFILE_STATUS");
                    DataSet dS = new DataSet();
                    dS = subGetParams("01", lblFILE_STATUS.Text.Trim());
                    if (dS != null)
                    {
                        // A code with no match in Status_list is blanked instead of being shown
                        // raw.
                        if (dS.Tables[0].Rows.Count == 0)
                        {
                            lblFILE_STATUS.Text = "";
                        }
                    }
                    if (dS != null && dS.Tables[0].Rows.Count > 0)
                    {
                        // For a language other than vi-VN or en-US, the matched label keeps the
                        // raw code.
                        if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            lblFILE_STATUS.Text = dS.Tables[0].Rows[0]["Desc_VN"].ToString();
                        }
                        else
                        {
                            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblFILE_STATUS.Text = dS.Tables[0].Rows[0]["Desc_EN"].ToString();
                            }
                        }
                    }
                }

                //Keep query header
                if (dgvOutgoingFile.Rows.Count > 0)
                {
                    // The status dropdown is filled only while it is empty, so a rebind does not
                    // reset the user's choice; the restore casts the session value, so it must be
                    // stored as an int.
                    DropDownList ddlFileStatus = (DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus");
                    if (ddlFileStatus.Items.Count == 0)
                    {
                        subLoadFileStatus(ddlFileStatus);

                        if (Session["cboFileStatus_O"] != null)
                        {
                            ((DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedIndex = (int)Session["cboFileStatus_O"];
                        }

                    }
                    // Puts the saved file-name filter text back into the header box after the grid
                    // rebinds.
                    if (Session["txtOutFile_O"] != null)
                    {
                        ((TextBox)dgvOutgoingFile.HeaderRow.Cells[1].FindControl("txtOutFile")).Text = Session["txtOutFile_O"].ToString();
                    }


                }
            }

            // A single row with an empty file-name link is the placeholder added above; its
            // controls in cell 6 are hidden and cell 0 is cleared so nothing can be acted on.
            if (dgvOutgoingFile.Rows.Count == 1 && ((LinkButton)dgvOutgoingFile.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text.Trim() == "")
            {
                for (int i = 0; i < dgvOutgoingFile.Rows[0].Cells[6].Controls.Count; i++)
                {
                    dgvOutgoingFile.Rows[0].Cells[6].Controls[i].Visible = false;
                }
                dgvOutgoingFile.Rows[0].Cells[0].Text = "";
            }
        }

        /// <summary>
        /// Variant of the file list that adds no FILE_TYPE filter, no ordering and no totals, and
        /// always selects row 0; database errors here are not caught.
        /// </summary>
        private void subLoadOutgoingFileNotTrans(string i_strWhere, int i_intPageIndex)
        {
            // Selects UPDATE_TIME where subLoadOutgoingFile selects ProcessingTime.
            string strQuery = "SELECT FILE_NAME,TRX_DATE,CREATE_TIME,FILE_STATUS,FILE_TYPE, TRX_CNT, SUCC_CNT, ERR_CNT, FileErrorMsg, UPDATE_TIME FROM TBLFILES_GTW ";
            if (i_strWhere.Length > 0)
            {
                strQuery = strQuery + i_strWhere;
            }
            DataSet dstRef = new DataSet();
            clsDataAccess objDA = new clsDataAccess();
            dstRef = objDA.ExecuteDataSet(strQuery);
            if (dstRef != null)
            {
                if (dstRef.Tables[0].Rows.Count == 0)
                {
                    dstRef.Tables[0].Rows.Add(dstRef.Tables[0].NewRow());
                }
                dgvOutgoingFile.DataSource = dstRef.Tables[0];
                dgvOutgoingFile.PageIndex = i_intPageIndex;
                dgvOutgoingFile.DataBind();
                // Selection is fixed at row 0, so the file name read from row 0 below is also the
                // selected file.
                dgvOutgoingFile.SelectedIndex = 0;
                // Hides the controls in cell 6 of the placeholder row, as in subLoadOutgoingFile,
                // but leaves cell 0 untouched.
                if (dgvOutgoingFile.Rows.Count == 1 && ((LinkButton)dgvOutgoingFile.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text.Trim() == "")
                {
                    for (int i = 0; i < dgvOutgoingFile.Rows[0].Cells[6].Controls.Count; i++)
                    {
                        dgvOutgoingFile.Rows[0].Cells[6].Controls[i].Visible = false;
                    }
                }
            }
            // Same per-row translation of FILE_STATUS codes as in subLoadOutgoingFile.
            if (dstRef.Tables[0].Rows.Count > 0)
            {
                Label lblFILE_STATUS = new Label();
                //load label file status
                foreach (GridViewRow rowOutU in dgvOutgoingFile.Rows)
                {
                    lblFILE_STATUS = (Label)rowOutU.Cells[2].FindControl("lblFILE_STATUS");
                    DataSet dS = new DataSet();
                    dS = subGetParams("01", lblFILE_STATUS.Text.Trim());
                    if (dS != null)
                    {
                        if (dS.Tables[0].Rows.Count == 0)
                        {
                            lblFILE_STATUS.Text = "";
                        }
                    }
                    if (dS != null && dS.Tables[0].Rows.Count > 0)
                    {
                        if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            lblFILE_STATUS.Text = dS.Tables[0].Rows[0]["Desc_VN"].ToString();
                        }
                        else
                        {
                            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblFILE_STATUS.Text = dS.Tables[0].Rows[0]["Desc_EN"].ToString();
                            }
                        }
                    }
                }
            }
            string i_strFileName = "";
            // For the placeholder row this is an empty name, so subQueryTrans matches no file.
            i_strFileName = ((LinkButton)dgvOutgoingFile.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text;
            // Session["ProcessingTime_TRX"] is not updated here, so subQueryTrans filters by the
            // value left from the last subLoadOutgoingFile call.
            subQueryTrans(i_strFileName, "", dgvOutgoingFile.PageIndex);
            DropDownList ddlFileStatus1 = new DropDownList();
            if (dgvOutgoingFile.Rows.Count > 0)
            {
                ddlFileStatus1 = (DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus");
                // Unlike subLoadOutgoingFile, the status dropdown is always refilled, which resets
                // it to "All" before the session value is restored below.
                subLoadFileStatus(ddlFileStatus1);
            }
            // Header text is written back even when empty, clearing any stale filter text.
            if (Session["txtOutFile_O"] != null)
            {
                ((TextBox)dgvOutgoingFile.HeaderRow.Cells[1].FindControl("txtOutFile")).Text = Session["txtOutFile_O"].ToString();
            }
            else
            {
                ((TextBox)dgvOutgoingFile.HeaderRow.Cells[1].FindControl("txtOutFile")).Text = "";
            }
            // Convert.ToInt32 on the string form accepts the saved index whether it was stored as
            // an int or as a string.
            if (Session["cboFileStatus_O"] != null)
            {
                ((DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedIndex = Convert.ToInt32(Session["cboFileStatus_O"].ToString());
            }
            else
            {
                ((DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Fills dgvOutgoingTransaction with the transactions of one file. The base query depends
        /// on the radio button, the filters come from the grid's own header controls and session,
        /// and the header dropdowns are filled only on the first bind.
        /// </summary>
        private void subQueryTrans(string i_strFileName, string i_strWhereForm, int i_iPageIndex)
        {
            clsDataAccess objDA = new clsDataAccess();
            string FileProcessingTime = "";
            // Empty when the key is absent, which makes the outgoing-file query below match only
            // rows whose FileProcessingTime equals an empty string.
            if (Session["ProcessingTime_TRX"] != null)
            {
                FileProcessingTime = Session["ProcessingTime_TRX"].ToString();
            }
            string i_strQuery = "";
            // For files, the lookup uses FILE_NAME plus the processing run time, with DISTINCT
            // over the joined service rows.
            if (rdbOutgoingFiles.Checked == true)
            {
                i_strQuery = " " +
                    "SELECT distinct " +
                    "NAME_E, NAME_V, " +
                    "RELATION_NO," +
                    "R_CI_CODE," +
                    "AMOUNT," +
                    "O_CI_CODE," +
                    "CHECK_CODE," +
                    "SERV_CODE," +
                    "SERIAL_NO," +
                    "service.TRX_TYPE, " +
                    "trans.TRX_DATE, " +
                    "FileProcessingTime, LinePosition  " +

                    "FROM " +
                    "TBLSERVICE_LIST  service " +
                    "JOIN " +
                    "TBLTRANSACTIONMSG_GTW  trans  " +
                    "ON "+
                    "service.TRX_TYPE = trans.TRX_TYPE   " +

                    "WHERE " +
                    "trans.FILE_NAME = '" + fcnSqlEscape(i_strFileName) + "'" +
                    "  " +
                    "AND trans.FileProcessingTime = '" + fcnSqlEscape(FileProcessingTime) + "' " +
                    "";
            }
            else if (rdbOutgoingFilesResult.Checked == true)
            {
                // For result files, the lookup uses FILE_NAME_RESULT only, without the processing
                // time.
                i_strQuery = " " +
                    "SELECT " +
                    "NAME_E, NAME_V, " +
                    "RELATION_NO," +
                    "R_CI_CODE," +
                    "AMOUNT," +
                    "O_CI_CODE," +
                    "CHECK_CODE," +
                    "SERV_CODE," +
                    "SERIAL_NO," +
                    "service.TRX_TYPE, " +
                    "TRX_DATE " +

                  "FROM " +
                    "TBLSERVICE_LIST  service " +
                    "JOIN " +
                    "TBLTRANSACTIONMSG_GTW  trans  " +
                    "ON "+
                    "service.TRX_TYPE = trans.TRX_TYPE " +

                "WHERE " +
                    "trans.FILE_NAME_RESULT = '" + fcnSqlEscape(i_strFileName) + "' " +
                    "" +
                    "";
            }

            // The filter text is rebuilt from scratch here, so whatever the caller passed in
            // i_strWhereForm has no effect.
            i_strWhereForm = "";

            // The header filters exist only once the grid has been bound at least once; on the
            // first bind no filter is applied.
            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                // Each header control is first set from its saved session value, or reset, and
                // then read back, so session values decide the filter.
                if (Session["cboOutTrxType_O"] != null)
                {
                    ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedIndex = Convert.ToInt32(Session["cboOutTrxType_O"].ToString());
                }
                else
                {
                    ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedIndex = 0;
                }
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
                if (Session["cboOutTrxStatus_O"] != null)
                {
                    ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex = Convert.ToInt32(Session["cboOutTrxStatus_O"].ToString());
                }
                else
                {
                    ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex = 0;
                }

                // Each filter below starts with AND because the base query already has its WHERE
                // clause.
                string i_strTrxType = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedValue;
                string i_strRelationNo = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                string i_strRCICode = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                string i_strAmount = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
                string i_strCheckCode = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedValue;


                // "All" is the sentinel value inserted at index 0 by subLoadTrxType, and it means
                // no type filter.
                if (i_strTrxType != "" && i_strTrxType != "All")
                {
                    i_strWhereForm = i_strWhereForm + " AND trans.TRX_TYPE='" + fcnSqlEscape(i_strTrxType) + "' ";
                }
                if (i_strRelationNo != "")
                {
                    // A value containing a quote is not searched; the condition 1<>1 is added
                    // instead, so the grid shows no rows.
                    if (i_strRelationNo.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + i_strRelationNo + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }
                if (i_strRCICode != "")
                {
                    if (i_strRCICode.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND R_CI_CODE LIKE '%" + i_strRCICode + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }
                if (i_strAmount != "")
                {
                    // Only digits are accepted: "1500" adds AMOUNT LIKE '%1500%', while "1,500"
                    // fails the pattern and yields no rows.
                    Regex amtPattern = new Regex("^\\d*$");
                    if (amtPattern.IsMatch(i_strAmount))
                    {
                        i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + i_strAmount + "%' ";
                    }
                    else
                    {
                        i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                    }
                }
                // Matches the exact status code; "All" from the dropdown's first item skips the
                // filter.
                if (i_strCheckCode != "" && i_strCheckCode != "All")
                {
                    i_strWhereForm = i_strWhereForm + " AND CHECK_CODE = '" + fcnSqlEscape(i_strCheckCode) + "' ";
                }
            }
            i_strQuery = i_strQuery + i_strWhereForm;
            // Every query is also limited to TYPE_FLAG 0 and to the date typed in txtDate,
            // converted by DateToString.
            i_strQuery = i_strQuery + "  AND TYPE_FLAG = '0' " +
                    "AND " +
                    "trans.TRX_DATE = '" + fcnSqlEscape(DateToString(txtDate.Text.Trim())) + "'";
            // Rows appear in the LinePosition order of the file.
            i_strQuery += " ORDER BY LinePosition  ";
            DataSet dstRef = new DataSet();
            try
            {
                dstRef = objDA.ExecuteDataSet(i_strQuery);
            }
            catch (Exception exp)
            {
                // Query errors are passed to the caller without a message or a log entry here.
                throw exp;
            }


            // As in the file grid, an empty result gets one blank row so the header filters keep
            // rendering.
            if (dstRef.Tables[0].Rows.Count == 0)
            {
                dstRef.Tables[0].Rows.Add(dstRef.Tables[0].NewRow());
            }
            dgvOutgoingTransaction.DataSource = dstRef.Tables[0];
            for (int i = 0; i < dstRef.Tables[0].Rows.Count; i++)
            {
            // A missing amount becomes 0 only for rows that have a relation number, so the blank
            // placeholder row stays blank.
            if (dstRef.Tables[0].Rows[i]["AMOUNT"] == System.DBNull.Value)
                {
                    if (dstRef.Tables[0].Rows[i]["RELATION_NO"] != System.DBNull.Value)
                    {
                        dstRef.Tables[0].Rows[i]["AMOUNT"] = "0";
                    }
                }
                // Every amount present, including the 0 set above, is replaced by its display form
                // before binding.
                if (dstRef.Tables[0].Rows[i]["AMOUNT"] != System.DBNull.Value)
                {
                    dstRef.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFormatAmountGTW(dstRef.Tables[0].Rows[i]["AMOUNT"].ToString());
                }
            }
            // The rows and formatting must be final at this point, since DataBind copies them into
            // the grid.
            dgvOutgoingTransaction.PageIndex = i_iPageIndex;
            dgvOutgoingTransaction.DataBind();

            DataTable dtServ = new DataTable();
            // Both lookups run once per call and are reused for every grid row below.
            dtServ = subGetService();

            DataSet dsTrxStatusGrv = new DataSet();
            // Returns null on failure instead of throwing, which is why the status translation
            // below checks for null.
            dsTrxStatusGrv = subGetParams("03");

            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                Label lblTRX_TYPE = new Label();
                Label lblCHECK_CODE = new Label();

                foreach (GridViewRow rowTag in dgvOutgoingTransaction.Rows)
                {
                    lblTRX_TYPE = (Label)rowTag.Cells[2].FindControl("lblTRX_TYPE");
                    lblCHECK_CODE = (Label)rowTag.Cells[6].FindControl("lblCHECK_CODE");
                    for (int i = 0; i < dtServ.Rows.Count; i++)
                    {
                        // Replaces the TRX_TYPE code with the service name; this branch reads
                        // Session["gstrLanguage"] without a null check, so the key must be set.
                        if (lblTRX_TYPE.Text == dtServ.Rows[i]["TRX_TYPE"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                                lblTRX_TYPE.Text = dtServ.Rows[i]["NAME_V"].ToString();
                            if (Session["gstrLanguage"].ToString() == "en-US")
                                lblTRX_TYPE.Text = dtServ.Rows[i]["NAME_E"].ToString();

                        }
                    }
                    if (dsTrxStatusGrv != null)
                    {
                        for (int i = 0; i < dsTrxStatusGrv.Tables[0].Rows.Count; i++)
                        {
                            if (lblCHECK_CODE == null)
                            {
                                lblCHECK_CODE.Text = "";
                            }
                            else
                            {
                                // Replaces the CHECK_CODE value with its type 03 description when
                                // a Status_code matches; unmatched codes stay as they are.
                                if (lblCHECK_CODE.Text == dsTrxStatusGrv.Tables[0].Rows[i]["Status_code"].ToString())
                                {
                                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                                    {
                                        lblCHECK_CODE.Text = dsTrxStatusGrv.Tables[0].Rows[i]["Desc_VN"].ToString();
                                    }
                                    else
                                    {
                                        if (Session["gstrLanguage"].ToString() == "en-US")
                                        {
                                            lblCHECK_CODE.Text = dsTrxStatusGrv.Tables[0].Rows[i]["Desc_EN"].ToString();
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            DropDownList ddlTrxType = new DropDownList();
            DropDownList ddlTrxStatus1 = new DropDownList();

            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                // A filled type dropdown means the header was already set up on an earlier bind,
                // so nothing is rebuilt and the user's selections are kept.
                if (((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).Items.Count > 0)
                {
                    return;
                }

                ddlTrxType = (DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType");
                ddlTrxStatus1 = (DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus");
                ddlTrxType.DataSource = null;
                // Fills the type list; the saved index is then applied with a cast, so
                // Session["cboOutTrxType_O"] must hold an int.
                subLoadTrxType(ddlTrxType);
                if (Session["cboOutTrxType_O"] != null)
                {
                    ddlTrxType.SelectedIndex = (int)Session["cboOutTrxType_O"];
                }

                ddlTrxStatus1.DataSource = null;
                // Only statuses 00 to 04 of type 03 are offered, through the IN-list overload of
                // subGetParams.
                ddlTrxStatus1.DataSource = subGetParams("03", "", "'00','01','02','03','04'").Tables[0];
                ddlTrxStatus1.DataValueField = "Status_code";
                // If the language is neither vi-VN nor en-US, no text field is set and no "All"
                // item is inserted.
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    ddlTrxStatus1.DataTextField = "Desc_VN";
                }
                else
                {
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        ddlTrxStatus1.DataTextField = "Desc_EN";
                    }
                }
                ddlTrxStatus1.DataBind();
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    ddlTrxStatus1.Items.Insert(0, new ListItem("Tất cả", "All"));
                }
                else
                {
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        ddlTrxStatus1.Items.Insert(0, new ListItem("All", "All"));
                    }
                }

                // Without a saved choice, index 3 is preselected when the lookup returns at least
                // two statuses; item 0 is "All", so this is the third status in the order the
                // database returns.
                if (Session["cboOutTrxStatus_O"] == null)
                {
                    if (subGetParams("03", "", "'00','01','02','03','04'").Tables[0].Rows.Count >= 2)
                    {
                        //lay thanh cong
                        ddlTrxStatus1.SelectedIndex = 3;
                    }
                }
                else
                {
                    // A saved choice replaces that default; the cast requires an int in session.
                    ddlTrxStatus1.SelectedIndex = (int)Session["cboOutTrxStatus_O"];
                }
                // Restores the saved text filters into the newly built header.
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

        //get Service
        private DataTable subGetService()
        {
            DataTable dt = new DataTable();
            // Every service row, sorted by Vietnamese name; subQueryTrans uses it to turn TRX_TYPE
            // codes into names.
            string queryServ = " SELECT SERV_CODE, TRX_TYPE, NAME_E, NAME_V FROM TBLSERVICE_LIST order by NAME_V";
            clsDataAccess objDA = new clsDataAccess();
            DataSet dsServ = new DataSet();
            try
            {
                dsServ = objDA.ExecuteDataSet(queryServ);
                dt = dsServ.Tables[0];
                return dt;
            }
            catch (Exception exp)
            {
                // Both language branches show the same FLmsg5 message; the error is then logged
                // and thrown on, so the caller's work stops.
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                else
                {
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                    }
                }

                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", exp.Message);
                throw exp;
            }
        }

        //Load Status
        private DataSet subGetParams(string i_strStatus_Type, string i_strStatus_Code)
        {

            clsDataAccess objDA = new clsDataAccess();
            DataSet dstRef = new DataSet();
            // Looks up a single status code within a status type; subLoadOutgoingFile uses it for
            // each row's file status.
            string strQuery = " SELECT Status_type, Status_code, Desc_VN, Desc_EN  FROM Status_list "
                           + "WHERE " + "Status_type='" + fcnSqlEscape(i_strStatus_Type) + "' " + "AND " + "Status_code ='" + fcnSqlEscape(i_strStatus_Code) + "' "
                           + "ORDER BY Desc_VN ";
            try
            {
                dstRef = objDA.ExecuteDataSet(strQuery);
            }
            catch (Exception exp)
            {
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                else
                {
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                    }
                }
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", exp.Message);
                // Failures are shown to the user and logged, then thrown on to the caller.
                throw exp;

            }
            return dstRef;
        }

        //Load Status
        private DataSet subGetParams(string i_strStatus_Type, string i_strStatus_Code, string i_strIN)
        {

            clsDataAccess objDA = new clsDataAccess();
            DataSet dstRef = new DataSet();
            string strQuery = "";
            // A blank i_strIN means an exact match on i_strStatus_Code; otherwise the code must
            // fall within the IN list.
            if (i_strIN.Trim() == "")
            {
                strQuery = " SELECT Status_type, Status_code, Desc_VN, Desc_EN  FROM Status_list "
                               + "WHERE " + "Status_type='" + fcnSqlEscape(i_strStatus_Type) + "' " + "AND " + "Status_code ='" + fcnSqlEscape(i_strStatus_Code) + "' ";
            }
            else
            {
                // i_strIN is placed in the query as given, so it must already be a comma-separated
                // list of quoted codes such as '00','01'.
                strQuery = " SELECT Status_type, Status_code, Desc_VN, Desc_EN  FROM Status_list "
                                + "WHERE " + "Status_type='" + fcnSqlEscape(i_strStatus_Type) + "' " + "AND " + "Status_code IN ( " + i_strIN + ") ";
            }
            try
            {
                dstRef = objDA.ExecuteDataSet(strQuery);
            }
            catch (Exception exp)
            {
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                }
                else
                {
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        MessageBox1.Show(clsCommon.fcnGetMessage("FLmsg5"));
                    }
                }
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", exp.Message);
                // Like the two-argument overload, this shows the message, logs the error and
                // rethrows.
                throw exp;
            }
            return dstRef;
        }

        //Load Status 
        private DataSet subGetParams(string i_strStatus_Type)
        {
            clsDataAccess objDA = new clsDataAccess();
            DataSet dstRef = new DataSet();
            // Returns every status of one type sorted by Vietnamese description, and fills the
            // file-status dropdown with type 01.
            string strQuery = " SELECT Status_type, Status_code, Desc_VN, Desc_EN  FROM Status_list "
                           + "WHERE " + "Status_type='" + fcnSqlEscape(i_strStatus_Type) + "' "
                           + "ORDER BY Desc_VN ";

            try
            {
                dstRef = objDA.ExecuteDataSet(strQuery);
            }
            catch (Exception exp)
            {
                MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), CITAD.Common.MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", exp.Message);
                // This overload alone returns null on failure instead of throwing, so callers must
                // check for null.
                return null;
            }
            return dstRef;
        }

        //File status
        private void subLoadFileStatus(DropDownList i_ddlDDL)
        {
            DataSet dstRef = new DataSet(); //Tạo mới đối tượng DataSet
            // Null here means the lookup failed and MORG162 has already been shown.
            dstRef = subGetParams("01");//Lấy danh sách trạng thái file
            i_ddlDDL.DataSource = null;
            // On failure the dropdown is bound empty, so it shows no options.
            if (dstRef == null)
            { //Nếu không lấy được dữ liệu
                i_ddlDDL.DataSource = null;
                i_ddlDDL.DataBind();
                return;
            }
            i_ddlDDL.DataSource = dstRef.Tables[0];
            i_ddlDDL.DataValueField = "Status_code";
            // The text column follows the session language; this line reads the key without a null
            // check, so it must be set.
            if (Session["gstrLanguage"].ToString() == "vi-VN")
            {
                i_ddlDDL.DataTextField = "Desc_VN";
            }
            if (Session["gstrLanguage"].ToString() == "en-US")
            {
                i_ddlDDL.DataTextField = "Desc_EN";
            }
            i_ddlDDL.DataBind();
            // The "All" entry is added at index 0 with value "All", which the filters read as no
            // restriction.
            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
            {
                i_ddlDDL.Items.Insert(0, new ListItem("Tất cả", "All"));
            }
            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
            {
                i_ddlDDL.Items.Insert(0, new ListItem("All", "All"));
            }
            // A new fill always starts at "All"; callers restore any saved choice after this
            // returns.
            i_ddlDDL.SelectedIndex = 0;
        }
        private void subLoadTrxType(DropDownList i_ddlTrxStatus)
        {
            clsDataAccess objDA = new clsDataAccess();
            // Unsorted service list for the transaction-type dropdown; the value is TRX_TYPE,
            // matching the code the transaction filter compares.
            string strQuery = "SELECT SERV_CODE, TRX_TYPE, NAME_E, NAME_V " +
                             "FROM TBLSERVICE_LIST ";
            DataSet dstRef = new DataSet();

            // Database errors are not caught here and reach the caller.
            dstRef = objDA.ExecuteDataSet(strQuery);
            DataTable dtRef = new DataTable();
            dtRef = dstRef.Tables[0];

            if (dtRef != null && i_ddlTrxStatus != null)
            {
                i_ddlTrxStatus.DataSource = dtRef;
                // The stored value is the TRX_TYPE code, which subQueryTrans puts into its
                // TRX_TYPE filter.
                i_ddlTrxStatus.DataValueField = "TRX_TYPE";
                if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    i_ddlTrxStatus.DataTextField = "NAME_V";
                }
                else
                {
                    if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
                    {
                        i_ddlTrxStatus.DataTextField = "NAME_E";
                    }
                }
                i_ddlTrxStatus.DataBind();
                // Inserting "All" at 0 pushes every service down one position, so saved indexes
                // count this entry.
                if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    i_ddlTrxStatus.Items.Insert(0, new ListItem("Tất cả", "All"));
                }
                if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
                {
                    i_ddlTrxStatus.Items.Insert(0, new ListItem("All", "All"));
                }
                i_ddlTrxStatus.SelectedIndex = 0;
            }
        }

    }
}
