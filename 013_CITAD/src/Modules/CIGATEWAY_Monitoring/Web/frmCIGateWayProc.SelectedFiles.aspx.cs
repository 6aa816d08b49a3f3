/*
 * Code-behind for a gateway monitoring page that loads file and transaction rows from the gateway
 * tables with concatenated SQL and binds them into GridViews. Filter values typed into grid header
 * controls are kept in Session entries and written back into the headers after each bind, because
 * binding rebuilds the header controls. An empty result gets one blank row added, so each grid
 * still renders a row and a header whose filter controls later code reads through HeaderRow. After
 * binding, type and status codes shown in labels are swapped for names from the service list and
 * status tables, picked by Session["gstrLanguage"]. Selecting an outgoing file stores its name,
 * index, date and processing time in Session and then reloads that file's transactions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Resources;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Text.RegularExpressions;
using CITAD.Data;
using CITAD.Common;
using CITAD.Core.Domain;

namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmCIGateWayProc : System.Web.UI.Page
    {
        /// <summary>
        /// Reads every row of TBLSERVICE_LIST (service code, transaction type and the English and
        /// Vietnamese names) into a DataSet. On a query failure it shows a message, logs the error
        /// message and rethrows, so the caller still receives the exception.
        /// </summary>
        private DataSet subGetTrxType()
        {
            // Tạo chuỗi SQL
            string strSQL = "SELECT SERV_CODE, TRX_TYPE, NAME_E, NAME_V " +
                            "  FROM  TBLSERVICE_LIST ";
            // This empty DataSet is replaced by the query result.
            DataSet myDataSet = new DataSet();
            CIGATEWAY.clsDataAccess objControl = new CIGATEWAY.clsDataAccess();

            try
            {
                myDataSet = objControl.ExecuteDataSet(strSQL);
                return myDataSet;
            }
            catch (Exception ex)
            {
                // Only "vi-VN" and "en-US" produce a message on screen; any other language value
                // shows nothing, but the error is still logged and rethrown.
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show("Có lỗi xảy ra trong quá trình xử lý dữ liệu");
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    MessageBox1.Show("Errors occured in data processing");
                }
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring." +
                                    "web.frmCIGATEWAYProc.subGetTrxType", ex.Message);
                throw (ex);
            }
        }

        /// <summary>
        /// Saves the outgoing-transaction header filters, then records the newly selected file in
        /// Session and reloads its transactions. The filters are saved before the selected file is
        /// compared, so they survive reselecting the same file. They are dropped when a different
        /// file is chosen. Example: the previous file is "A". Clicking "A" again keeps the saved _O
        /// filters. Clicking "B" removes them, and the transactions of "B" load unfiltered.
        /// </summary>
        protected void dgvOutgoingFile_SelectedIndexChanged(object sender, EventArgs e)
        {
            string strSelectedFILE_NAME = "";
            // An empty stored name is treated like a missing one, so on the first selection any
            // file name counts as a change.
            if (Session["strOutSelectedFILE_NAME"] != null && Session["strOutSelectedFILE_NAME"].ToString() != "")
            {
                strSelectedFILE_NAME = Session["strOutSelectedFILE_NAME"].ToString();
            }

            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                // Header controls are found by fixed cell positions. Combos are saved as their
                // SelectedIndex (int) and text boxes as their Text, so the code that restores them
                // must read the same types.
                Session["cboOutTrxType_O"] = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedIndex;
                Session["txtOutRelationNo_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                Session["txtRCICode_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                Session["txtOutAMT_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
                Session["cboOutTrxStatus_O"] = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex;

                // Clears the text in column 6 of every file row whose error-count label is exactly
                // "0". This only happens when the transaction grid has rows.
                foreach (GridViewRow r in dgvOutgoingFile.Rows)
                {
                    if (((Label)r.Cells[5].FindControl("lblERR_CNT")).Text == "0")
                    {
                        r.Cells[6].Text = "";
                    }
                }
            }

            if (dgvOutgoingFile.Rows.Count > 0)
            {
                // SelectedDataKey can only return FILE_NAME and PROCESSINGTIME if both are listed
                // in the grid's DataKeyNames.
                string strSelected = dgvOutgoingFile.SelectedDataKey["FILE_NAME"].ToString();
                if (strSelectedFILE_NAME != strSelected)
                {
                    Session.Remove("cboOutTrxType_O");
                    Session.Remove("txtOutRelationNo_O");
                    Session.Remove("txtRCICode_O");
                    Session.Remove("txtOutAMT_O");
                    Session.Remove("cboOutTrxStatus_O");
                    Session.Remove("ProcessingTime_TRX");
                }
                Session["strOutSelectedFILE_NAME"] = strSelected;
                Session["strOutSelectedFILE_INDEX"] = dgvOutgoingFile.SelectedIndex;
                Session["strFILE_NAME_EL"] = strSelected;
                // The date text box is stored in the form DateToString returns, so later queries
                // on TRX_DATE can match it.
                Session["strTRX_DATE_EL"] = DateToString(txtDate.Text);
                Session["ProcessingTime_EL"] = dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();
                Session["ProcessingTime_TRX"] = dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();
                // Reloads the selected file's transactions from page 0, with no extra condition.
                subQueryTrans(strSelected, "", 0);
            }
        }
        /// <summary>
        /// Passing false lets the current request finish its page lifecycle instead of ending the
        /// response immediately.
        /// </summary>
        protected void lbtErrorList_Click(object sender, EventArgs e)
        {
            Response.Redirect("frmErrorList.aspx", false);
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a SQL string literal: O'Hara
        /// becomes O''Hara. Null stays null, and concatenating null in C# adds nothing, so a null
        /// value becomes the empty literal ''.
        /// </summary>
        private static string fcnQuoteSql(string i_strValue)
        {
            return i_strValue == null ? null : i_strValue.Replace("'", "''");
        }

        /// <summary>
        /// Lists the transactions of one file, joined with the service list, and narrows them by
        /// the filters in the incoming-transaction grid header. It then binds the grid, replaces
        /// type and status codes with localized names, and refills the header combos.
        /// </summary>
        private void subSelectRowInTrans(string i_strFileName, string i_strWhereForm, int i_iPageIndex)
        {
            CIGATEWAY.clsDataAccess objControl = new CIGATEWAY.clsDataAccess();
            string strSQL = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, LinePosition, " +
                            " O_CI_CODE, CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE " +
            " FROM TBLSERVICE_LIST  service" +
            " JOIN TBLTRANSACTIONMSG_GTW  trans " +
            " ON service.TRX_TYPE = trans.TRX_TYPE " +
            " WHERE trans.FILE_NAME = '" + fcnQuoteSql(i_strFileName) + "' ";

            // The incoming argument is discarded; only conditions built from the header controls
            // below reach the query.
            i_strWhereForm = "";
            // Load filter cho grid
            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                // Values saved under the _IS keys are written into the header before the filters
                // are read, so a saved value overrides what was posted. The message-type combo is
                // not restored here.
                if (Session["txtSerianNo_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text
                        = Session["txtSerianNo_IS"].ToString();
                }
                if (Session["txtInRelationNo_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text
                        = Session["txtInRelationNo_IS"].ToString();
                }
                if (Session["txtOCICode_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text
                        = Session["txtOCICode_IS"].ToString();
                }
                if (Session["txtInAMT_IS"] != null)
                {
                    ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text
                        = Session["txtInAMT_IS"].ToString();
                }
                if (Session["cboInTrxStatus_IS"] != null)
                {
                    ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex = (int)Session["cboInTrxStatus_IS"];
                }

                // ListControl.Text returns the selected value, so strStatus holds the value of the
                // status combo, not its display text.
                string strMesType = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedValue;
                string strSerialNo = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                string strRelationno = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                string strOCICode = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                string strAmt = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
                string strStatus = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).Text;

                // Kiem tra message type
                if (strMesType != "" && strMesType != "All")
                {
                    i_strWhereForm = i_strWhereForm + " AND trans.TRX_TYPE='" + fcnQuoteSql(strMesType) + "' ";
                }
                // Kiem tra serial
                if (strSerialNo != "")
                {
                    // A free-text filter is matched as a substring with LIKE '%…%'. If the filter
                    // contains a quote, it is not escaped; instead " AND 1<>1 " is added, and the
                    // query returns no rows. Example: serial "12'3" gives an empty grid.
                    if (strSerialNo.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND SERIAL_NO LIKE '%" + strSerialNo + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                // Kiem tra relationno
                if (strRelationno != "")
                {
                    if (strRelationno.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + strRelationno + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                // OCI Code
                if (strOCICode != "")
                {
                    if (strOCICode.IndexOf("'") < 0)
                    {
                        i_strWhereForm = i_strWhereForm + " AND O_CI_CODE LIKE '%" + strOCICode + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                //Kiem tra AMOUNT
                if (strAmt != "")
                {
                    // Only digits are accepted. "500" matches any amount whose text contains 500,
                    // such as 1500 or 5000. "1,000" fails the pattern and forces an empty result.
                    Regex regexNumber = new Regex("^\\d*$");
                    if (regexNumber.IsMatch(strAmt) == true)
                    {
                        i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + strAmt + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                //Kiem tra CHECK_CODE
                if (strStatus != "" && strStatus != "All")
                {
                    // The status value is escaped with fcnQuoteSql because it comes from the
                    // combo, not from free text.
                    i_strWhereForm = i_strWhereForm + " AND CHECK_CODE = '" + fcnQuoteSql(strStatus) + "' ";
                }
            }

            // The base query already ends with a WHERE on FILE_NAME, so every added condition
            // starts with AND.
            strSQL += i_strWhereForm;

            DataSet myDataSet = new DataSet();
            myDataSet = objControl.ExecuteDataSet(strSQL);
            // The blank row keeps the grid's header and its filter controls rendered when nothing
            // matches.
            if (myDataSet.Tables[0].Rows.Count == 0)
            {
                myDataSet.Tables[0].Rows.Add(myDataSet.Tables[0].NewRow());
            }

            // A missing AMOUNT becomes "0" only when RELATION_NO is present, so the blank
            // placeholder row stays empty. Every other amount is replaced by
            // clsCommon.fcnFomatAmount's result.
            for (int i = 0; i < myDataSet.Tables[0].Rows.Count; i++)
            {
                if (Convert.IsDBNull(myDataSet.Tables[0].Rows[i]["AMOUNT"]))
                {
                    if (!Convert.IsDBNull(myDataSet.Tables[0].Rows[i]["RELATION_NO"]))
                    {
                        myDataSet.Tables[0].Rows[i]["AMOUNT"] = "0";
                    }
                }
                else
                {
                    myDataSet.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFomatAmount(myDataSet.Tables[0].Rows[i]["AMOUNT"]);
                }
            }

            dgvIncomingTransaction.DataSource = myDataSet.Tables[0];
            // PageIndex is set before DataBind so the bind shows the requested page.
            dgvIncomingTransaction.PageIndex = i_iPageIndex;
            dgvIncomingTransaction.DataBind();

            // lay bang Service List
            DataTable dtbService = new DataTable();
            dtbService = subGetService();

            DataSet dtsCheckCode = new DataSet();
            dtsCheckCode = subGetParams("03");

            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                Label lblTRX_TYPE = new Label();
                Label lblCheckCode = new Label();
                foreach (GridViewRow r in dgvIncomingTransaction.Rows)
                {
                    lblTRX_TYPE = (Label)r.Cells[2].FindControl("lblTRX_TYPE");
                    lblCheckCode = (Label)r.Cells[7].FindControl("lblCHECK_CODE");
                    // Each row's type label is compared with every service row and replaced by the
                    // name for the current language. For a language other than vi-VN or en-US, the
                    // raw code stays.
                    for (int i = 0; i < dtbService.Rows.Count; i++)
                    {
                        if (lblTRX_TYPE.Text == dtbService.Rows[i]["TRX_TYPE"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                lblTRX_TYPE.Text = dtbService.Rows[i]["NAME_V"].ToString();
                            }
                            else if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTRX_TYPE.Text = dtbService.Rows[i]["NAME_E"].ToString();
                            }
                        }
                    }
                    // The status code in cell 7 is swapped for Desc_VN or Desc_EN from the status
                    // table loaded with "03".
                    for (int j = 0; j < dtsCheckCode.Tables[0].Rows.Count; j++)
                    {
                        if (lblCheckCode.Text == dtsCheckCode.Tables[0].Rows[j]["Status_code"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                lblCheckCode.Text = dtsCheckCode.Tables[0].Rows[j]["Desc_VN"].ToString();
                            }
                            else if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblCheckCode.Text = dtsCheckCode.Tables[0].Rows[j]["Desc_EN"].ToString();
                            }
                        }
                    }
                }
            }

            // Load TRX_STATUS combo
            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                DropDownList cboInMessageType = new DropDownList();
                DropDownList cboInTrxStatus = new DropDownList();

                cboInMessageType = (DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType");
                cboInTrxStatus = (DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus");
                if (cboInMessageType != null)
                {
                    subLoadTrxType(cboInMessageType);
                }

                if (cboInTrxStatus != null)
                {
                    DataSet dstCheckCode = subGetParams("03", "", "'05'");

                    cboInTrxStatus.DataSource = dstCheckCode.Tables[0];
                    cboInTrxStatus.DataValueField = "Status_code";
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        cboInTrxStatus.DataTextField = "Desc_VN";
                    }
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        cboInTrxStatus.DataTextField = "Desc_EN";
                    }

                    cboInTrxStatus.DataBind();
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        cboInTrxStatus.Items.Insert(0, new ListItem("Tất cả", "All"));
                    }
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        cboInTrxStatus.Items.Insert(0, new ListItem("All", "All"));
                    }
                    // Resets the combo to "All" first; a saved index restored below replaces this.
                    cboInTrxStatus.SelectedIndex = 0;

                    // The saved filter values are written again because the earlier restore went
                    // into header controls that the bind replaced. Saved status indexes count the
                    // inserted "All" item, so index 0 means All.
                    if (Session["txtSerianNo_IS"] != null)
                    {
                        ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text
                            = Session["txtSerianNo_IS"].ToString();
                    }
                    if (Session["txtInRelationNo_IS"] != null)
                    {
                        ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text
                            = Session["txtInRelationNo_IS"].ToString();
                    }
                    if (Session["txtOCICode_IS"] != null)
                    {
                        ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text
                            = Session["txtOCICode_IS"].ToString();
                    }
                    if (Session["txtInAMT_IS"] != null)
                    {
                        ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text
                            = Session["txtInAMT_IS"].ToString();
                    }
                    if (Session["cboInTrxStatus_IS"] != null)
                    {
                        ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex
                            = (int)Session["cboInTrxStatus_IS"];
                    }
                }
            }
        }

        /// <summary>
        /// Loads gateway file rows into the incoming file grid, selects the first row and then
        /// loads the transactions of that row's file name.
        /// </summary>
        private void subLoadOutgoingFileNotTransIN(string i_strWhere, int i_intPageIndex)
        {
            string strSQL = "SELECT FILE_NAME,TRX_DATE,CREATE_TIME,FILE_STATUS,FILE_TYPE, TRX_CNT, SUCC_CNT, ERR_CNT " +
                            "FROM TBLFILES_GTW ";
            // The clause is appended right after the table name, so a non-empty value must begin
            // with its own keyword, such as WHERE.
            if (i_strWhere.Length > 0)
            {
                strSQL += i_strWhere;
            }

            DataSet myDataSet = new DataSet();
            CIGATEWAY.clsDataAccess objControl = new CIGATEWAY.clsDataAccess();

            try
            {
                myDataSet = objControl.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                // On a query failure the error is shown and logged, and the method returns before
                // the grid, the total label or the transaction load are touched.
                MessageBox1.Show("MORG162" + ": " +
                               CITAD.Common.clsCommon.fcnGetMessage("MORG162"),
                               MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring." +
                                "web.frmCIGATEWAYProc.subLoadOutgoingFileNotTransIN", ex.Message);
                return;
            }

            if (myDataSet == null)
            {
                lblTotalInFile.Text = " 0";
            }
            else
            {
                // The total is read before the placeholder row is added, so an empty result shows
                // " 0".
                lblTotalInFile.Text = " " + myDataSet.Tables[0].Rows.Count;
            }

            if (myDataSet != null)
            {
                if (myDataSet.Tables[0].Rows.Count == 0)
                {
                    myDataSet.Tables[0].Rows.Add(myDataSet.Tables[0].NewRow());
                }

                dgvIncomingFileResult.DataSource = myDataSet.Tables[0];
                dgvIncomingFileResult.PageIndex = i_intPageIndex;
                dgvIncomingFileResult.DataBind();
                // The first row is selected after every load, matching the file passed to
                // subQueryTransIN below.
                dgvIncomingFileResult.SelectedIndex = 0;

                if (Session["txtInFileName_I"] != null)
                {
                    ((TextBox)dgvIncomingFileResult.HeaderRow.Cells[2].FindControl("txtInFileName")).Text
                        = Session["txtInFileName_I"].ToString();
                }

                // Only the placeholder row can have an empty file-name link; its first cell is
                // then blanked.
                if (dgvIncomingFileResult.Rows.Count == 1 &&
                        ((LinkButton)dgvIncomingFileResult.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text == "")
                {
                    dgvIncomingFileResult.Rows[0].Cells[0].Text = "";
                }
            }

            // With the placeholder row, the name is "" and the transaction load receives an empty
            // file name.
            string strSelected = ((LinkButton)dgvIncomingFileResult.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text;
            subQueryTransIN(strSelected, "", 0);
        }

        /// <summary>
        /// Lists the outgoing transactions for the date in txtDate that were sent by this bank. The
        /// result is filtered by the header fields, the saved Session values and the chosen
        /// transaction group, then paged, localized and bound, and the header controls are rebuilt.
        /// </summary>
        private void subLoadOutTrans_DB(string i_strWhereForm, int i_intPageIndex)
        {
            CIGATEWAY.clsDataAccess objControl = new CIGATEWAY.clsDataAccess();

            string strABID = "";
            CITAD.Data.TBLCI_LISTModule objCommon = new CITAD.Data.TBLCI_LISTModule();
            CITAD.Core.Domain.TBLCI_LIST objCI = new CITAD.Core.Domain.TBLCI_LIST();
            // The bank is looked up by the BANK_ID setting parsed as a long. If GetById returns
            // null, strABID stays "" and the query matches only rows with an empty O_CI_CODE.
            objCI = objCommon.GetById(long.Parse(clsCommon.fcnGetENVControl("BANK_ID").ToString()));
            if (objCI != null)
            {
                strABID = objCI.CI_CODE;
            }

            string strOutTransSQL = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, O_CI_CODE, CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE " +
            " FROM TBLSERVICE_LIST  service" +
            " JOIN TBLTRANSACTIONMSG_GTW  trans " +
            " ON service.TRX_TYPE = trans.TRX_TYPE " +
            " WHERE trans.TRX_DATE = '" + fcnQuoteSql(DateToString(txtDate.Text)) + "' AND  O_CI_CODE = '" + strABID + "' ";

            // The argument is discarded; the conditions are rebuilt below from the header controls
            // and Session.
            i_strWhereForm = "";
            // Load filter cho grid
            if (grvOutgoingProcessByDB.Rows.Count > 0)
            {
                // Saved filter values are pushed into the header before it is read. The status
                // combo is restored from the same Session index used for the query below.
                if (Session["RelationNo_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text
                        = Session["RelationNo_OutgoingProcessByDB"].ToString();
                }
                if (Session["RCICode_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[4].FindControl("txtRCICode")).Text
                        = Session["RCICode_OutgoingProcessByDB"].ToString();
                }
                if (Session["AMT_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text
                        = Session["AMT_OutgoingProcessByDB"].ToString();

                }
                if (Session["TrxStatus_OutgoingProcessByDB"] != null)
                {
                    ((DropDownList)grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex
                        = int.Parse(Session["TrxStatus_OutgoingProcessByDB"].ToString());
                }
            }

            string strRelationNo = "";
            string strR_CI_Code = "";
            string strAmt = "";
            string strStatus = "";
            if (grvOutgoingProcessByDB.Rows.Count > 0)
            {
                strRelationNo = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                strR_CI_Code = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                strAmt = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
                strStatus = ((DropDownList)grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedValue;
            }

            // Session values, when present, override the header text read just above.
            if (Session["RelationNo_OutgoingProcessByDB"] != null)
            {
                strRelationNo = Session["RelationNo_OutgoingProcessByDB"].ToString();
            }
            if (Session["RCICode_OutgoingProcessByDB"] != null)
            {
                strR_CI_Code = Session["RCICode_OutgoingProcessByDB"].ToString();
            }
            if (Session["AMT_OutgoingProcessByDB"] != null)
            {
                strAmt = Session["AMT_OutgoingProcessByDB"].ToString();
            }

            // The saved index counts the "All" item at index 0, so it maps to data row index minus
            // one. Example: index 2 picks row 1 of the status subset, and its Status_code becomes
            // the filter. Index 0 leaves the value read from the header combo.
            int intTrxStatusIndex;
            if (Session["TrxStatus_OutgoingProcessByDB"] != null)
            {
                intTrxStatusIndex = int.Parse(Session["TrxStatus_OutgoingProcessByDB"].ToString());
                if (intTrxStatusIndex > 0)
                {
                    if (subGetParams("03", "", "'00','01','02','03','04'").Tables[0].Rows[intTrxStatusIndex - 1]["Status_code"] != null)
                    {
                        strStatus = subGetParams("03", "", "'00','01','02','03','04'").Tables[0].Rows[intTrxStatusIndex - 1]["Status_code"].ToString();
                    }
                    else
                    {
                        strStatus = "";
                    }

                }
            }

            // Here a filter containing a quote, or a non-digit amount, is dropped and no condition
            // is added. The query still returns all rows for the date rather than none.
            if (strRelationNo != "" && strRelationNo.IndexOf("'") < 0)
            {
                i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + strRelationNo + "%' ";
            }
            if (strR_CI_Code != "" && strR_CI_Code.IndexOf("'") < 0)
            {
                i_strWhereForm = i_strWhereForm + " AND R_CI_CODE LIKE '%" + strR_CI_Code + "%' ";
            }
            if (strAmt != "")
            {
                Regex regexNumber = new Regex("^\\d*$");
                if (regexNumber.IsMatch(strAmt))
                {
                    i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + strAmt + "%' ";
                }
            }
            // A specific status adds an equality test. "All" excludes CHECK_CODE '05'. An empty
            // status adds no status condition.
            if (strStatus != "" && strStatus != "All")
            {
                i_strWhereForm = i_strWhereForm + " AND CHECK_CODE = '" + fcnQuoteSql(strStatus) + "' ";
            }
            if (strStatus != "" && strStatus == "All")
            {
                // Khi câu đối số All thì loại bỏ status 05 là giao dịch bị chặn
                i_strWhereForm = i_strWhereForm + " AND CHECK_CODE != '05' ";
            }

            strOutTransSQL += i_strWhereForm;
            CITAD.Data.clsDAL datAccess = new CITAD.Data.clsDAL();
            // The function name follows the database type: SUBSTRING for MSSQL and SUBSTR for
            // Oracle. In both branches, the where-empty and where-non-empty cases append the same
            // type-prefix condition, apart from the case of "and". rdbGTCDiBangDB keeps types
            // starting with 20 or 30, and rdbGTTDiBangDB keeps types starting with 10. With
            // neither checked, no type condition is added. With both checked, no row can satisfy
            // both conditions.
            if (datAccess.DataBaseType == eDataBaseType.MSSQL)
            {
                if (i_strWhereForm != "")
                {
                    if (rdbGTCDiBangDB.Checked == true)
                    {
                        strOutTransSQL += " and SUBSTRING(service.TRX_TYPE,1,2) IN ('20','30') ";
                    }
                    if (rdbGTTDiBangDB.Checked == true)
                    {
                        strOutTransSQL += " and SUBSTRING(service.TRX_TYPE,1,2) IN ('10') ";
                    }
                }
                else if (i_strWhereForm == "")
                {
                    if (rdbGTCDiBangDB.Checked == true)
                    {
                        strOutTransSQL += " AND SUBSTRING(service.TRX_TYPE,1,2) IN ('20','30') ";

                    }
                    if (rdbGTTDiBangDB.Checked == true)
                    {
                        strOutTransSQL += " AND SUBSTRING(service.TRX_TYPE,1,2) IN ('10') ";
                    }
                }
            }
            else if (datAccess.DataBaseType == eDataBaseType.ORACLE)
            {

                if (i_strWhereForm != "")
                {
                    if (rdbGTCDiBangDB.Checked == true)
                    {
                        strOutTransSQL += " and SUBSTR(service.TRX_TYPE,1,2) IN ('20','30') ";
                    }
                    if (rdbGTTDiBangDB.Checked == true)
                    {
                        strOutTransSQL += " and SUBSTR(service.TRX_TYPE,1,2) IN ('10') ";
                    }
                }
                else if (i_strWhereForm == "")
                {
                    if (rdbGTCDiBangDB.Checked == true)
                    {
                        strOutTransSQL += " AND SUBSTR(service.TRX_TYPE,1,2) IN ('20','30') ";
                    }
                    if (rdbGTTDiBangDB.Checked == true)
                    {
                        strOutTransSQL += " AND SUBSTR(service.TRX_TYPE,1,2) IN ('10') ";
                    }
                }
            }

            DataSet myDataSet = new DataSet();
            // Rows are ordered by relation number.
            strOutTransSQL += " ORDER BY RELATION_NO ";
            try
            {
                myDataSet = objControl.ExecuteDataSet(strOutTransSQL);
            }
            catch (Exception ex)
            {
                MessageBox1.Show("MORG162" + ": " +
                               CITAD.Common.clsCommon.fcnGetMessage("MORG162"),
                               MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring." +
                                "web.frmCIGATEWAYProc.subLoadOutTrans_DB", ex.Message);
                return;
            }

            if (myDataSet == null)
            {
                lblTotalOutTrx.Text = " 0";
            }
            else
            {
                // The total counts real rows; the placeholder is added afterwards.
                lblTotalOutTrx.Text = " " + myDataSet.Tables[0].Rows.Count;
            }

            if (myDataSet.Tables[0].Rows.Count == 0)
            {
                myDataSet.Tables[0].Rows.Add(myDataSet.Tables[0].NewRow());
            }

            // DBNull.ToString() is "", so the placeholder row keeps an empty amount. Rows with a
            // relation number and a missing amount show "0", and other amounts are formatted by
            // fcnFormatAmountGTW.
            for (int i = 0; i < myDataSet.Tables[0].Rows.Count; i++)
            {
                if (Convert.IsDBNull(myDataSet.Tables[0].Rows[i]["AMOUNT"]))
                {
                    if (myDataSet.Tables[0].Rows[i]["RELATION_NO"].ToString() != "")
                    {
                        myDataSet.Tables[0].Rows[i]["AMOUNT"] = "0";
                    }
                }
                else
                {
                    myDataSet.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFormatAmountGTW(myDataSet.Tables[0].Rows[i]["AMOUNT"].ToString());
                }
            }
            // Thiet lap so dong tren 1 trang
            string strRowPerPage = clsCommon.fcnGetENVControl("GRID_SIZE");
            // An empty GRID_SIZE setting gives 10 rows per page. Any other value goes through
            // int.Parse, which throws if the value is not numeric. The page size is set before
            // binding so paging uses it.
            if (strRowPerPage == "")
            {
                grvOutgoingProcessByDB.PageSize = 10;
            }
            else
            {
                grvOutgoingProcessByDB.PageSize = int.Parse(strRowPerPage);
            }

            grvOutgoingProcessByDB.DataSource = myDataSet.Tables[0];
            grvOutgoingProcessByDB.PageIndex = i_intPageIndex;
            grvOutgoingProcessByDB.DataBind();

            // The Session page index is assigned after DataBind, so the bound rows come from
            // i_intPageIndex. When the key is absent it is set to 0.
            if (Session["intPageIndex_grvOutgoingProcessByDB"] != null)
            {
                grvOutgoingProcessByDB.PageIndex = int.Parse(Session["intPageIndex_grvOutgoingProcessByDB"].ToString());
            }
            else
            {
                Session["intPageIndex_grvOutgoingProcessByDB"] = 0;
            }


            // A single row with an empty relation-number link is the placeholder, so every control
            // in its first cell is hidden.
            if (grvOutgoingProcessByDB.Rows.Count == 1 && ((LinkButton)grvOutgoingProcessByDB.Rows[0].Cells[3].FindControl("lblRELATION_NO")).Text == "")
            {
                for (int j = 0; j < grvOutgoingProcessByDB.Rows[0].Cells[0].Controls.Count; j++)
                {
                    grvOutgoingProcessByDB.Rows[0].Cells[0].Controls[j].Visible = false;
                }
            }


            // Load ben Service LIST
            DataTable dtbService = new DataTable();
            dtbService = subGetService();

            DataSet dtsCheckCode = new DataSet();
            dtsCheckCode = subGetParams("03");

            if (grvOutgoingProcessByDB.Rows.Count > 0)
            {
                Label lblTRX_TYPE = new Label();
                Label lblCheckCode = new Label();
                foreach (GridViewRow r in grvOutgoingProcessByDB.Rows)
                {
                    lblTRX_TYPE = (Label)r.Cells[2].FindControl("lblTRX_TYPE");
                    lblCheckCode = (Label)r.Cells[6].FindControl("lblCHECK_CODE");
                    for (int i = 0; i < dtbService.Rows.Count; i++)
                    {
                        if (lblTRX_TYPE.Text == dtbService.Rows[i]["TRX_TYPE"].ToString())
                        {
                            // Unlike the incoming grid, the type label here always takes NAME_V,
                            // whatever the language.
                            lblTRX_TYPE.Text = dtbService.Rows[i]["NAME_V"].ToString();
                        }
                    }

                    // Each status label is compared with every status row and replaced by the
                    // description for the current language.
                    for (int j = 0; j < dtsCheckCode.Tables[0].Rows.Count; j++)
                    {
                        if (lblCheckCode == null)
                        {
                            lblCheckCode.Text = "";
                        }
                        else if (lblCheckCode.Text == dtsCheckCode.Tables[0].Rows[j]["Status_code"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                lblCheckCode.Text = dtsCheckCode.Tables[0].Rows[j]["Desc_VN"].ToString();
                            }
                            else if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblCheckCode.Text = dtsCheckCode.Tables[0].Rows[j]["Desc_EN"].ToString();
                            }
                        }
                    }
                }
            }


            // Load TRX_STATUS combo
            if (grvOutgoingProcessByDB.Rows.Count > 0)
            {


                DropDownList cboOutTrxStatus = new DropDownList();


                // DataBind rebuilt the header, so the status combo is refilled from the same
                // status subset used above to map saved indexes.
                cboOutTrxStatus = (DropDownList)grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("cboOutTrxStatus");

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
                // "All" is inserted at index 0 only for vi-VN and en-US. For any other language
                // the indexes below point one row earlier in the status list.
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
                    // With no Tab2 value saved, index 3 is selected, which is the third status row
                    // after "All".
                    cboOutTrxStatus.SelectedIndex = 3;
                }

                if (grvOutgoingProcessByDB.Rows.Count > 0)
                {
                    if (Session["RelationNo_OutgoingProcessByDB"] != null)
                    {
                        ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text
                            = Session["RelationNo_OutgoingProcessByDB"].ToString();

                    }
                    if (Session["RCICode_OutgoingProcessByDB"] != null)
                    {
                        ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[4].FindControl("txtRCICode")).Text
                            = Session["RCICode_OutgoingProcessByDB"].ToString();

                    }
                    if (Session["AMT_OutgoingProcessByDB"] != null)
                    {
                        ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text
                            = Session["AMT_OutgoingProcessByDB"].ToString();

                    }
                    // This restore runs last, so a saved TrxStatus_OutgoingProcessByDB index
                    // replaces the Tab2 or default selection set above.
                    if (Session["TrxStatus_OutgoingProcessByDB"] != null)
                    {
                        ((DropDownList)grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex
                            = int.Parse(Session["TrxStatus_OutgoingProcessByDB"].ToString());
                    }
                }

            }
        }
    }
}
