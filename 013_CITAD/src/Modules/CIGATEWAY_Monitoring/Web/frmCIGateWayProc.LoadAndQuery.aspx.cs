/*
 * Loads and filters the gateway monitoring grids on a tabbed page. It builds SQL text from the
 * grid header filter controls and from values saved in session. Page_Load does its loading only on
 * a first request, not on postbacks: it restores the date and active tab from session and loads
 * that tab's grid. fcnQuery rebuilds one tab's filter from its header controls and reloads that
 * grid. subSelectRowOutTrans lists the transactions of one outgoing file, maps type and status
 * codes to localized names, and saves the header filter values in session so they can be written
 * back after the rebind. Text values go into the SQL with quotes doubled by fcnSqlLiteral; for
 * LIKE filters, a value containing a quote is replaced by an always-false condition.
 */
using System;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Common;
using System.Data.SqlClient;
using CIGATEWAY;
using BRIVANEX.PREFIX;
using System.Text.RegularExpressions;


namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmCIGateWayProc : System.Web.UI.Page
    {

        #region "Form Parameters"


        //Outgoing Files


        //Outgoing Trans.


        //Incoming

        //Process by DB

        //Sumamry

        #endregion

        private void subSelectRowOutTrans(string i_strFileName, string i_strWhereForm, int i_iPageIndex)
        {
            CIGATEWAY.clsDataAccess clsDB = new CIGATEWAY.clsDataAccess();

            string strSelectForm = "";
            // Doubles any single quote in the file name so it can sit inside the quoted literal; a
            // null name becomes an empty string.
            string strSafeFileName = (i_strFileName ?? "").Replace("'", "''");


            // The radio button picks which column the file name is matched against: FILE_NAME for
            // the outgoing file list, FILE_NAME_RESULT for the result list. Both queries join each
            // transaction to its service row by TRX_TYPE, so the English and Vietnamese service
            // names come back with each transaction.
            if (rdbOutgoingFiles.Checked)
            {
                strSelectForm = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, O_CI_CODE, "
                        + " CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE "
                        + " FROM TBLSERVICE_LIST "
                        + " service JOIN TBLTRANSACTIONMSG_GTW "
                        + " trans "
                        + " ON service.TRX_TYPE = trans.TRX_TYPE "
                        + " WHERE trans.FILE_NAME = '" + strSafeFileName + "' ";

            }
            else if (rdbOutgoingFilesResult.Checked)
            {
                strSelectForm = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, O_CI_CODE, "
                        + " CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE "
                        + " FROM TBLSERVICE_LIST "
                        + " service JOIN TBLTRANSACTIONMSG_GTW "
                        + " trans "
                        + " ON service.TRX_TYPE = trans.TRX_TYPE "
                        + " WHERE trans.FILE_NAME_RESULT = '" + strSafeFileName + "' ";

            }
            // The where text passed in is discarded. The filter is rebuilt here from the
            // transaction grid's header controls, so a caller cannot add conditions through this
            // parameter.
            i_strWhereForm = "";

            // Header cells 2 to 6 hold the filters for type, relation number, receiving CI code,
            // amount and status. These cell indexes and control ids must match the grid's column
            // layout, or the lookup yields null and reading its value throws.
            string strTransType = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedValue;
            string strRelationNo = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
            string strR_CICode = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
            string strAmount_Amt = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
            string strTransStatus = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedValue;

            // Each filter adds an AND clause only when its control is non-empty; an empty control
            // leaves that column unfiltered.
            if (strTransType != "")
            {
                i_strWhereForm = i_strWhereForm + " AND trans.TRX_TYPE='" + fcnSqlLiteral(strTransType) + "' ";
            }

            if (strRelationNo != "")
            {
                // A relation number containing a single quote is not put into the LIKE pattern.
                // Instead, 1<>1 is appended and the search returns no rows. Otherwise it is a
                // substring match: 123 matches any relation number containing 123.
                if (strRelationNo.IndexOf("'") < 0)
                {
                    i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + strRelationNo + "%' ";
                }
                else
                {
                    i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                }
            }

            if (strR_CICode != "")
            {
                // The receiving CI code follows the same rule: a quote gives no rows, anything
                // else is a substring match.
                if (strR_CICode.IndexOf("'") < 0)
                {
                    i_strWhereForm = i_strWhereForm + " AND R_CI_CODE LIKE '%" + strR_CICode + "%' ";
                }
                else
                {
                    i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                }
            }


            if (strAmount_Amt != "")
            {
                // Only digits, or nothing, pass. 1500 becomes a substring LIKE on AMOUNT, while
                // 1,500 or 15.5 falls to 1<>1 and yields no rows.
                Regex objAlphaPattern = new Regex(@"^\d*$");
                if (objAlphaPattern.IsMatch(strAmount_Amt))
                {
                    i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + strAmount_Amt + "%' ";
                }
                else
                {
                    i_strWhereForm = i_strWhereForm + " AND 1<>1 ";
                }
            }

            if (strTransStatus != "")
            {
                // Status is an exact match on CHECK_CODE, with quotes doubled rather than
                // rejected.
                i_strWhereForm = i_strWhereForm + " AND CHECK_CODE = '" + fcnSqlLiteral(strTransStatus) + "' ";
            }

            // Every appended filter starts with AND, so the base query must already end in its
            // WHERE clause.
            strSelectForm = strSelectForm + i_strWhereForm;

            DataSet dstRuleFailedTrans = new DataSet();

            dstRuleFailedTrans = clsDB.ExecuteDataSet(strSelectForm);

            // An empty result gets one blank row so the grid still renders its header row. The
            // filter controls live in that header, and the code below reads and restores them
            // through HeaderRow.
            if (dstRuleFailedTrans.Tables[0].Rows.Count == 0)
            {
                dstRuleFailedTrans.Tables[0].Rows.Add(dstRuleFailedTrans.Tables[0].NewRow());
            }

            dgvOutgoingTransaction.DataSource = dstRuleFailedTrans.Tables[0];

            for (int i = 0; i < dstRuleFailedTrans.Tables[0].Rows.Count; i++)
            {
                // Real rows with no amount show 0. The blank placeholder row also has a null
                // relation number, so its amount stays null and is not formatted.
                if (Convert.IsDBNull(dstRuleFailedTrans.Tables[0].Rows[i]["AMOUNT"]) && !Convert.IsDBNull(dstRuleFailedTrans.Tables[0].Rows[i]["RELATION_NO"]))
                {
                    dstRuleFailedTrans.Tables[0].Rows[i]["AMOUNT"] = "0";
                }

                if (!Convert.IsDBNull(dstRuleFailedTrans.Tables[0].Rows[i]["AMOUNT"]))
                {
                    // The formatted text replaces the raw amount in the table before binding, so
                    // the grid shows the formatted value.
                    dstRuleFailedTrans.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFomatAmount(dstRuleFailedTrans.Tables[0].Rows[i]["AMOUNT"]);
                }
            }

            // DataBind recreates the header controls, so the chosen indexes and texts are saved
            // first under the _OS session keys. An empty list or no selection stores index 0.
            if (((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).Items.Count > 0)
            {
                if (((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedIndex >= 0)
                {
                    Session["cboOutTrxType_OS"] = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedIndex;
                }
                else
                {
                    Session["cboOutTrxType_OS"] = 0;
                }
            }
            else
            {
                Session["cboOutTrxType_OS"] = 0;
            }

            Session["txtOutRelationNo_OS"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
            Session["txtRCICode_OS"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
            Session["txtOutAMT_OS"] = ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;

            if (((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).Items.Count > 0)
            {
                if (((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex >= 0)
                {
                    Session["cboOutTrxStatus_OS"] = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex;
                }
                else
                {
                    Session["cboOutTrxStatus_OS"] = 0;
                }
            }
            else
            {
                Session["cboOutTrxStatus_OS"] = 0;
            }


            // The page index must be set before DataBind for the grid to show that page.
            dgvOutgoingTransaction.PageIndex = i_iPageIndex;

            dgvOutgoingTransaction.DataBind();

            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                Label lblTRX_TYPE = new Label();
                Label lblCHECK_CODE = new Label();


                // Each displayed row holds raw codes in its type and status labels. They are
                // replaced by the matching name from the service list and the description from the
                // status list.
                foreach (GridViewRow row in dgvOutgoingTransaction.Rows)
                {

                    lblTRX_TYPE = (Label)row.Cells[2].FindControl("lblTRX_TYPE");
                    lblCHECK_CODE = (Label)row.Cells[6].FindControl("lblCHECK_CODE");

                    for (int j = 0; j < subGetService().Rows.Count; j++)
                    {
                        if (lblTRX_TYPE.Text == subGetService().Rows[j]["TRX_TYPE"].ToString())
                        {
                            // Only vi-VN and en-US change the text; with no session language, or
                            // any other culture, the raw TRX_TYPE code stays.
                            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                lblTRX_TYPE.Text = subGetService().Rows[j]["NAME_V"].ToString();
                            }
                            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblTRX_TYPE.Text = subGetService().Rows[j]["NAME_E"].ToString();
                            }
                        }
                    }

                    for (int k = 0; k < subGetTransStatus().Rows.Count; k++)
                    {
                        if (lblCHECK_CODE==null)
                        {
                            lblCHECK_CODE.Text = "";
                        }
                        else if (lblCHECK_CODE.Text == subGetTransStatus().Rows[k]["CHECK_CODE"].ToString())
                        {
                            // vi-VN shows DESCRIPTION and en-US shows DESCRIPTION_E; any other
                            // language keeps the status code.
                            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                lblCHECK_CODE.Text = subGetTransStatus().Rows[k]["DESCRIPTION"].ToString();
                            }
                            else if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblCHECK_CODE.Text = subGetTransStatus().Rows[k]["DESCRIPTION_E"].ToString();
                            }
                        }
                    }
                }

            }

            {



                DropDownList cboOutTrxTypeF = new DropDownList();
                DropDownList cboOutTrxStatusF = new DropDownList();

                // If the header type list already has items, the method returns here and skips
                // both the list reload and the session restore below. Otherwise both header lists
                // are filled before their saved selections are set.
                if (dgvOutgoingTransaction.Rows.Count > 0)
                {
                    if (((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).Items.Count > 0)
                    {
                        return;
                    }
                    else
                    {
                        cboOutTrxTypeF = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType"));
                        cboOutTrxStatusF = ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus"));

                        subLoadTrxType(cboOutTrxTypeF);
                        subLoadTrxStatus(cboOutTrxStatusF);

                    }
                }

                // The indexes and texts saved under the _OS keys before DataBind are written back
                // into the rebuilt header controls. A missing key resets the control to index 0 or
                // to empty text.
                if (Session["cboOutTrxType_OS"] != null)
                {
                    ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedIndex = Convert.ToInt32(Session["cboOutTrxType_OS"].ToString());
                }
                else
                {
                    ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("cboOutTrxType")).SelectedIndex = 0;
                }

                if (Session["txtOutRelationNo_OS"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["txtOutRelationNo_OS"].ToString();
                }
                else
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = "";
                }

                if (Session["txtRCICode_OS"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text = Session["txtRCICode_OS"].ToString();
                }
                else
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text = "";
                }

                if (Session["txtOutAMT_OS"] != null)
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text = Session["txtOutAMT_OS"].ToString();
                }
                else
                {
                    ((TextBox)dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text = "";
                }

                if (Session["cboOutTrxStatus_OS"] != null)
                {
                    ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex = Convert.ToInt32(Session["cboOutTrxStatus_OS"].ToString());
                }
                else
                {
                    ((DropDownList)dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex = 0;
                }

            }

        }

        #region Events

        /// <summary>
        /// Postbacks skip this whole block; only a first request loads a grid here.
        /// </summary>
        protected void Page_Load(object sender, System.EventArgs e)
        {

            if (!IsPostBack)
            {
                try
                {


                    // A date kept in session wins; otherwise the GLOBAL_DATE environment setting
                    // is converted for display by StringToDate.
                    if (Session["strDateCIGTW"] != null && Session["strDateCIGTW"].ToString() != "")
                    {
                        txtDate.Text = Session["strDateCIGTW"].ToString();
                    }
                    else
                    {
                        txtDate.Text = StringToDate(clsCommon.fcnGetENVControl("GLOBAL_DATE"));
                    }



                    // The last selected tab, stored in session as an index, is reopened; with no
                    // stored index, tab 0 opens.
                    if (Session["intSelectedTab"] != null)
                    {
                        TabContainer1.ActiveTabIndex = Int32.Parse(Session["intSelectedTab"].ToString());
                    }
                    else
                    {
                        TabContainer1.ActiveTabIndex = 0;
                    }



                    switch (TabContainer1.ActiveTabIndex)
                    {
                        //Outgoing Files
                        case 0:

                            // FILE_TYPE 01 limits the list to outgoing files of the shown date.
                            // DateToString turns the display date back into the stored form before
                            // it is quoted.
                            string strOWhere = " WHERE FILE_TYPE='01' AND TRX_DATE = '" + fcnSqlLiteral(DateToString(txtDate.Text)) + "' ";

                            if (Session["txtOutFile_O"] != null && Session["txtOutFile_O"].ToString() != "")
                            {
                                // A saved file name with a quote adds 1<>1 and lists nothing;
                                // otherwise it is a substring match on FILE_NAME.
                                if (Session["txtOutFile_O"].ToString().IndexOf("'") < 0)
                                {
                                    strOWhere = strOWhere + "  AND FILE_NAME like '%" + Session["txtOutFile_O"].ToString() + "%'  ";
                                }
                                else
                                {
                                    strOWhere = strOWhere + " AND 1<>1 ";
                                }
                            }

                            DataSet dstFileStatus = new DataSet();

                            dstFileStatus = subGetParams("01");

                            int iFileStatus = 0;
                            string strFileStatusCode = "";

                            if (Session["cboFileStatus_O"] != null)
                            {
                                // The saved dropdown index is offset by one against the status
                                // table. Index 0 adds no status filter, and index n uses row n-1:
                                // a saved 2 filters on the Status_Code of row 1. Indexes above the
                                // row count are ignored.
                                iFileStatus = Int32.Parse(Session["cboFileStatus_O"].ToString());

                                if (iFileStatus <= dstFileStatus.Tables[0].Rows.Count && iFileStatus > 0)
                                {
                                    strFileStatusCode = dstFileStatus.Tables[0].Rows[iFileStatus - 1]["Status_Code"].ToString();

                                    strOWhere = strOWhere + " AND FILE_STATUS = '" + strFileStatusCode + "' ";
                                }
                            }

                            int m_PageIndex_OutgoingFile = 0;

                            // The outgoing file grid reopens on its saved page, or on page 0 if
                            // none is saved.
                            if (Session["intPageIndex_OutgoingFile"] != null)
                            {
                                m_PageIndex_OutgoingFile = Int32.Parse(Session["intPageIndex_OutgoingFile"].ToString());
                            }

                            subLoadOutgoingFile(strOWhere, m_PageIndex_OutgoingFile);
                            break;
                        //Incoming Files
                        case 1:
                            // Tabs 1 to 3 write their own index back to session; tabs 0 and 4
                            // leave the stored value as read.
                            Session["intSelectedTab"] = 1;
                            // FILE_TYPE 03 selects incoming files of the shown date; this tab
                            // always opens on page 0.
                            string strI_TAB_IN = " WHERE FILE_TYPE='03' AND TRX_DATE = '" + fcnSqlLiteral(DateToString(txtDate.Text)) + "' ";
                            subLoadIncomingFile(strI_TAB_IN, 0);
                            break;
                        //Out By DB
                        case 2:
                            Session["intSelectedTab"] = 2;

                            int m_PageIndex_grvOutgoingProcessByDB = 0;

                            if (Session["intPageIndex_grvOutgoingProcessByDB"] != null)
                            {
                                m_PageIndex_grvOutgoingProcessByDB = Int32.Parse(Session["intPageIndex_grvOutgoingProcessByDB"].ToString());
                            }

                            subLoadOutTrans_DB("", m_PageIndex_grvOutgoingProcessByDB);
                            break;
                        //In By DB
                        case 3:


                            // When the grid already has rows, its header filter texts are copied
                            // to session before the reload.
                            if (grvIncomingProcessByDB.Rows.Count > 0)
                            {
                                Session["SerianNo_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                                Session["RelationNo_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                                Session["OCICODE_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                                Session["Amount_IncomingProcessByDB"] = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
                            }

                            Session["intSelectedTab"] = 3;

                            int m_PageIndex_grvIncomingProcessByDB = 0;

                            if (Session["intPageIndex_grvIncomingProcessByDB"] != null)
                            {
                                m_PageIndex_grvIncomingProcessByDB = Int32.Parse(Session["intPageIndex_grvIncomingProcessByDB"].ToString());
                            }

                            subLoadInTrans_DB("", m_PageIndex_grvIncomingProcessByDB);
                            break;
                        //Tab Final
                        case 4:
                            // The final tab always loads from page 0.
                            subLoadOutgoingFileResult(0);
                            break;
                    }



                    // After the tab loads, the checked file name is cleared and intErrorPageParent
                    // is set to 1 in session.
                    Session["m_CheckedFileName"] = null;
                    Session["intErrorPageParent"] = 1;
                }
                catch (Exception ex)
                {
                    // A failure is only logged with its message; the page still renders with
                    // whatever loaded before the error.
                    clsCommon.fcnWriteLogFile("CITAD.Modules.CIGATEWAY_Monitoring.Web.frmCIGateWayProc.Page_Load", ex.Message);
                }
            }
        }

        /// <summary>
        /// Redirects to the default page unless the menu access list of the logged-in user contains
        /// the CIGATEWAY menu id.
        /// </summary>
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                int intMenuId = (int)CitadMenuID.CIGATEWAY;

                // The access list is wrapped in commas so Contains matches whole ids. With access
                // 12,30 and id 2, the text ,12,30, does not contain ,2, even though 12 contains
                // the digit 2.
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";

                if (!strMenuAccess.Contains("," + intMenuId + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any exception while checking access also sends the user to the default page.
                Response.Redirect("~/Default.aspx");
            }
        }

        #endregion

        #region Functions

        /// <summary>
        /// Doubles single quotes for use inside a quoted SQL literal, so A'B becomes A''B; null
        /// becomes an empty string.
        /// </summary>
        private static string fcnSqlLiteral(string i_strValue)
        {
            return (i_strValue ?? "").Replace("'", "''");
        }

        /// <summary>
        /// Rebuilds one tab's filter from its grid header controls, saves the values in session and
        /// reloads that grid. The file tabs keep their current page; the other tabs go back to page
        /// 0.
        /// </summary>
        private void fcnQuery(int i_intActiveTab)
        {

            // The date is converted and quoted once, then shared by every file-tab clause.
            string dtTrxDate = fcnSqlLiteral(DateToString(txtDate.Text));

            TextBox txtOutFile;
            DropDownList cboFileStatus;
            string strFileStatus;


            TextBox txtInFileName;
            string strInFileType;

            int intTabIndex = i_intActiveTab;

            switch (intTabIndex)
            {
                //Outgoing Files
                case 0:



                    // New empty controls are used when the grid has no rows, so the checks below
                    // read empty text instead of header values.
                    txtOutFile = new TextBox();
                    cboFileStatus = new DropDownList();


                    if (dgvOutgoingFile.Rows.Count > 0)
                    {
                        txtOutFile = (TextBox)dgvOutgoingFile.HeaderRow.Cells[1].FindControl("txtOutFile");
                        cboFileStatus = (DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus");
                    }

                    //Get Selected FileName in Outgoing File
                    if (dgvOutgoingFile.Rows.Count > 0 && dgvOutgoingFile.SelectedRow != null)
                    {
                        if (dgvOutgoingFile.SelectedRow.Cells[1].FindControl("lblFILE_NAME") != null)
                        {
                            string m_FILE_NAME_OUT = ((LinkButton)dgvOutgoingFile.SelectedRow.Cells[1].FindControl("lblFILE_NAME")).Text;
                        }
                    }

                    // Outgoing files are FILE_TYPE 01 and their result files are 02. The checked
                    // radio button decides which list is queried; both use the same name and
                    // status filters.
                    if (rdbOutgoingFiles.Checked)
                    {
                        strFileStatus = " WHERE FILE_TYPE = '01' AND TRX_DATE ='" + dtTrxDate + "' ";

                        if (txtOutFile != null)
                        {
                            if (txtOutFile.Text != "")
                            {
                                // A name with a quote adds 1<>1 and returns no rows; otherwise it
                                // is a substring match on FILE_NAME.
                                if (txtOutFile.Text.Trim().IndexOf("'") < 0)
                                {
                                    strFileStatus = strFileStatus + " AND FILE_NAME LIKE '%" + txtOutFile.Text + "%' ";
                                }
                                else
                                {
                                    strFileStatus = strFileStatus + " AND 1<>1 ";
                                }
                            }
                        }

                        if (cboFileStatus != null)
                        {
                            // The value All means no status filter; any other value is matched
                            // exactly with its quotes doubled.
                            if (cboFileStatus.SelectedValue != "All")
                            {
                                strFileStatus = strFileStatus + " AND FILE_STATUS = '" + fcnSqlLiteral(cboFileStatus.SelectedValue) + "' ";
                            }
                        }

                        // The typed name and status index are saved in session so Page_Load can
                        // rebuild the same filter. When the grid has no rows, the saved index is
                        // 0.
                        Session["txtOutFile_O"] = txtOutFile.Text;


                        if (dgvOutgoingFile.Rows.Count > 0)
                        {
                            Session["cboFileStatus_O"] = ((DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedIndex;
                        }
                        else
                        {
                            Session["cboFileStatus_O"] = 0;
                        }

                        //Load data into Outgoing File
                        subLoadOutgoingFile(strFileStatus, dgvOutgoingFile.PageIndex);

                    }

                    if (rdbOutgoingFilesResult.Checked)
                    {
                        strFileStatus = " WHERE FILE_TYPE = '02' AND TRX_DATE ='" + dtTrxDate + "' ";

                        if (txtOutFile != null)
                        {
                            if (txtOutFile.Text != "")
                            {
                                if (txtOutFile.Text.IndexOf("'") < 0)
                                {
                                    strFileStatus = strFileStatus + " AND FILE_NAME LIKE '%" + txtOutFile.Text + "%' ";
                                }
                                else
                                {
                                    strFileStatus = strFileStatus + " AND 1<>1 ";
                                }
                            }
                        }

                        if (cboFileStatus != null)
                        {
                            if (cboFileStatus.SelectedValue != "All")
                            {
                                strFileStatus = strFileStatus + " AND FILE_STATUS = '" + fcnSqlLiteral(cboFileStatus.SelectedValue) + "' ";
                            }
                        }

                        Session["txtOutFile_O"] = txtOutFile.Text;

                        if (dgvOutgoingFile.Rows.Count > 0)
                        {
                            Session["cboFileStatus_O"] = ((DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedIndex;
                        }
                        else
                        {
                            Session["cboFileStatus_O"] = 0;
                        }

                        //Load data into Outgoing File
                        subLoadOutgoingFile(strFileStatus, dgvOutgoingFile.PageIndex);
                    }
                    break;
                //Incoming Files
                case 1:

                    txtInFileName = new TextBox();

                    if (dgvIncomingFileResult.Rows.Count > 0)
                    {
                        txtInFileName = (TextBox)dgvIncomingFileResult.HeaderRow.Cells[1].FindControl("txtInFileName");
                    }

                    strInFileType = "";

                    // 03 lists incoming transaction files and 04 lists compare files; if neither
                    // button is checked, the clause stays empty.
                    if (rdbIncomingTrx.Checked)
                    {
                        strInFileType = " WHERE FILE_TYPE = '03' AND TRX_DATE ='" + dtTrxDate + "' ";
                    }
                    else if (rdbCompareTrx.Checked)
                    {
                        strInFileType = " WHERE FILE_TYPE = '04' AND TRX_DATE ='" + dtTrxDate + "' ";
                    }


                    if (txtInFileName != null)
                    {
                        if (txtInFileName.Text != "")
                        {
                            if (txtInFileName.Text.Trim().IndexOf("'") < 0)
                            {
                                strInFileType = strInFileType + " AND FILE_NAME LIKE '%" + txtInFileName.Text + "%'  ";
                            }
                            else
                            {
                                strInFileType = strInFileType + " AND 1<>1 ";
                            }
                        }
                    }

                    // With rows present, the file name filter and the incoming transaction header
                    // filters are saved to session before the reload.
                    if (dgvIncomingFileResult.Rows.Count > 0)
                    {
                        Session["txtInFileName_I"] = ((TextBox)dgvIncomingFileResult.HeaderRow.Cells[2].FindControl("txtInFileName")).Text;
                        Session["cboInTrxType_I"] = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[2].FindControl("cboInTrxType")).SelectedIndex;
                        Session["txtSerianNo_I"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                        Session["txtInRelationNo_I"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
                        Session["txtOCICode_I"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                        Session["txtInAMT_I"] = ((TextBox)dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
                        Session["cboInTrxStatus_I"] = ((DropDownList)dgvIncomingTransaction.HeaderRow.Cells[7].FindControl("cboInTrxStatus")).SelectedIndex;
                    }

                    subLoadOutgoingFileNotTransIN(strInFileType, dgvIncomingFileResult.PageIndex);
                    break;
                //Out By DB
                case 2:

                    if (grvOutgoingProcessByDB.Rows.Count > 0)
                    {
                        // The header filters are trimmed and saved to session, then the grid is
                        // reloaded from page 0.
                        Session["RelationNo_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                        Session["RCICode_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[4].FindControl("txtRCICode")).Text.Trim();
                        Session["AMT_OutgoingProcessByDB"] = ((TextBox)grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text.Trim();
                        Session["TrxStatus_OutgoingProcessByDB"] = ((DropDownList)grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex;
                    }
                    subLoadOutTrans_DB("", 0);
                    break;
                //In By DB
                case 3:
                    // This tab reloads from page 0 without saving its header filters first.
                    subLoadInTrans_DB("", 0);
                    break;
                //Tab Final
                case 4:

                    if (grvTrans_OutgoingFileResult.Rows.Count > 0)
                    {
                        // The relation number, receiving CI code and amount filters are trimmed
                        // and saved to session before the final tab reloads from page 0.
                        Session["strRELATION_NO_ByOutgoingFileResult"] = ((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                        Session["strR_CI_CODE_ByOutgoingFileResult"] = ((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[4].FindControl("txtRCICode")).Text.Trim();
                        Session["strOutAMT_ByOutgoingFileResult"] = ((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text.Trim();
                    }

                    subLoadOutgoingFileResult(0);
                    break;
            }

        }


        #endregion


    }
}
