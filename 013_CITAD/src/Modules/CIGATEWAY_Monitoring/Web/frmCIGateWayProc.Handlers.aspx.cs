/*
 * Handles the postbacks of a tabbed monitoring page that lists TBLFILES_GTW files and their
 * transactions for the date in txtDate. Filter controls in the grid headers are copied into
 * Session before each reload, so their values persist across requests. Each loader is then called
 * with page index 0, or with a page index also kept in Session. TabContainer1_ActiveTabChanged1
 * picks the loader for the active tab and records the tab under intSelectedTab. Selecting a
 * transaction row puts its TRX_DATE, O_CI_CODE and RELATION_NO into three parallel one-item
 * ArrayLists in Session and moves to frmTrxCore_View.aspx.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Collections;

using System.IO;
using CIGATEWAY;
using CITAD.Common;
using NumberToChar;
using MessageBox = CITAD.Controls.MessageBox;
using Microsoft.VisualBasic.CompilerServices;


namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmCIGateWayProc : System.Web.UI.Page
    {
        #region Incoming section
       
        /// <summary>
        /// Copies the dgvIncomingTransaction header filters into the _IS Session keys, then reloads
        /// the transactions of the newly selected file row. A dropdown with no items, or with a
        /// SelectedIndex of -1, is stored as 0, so the saved index is never negative.
        /// </summary>
        protected void dgvIncomingFileResult_SelectedIndexChanged(object sender, EventArgs e)
        {

            // HeaderRow is read only when the grid has rows, because an empty GridView may have a
            // null header row and FindControl would then throw.
            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                
                if (((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).Items.Count > 0)
                {
                    if (((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedIndex >= 0)
                    {
                        Session["cboInTrxType_IS"] = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedIndex;
                    }
                    else
                    {
                        Session["cboInTrxType_IS"] = 0;
                    }
                }
                else
                {
                    Session["cboInTrxType_IS"] = 0;
                }
                // These text values are stored untrimmed here, while txtSerianNo_TextChanged trims
                // the same keys.
                Session["txtSerianNo_IS"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                Session["txtInRelationNo_IS"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                Session["txtOCICode_IS"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                Session["txtInAMT_IS"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
                if (((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).Items.Count > 0)
                {
                    if (((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex >= 0)
                    {
                        Session["cboInTrxStatus_IS"] = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex;
                    }
                    else
                    {
                        Session["cboInTrxStatus_IS"] = 0;
                    }
                }
                else
                {
                    Session["cboInTrxStatus_IS"] = 0;
                }
            }
            
            
            
            // The file name is the LinkButton text in cell 1 of the selected row. The file grid's
            // own PageIndex is passed along with an empty second argument.
            subSelectRowInTrans(((LinkButton)dgvIncomingFileResult.Rows[dgvIncomingFileResult.SelectedIndex].Cells[1].FindControl("lblFILE_NAME")).Text, "", dgvIncomingFileResult.PageIndex);
             
        }

        /// <summary>
        /// Requires a selected row in dgvIncomingFileResult. The file name comes from that row, and
        /// only the page index changes, to e.NewPageIndex.
        /// </summary>
        protected void dgvIncomingTransaction_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            string i_strFILE_NAME = ((LinkButton)dgvIncomingFileResult.Rows[dgvIncomingFileResult.SelectedIndex].Cells[1].FindControl("lblFILE_NAME")).Text;
            subQueryTransIN(i_strFILE_NAME, "", e.NewPageIndex);
        }

        /// <summary>
        /// Reloads the grid of the tab just activated and records the tab number under
        /// intSelectedTab. Tabs 0 and 1 build a WHERE clause pinned to the date in txtDate, and
        /// tabs 2 to 4 call their loaders with page 0.
        /// </summary>
        protected void TabContainer1_ActiveTabChanged1(object sender, EventArgs e)
        {
            int i_intSelectedViewIndex = TabContainer1.ActiveTabIndex;
            string strWhere, strStatus;
            string strFileName, strFileStatus;
            switch (i_intSelectedViewIndex)
            {
                case 0://Outgoing Files
                    
                    Session["intSelectedTab"] = 0;
                    // DateToString converts the txtDate text, and Replace doubles each single
                    // quote so the value stays inside the SQL literal; for example a'b becomes
                    // a''b.
                    strWhere = " WHERE FILE_TYPE='01' AND TRX_DATE = '" + DateToString(txtDate.Text).Replace("'", "''") + "' ";
                    strFileName = "";
                    strFileStatus = "";
                    if (dgvOutgoingFile.Rows.Count > 0)
                    {
                        // The status filter is read from the grid header only when the grid has
                        // rows. Otherwise it stays empty and no status condition is added.
                        strFileStatus = ((DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedValue.Trim();
                    }
                    
                    // The file-name filter comes from Session under txtOutFile_O rather than from
                    // a control on this tab.
                    if (Session["txtOutFile_O"] != null)
                    {
                        strFileName = Session["txtOutFile_O"].ToString();
                    }

                    if (strFileName != "")
                    {

                        // The % wildcards make this a substring match, so a filter of 123 matches
                        // any FILE_NAME containing 123.
                        strWhere = strWhere + " AND FILE_NAME like '%" + strFileName.Replace("'", "''") + "%' ";
                    }
                    // Both an empty value and the literal All mean no status condition.
                    if (strFileStatus != "" && strFileStatus != "All")
                    {
                        strWhere = strWhere + " AND FILE_STATUS = '" + strFileStatus.Replace("'", "''") + "'  ";
                    }
                    
                    // Page index 0 is passed whenever this tab is entered.
                    subLoadOutgoingFile(strWhere, 0);
                    
                    break;

                case 1: //Incoming Files
                    Session["intSelectedTab"] = 1;
                    // The radio buttons are reset so the tab opens on rdbIncomingTrx. This matches
                    // the FILE_TYPE '03' filter that rdbIncomingTrx_CheckedChanged also uses.
                    rdbIncomingTrx.Checked = true;
                    rdbCompareTrx.Checked = false;
                    
                    strWhere = " WHERE FILE_TYPE='03' AND TRX_DATE = '" + DateToString(txtDate.Text).Replace("'", "''") + "' ";
                    subLoadIncomingFile(strWhere, 0);
                    break;

                case 2://Outgoing Transaction
                    Session["intSelectedTab"] = 2;
                    subLoadOutTrans_DB("", 0);
                    break;
                case 3://Incoming Transaction

                    // Header filter texts are saved before the reload, because binding the grid
                    // again rebuilds its header controls. The header dropdown is not saved here.
                    if (grvIncomingProcessByDB.Rows.Count > 0)
                    {
                        Session["SerianNo_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                        Session["RelationNo_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                        Session["OCICODE_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                        Session["Amount_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
                    }
                    Session["intSelectedTab"] = 3;
                    subLoadInTrans_DB("", 0);

                    break;
                case 4://Outgoing File Results
                    Session["intSelectedTab"] = 4;
                    subLoadOutgoingFileResult(0);
                    
                    break;
            }
        }
        /// <summary>
        /// The three rdb...DiBangDB handlers reload on the page stored in
        /// intPageIndex_grvOutgoingProcessByDB, which grvOutgoingProcessByDB_PageIndexChanging
        /// sets. That key must therefore hold an integer before any of them runs.
        /// </summary>
        protected void rdbTCDiBangDB_CheckedChanged(object sender, EventArgs e)
        {
            subLoadOutTrans_DB("", Int32.Parse(Session["intPageIndex_grvOutgoingProcessByDB"].ToString()));
        }
        protected void rdbGTTDiBangDB_CheckedChanged(object sender, EventArgs e)
        {
            subLoadOutTrans_DB("", Int32.Parse(Session["intPageIndex_grvOutgoingProcessByDB"].ToString()));
        }
        protected void rdbGTCDiBangDB_CheckedChanged(object sender, EventArgs e)
        {
            subLoadOutTrans_DB("", Int32.Parse(Session["intPageIndex_grvOutgoingProcessByDB"].ToString()));

        }
        /// <summary>
        /// Writes into cell 1 a running number that continues across pages: PageIndex * PageSize +
        /// RowIndex + 1. With PageSize 10, the fourth row on page index 2 shows 24. Rows whose
        /// RELATION_NO is empty or DBNull, such as a blank placeholder row, are left unnumbered.
        /// </summary>
        protected void grvOutgoingProcessByDB_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int intRows = 0;
            if (e.Row.RowType == DataControlRowType.DataRow && DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString() != "")
            {
                intRows = e.Row.RowIndex + 1;
                long lngRows = grvOutgoingProcessByDB.PageIndex * grvOutgoingProcessByDB.PageSize + intRows;
                e.Row.Cells[1].Text = lngRows.ToString();
            }
        }
        /// <summary>
        /// The new page index is kept in Session so the rdb...DiBangDB handlers reload on the same
        /// page.
        /// </summary>
        protected void grvOutgoingProcessByDB_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            Session["intPageIndex_grvOutgoingProcessByDB"] = e.NewPageIndex;
            subLoadOutTrans_DB("", e.NewPageIndex);
        }
        /// <summary>
        /// The stored page index is not read by the rdb...DenBangDB handlers or by
        /// IncomingProcessByDB_TextChanged, which all reload page 0.
        /// </summary>
        protected void grvIncomingProcessByDB_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            Session["intPageIndex_grvIncomingProcessByDB"] = e.NewPageIndex;
            subLoadInTrans_DB("", e.NewPageIndex);
        }
        /// <summary>
        /// Uses the same numbering rule as grvOutgoingProcessByDB_RowDataBound; for example,
        /// PageSize 20, page index 1 and row index 0 give 21.
        /// </summary>
        protected void grvIncomingProcessByDB_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int intRows = 0;
            if (e.Row.RowType == DataControlRowType.DataRow && DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString() != "")
            {
                intRows = e.Row.RowIndex + 1;
                long lngRows = grvIncomingProcessByDB.PageSize * grvIncomingProcessByDB.PageIndex + intRows;
                e.Row.Cells[1].Text = lngRows.ToString();
            }
        }
        protected void dgvOutgoingFile_SelectedIndexChanging(object sender, GridViewSelectEventArgs e)
        {
            
        }
        /// <summary>
        /// Stores the chosen date in Session under strDateCIGTW. A blank or whitespace-only entry
        /// falls back to the GLOBAL_DATE environment value converted by StringToDate, and non-blank
        /// text is stored untrimmed.
        /// </summary>
        protected void txtDate_TextChanged(object sender, EventArgs e)
        {
            if (txtDate.Text.Trim()!="")
            {
                Session["strDateCIGTW"] = txtDate.Text;
            }
            else
            {
                Session["strDateCIGTW"] = StringToDate(CITAD.Common.clsCommon.fcnGetENVControl("GLOBAL_DATE"));
            }
            
        }
        /// <summary>
        /// Packs the selected transaction's TRX_DATE, O_CI_CODE and RELATION_NO into three parallel
        /// one-item ArrayLists, where index 0 of each describes the same transaction. It then
        /// stores them in Session and moves to frmTrxCore_View.aspx.
        /// </summary>
        protected void dgvOutgoingTransaction_SelectedIndexChanged(object sender, EventArgs e)
        {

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
            // Passing false lets the current request finish its page lifecycle instead of ending
            // the response with a ThreadAbortException.
            Response.Redirect("frmTrxCore_View.aspx", false);
        }
        protected void rdbOutgoingFiles_CheckedChanged(object sender, EventArgs e)
        {
            
        }
        
        /// <summary>
        /// Same hand-off as dgvOutgoingTransaction_SelectedIndexChanged, without first setting the
        /// Session keys to null; the new lists replace them either way.
        /// </summary>
        protected void grvOutgoingProcessByDB_SelectedIndexChanged(object sender, EventArgs e)
        {

            _ArrayListTRX_DATE = new ArrayList();

            _ArrayListO_CI_CODE = new ArrayList();

            _ArrayListRELATION_NO = new ArrayList();

            _ArrayListTRX_DATE.Add(grvOutgoingProcessByDB.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(grvOutgoingProcessByDB.SelectedDataKey["O_CI_CODE"].ToString());
            _ArrayListRELATION_NO.Add(grvOutgoingProcessByDB.SelectedDataKey["RELATION_NO"].ToString());

            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

            Response.Redirect("frmTrxCore_View.aspx", false);
        }
        /// <summary>
        /// Same hand-off for a row of grvIncomingProcessByDB, still reading the O_CI_CODE key.
        /// </summary>
        protected void grvIncomingProcessByDB_SelectedIndexChanged(object sender, EventArgs e)
        {

            _ArrayListTRX_DATE = new ArrayList();
            _ArrayListO_CI_CODE = new ArrayList();
            _ArrayListRELATION_NO = new ArrayList();


            _ArrayListTRX_DATE.Add(grvIncomingProcessByDB.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(grvIncomingProcessByDB.SelectedDataKey["O_CI_CODE"].ToString());
            _ArrayListRELATION_NO.Add(grvIncomingProcessByDB.SelectedDataKey["RELATION_NO"].ToString());

            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

            Response.Redirect("frmTrxCore_View.aspx", false);
        }
        /// <summary>
        /// Each rdb...DenBangDB handler reloads grvIncomingProcessByDB from page 0, while the
        /// outgoing handlers keep the stored page.
        /// </summary>
        protected void rdbTCDenBangDB_CheckedChanged(object sender, EventArgs e)
        {
            subLoadInTrans_DB("", 0);
        }
        protected void rdbGTTDenBangDB_CheckedChanged(object sender, EventArgs e)
        {
            subLoadInTrans_DB("", 0);
        }
        protected void rdbGTCDenBangDB_CheckedChanged(object sender, EventArgs e)
        {
            subLoadInTrans_DB("", 0);
        }

        /// <summary>
        /// Runs when a header filter of dgvIncomingTransaction changes. It saves all the filters,
        /// requeries the selected file's transactions from page 0 and puts the cursor back in the
        /// edited box.
        /// </summary>
        protected void txtSerianNo_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (dgvIncomingTransaction.Rows.Count > 0)
                {
                    // Values are trimmed here, and the status SelectedIndex is stored as is,
                    // without the fallback to 0 used in
                    // dgvIncomingFileResult_SelectedIndexChanged.
                    Session["txtSerianNo_IS"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text.Trim();
                    Session["txtInRelationNo_IS"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text.Trim();
                    Session["txtOCICode_IS"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text.Trim();
                    Session["txtInAMT_IS"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text.Trim();
                    Session["cboInTrxStatus_IS"] = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex;
                }
                string i_strFILE_NAME = "";
                // With no file rows, the query runs with an empty file name. With rows,
                // SelectedDataKey expects a selected row.
                if (dgvIncomingFileResult.Rows.Count > 0)
                {
                    i_strFILE_NAME = dgvIncomingFileResult.SelectedDataKey["FILE_NAME"].ToString();
                }
                subQueryTransIN(i_strFILE_NAME, "", 0);
                dgvIncomingTransaction.Focus();
                // Rebinding recreates the header controls, so focus goes to the new header TextBox
                // that has the sender's ID. ScriptManager.SetFocus applies it after a partial
                // postback. The cast assumes the sender is a TextBox.
                if (dgvIncomingTransaction.Rows.Count > 0 && dgvIncomingTransaction.HeaderRow.FindControl(((TextBox)sender).ID) != null)
                {
                    ((ScriptManager)ScriptManager1).SetFocus((TextBox)dgvIncomingTransaction.HeaderRow.FindControl(((TextBox)sender).ID));
                }
            }
            catch (Exception)
            {
                throw new Exception("The method or operation is not implemented.");
            }

        }
        #endregion
        #region Outgoing section

        /// <summary>
        /// Saves the header filters of grvOutgoingProcessByDB and reloads it from page 0. If the
        /// grid has no rows, nothing is saved or reloaded.
        /// </summary>
        protected void OutgoingProcessByDB_TextChanged(object sender, EventArgs e)
        {
                if (grvOutgoingProcessByDB.Rows.Count > 0)
                {
                    Session["RelationNo_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                    Session["RCICode_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[4].FindControl("txtRCICode")).Text.Trim();
                    Session["AMT_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text.Trim();
                    Session["TrxStatus_OutgoingProcessByDB"] = ((DropDownList)grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex;
                    subLoadOutTrans_DB("", 0);
                    grvOutgoingProcessByDB.Focus();
                    // Dropdown senders are excluded by type name before the TextBox cast. Because
                    // && short-circuits, the cast is reached only for other senders.
                    if (grvOutgoingProcessByDB.Rows.Count > 0 && sender.GetType().ToString() != "System.Web.UI.WebControls.DropDownList" && grvOutgoingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID) != null)
                    {
                        ((ScriptManager)ScriptManager1).SetFocus((TextBox)grvOutgoingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID));
                    }
                    
                }
            
        }
        /// <summary>
        /// Saves the header texts of grvIncomingProcessByDB and reloads page 0, since
        /// i_intPageIndex is never changed. intPageIndex_grvIncomingProcessByDB is left as it was.
        /// </summary>
        protected void IncomingProcessByDB_TextChanged(object sender, EventArgs e)
        {
            int i_intPageIndex = 0;
            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                Session["SerianNo_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                Session["RelationNo_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                Session["OCICODE_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                Session["Amount_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
            }
            
            subLoadInTrans_DB("", i_intPageIndex);
            grvIncomingProcessByDB.Focus();
            // Restores focus as in txtSerianNo_TextChanged; here too the sender is cast to TextBox
            // without a type check.
            if (grvIncomingProcessByDB.Rows.Count > 0 && grvIncomingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID) != null)
            {
                ((ScriptManager)ScriptManager1).SetFocus((TextBox)grvIncomingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID));
            }
        }
        /// <summary>
        /// Saves the three header filters under the _ByOutgoingFileResult keys, then reloads
        /// grvTrans_OutgoingFileResult for the file name and index kept in Session. These default
        /// to an empty name and 0.
        /// </summary>
        protected void txtOutRelationNo_TextChanged(object sender, EventArgs e)
        {
            string strSelectedFILE_NAME = "";
            int intSelectedRowIndex = 0;
            if (Session["strSelectedFILE_NAME_RESULT"] != null)
            {
                strSelectedFILE_NAME = Session["strSelectedFILE_NAME_RESULT"].ToString();
            }
            if (Session["intSelectedPageIndex_Tab4_Trans"] != null)
            {
                // Int32.Parse requires the stored value to be an integer string.
                intSelectedRowIndex = Int32.Parse(Session["intSelectedPageIndex_Tab4_Trans"].ToString());
            }
            if (grvTrans_OutgoingFileResult.Rows.Count > 0)
            {
                Session["strRELATION_NO_ByOutgoingFileResult"] = ((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                Session["strR_CI_CODE_ByOutgoingFileResult"] = ((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[4].FindControl("txtRCICode")).Text.Trim();
                Session["strOutAMT_ByOutgoingFileResult"] = ((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text.Trim();
            }
            subLoadTrans_ByOutgoingFileResult(strSelectedFILE_NAME,intSelectedRowIndex,"");
            grvTrans_OutgoingFileResult.Focus();
            if (grvTrans_OutgoingFileResult.Rows.Count > 0 && grvTrans_OutgoingFileResult.HeaderRow.FindControl(((TextBox)sender).ID) != null)
            {
                ((ScriptManager)ScriptManager1).SetFocus((TextBox)grvTrans_OutgoingFileResult.HeaderRow.FindControl(((TextBox)sender).ID));
            }
        }
        /// <summary>
        /// Saves the dgvOutgoingTransaction header filters. If dgvOutgoingFile has rows, it then
        /// records the selected file's name, index and PROCESSINGTIME in Session and requeries its
        /// transactions from page 0. With no file rows, the transaction grid is not requeried.
        /// </summary>
        protected void OutgoingTransaction_TextChanged(object sender, EventArgs e)
        {
            try
            {

                if (dgvOutgoingTransaction.Rows.Count > 0)
                {
                    // Only the relation number is trimmed; the code and amount texts are stored as
                    // typed.
                    Session["txtOutRelationNo_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                    Session["txtRCICode_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                    Session["txtOutAMT_O"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
                    Session["cboOutTrxStatus_O"] = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex;
                }
                if (dgvOutgoingFile.Rows.Count > 0)
                {
                    // SelectedDataKey needs a selected row in dgvOutgoingFile.
                    string strSelectedFILE_NAME = dgvOutgoingFile.SelectedDataKey["FILE_NAME"].ToString();
                    Session["strOutSelectedFILE_NAME"] = strSelectedFILE_NAME;
                    Session["strOutSelectedFILE_INDEX"] = dgvOutgoingFile.SelectedIndex;
                    Session["ProcessingTime_TRX"] = dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();
                    subQueryTrans(strSelectedFILE_NAME, "", 0);
                }

                dgvOutgoingTransaction.Focus();
                if (dgvOutgoingTransaction.Rows.Count > 0 && sender.GetType().ToString() != "System.Web.UI.WebControls.DropDownList" && dgvOutgoingTransaction.HeaderRow.FindControl(((TextBox)sender).ID) != null)
                {
                    ((ScriptManager)ScriptManager1).SetFocus((TextBox)dgvOutgoingTransaction.HeaderRow.FindControl(((TextBox)sender).ID));
                }
            }
            catch (Exception)
            {
                throw new Exception("The method or operation is not implemented.");
            }

        }
        #endregion
        #region Incoming function
        /// <summary>
        /// Reloads the incoming file grid from page 0 with FILE_TYPE '03', while
        /// rdbCompareTrx_CheckedChanged uses '04'. The date is trimmed before conversion here,
        /// unlike in TabContainer1_ActiveTabChanged1.
        /// </summary>
        protected void rdbIncomingTrx_CheckedChanged(object sender, EventArgs e)
        {
            subLoadIncomingFile("WHERE FILE_TYPE = '03' AND TRX_DATE = '" + DateToString(txtDate.Text.Trim()).Replace("'", "''") + "'", 0);
        }
        protected void rdbCompareTrx_CheckedChanged(object sender, EventArgs e)
        {
            subLoadIncomingFile("WHERE FILE_TYPE = '04' AND TRX_DATE = '" + DateToString(txtDate.Text.Trim()).Replace("'", "''") + "'", 0);
        }
        
        /// <summary>
        /// Same hand-off to frmTrxCore_View.aspx for the selected incoming transaction.
        /// </summary>
        protected void dgvIncomingTransaction_SelectedIndexChanged(object sender, EventArgs e)
        {
            _ArrayListTRX_DATE = new ArrayList();
            _ArrayListO_CI_CODE = new ArrayList();
            _ArrayListRELATION_NO = new ArrayList();

            _ArrayListTRX_DATE.Add(dgvIncomingTransaction.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(dgvIncomingTransaction.SelectedDataKey["O_CI_CODE"].ToString());
            _ArrayListRELATION_NO.Add(dgvIncomingTransaction.SelectedDataKey["RELATION_NO"].ToString());

            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlRELATION_NO"] = _ArrayListRELATION_NO;
            Response.Redirect("frmTrxCore_View.aspx", false);
        }
        /// <summary>
        /// Loads TBLFILES_GTW rows into dgvIncomingFileResult, then loads the transactions of the
        /// first table row. i_strWhere is appended as given, so callers supply the WHERE keyword
        /// and quote-escaped values. ORDER BY FILE_NAME is added after it.
        /// </summary>
        private void subLoadIncomingFile(string i_strWhere, int i_intPageIndex)
        {
            string strSQL = "SELECT FILE_NAME,TRX_DATE,CREATE_TIME,FILE_STATUS,FILE_TYPE, TRX_CNT, SUCC_CNT, ERR_CNT, FileErrorMsg FROM TBLFILES_GTW ";
            if (i_strWhere.Length > 0)
            {
                strSQL += i_strWhere;
            }
            DataSet i_DataSet = new DataSet();
            clsDataAccess _ClsData = new clsDataAccess();
            strSQL += " ORDER BY FILE_NAME ";
            
                #region


                // On a query failure, the user sees message MORG162, the error is logged, and the
                // method returns with the grid and label as they were.
                try
                {
                    i_DataSet = _ClsData.ExecuteDataSet(strSQL);
                }
                catch (Exception _Err)
                {
                    MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                    clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subLoadIncomingFile", _Err.Message);
                    return;
                }
                // The total is written before any placeholder row is added, so an empty result
                // shows 0 rather than 1.
                if (i_DataSet == null)
                {
                    lblTotalInFile.Text = " 0";
                }
                else
                {
                    lblTotalInFile.Text = " " + i_DataSet.Tables[0].Rows.Count;
                }

                if (i_DataSet != null)
                {
                    // An empty table gets one blank row so the grid still renders. Every field of
                    // that row is DBNull.
                    if (i_DataSet.Tables[0].Rows.Count == 0)
                    {
                        i_DataSet.Tables[0].Rows.Add(i_DataSet.Tables[0].NewRow());
                    }
                    dgvIncomingFileResult.DataSource = i_DataSet.Tables[0];
                    dgvIncomingFileResult.PageIndex = i_intPageIndex;
                    dgvIncomingFileResult.DataBind();
                    // The first grid row is marked selected.
                    dgvIncomingFileResult.SelectedIndex = 0;
                    string i_strFILE_NAME = "";
                    if (i_DataSet.Tables[0].Rows.Count > 0)
                    {
                        // For the placeholder row, FILE_NAME is DBNull, whose ToString is empty,
                        // so the query below runs with an empty file name.
                        i_strFILE_NAME = i_DataSet.Tables[0].Rows[0]["FILE_NAME"].ToString();
                    }
                    
                    // A single row with an empty file link is the placeholder, and its first cell
                    // is blanked.
                    if (dgvIncomingFileResult.Rows.Count == 1 && ((LinkButton)dgvIncomingFileResult.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text == "")
                    {
                        dgvIncomingFileResult.Rows[0].Cells[0].Text = "";
                    }

                    // Transactions are loaded from page 0 each time the file list is reloaded.
                    subQueryTransIN(i_strFILE_NAME,"",0);
                }

                #endregion
        }
        #endregion
    }
}
