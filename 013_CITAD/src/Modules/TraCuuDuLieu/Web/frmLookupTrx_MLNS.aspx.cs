/*
 * Lists transactions from TBLTRANSACTIONMSG_ORG for a date range, in one direction relative to the
 * institution held in Application["gstrCI_ID"], with a status filter that changes with that
 * direction. On first load, Page_Load fills the status list, sets both date boxes to the
 * application's CI date and runs fncQuery for page 0. fncQuery builds SQL text from the date
 * boxes, the direction radio buttons and cboStatusList. It runs the query through clsDAL, then
 * fills the display-only columns of each row, partly with one extra lookup query per row. The
 * status values that subUploadStatus puts in the list must match the literal strings fncQuery
 * compares against. Checked rows can be opened in a detail page by storing their MSG_KEY values in
 * the "pstrTrxList" session list before redirecting.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using CITAD.Common;
using CITAD.Data;
using AjaxControlToolkit;

namespace CITAD.Modules.TraCuuDuLieu.Web
{
    public class frmLookupTrx_MLNS : System.Web.UI.Page
    {
        #region "--- Controls ---"
        protected ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Menu Menu1;
        protected Label lblTraCuu;
        protected Label lblNgaygiaodich;
        protected Label lblFromDate;
        protected TextBox dtpNgayGD;
        protected ImageButton imgCalendar;
        protected Label lblToDate;
        protected TextBox txtToDate;
        protected ImageButton imgCalendar1;
        protected Label lblChieuGD;
        protected RadioButton rdbDi;
        protected RadioButton rdbDen;
        protected Label lblStatus;
        protected DropDownList cboStatusList;
        protected Label lblTong;
        protected GridView grvTrxList;
        protected CalendarExtender CalendarExtender1;
        protected MaskedEditExtender MaskedEditExtender1;
        protected CalendarExtender CalendarExtender2;
        protected MaskedEditExtender MaskedEditExtender2;
        protected HiddenField hidID;
        protected CITAD.Controls.MessageBox MessageBox1;

        #endregion

        #region "--- Variables ---"
        /// <summary>
        /// Recreated on each request in Page_Load; it wraps the session list named "pstrTrxList"
        /// that subViewDetails_LenhChuyenTien clears and refills with the selected message keys.
        /// </summary>
        CITADSession objCITADSession;

        #endregion

        #region "--- Form's Events ---"
        /// <summary>
        /// Runs before Page_Load, so the culture from Session["gstrLanguage"] governs both
        /// formatting and resource lookup for the whole request; when no language is stored, the
        /// thread keeps its default culture.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string strCultureCode = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(strCultureCode);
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

        protected void Page_Load(object sender, System.EventArgs e)
        {
            objCITADSession = new CITADSession("pstrTrxList");

            // Assigned on every request, including postbacks, because MessageBox1.Show is called
            // from postback handlers such as the menu and the query validation.
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (!this.Page.IsPostBack == true)
            {
                grvTrxList.PageSize = clsCommon.fcnGetGRID_SIZE();
                // Fills the status list from the current radio state before the first fncQuery
                // reads cboStatusList.SelectedValue.
                subUploadStatus("RPC", "LF", "DI");
                // Application["gstrCI_Date"] is read as YYYYMMDD: characters 6-7 are the day, 4-5
                // the month and 0-3 the year, giving DD/MM/YYYY, the format fncQuery validates.
                dtpNgayGD.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);
                // With both bounds equal, fncQuery takes its range branch and returns a single
                // day.
                txtToDate.Text = dtpNgayGD.Text;
                fncQuery(0);
                dtpNgayGD.Focus();
            }
        }
        #endregion

        #region "-----GridView events-----"

        /// <summary>
        /// The whole query is re-run and rebound for the new page; fncQuery sets the same PageIndex
        /// again just before binding.
        /// </summary>
        protected void grvTrxList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            grvTrxList.PageIndex = e.NewPageIndex;
            fncQuery(e.NewPageIndex);
        }

        protected void grvTrxList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            // Check if the row is a data row before you assign the onmouseover and onmouseout event
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Exposes each row's MSG_KEY as an HTML attribute that client script can read.
                e.Row.Attributes.Add("msg_key", DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString());
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }
        }

        protected void grvTrxList_Sorting(object sender, GridViewSortEventArgs e)
        {
        }

        #endregion

        #region "--- RadioButtonList Event ---"

        /// <summary>
        /// Only rebuilds the status list; the grid keeps the old results until the user queries
        /// again, and the first status is reselected.
        /// </summary>
        protected void rdbDi_CheckedChanged(object sender, EventArgs e)
        {
            subUploadStatus("RPC", "LF", "DI");
        }

        protected void rdbDen_CheckedChanged(object sender, EventArgs e)
        {
            subUploadStatus("RPC", "LF", "DEN");
        }

        #endregion

        #region "----Button Events----"

        /// <summary>
        /// Dispatches on the menu item's Value; values other than the three listed do nothing.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "mnuClose":
                    Response.Redirect("~/Default.aspx");
                    break;
                case "mnuIquiry":
                    fncQuery(0);
                    break;
                case "mnuDetail":
                    subViewDetails_LenhChuyenTien();
                    break;
            }
        }

        #endregion

        #region "--- Custom's functions ---"
        /// <summary>
        /// Clears the grid, validates the dates, builds and runs the query, then post-processes
        /// each row before binding intPageIndex; on a validation failure it returns with an empty
        /// grid and a zero total.
        /// </summary>
        private void fncQuery(int intPageIndex)
        {
            // Turns the comma list of allowed transaction types into quoted SQL items, e.g. A,B
            // becomes 'A','B' for the IN clause below.
            string strListTRX_TYPE = "'" + clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.InGiayBao).Replace(",", "','") + "'";
            
            // Update label To 0
            grvTrxList.DataSource = null;
            // The reset happens before validation, so an invalid date never leaves stale rows or a
            // stale count on screen.
            grvTrxList.DataBind();
            lblTong.Text = "0";
            lblTong.Text = clsCommon.fcnGetMessage("IGB000T") + ":" + " " + "0" + " " + clsCommon.fcnGetMessage("IGB00T1");

            DateTime dTemp;
            if (dtpNgayGD.Text.Trim() != string.Empty)
            {

                // Requires exactly dd/MM/yyyy, which guarantees the fixed Substring positions used
                // further down; an empty box skips this check.
                if (!DateTime.TryParseExact(dtpNgayGD.Text.Trim(), "dd/MM/yyyy", null, System.Globalization.DateTimeStyles.None, out dTemp))
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                    return;
                }

            }

            if (txtToDate.Text.Trim() != string.Empty)
            {
                if (!DateTime.TryParseExact(txtToDate.Text.Trim(), "dd/MM/yyyy", null, System.Globalization.DateTimeStyles.None, out dTemp))
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                    return;
                }
            }

            clsDAL objDal = new clsDAL();
            // Oracle and the default use SUBSTR, and SQL Server uses SUBSTRING; both are 1-based,
            // so (RESPONSE_CODE,2,3) means characters 2 to 4.
            string strSUBSTR_FUNCTION = "SUBSTR";
            if (objDal.DataBaseType == eDataBaseType.MSSQL)
            {
                strSUBSTR_FUNCTION = "SUBSTRING";
            }
            else if (objDal.DataBaseType == eDataBaseType.ORACLE)
            {
                strSUBSTR_FUNCTION = "SUBSTR";
            }

            // No, LOAIGIAODICH, TRX_STATUS and STATUS_TNS are empty placeholder columns, filled in
            // per row after the query returns.
            string strSQL = "SELECT  "
                            + "'0' AS No,'' as LOAIGIAODICH,tblTrans.SERIAL_NO ,tblTrans.MSG_KEY ,tblTrans.RELATION_NO , tblTrans.TRX_DATE , tblTrans.O_CI_ID , "
                            + "tblTrans.R_CI_ID , tblCI.CI_CODE , tblCI.CI_NAME ,tblTrans.AMOUNT ,tblTrans.RESPONSE_CODE,tblTrans.SD_TIME ,'' AS TRX_STATUS ,'' AS STATUS_TNS ,tblTrans.MSG_KEY  "
                            + "FROM TBLTRANSACTIONMSG_ORG tblTrans  ";


            string strWHERE = " tblTrans.TRX_TYPE IN(" + strListTRX_TYPE + ") ";



            string strWhereORG = "";
            string strFrom = "";
            string strDate = "";
            string strTo = "";
            if (dtpNgayGD.Text.Trim().Length > 0)
            {
                // Reorders DD/MM/YYYY to YYYYMMDD so the value compares in date order against
                // TRX_DATE.
                strFrom = dtpNgayGD.Text.Trim().Substring(6, 4) + dtpNgayGD.Text.Trim().Substring(3, 2) + dtpNgayGD.Text.Trim().Substring(0, 2);
            }
            if (txtToDate.Text.Trim().Length > 0)
            {
                strTo = txtToDate.Text.Trim().Substring(6, 4) + txtToDate.Text.Trim().Substring(3, 2) + txtToDate.Text.Trim().Substring(0, 2);
            }
            strWHERE += " AND tblTrans.reference='IBPSVST000'";
            // Both bounds give an inclusive range; with only one bound filled, the filter is
            // equality on that single day.
            if (strFrom.Trim().Length > 0 && strTo.Trim().Length > 0)
            {
                strWHERE += " AND tblTrans.TRX_DATE >= " + strFrom + " AND tblTrans.TRX_DATE <= " + strTo;
            }
            else
            {
                if (strFrom.Trim().Length > 0)
                    strWHERE += " AND tblTrans.TRX_DATE = " + strFrom;
                if (strTo.Trim().Length > 0)
                    strWHERE += " AND tblTrans.TRX_DATE = " + strTo;
            }

            // Outgoing: the CI list is joined on the receiver, so CI_CODE and CI_NAME describe the
            // counterpart, and the sender must be the local institution.
            if (rdbDi.Checked)
            {
                strWhereORG += " INNER JOIN TBLCI_LIST tblCI ON tblTrans.R_CI_ID = tblCI.CI_ID ";
                if (cboStatusList.SelectedValue == "MLNS01_Value")
                {
                    // The inner join keeps only transactions that have a queue row of type 501001,
                    // the same test fcnChecExistDataTBLQueue applies per row.
                    strWhereORG += "INNER JOIN TBLMESSAGE_QUEUE qu on tblTrans.Trx_Date=qu.trx_date and tblTrans.Serial_No=qu.serial_no and qu.trx_type='501001'";

                    // Characters 2-4 must be 000, but the full code must not be 0000.
                    strWHERE += " AND " + strSUBSTR_FUNCTION + "(tblTrans.RESPONSE_CODE,2,3) = '000' ";
                    strWHERE += "AND tblTrans.RESPONSE_CODE <> '0000' ";
                }
                else if (cboStatusList.SelectedValue == "MLNS02_Value")
                {
                    // Matches when the code's characters 2-4 are not 000, or when no queue row of
                    // type 501001 exists for the same date and serial.
                    strWHERE += " AND (" + strSUBSTR_FUNCTION + "(tblTrans.RESPONSE_CODE,2,3) <> '000' ";
                    strWHERE += "OR tblTrans.Trx_Date not in (SELECT qu.TRX_DATE FROM TBLMESSAGE_QUEUE qu ";
                    strWHERE += "WHERE qu.TRX_DATE=tblTrans.TRX_DATE AND qu.SERIAL_NO=tblTrans.SERIAL_NO ";
                    strWHERE += "AND  qu.TRX_TYPE='501001')) ";
                }
                else if (cboStatusList.SelectedValue == "MLNS03_Value")
                {
                    // Selects rows with no response code; STMSG15_Value adds no status condition
                    // at all.
                    strWHERE += " AND (RESPONSE_CODE= '' OR RESPONSE_CODE IS NULL) ";

                }
                strWHERE += " AND tblTrans.O_CI_ID='" + Application["gstrCI_ID"].ToString().Replace("'", "''") + "' ";

            }
            else if (rdbDen.Checked)
            {
                // Incoming: the join is on the sender, and the receiver must be the local
                // institution.
                strWhereORG += " INNER JOIN TBLCI_LIST tblCI ON tblTrans.O_CI_ID=tblCI.CI_ID ";
                // STMSG11_Value and STMSG12_Value filter on the PROCESS column; any other value
                // adds no status condition.
                if (cboStatusList.SelectedValue == "STMSG11_Value")
                {
                    strWHERE += " AND tblTrans.PROCESS=8 ";
                }
                else if (cboStatusList.SelectedValue == "STMSG12_Value")
                {
                    strWHERE += " AND tblTrans.PROCESS=7 ";
                }
                strWHERE += " AND tblTrans.R_CI_ID='" + Application["gstrCI_ID"].ToString().Replace("'", "''") + "' ";


            }

            // Get Info about Where condition
            if (strWHERE != string.Empty)
            {
                strSQL += strWhereORG;
                strSQL += " WHERE " + strWHERE;
            }


            // Get Info about Order By condition
            string strOrderBy = CITAD.Common.CitadSortGrid.OrderString(objDal.DataBaseType, this.ViewState);
            if (strOrderBy != "")
            {
                strSQL += " ORDER BY " + strOrderBy;
            }

            // Query Data From DataBase
            DataSet objDataSet = new DataSet();
            objDataSet = objDal.fcnExecQuery(strSQL);
            if (objDataSet.Tables[0] != null)
            {
                // With no rows, the grid stays cleared from the start of the method and the label
                // below shows 0.
                if (objDataSet.Tables[0].Rows.Count > 0)
                {

                    // Numbers run 1..n over the whole result, not per page, so page two continues
                    // where page one stopped.
                    int liNo = 0;
                    foreach (DataRow dr in objDataSet.Tables[0].Rows)
                    {
                        dr["No"] = liNo + 1;
                        liNo++;
                        // The first two characters of MSG_KEY pick the type label, e.g. LF is
                        // found in "PA,LF,LN"; a code in neither list leaves the label empty, and
                        // a key shorter than two characters throws.
                        string Trx_MLNS_cs_Trx_Code = dr["MSG_KEY"].ToString().Substring(0, 2);

                        if ("PA,LF,LN".IndexOf(Trx_MLNS_cs_Trx_Code) > -1)
                        {
                            dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg47");
                        }
                        else if ("HF,HP,PN,HN".IndexOf(Trx_MLNS_cs_Trx_Code) > -1)
                        {
                            dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg48");
                        }

                        // Format Amount
                        if (dr["AMOUNT"] != System.DBNull.Value)
                        {
                            dr["AMOUNT"] = clsCommon.fcnFomatAmount(dr["AMOUNT"]);
                        }

                        // Only a 14-character value is reformatted: characters 8-13 become
                        // HH:mm:ss, so YYYYMMDDhhmmss becomes hh:mm:ss; other lengths are shown
                        // unchanged.
                        if (dr["SD_TIME"] != System.DBNull.Value && dr["SD_TIME"].ToString().Length == 14)
                        {
                            dr["SD_TIME"] = dr["SD_TIME"].ToString().Substring(8, 2) + ":" + dr["SD_TIME"].ToString().Substring(10, 2) + ":" + dr["SD_TIME"].ToString().Substring(12, 2);
                        }

                        // Get Status
                        if (rdbDi.Checked)
                        {
                            // A DBNull code converts to an empty string, so null codes land here
                            // too and both columns get MLNS03.
                            if (string.IsNullOrEmpty(dr["RESPONSE_CODE"].ToString()))
                            {
                                dr["TRX_STATUS"] = clsCommon.fcnGetMessage("MLNS03");
                                dr["STATUS_TNS"] = clsCommon.fcnGetMessage("MLNS03");
                            }
                            else if (dr["RESPONSE_CODE"].ToString().Substring(1, 3) == "000")
                            {
                                dr["TRX_STATUS"] = clsCommon.fcnGetMessage("MLNS01");
                                
                                // STATUS_TNS depends only on whether a queue row exists, whatever
                                // TRX_STATUS is; it costs one query per displayed row.
                                if (fcnChecExistDataTBLQueue(dr["TRX_DATE"].ToString(), dr["SERIAL_NO"].ToString()))
                                { 
                                    dr["STATUS_TNS"] = clsCommon.fcnGetMessage("MLNS01");
                                }
                                else
                                {
                                    dr["STATUS_TNS"] = clsCommon.fcnGetMessage("MLNS02");
                                }
                            }
                            else
                            {
                                dr["TRX_STATUS"] = clsCommon.fcnGetMessage("MLNS02");
                                if (fcnChecExistDataTBLQueue(dr["TRX_DATE"].ToString(), dr["SERIAL_NO"].ToString()))
                                {
                                    dr["STATUS_TNS"] = clsCommon.fcnGetMessage("MLNS01");
                                }
                                else
                                {
                                    dr["STATUS_TNS"] = clsCommon.fcnGetMessage("MLNS02");
                                }
                            }
                            
                        }
                        else
                        {
                            // For incoming rows, a shared helper gives the status, and STATUS_TNS
                            // is MLNS04 when a matching TBLVST_ADD row exists, else MLNS05.
                            dr["TRX_STATUS"] = clsCommon.fcnGetStatus_R_Trx(dr["MSG_KEY"].ToString(), "TBLTRANSACTIONMSG_ORG");
                            
                             if (fcnCheckExistDataTBLVST_ADD(dr["SERIAL_NO"].ToString(), dr["TRX_DATE"].ToString(), dr["O_CI_ID"].ToString(), dr["R_CI_ID"].ToString()))
                            {
                                dr["STATUS_TNS"] = clsCommon.fcnGetMessage("MLNS04");
                            }
                            else
                            {
                                dr["STATUS_TNS"] = clsCommon.fcnGetMessage("MLNS05");
                            }
                        }

                    }
                    // Marks the edited rows as unchanged before binding.
                    objDataSet.Tables[0].AcceptChanges();
                    grvTrxList.DataSource = objDataSet;
                    // The full result is bound, and the grid shows only the page chosen by
                    // PageIndex.
                    grvTrxList.PageIndex = intPageIndex;
                    grvTrxList.DataBind();
                }


                // The total counts every returned row, not just the visible page.
                int liTotal = objDataSet.Tables[0].Rows.Count;
                lblTong.Text = clsCommon.fcnGetMessage("IGB000T") + ":" + " " + liTotal + " " + clsCommon.fcnGetMessage("IGB00T1");
            }
        }

        /// <summary>
        /// Outgoing gets four statuses and incoming gets three; the *_Value strings are what
        /// fncQuery compares SelectedValue against.
        /// </summary>
        private void subUploadStatus(string v_sDataCenter, string v_strServiceCode, string v_strServiceFlags)
        {
            cboStatusList.Items.Clear();
            ListItem myListItem = new ListItem();
            if (rdbDi.Checked)
            {
                myListItem = new ListItem(clsCommon.fcnGetMessage("MLNS01"), "MLNS01_Value");
                cboStatusList.Items.Add(myListItem);
                myListItem = new ListItem(clsCommon.fcnGetMessage("MLNS02"), "MLNS02_Value");
                cboStatusList.Items.Add(myListItem);
                myListItem = new ListItem(clsCommon.fcnGetMessage("MLNS03"), "MLNS03_Value");
                cboStatusList.Items.Add(myListItem);
                myListItem = new ListItem(clsCommon.fcnGetMessage("STMSG15"), "STMSG15_Value");
                cboStatusList.Items.Add(myListItem);
            }
            else
            {
                myListItem = new ListItem(clsCommon.fcnGetMessage("STMSG11"), "STMSG11_Value");
                cboStatusList.Items.Add(myListItem);
                myListItem = new ListItem(clsCommon.fcnGetMessage("STMSG12"), "STMSG12_Value");
                cboStatusList.Items.Add(myListItem);
                myListItem = new ListItem(clsCommon.fcnGetMessage("STMSG15"), "STMSG15_Value");
                cboStatusList.Items.Add(myListItem);
            }
            // The first item is preselected, so after a direction change the filter defaults to
            // MLNS01 (outgoing) or STMSG11 (incoming).
            cboStatusList.Items[0].Selected = true;
        }

        /// <summary>
        /// Only rows on the current grid page can be selected; each checked row's MSG_KEY comes
        /// from DataKeys, so the grid's data keys must include MSG_KEY.
        /// </summary>
        private void subViewDetails_LenhChuyenTien()
        {
            int iTot = 0;
            objCITADSession.Clear();
            foreach (GridViewRow gridViewRow in grvTrxList.Rows)
            {
                HtmlInputCheckBox chkCheck = (HtmlInputCheckBox)gridViewRow.FindControl("chkOne");
                if (chkCheck.Checked == true)
                {
                    iTot++;
                    objCITADSession.Add(grvTrxList.DataKeys[gridViewRow.RowIndex]["MSG_KEY"].ToString());
                }
            }
            if (iTot > 0)
            {
                // Records this page as the master form before redirecting to the detail viewer;
                // with nothing checked, a warning is shown instead.
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUpTrx_MLNS.aspx";
                Response.Redirect("../HienThiNoiDungLenhChuyenTien/frmTrx_View.aspx");
            }
            else
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);
            }
        }

        /// <summary>
        /// True when any TBLVST_ADD row matches all four values; any exception returns false, which
        /// the caller then shows as MLNS05.
        /// </summary>
        private bool fcnCheckExistDataTBLVST_ADD(string sSerialNo, string sTrxDate, string sO_Ci_Id, string sR_Ci_Id)
        {
            try
            {
                clsDAL objDal = new clsDAL();
                string strSQL = "SELECT t1.serial_no FROM TBLVST_ADD t1 where t1.serial_no='" + sSerialNo.Replace("'", "''") + "' and t1.trx_date ='" + sTrxDate.Replace("'", "''") + "' and t1.o_ci_id='" + sO_Ci_Id.Replace("'", "''") + "' and t1.r_ci_id='" + sR_Ci_Id.Replace("'", "''") + "'";
                DataSet objDataSet = new DataSet();
                objDataSet = objDal.fcnExecQuery(strSQL);
                if (objDataSet.Tables[0].Rows.Count > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }

            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// True when a queue row of type 501001 exists for this date and serial; an exception
        /// returns false, so the row reads as MLNS02.
        /// </summary>
        private bool fcnChecExistDataTBLQueue(string sTrxDate, string sSerialNo)
        {
            try
            {
                clsDAL objDal = new clsDAL();
                string strSQL = "SELECT qu.TRX_DATE FROM TBLMESSAGE_QUEUE qu ";
                strSQL += "WHERE qu.TRX_DATE='" + sTrxDate.Replace("'", "''") + "' AND qu.SERIAL_NO='" + sSerialNo.Replace("'", "''") + "' ";
                strSQL += "AND  qu.TRX_TYPE='501001'";
                DataSet objDataSet = new DataSet();
                objDataSet = objDal.fcnExecQuery(strSQL);
                if (objDataSet.Tables[0].Rows.Count > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }
        #endregion
    }
}
