/*
 * Lists gateway transactions for one date from a join of the service list and gateway message
 * tables, limited to three check codes. The list is narrowed by the filter text boxes in the grid
 * header, by radio buttons for transaction-type prefix and direction, and by the bank's own CI
 * code. `subLoadInTrans_DB` is the single loader that every event calls. It keeps the four header
 * filters in session keys so that they survive each rebind, which rebuilds the header row. Checked
 * rows are either updated in place through the menu's export item, or their keys are put into
 * session as parallel lists before redirecting to a view page. Dates are shown as dd/MM/yyyy in
 * the text box and stored as yyyyMMdd.
 */
using System;
using System.Data;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Text.RegularExpressions;
using System.Data.SqlClient;
using NHibernate;
using System.Globalization;

using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;
using CIGATEWAY;

namespace CITAD.Web.Modules.CIGATEWAY_Monitoring
{
    public partial class frmExport : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                // `GLOBAL_DATE` is read as yyyyMMdd and shown as dd/MM/yyyy; the grid is then
                // loaded at page 0 with whatever radio buttons are checked by default.
                txtDate.Text = StringToDate(clsCommon.fcnGetENVControl("GLOBAL_DATE"));
                
                subLoadInTrans_DB("", 0);
            }
        }
        /// <summary>
        /// Shared handler for the header filter boxes. It saves the current filter values to
        /// session before reloading, because binding builds a new header row whose boxes would
        /// otherwise come back empty.
        /// </summary>
        protected void IncomingProcessByDB_TextChanged(object sender, EventArgs e)
        {
            int intPageIndex = 0;
            // The header only exists when the grid has rows; the loader adds a blank placeholder
            // row to an empty result, so the filter boxes stay reachable.
            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                //        Store all values form filter in session 
                Session["SerianNo_IncomingProcessByDB_Export"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                Session["RelationNo_IncomingProcessByDB_Export"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                Session["OCICODE_IncomingProcessByDB_Export"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                Session["Amount_IncomingProcessByDB_Export"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
            }

            //Nap du lieu vao Grid
            subLoadInTrans_DB("", intPageIndex);
            // The text box that raised the event belongs to the old header, so focus is set on the
            // box with the same ID in the newly bound header.
            grvIncomingProcessByDB.Focus();
            //  Focus to control Filter
            if (grvIncomingProcessByDB.Rows.Count > 0 && grvIncomingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID) != null)
            {
                ScriptManager1.SetFocus((TextBox)grvIncomingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID));
            }
        }

        /// <summary>
        /// Builds the query in a fixed order: base join and date, header filters, a
        /// database-specific `TRX_TYPE` prefix test, a direction test, and then `ORDER BY`. It then
        /// runs the query, formats amounts, binds the grid and replaces type and status codes with
        /// localized names. The `i_strWhereForm` argument is cleared before use, so callers' values
        /// have no effect.
        /// </summary>
        private void subLoadInTrans_DB(String i_strWhereForm, int i_intPageIndex)
        {
            clsDataAccess DL = new clsDataAccess();
            
            string l_strCI_Code="";
            TBLCI_LISTModule objCI_LIST = new TBLCI_LISTModule();
            TBLCI_LIST objCI_LIST1 = new TBLCI_LIST();
            // `BANK_ID` must parse as a long or this throws. If no CI row is found, `l_strCI_Code`
            // stays empty and the direction conditions compare against ''.
            objCI_LIST1 = objCI_LIST.GetById(long.Parse(clsCommon.fcnGetENVControl("BANK_ID").ToString()));
                
            if (objCI_LIST1 != null)
            {
                l_strCI_Code = objCI_LIST1.CI_CODE;
            }
            
            // The text-box date is turned from dd/MM/yyyy into yyyyMMdd and has its quotes doubled
            // before being placed in the literal. An input shorter than 10 characters becomes ''
            // and matches only rows with an empty `TRX_DATE`.
            string strSQL = " SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, O_CI_CODE, CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE " +
                " FROM TBLSERVICE_LIST " +
                " service JOIN TBLTRANSACTIONMSG_GTW trans ON service.TRX_TYPE = trans.TRX_TYPE" +
                " WHERE trans.TRX_DATE = '" + fcnEscapeSql(DateToString(txtDate.Text)) + "' " + 
                " AND CHECK_CODE IN ('05','06','07') ";
            i_strWhereForm = "";

            #region Get Date in Filter
            string SERIAL_NO = "", RELATION_NO = "", OCI_CODE = "", AMOUNT = "";
            // Saved session values are written into the header first and read back from it just
            // after, so the stored filters apply even when this load was not started by a filter
            // box.
            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                //        Get SessionID
                if (Session["SerianNo_IncomingProcessByDB_Export"] != null)
                {
                    ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["SerianNo_IncomingProcessByDB_Export"].ToString();
                }
                if (Session["RelationNo_IncomingProcessByDB_Export"] != null)
                {
                    ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text = Session["RelationNo_IncomingProcessByDB_Export"].ToString();
                }
                if (Session["OCICODE_IncomingProcessByDB_Export"] != null)
                {
                    ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["OCICODE_IncomingProcessByDB_Export"].ToString();
                }
                if (Session["Amount_IncomingProcessByDB_Export"] != null)
                {
                    ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text = Session["Amount_IncomingProcessByDB_Export"].ToString();
                }
            }

            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                SERIAL_NO = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                RELATION_NO = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                OCI_CODE = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                AMOUNT = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
                // Text filters become substring `LIKE` matches; a value containing a single quote
                // is ignored rather than applied.
                if (SERIAL_NO != "" && (SERIAL_NO.IndexOf("'") < 0))
                {
                    i_strWhereForm = i_strWhereForm + " AND SERIAL_NO LIKE '%" + SERIAL_NO + "%' ";
                }
                if (RELATION_NO != "" && (RELATION_NO.IndexOf("'") < 0))
                {
                    i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + RELATION_NO + "%' ";
                }
                if (OCI_CODE != "" && (OCI_CODE.IndexOf("'") < 0))
                {
                    i_strWhereForm = i_strWhereForm + " AND O_CI_CODE LIKE '%" + OCI_CODE + "%' ";
                }
                if (AMOUNT != "")
                {
                    // `AMOUNT` is applied only when it is all digits, and it is matched as text:
                    // "1500" adds `LIKE '%1500%'`, while "1,500" adds no condition.
                    Regex objAlphaPatt = new Regex(@"^\d*$");
                    if (objAlphaPatt.IsMatch(AMOUNT))
                    {
                        i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + AMOUNT + "%' ";
                    }
                }
            }
            #endregion

            // Header filters are appended after the base `WHERE`, so each one begins with `AND`.
            strSQL = strSQL + i_strWhereForm;

            clsDAL _objDAL = new clsDAL();
            // For SQL Server
            if (_objDAL.DataBaseType == eDataBaseType.MSSQL)
            {
                // The two-character `TRX_TYPE` prefix test uses `SUBSTRING` on SQL Server and
                // `SUBSTR` on Oracle. Any other database type gets no prefix test, and so does the
                // case where neither of the two prefix radios is checked.
                if (i_strWhereForm != "")
                {
                    if (rdbGTCDenBangDB.Checked)
                    {
                        strSQL += " and SUBSTRING(service.TRX_TYPE,1,2) IN ('20','30') ";
                    }
                    if (rdbGTTDenBangDB.Checked)
                    {
                        strSQL += " and SUBSTRING(service.TRX_TYPE,1,2) IN ('10') ";
                    }

                }
                else if (i_strWhereForm == "")
                {
                    if (rdbGTCDenBangDB.Checked)
                    {
                        strSQL += " AND SUBSTRING(service.TRX_TYPE,1,2) IN ('20','30') ";
                    }
                    if (rdbGTTDenBangDB.Checked)
                    {
                        strSQL += " AND SUBSTRING(service.TRX_TYPE,1,2) IN ('10') ";
                    }
                }
            }
            else if (_objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                if (i_strWhereForm != "")
                {
                    if (rdbGTCDenBangDB.Checked)
                    {
                        strSQL += " and SUBSTR(service.TRX_TYPE,1,2) IN ('20','30') ";
                    }
                    if (rdbGTTDenBangDB.Checked)
                    {
                        strSQL += " and SUBSTR(service.TRX_TYPE,1,2) IN ('10') ";
                    }

                }
                else if (i_strWhereForm == "")
                {
                    if (rdbGTCDenBangDB.Checked)
                    {
                        strSQL += " AND SUBSTR(service.TRX_TYPE,1,2) IN ('20','30') ";
                    }
                    if (rdbGTTDenBangDB.Checked)
                    {
                        strSQL += " AND SUBSTR(service.TRX_TYPE,1,2) IN ('10') ";
                    }
                }
            }

            // Only the first checked of the three direction radios adds a condition, pairing the
            // bank's CI code as receiver or sender with a `TYPE_FLAG` value. With none of them
            // checked, there is no direction or flag filter.
            if (rdbGDChuyentien.Checked)
            {
                strSQL += " AND R_CI_CODE = '" + l_strCI_Code + "' AND TYPE_FLAG = '0' ";
                
            }
            else if (rdbDLDoiChieuDi.Checked)
            {
                strSQL += " AND O_CI_CODE = '" + l_strCI_Code + "' AND TYPE_FLAG IN ('1') ";

            }
            else if (rdbDLDoiChieuDen.Checked)
            {
                strSQL += " AND R_CI_CODE = '" + l_strCI_Code + "' AND TYPE_FLAG IN ('1') ";
            }

            DataSet ds = new DataSet();
            // `ORDER BY` goes last because every condition must come before it.
            strSQL = strSQL + " ORDER BY RELATION_NO ";
            try
            {
                ds = DL.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                // On a query failure the user sees `MORG162`, the error is logged, and the grid
                // keeps whatever it showed before.
                MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), global::CITAD.Common.MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subLoadIncomingFile", ex.Message);
                
                return;
            }

            if (ds == null)
            {
                this.lblTotalInTrx.Text = " 0";
            }
            else
            {
                // The count is taken before the placeholder row is added, so an empty result shows
                // 0, not 1.
                this.lblTotalInTrx.Text = " " + ds.Tables[0].Rows.Count;
            }

            // Them dong trong
            if (ds.Tables[0].Rows.Count == 0)
            {
                // One blank row is added so the grid still renders its header with the filter
                // boxes when nothing matches.
                ds.Tables[0].Rows.Add(ds.Tables[0].NewRow());
            }

            for (int i = 0; i < ds.Tables[0].Rows.Count; i++)
            {
                // A real row with a NULL amount gets "0"; the placeholder row has an empty
                // `RELATION_NO`, so its NULL amount is left alone.
                if (Convert.IsDBNull(ds.Tables[0].Rows[i]["AMOUNT"]) && ds.Tables[0].Rows[i]["RELATION_NO"].ToString() != "")
                {
                    ds.Tables[0].Rows[i]["AMOUNT"] = "0";
                }
                else if (!Convert.IsDBNull(ds.Tables[0].Rows[i]["AMOUNT"]))
                {
                    ds.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFomatAmount(ds.Tables[0].Rows[i]["AMOUNT"]);
                }
            }


            //     Bind to Grid
            grvIncomingProcessByDB.DataSource = ds.Tables[0];
            // Page index and page size are set before `DataBind` so the bound rows are those of
            // the requested page.
            grvIncomingProcessByDB.PageIndex = i_intPageIndex;
            grvIncomingProcessByDB.PageSize = clsCommon.fcnGetGRID_SIZE();
            grvIncomingProcessByDB.DataBind();

            if (Session["intPageIndex_grvIncomingProcessByDB_Export"] != null)
            {
                // This is applied after `DataBind`, so it does not change which rows were bound in
                // this call.
                grvIncomingProcessByDB.PageIndex = int.Parse(Session["intPageIndex_grvIncomingProcessByDB_Export"].ToString());
            }

            //      Set the grid view to be empty
            if (grvIncomingProcessByDB.Rows.Count == 1 && ((LinkButton)grvIncomingProcessByDB.Rows[0].Cells[4].FindControl("lblRELATION_NO")).Text == "")
            {
                // The placeholder row is the only row, with an empty `RELATION_NO` link. The
                // controls in its first cell, which holds the selection checkbox used by export
                // and view, are hidden so that it cannot be chosen.
                for (int i = 0; i < grvIncomingProcessByDB.Rows[0].Cells[0].Controls.Count; i++) 
                {
                    grvIncomingProcessByDB.Rows[0].Cells[0].Controls[i].Visible = false;
                }
            }

            DataTable grvService = new DataTable();
            // `subGetService` rethrows on failure, so an error here ends the load after the grid
            // has already been bound.
            grvService = subGetService();
            
            DataSet grvStatus = new DataSet();
            // Status type "03" supplies the descriptions used to translate `CHECK_CODE` below.
            grvStatus = subGetParams("03");

            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                Label lblTRX_TYPE = new Label();
                Label lblCHECK_CODE = new Label();

                foreach (GridViewRow rTrans in grvIncomingProcessByDB.Rows)
                {
                    //  Doi det
                    lblTRX_TYPE = (Label)rTrans.Cells[2].FindControl("lblTRX_TYPE");
                    //  Trang thai
                    lblCHECK_CODE = (Label)rTrans.Cells[7].FindControl("lblCHECK_CODE");

                    // Each row's type code is matched against every service row. A match is
                    // replaced by `NAME_V` when the session language is vi-VN, and by `NAME_E` for
                    // any other language.
                    for (int i = 0; i < grvService.Rows.Count; i++)
                    {
                        if (lblTRX_TYPE.Text == grvService.Rows[i]["TRX_TYPE"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                lblTRX_TYPE.Text = grvService.Rows[i]["NAME_V"].ToString();
                            }      
                            else
                            {
                                lblTRX_TYPE.Text = grvService.Rows[i]["NAME_E"].ToString();
                            }    
                        }
                    }

                    // Status codes are translated only for vi-VN or en-US; for any other language
                    // the raw code stays in the cell.
                    for (int i = 0; i < grvStatus.Tables[0].Rows.Count; i++)
                    {
                        if (lblCHECK_CODE == null)
                        {
                            lblCHECK_CODE.Text = "";
                        }
                        else if (lblCHECK_CODE.Text == grvStatus.Tables[0].Rows[i]["Status_code"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                lblCHECK_CODE.Text = grvStatus.Tables[0].Rows[i]["Desc_VN"].ToString();
                            }
                            else if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblCHECK_CODE.Text = grvStatus.Tables[0].Rows[i]["Desc_EN"].ToString();
                            }  
                        }
                    }
                }  
            }

            // Add data of Filter to Grid
            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                //        Get SessionID
                if (Session["SerianNo_IncomingProcessByDB_Export"] != null)
                {
                    ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["SerianNo_IncomingProcessByDB_Export"].ToString();
                }
                // Binding rebuilt the header, so the saved filter values are written back into the
                // new boxes for display.
                if (Session["RelationNo_IncomingProcessByDB_Export"] != null)
                {
                    ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text = Session["RelationNo_IncomingProcessByDB_Export"].ToString();
                }
                if (Session["OCICODE_IncomingProcessByDB_Export"] != null)
                {
                    ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["OCICODE_IncomingProcessByDB_Export"].ToString();
                }
                if (Session["Amount_IncomingProcessByDB_Export"] != null)
                {
                    ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text = Session["Amount_IncomingProcessByDB_Export"].ToString();
                }
            }
        }
        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal; null becomes
        /// an empty string.
        /// </summary>
        private static string fcnEscapeSql(string i_strValue)
        {
            // For example, O'NEIL becomes O''NEIL.
            return i_strValue == null ? "" : i_strValue.Replace("'", "''");
        }
        /// <summary>
        /// Converts dd/MM/yyyy to yyyyMMdd by fixed positions: characters 0–1 are the day, 3–4 the
        /// month and 6–9 the year. Input that is empty, or shorter than 10 characters after
        /// trimming, gives "". Separators are not checked.
        /// </summary>
        private string DateToString(string _InputStringDate)
        {
            if (_InputStringDate.Length == 0)
            {
                return "";
            }
            else
            {
                _InputStringDate = _InputStringDate.Trim();
                if (_InputStringDate.Length < 10)
                {
                    return "";
                }
                string returnDateString = "";
                string _strDay = _InputStringDate.Substring(0, 2);
                string _strMonth = _InputStringDate.Substring(3, 2);
                string _strYear = _InputStringDate.Substring(6, 4);
                returnDateString = _strYear + _strMonth + _strDay;
                return returnDateString;
            }
        }
        /// <summary>
        /// Converts yyyyMMdd to dd/MM/yyyy by fixed positions; only empty input is handled, so a
        /// non-empty value shorter than 8 characters throws.
        /// </summary>
        private string StringToDate(string _InputStringDate)
        {
            if (_InputStringDate.Length == 0)
            {
                return "";
            }
            else
            {
                _InputStringDate = _InputStringDate.Trim();
                string returnDateString = "";
                string _strYear = _InputStringDate.Substring(0, 4);
                string _strMonth = _InputStringDate.Substring(4, 2);
                string _strDay = _InputStringDate.Substring(6, 2);
                returnDateString = _strDay + "/" + _strMonth + "/" + _strYear;
                return returnDateString;
            }
        }
        /// <summary>
        /// Loads all service types with both names for code-to-name lookup. On failure it shows
        /// `FLmsg5`, logs the error and rethrows to the caller.
        /// </summary>
        private DataTable subGetService()
        {
            DataTable dtReturn = new DataTable();
            string l_strSQL = " SELECT SERV_CODE, TRX_TYPE, NAME_E, NAME_V FROM TBLSERVICE_LIST order by NAME_V";

            clsDataAccess DL = new clsDataAccess();
            DataSet l_objDataset = new DataSet();
            try
            {
                l_objDataset = DL.ExecuteDataSet(l_strSQL);
                dtReturn = l_objDataset.Tables[0];
                return dtReturn;
            }
            catch (Exception ex)
            {
                // Both language branches show the same message key, and a language other than
                // these two shows nothing before the rethrow.
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show(global::CITAD.Common.clsCommon.fcnGetMessage("FLmsg5"));
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    MessageBox1.Show(global::CITAD.Common.clsCommon.fcnGetMessage("FLmsg5"));
                }

                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Returns status rows of the given type. On failure it shows `MORG162`, logs the error and
        /// returns null instead of throwing.
        /// </summary>
        private DataSet subGetParams(string i_strStatus_Type)
        {
            clsDataAccess l_objDA = new clsDataAccess();
            DataSet dsReturn = new DataSet();
            string l_strSQL = " SELECT Status_type, Status_code, Desc_VN, Desc_EN " +
                " FROM Status_list " +
                " WHERE Status_type='" + i_strStatus_Type + "' ORDER BY Desc_VN ";
            try
            {
                dsReturn = l_objDA.ExecuteDataSet(l_strSQL);
                return dsReturn;
            }
            catch (Exception ex)
            {
                MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), global::CITAD.Common.MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subGetParams", ex.Message);
                return null;
            }
        }
        /// <summary>
        /// Only warns about an invalid date; the grid is not reloaded until a query, radio button,
        /// filter or page change calls the loader.
        /// </summary>
        protected void txtDate_TextChanged(object sender, EventArgs e)
        {
            if (!clsCommon.fcnValidDate(txtDate.Text.Trim()))
            {
                MessageBox1.Show("Vmsg20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
            }
        }
        /// <summary>
        /// Dispatches on the menu item's value; unknown values do nothing.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value)
            {
                case "tsbQuery":
                    // A query resets to page 0 with the current date, radio buttons and saved
                    // filters.
                    subLoadInTrans_DB("", 0);
                    break;
                case "tsbView":
                    fcnView();
                    break;
                case "tsbExport":
                    fcnExport();
                    break;
                case "tsbClose":
                    fcnRemoveSession();
                    // With `endResponse` false, the request finishes normally instead of being
                    // aborted at the redirect.
                    Response.Redirect("~/Default.aspx", false);
                    break;
            }
        }


        /// <summary>
        /// Marks each checked row through a separate `UPDATE` and returns silently when nothing is
        /// checked. Keys come from `DataKeys`, so the grid must declare `TRX_DATE`, `O_CI_CODE` and
        /// `RELATION_NO` as data keys.
        /// </summary>
        public void fcnExport()
        {
            #region Check Data Transfer
            int l_intSelectTrans = 0;
            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                for (int i = 0; i < grvIncomingProcessByDB.Rows.Count; i++)
                {
                    if (((HtmlInputCheckBox)grvIncomingProcessByDB.Rows[i].Cells[0].FindControl("chkOneInTrans")).Checked)
                    {
                        l_intSelectTrans++;
                    }
                }
            }
            if (l_intSelectTrans == 0)
            {
                return;
            }
            #endregion

            ArrayList l_arlTRX_DATE = new ArrayList();
            ArrayList l_arlO_CI_CODE = new ArrayList();
            ArrayList l_arlRELATION_NO = new ArrayList();

            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                foreach (GridViewRow row in grvIncomingProcessByDB.Rows)
                {
                    // The blank placeholder row has its checkbox hidden, so it cannot be among the
                    // checked rows.
                    if (((HtmlInputCheckBox)row.FindControl("chkOneInTrans")).Checked)
                    {
                        l_arlTRX_DATE.Add(grvIncomingProcessByDB.DataKeys[row.RowIndex]["TRX_DATE"].ToString());
                        l_arlO_CI_CODE.Add(grvIncomingProcessByDB.DataKeys[row.RowIndex]["O_CI_CODE"].ToString());
                        l_arlRELATION_NO.Add(grvIncomingProcessByDB.DataKeys[row.RowIndex]["RELATION_NO"].ToString());
                    }
                }
            }
            String l_strSQL = "";
            #region Begin Update
            clsDataAccess l_objTransaction = new clsDataAccess();
            {
                if (l_arlO_CI_CODE.Count > 0)
                {
                    for (int iCount = 0; iCount < l_arlO_CI_CODE.Count; iCount++)
                    {
                        // The date in the `WHERE` comes from the text box, not from the row's
                        // `TRX_DATE` key. All three values are quote-escaped before being placed
                        // in the literals.
                        l_strSQL = "UPDATE TBLTRANSACTIONMSG_GTW SET CHECK_CODE = '05', CREATE_FILE_RESULT_FLAG = '0'  WHERE TRX_DATE = '" + fcnEscapeSql(clsCommon.subDateToString(txtDate.Text.Trim())) + "' AND O_CI_CODE = '" + fcnEscapeSql(l_arlO_CI_CODE[iCount].ToString()) + "'   AND RELATION_NO = '" + fcnEscapeSql(l_arlRELATION_NO[iCount].ToString()) + "' ";
                        try
                        {
                            // Each row is updated on its own, with no enclosing transaction. A
                            // failure is logged and reported, and the loop goes on with the next
                            // row, so earlier updates stay applied.
                            l_objTransaction.ExcuteNonQuery(l_strSQL);
                                  
                            // A success message is shown after every updated row.
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                MessageBox1.Show("GTW_EXP01: Export thành công", MessageBoxType.Info); 
                            }
                            else
                            {
                                MessageBox1.Show("GTW_EXP01: Export successfully", MessageBoxType.Info); 
                            }

                        }
                        catch (Exception ex)
                        {
                            clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.frmExport.fcnExport: ", ex.Message);
                            MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                        }
                        
                    }
                }
               
            }
            #endregion
        }

        /// <summary>
        /// Collects the keys of all checked rows into three parallel lists, so index n in each list
        /// describes the same row. It stores them in session and redirects to
        /// `frmTrxCore_View.aspx`, doing nothing when no row is checked.
        /// </summary>
        public void fcnView()
        {
            #region Check Data Transfer
            int l_intSelectTrans = 0;
            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                for (int i = 0; i < grvIncomingProcessByDB.Rows.Count; i++)
                {
                    if (((HtmlInputCheckBox)grvIncomingProcessByDB.Rows[i].Cells[0].FindControl("chkOneInTrans")).Checked)
                    {
                        l_intSelectTrans++;
                    }
                }
            }
            if (l_intSelectTrans == 0)
            {
                return;
            }
            #endregion

            ArrayList l_arlTRX_DATE = new ArrayList();
            ArrayList l_arlO_CI_CODE = new ArrayList();
            ArrayList l_arlRELATION_NO = new ArrayList();

            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                foreach (GridViewRow row in grvIncomingProcessByDB.Rows)
                {
                    if (((HtmlInputCheckBox)row.FindControl("chkOneInTrans")).Checked)
                    {
                        l_arlTRX_DATE.Add(grvIncomingProcessByDB.DataKeys[row.RowIndex]["TRX_DATE"].ToString());
                        l_arlO_CI_CODE.Add(grvIncomingProcessByDB.DataKeys[row.RowIndex]["O_CI_CODE"].ToString());
                        l_arlRELATION_NO.Add(grvIncomingProcessByDB.DataKeys[row.RowIndex]["RELATION_NO"].ToString());
                    }
                }
            }
            Session["arlTRX_DATE"] = l_arlTRX_DATE;
            Session["arlO_CI_CODE"] = l_arlO_CI_CODE;
            Session["arlRELATION_NO"] = l_arlRELATION_NO;
            // The flag is set to "True" alongside the key lists; closing through the menu removes
            // only this flag, and the lists stay in session.
            Session["isExportGTW"] = "True";
            Response.Redirect("frmTrxCore_View.aspx", false);
        }

        private void fcnRemoveSession()
        {
            Session.Remove("isExportGTW");
        }

        #region Grid

        /// <summary>
        /// Selecting a single row follows the view path with one-element lists built from
        /// `SelectedDataKey`.
        /// </summary>
        protected void grvIncomingProcessByDB_SelectedIndexChanged(object sender, EventArgs e)
        {
            ArrayList l_arlTRX_DATE = new ArrayList();
            ArrayList l_arlO_CI_CODE = new ArrayList();
            ArrayList l_arlRELATION_NO = new ArrayList();

            l_arlTRX_DATE.Add(grvIncomingProcessByDB.SelectedDataKey["TRX_DATE"].ToString());
            l_arlO_CI_CODE.Add(grvIncomingProcessByDB.SelectedDataKey["O_CI_CODE"].ToString());
            l_arlRELATION_NO.Add(grvIncomingProcessByDB.SelectedDataKey["RELATION_NO"].ToString());
            Session["arlTRX_DATE"] = l_arlTRX_DATE;
            Session["arlO_CI_CODE"] = l_arlO_CI_CODE;
            Session["arlRELATION_NO"] = l_arlRELATION_NO;
            Session["isExportGTW"] = "True";
            Response.Redirect("frmTrxCore_View.aspx", false);
        }

        /// <summary>
        /// Numbers each real row across pages as `PageSize` × `PageIndex` + row index + 1. For
        /// example, page size 20, page index 2 and row index 4 give 45. The placeholder row has an
        /// empty `RELATION_NO` and stays unnumbered.
        /// </summary>
        protected void grvIncomingProcessByDB_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int iRow = 0;
            if (e.Row.RowType == DataControlRowType.DataRow && (DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString() != ""))
            {
                iRow = e.Row.RowIndex + 1;
                Int64 l_intSTT = grvIncomingProcessByDB.PageSize * grvIncomingProcessByDB.PageIndex + iRow;
                e.Row.Cells[1].Text = l_intSTT.ToString();
            }
        }

        protected void grvIncomingProcessByDB_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // The reload keeps the saved filters and radio choices and moves only to the new page.
            subLoadInTrans_DB("", e.NewPageIndex);
        }
        #endregion

        #region NghiepVu
        /// <summary>
        /// Each radio change reloads from page 0, since the result set can shrink below the current
        /// page.
        /// </summary>
        protected void rdbGTCDenBangDB_CheckedChanged(object sender, EventArgs e)
        {
            subLoadInTrans_DB("",0);
        }
        protected void rdbGTTDenBangDB_CheckedChanged(object sender, EventArgs e)
        {
            subLoadInTrans_DB("",0);
        }
        protected void rdbTCDenBangDB_CheckedChanged(object sender, EventArgs e)
        {
            // This radio adds no condition of its own; when it is the checked one, no `TRX_TYPE`
            // prefix test is applied.
            subLoadInTrans_DB("", 0);
        }
        protected void rdbGDChuyentien_CheckedChanged(object sender, EventArgs e)
        {
            subLoadInTrans_DB("", 0);
        }
        protected void rdbDLDoiChieuDi_CheckedChanged(object sender, EventArgs e)
        {
            subLoadInTrans_DB("", 0);
        }
        protected void rdbDLDoiChieuDen_CheckedChanged(object sender, EventArgs e)
        {
            subLoadInTrans_DB("", 0);
        }

        #endregion


        protected override void InitializeCulture()
        {
            try
            {
                // The session value must be a valid culture name, or the `CultureInfo` constructor
                // throws. Without a stored value, the thread keeps its default culture.
                if (Session["gstrLanguage"] != null)
                {
                    string l_strLanguage = (string)Session["gstrLanguage"];
                    CultureInfo culture = new CultureInfo(l_strLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
                }
                base.InitializeCulture();

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
    }
}
