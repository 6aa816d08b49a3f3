using System;
using System.Data;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CIGATEWAY;
using CITAD.Common;
using CITAD.Controls;
using NHibernate.Criterion;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    /// <summary>
    /// ASP.NET builds a new instance of this page for each request, so plain fields such as
    /// strFileTypeO and the _ArrayList lists start again from their initializers every time.
    /// Anything that must outlive a postback is kept in Session, in the two hidden fields or in the
    /// controls' own view state, and most handlers begin by reloading those values before they
    /// build a query.
    /// </summary>
    public class frmLetterGWMonitoring : System.Web.UI.Page
    {
        public frmLetterGWMonitoring()
        {
        }
        #region "Declare variable"

        private CITADSession m_objCITADSession;
        private enum MENU_ITEM {
            CLOSE,
            VIEW,
            REPORT,
            QUERY
        }

        private int m_intRowIndexOutgoingFile;
        private int m_intRowIndexOutgoingTrans;
        private int m_intRowIndexIncomingFile;
        private int m_intRowIndexImcomingTrans;
        /// <summary>
        /// Quoted, comma-separated FILE_TYPE values that are pasted into "FILE_TYPE IN(...)" when
        /// outgoing files are loaded; both values by default. The handlers overwrite it from
        /// hidFileTypeO through fcnCheckFileType before use, because the field itself reverts to
        /// this initializer on every request.
        /// </summary>
        private string strFileTypeO = "'16','18'";
        /// <summary>
        /// Incoming counterpart of strFileTypeO, pasted into the IN list used for incoming files
        /// and reloaded from hidFileTypeI through fcnCheckFileType in the handlers that need it.
        /// </summary>
        private string strFileTypeI = "'17','19'";
        private string _TransMethod = "";

        /// <summary>
        /// First of four parallel lists that are always rebuilt together: each chosen transaction
        /// row appends one entry to every list, so index i in all four describes the same row. They
        /// are handed over under the arl* session keys just before the redirect to
        /// frmLetter_View.aspx.
        /// </summary>
        private System.Collections.ArrayList _ArrayListTRX_DATE;
        private System.Collections.ArrayList _ArrayListO_CI_CODE;
        private System.Collections.ArrayList _ArrayListSERIAL_NO;
        private System.Collections.ArrayList _ArrayListTRX_TYPE;

        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.WebControls.Menu Menu1;
        protected System.Web.UI.WebControls.Label lblDate;
        protected System.Web.UI.WebControls.TextBox txtDate;
        protected System.Web.UI.WebControls.ImageButton imgCalendar;
        protected AjaxControlToolkit.MaskedEditValidator MaskedEditValidator1;
        protected AjaxControlToolkit.CalendarExtender CalendarExtender1;
        protected AjaxControlToolkit.MaskedEditExtender MaskedEditExtender1;
        protected System.Web.UI.WebControls.Label lblTypeLetter;
        protected System.Web.UI.WebControls.DropDownList ddlTypeLetter;
        protected AjaxControlToolkit.TabContainer TabContainer1;
        protected AjaxControlToolkit.TabPanel tpgOutgoingProcess;
        protected System.Web.UI.WebControls.Panel rgbOutgoingFile;
        protected System.Web.UI.WebControls.Label Label7;
        protected System.Web.UI.WebControls.Label lblTotalSucc_Trx;
        protected System.Web.UI.WebControls.Label Label5;
        protected System.Web.UI.WebControls.Label lblTotalErr_Trx;
        protected System.Web.UI.WebControls.Label Label1;
        protected System.Web.UI.WebControls.Label lblTotalOutFile;
        protected System.Web.UI.WebControls.GridView dgvOutgoingFile;
        protected System.Web.UI.WebControls.Panel rgbOutgoingTrx;
        protected System.Web.UI.WebControls.GridView dgvOutgoingTransaction;
        protected AjaxControlToolkit.TabPanel tpgIncomingProcess;
        protected System.Web.UI.WebControls.Panel rgbIncomingFile;
        protected System.Web.UI.WebControls.Label Label2;
        protected System.Web.UI.WebControls.Label lblTotalInFile;
        protected System.Web.UI.WebControls.GridView dgvIncomingFileResult;
        protected System.Web.UI.WebControls.Panel rgbIncomingTrx;
        protected System.Web.UI.WebControls.GridView dgvIncomingTransaction;
        protected AjaxControlToolkit.TabPanel tpgOutgoingProcessByDB;
        protected System.Web.UI.WebControls.Label Label3;
        protected System.Web.UI.WebControls.Label lblTotalOutTrx;
        protected System.Web.UI.WebControls.GridView grvOutgoingProcessByDB;
        protected AjaxControlToolkit.TabPanel tpgIncomingProcessByDB;
        protected System.Web.UI.WebControls.Label Label4;
        protected System.Web.UI.WebControls.Label lblTotalInTrx;
        protected System.Web.UI.WebControls.GridView grvIncomingProcessByDB;
        protected CITAD.Controls.MessageBox MessageBox1;
        /// <summary>
        /// The hidden fields hold the current FILE_TYPE lists so a later postback can rebuild
        /// strFileTypeO and strFileTypeI; because their values return from the browser, every
        /// reader passes them through fcnCheckFileType, which only lets the six known lists
        /// through.
        /// </summary>
        protected System.Web.UI.WebControls.HiddenField hidFileTypeO;
        protected System.Web.UI.WebControls.HiddenField hidFileTypeI;
        #endregion

        #region "PRIVATE SUB"
        /// <summary>
        /// Fills the given dropdown with one item per distinct CHECK_CODE found in
        /// TBLTRANSACTIONMSG_GTW, using a locally built table that carries a Vietnamese and an
        /// English description column. The session language decides which column becomes the
        /// visible text, and a blank item with an empty value is put in front and selected.
        /// </summary>
        private void subLoadTrxStatus(DropDownList i_ddlTrxStatus)
        {
            clsDataAccess objDataAccess = new clsDataAccess();
            string strSQL = "SELECT DISTINCT CHECK_CODE FROM TBLTRANSACTIONMSG_GTW ";
            DataSet dsData = new DataSet();

            dsData = objDataAccess.ExecuteDataSet(strSQL);

            DataTable dt = new DataTable();
            dt.Columns.Add("CHECK_CODE");
            dt.Columns.Add("DESCRIPTION");
            dt.Columns.Add("DESCRIPTION_E");

            // One output row is created per distinct code returned by the query; an empty query
            // result leaves the dropdown with only the blank item inserted below.
            foreach (DataRow dr in dsData.Tables[0].Rows)
            {

                DataRow drow = dt.NewRow();
                drow["CHECK_CODE"] = "00";

                // Codes "00" to "04" receive fixed descriptions; any other code leaves both
                // description columns null, so its item shows no text.
                switch (dr["CHECK_CODE"].ToString())
                {
                    case "00":
                        drow["DESCRIPTION"] = "Chờ xử lý";
                        drow["DESCRIPTION_E"] = "Waiting for process";
                        break;

                    case "01":
                        drow["DESCRIPTION"] = "Kiểm tra giao dịch lỗi";
                        drow["DESCRIPTION_E"] = "Testing error transaction";
                        break;

                    case "02":
                        drow["DESCRIPTION"] = "Giao dịch đã được kiểm tra hợp lệ";
                        drow["DESCRIPTION_E"] = "Passed valid transaction";
                        break;

                    case "03":
                        drow["DESCRIPTION"] = "Xử lý thành công";
                        drow["DESCRIPTION_E"] = "Processing successful";
                        break;

                    case "04":
                        drow["DESCRIPTION"] = "Xử lý không thành công";
                        drow["DESCRIPTION_E"] = "Processing unsuccessful";
                        break;

                }

                dt.Rows.Add(drow);

            }
            i_ddlTrxStatus.DataSource = dt;

            // Session["gstrLanguage"] must be set here, since ToString on a missing entry throws;
            // any value other than "vi-VN" selects the English column.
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
            // The empty item is inserted after DataBind so it is not replaced by the binding and
            // always sits at index 0.
            i_ddlTrxStatus.Items.Insert(0, new ListItem("", ""));
            i_ddlTrxStatus.SelectedIndex = 0;
        }

        /// <summary>
        /// Turns a "dd/MM/yyyy" entry into the "yyyyMMdd" form used in the TRX_DATE filters by
        /// slicing fixed positions: "DD/MM/YYYY" becomes "YYYYMMDD". An empty string returns "",
        /// and so does any input that is shorter than ten characters after trimming, such as a
        /// string of spaces. A null argument throws at the first Length check. Apostrophes are
        /// doubled at the end so the result can sit inside a quoted SQL literal.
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
                string flow;
                string strDay = _InputStringDate.Substring(0, 2);
                string strMonth = _InputStringDate.Substring(3, 2);
                string strYear = _InputStringDate.Substring(6, 4);

                flow = strYear + strMonth + strDay;

                return flow.Replace("'", "''");
            }
        }

        /// <summary>
        /// Reverses the compact form for display: "YYYYMMDD" becomes "DD/MM/YYYY", since strDay
        /// takes the first four characters and strYear the last two pairs' positions 6 and 7. Only
        /// an empty string is handled specially; after trimming, any input shorter than eight
        /// characters makes Substring throw ArgumentOutOfRangeException.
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
                string flow;
                string strDay = _InputStringDate.Substring(0, 4);
                string strMonth = _InputStringDate.Substring(4, 2);
                string strYear = _InputStringDate.Substring(6, 2);

                flow = strYear + "/" + strMonth + "/" + strDay;

                return flow;
            }
        }

        /// <summary>
        /// Counts rows of TBLTRANSACTIONMSG_GTW joined to TBLSERVICE_LIST for one date and a quoted
        /// list of service codes, narrowed by i_strTrxType against the code of the CI looked up
        /// from Application["gstrCI_ID"]. Any value other than the three STT cases adds no CI
        /// filter. A query failure shows MORG162, logs the error and yields 0, so a report cell
        /// built from it reads 0 rather than failing.
        /// </summary>
        private double subRptTrxCount(string i_strDate, string i_strTrxType, string i_strService)
        {
            Data.TBLCI_LISTModule objCIModule = new TBLCI_LISTModule();
            CITAD.Core.Domain.TBLCI_LIST objCI = new CITAD.Core.Domain.TBLCI_LIST();
            // Application["gstrCI_ID"] must hold a whole number for long.Parse; the looked-up CI
            // supplies the CI_CODE compared in the switch below.
            string strCIID = Application["gstrCI_ID"].ToString();

            objCI = (CITAD.Core.Domain.TBLCI_LIST)objCIModule.GetById(long.Parse(strCIID));

            string strSQL = "";
            strSQL += " SELECT COUNT(*) ";
            strSQL += " FROM TBLTRANSACTIONMSG_GTW  trans ";
            strSQL += " JOIN TBLSERVICE_LIST service ON trans.TRX_TYPE = service.TRX_TYPE  ";
            strSQL += " WHERE TRX_DATE = '" + i_strDate + "' ";
            // i_strService is spliced in as written, so callers pass already quoted codes such as
            // "'LF'" or a pair separated by a comma.
            strSQL += " AND service.SERV_CODE IN (" + i_strService + ") ";
            switch (i_strTrxType)
            {
                // STT1 counts rows sent by this CI whose RESPONSE_CODE is one of the four listed
                // codes.
                case "STT1":
                    strSQL += " AND trans.O_CI_CODE = '" + objCI.CI_CODE + "' ";
                    strSQL += " AND trans.RESPONSE_CODE IN ('3000','4000','5000','6000') ";
                    break;
                // STT2 counts rows sent by this CI whose RESPONSE_CODE is outside the four listed
                // codes or is null; because '' sits in the NOT IN list, rows with an empty code
                // fall into neither STT1 nor STT2.
                case "STT2":
                    strSQL += " AND trans.O_CI_CODE = '" + objCI.CI_CODE + "' ";
                    strSQL += " AND (NOT RESPONSE_CODE IN ('3000','4000','5000','6000','') OR RESPONSE_CODE IS NULL)";
                    break;
                // STT3 counts rows received by this CI, with no RESPONSE_CODE condition.
                case "STT3":
                    strSQL += " AND trans.R_CI_CODE = '" + objCI.CI_CODE + "' ";
                    break;
            }

            clsDataAccess objDataAccess = new clsDataAccess();
            DataSet dsData = new DataSet();
            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subRptTxCount", ex.Message);

                return 0;
            }

            // COUNT(*) returns exactly one row, so Rows[0][0] holds the count; a DBNull there is
            // turned into 0.
            if (dsData != null)
            {
                if (!Convert.IsDBNull(dsData.Tables[0].Rows[0][0]))
                {
                    return Convert.ToDouble(dsData.Tables[0].Rows[0][0].ToString());
                }
                else
                {
                    return 0;
                }
            }

            return 0;
        }

        /// <summary>
        /// Uses the same date, service and STT filters as subRptTrxCount but fetches every AMOUNT
        /// and sums them in code. A failed query shows MORG162, logs and returns 0; an empty result
        /// also returns 0.
        /// </summary>
        private double subRptTrxAmount(string i_strDate, string i_strTrxType, string i_strService)
        {

            Data.TBLCI_LISTModule objCIModule = new TBLCI_LISTModule();
            CITAD.Core.Domain.TBLCI_LIST objCI = new CITAD.Core.Domain.TBLCI_LIST();
            string strCIID = Application["gstrCI_ID"].ToString();

            objCI = (CITAD.Core.Domain.TBLCI_LIST)objCIModule.GetById(long.Parse(strCIID));

            string strSQL = "";
            strSQL += " SELECT AMOUNT ";
            strSQL += " FROM TBLTRANSACTIONMSG_GTW  trans ";
            strSQL += " JOIN TBLSERVICE_LIST service ON trans.TRX_TYPE = service.TRX_TYPE  ";
            strSQL += " WHERE TRX_DATE = '" + i_strDate + "' ";
            strSQL += " AND service.SERV_CODE IN (" + i_strService + ") ";
            switch (i_strTrxType)
            {
                case "STT1":
                    strSQL += " AND trans.O_CI_CODE = '" + objCI.CI_CODE + "' ";
                    strSQL += " AND trans.RESPONSE_CODE IN ('3000','4000','5000','6000') ";
                    break;
                case "STT2":
                    strSQL += " AND trans.O_CI_CODE = '" + objCI.CI_CODE + "' ";
                    strSQL += " AND (NOT RESPONSE_CODE IN ('3000','4000','5000','6000','') OR RESPONSE_CODE IS NULL)";
                    break;
                case "STT3":
                    strSQL += " AND trans.R_CI_CODE = '" + objCI.CI_CODE + "' ";
                    break;
            }

            // Despite its prefix this accumulator is a double, so the sum of large amounts is
            // subject to floating-point rounding.
            double intSUCC_AMT = 0;

            clsDataAccess objDataAccess = new clsDataAccess();
            DataSet dsData = new DataSet();
            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subRptTrxAmount", ex.Message);

                return 0;
            }

            if (dsData != null && dsData.Tables[0].Rows.Count == 0)
            {
                return 0;
            }

            for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
            {
                if (!Convert.IsDBNull(dsData.Tables[0].Rows[i]["AMOUNT"]))
                {
                    intSUCC_AMT += Convert.ToDouble(dsData.Tables[0].Rows[i]["AMOUNT"]);
                }
            }

            return intSUCC_AMT;
        }
        #endregion

        #region "SYSTEM EVENT"
        /// <summary>
        /// Only the first, non-postback request restores the screen here: date, letter-type
        /// dropdown, active tab and the grid of that tab with its saved filters and page. Later
        /// refreshes come from the event handlers, which read the same session keys. Any exception
        /// is logged and swallowed, so the page still renders with whatever grids were filled
        /// before the failure.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                try
                {
                    // A date kept in Session from txtDate_TextChanged wins; otherwise the
                    // GLOBAL_DATE environment value is converted from "yyyyMMdd" to "dd/MM/yyyy".
                    if (Session["strDateCIGTW"] != null && Session["strDateCIGTW"].ToString() != "")
                    {
                        txtDate.Text = Session["strDateCIGTW"].ToString();
                    }
                    else
                    {
                        txtDate.Text = this.StringToDate(clsCommon.fcnGetENVControl("GLOBAL_DATE"));
                    }

                    // Resets the type lists and hidden fields to both letter kinds, so the first
                    // load shows letters and replies together.
                    subLoadTypeLetter();

                    // The saved tab index must be an integer string; Int32.Parse throws on
                    // anything else and the catch below would then leave the grids empty.
                    if (Session["intSelectedTab"] != null)
                    {
                        TabContainer1.ActiveTabIndex = Int32.Parse(Session["intSelectedTab"].ToString());
                    }
                    else
                    {
                        TabContainer1.ActiveTabIndex = 0;
                    }

                    string strWhere = "";
                    DataSet dsData;
                    int intSelectedTrxStatus;
                    string strSelectedTrxStatus;
                    int intPageIndex;

                    switch (TabContainer1.ActiveTabIndex)
                    {
                        case 0:
                            // Outgoing-file tab: filter on the outgoing FILE_TYPE list and the
                            // chosen date, plus a FILE_NAME substring match when a name was saved
                            // by a previous query.
                            strWhere = " WHERE FILE_TYPE IN(" + this.strFileTypeO + ") AND TRX_DATE = '" + this.DateToString(txtDate.Text) + "' ";
                            if ((Session["txtOutFile_O"] != null) && (Session["txtOutFile_O"].ToString() != ""))
                            {
                                strWhere += "  AND FILE_NAME like '%" + Session["txtOutFile_O"].ToString().Replace("'", "''") + "%'  ";
                            }
                            dsData = new DataSet();
                            // Status list of type "01" ordered by Desc_VN, the same query and
                            // order that subLoadFileStatus binds to the header dropdown, so
                            // dropdown index n corresponds to row n-1 here.
                            dsData = subGetParams("01");

                            intSelectedTrxStatus = 0;
                            strSelectedTrxStatus = "";

                            if (Session["cboFileStatus_O"] != null)
                            {
                                intSelectedTrxStatus = Int32.Parse(Session["cboFileStatus_O"].ToString());
                                // Index 0 is the "All" item and adds no filter. For example a
                                // saved index of 2 with five status rows passes the check and
                                // reads row 1, whose Status_Code becomes the FILE_STATUS filter.
                                if ((intSelectedTrxStatus < dsData.Tables[0].Rows.Count) && (intSelectedTrxStatus > 0))
                                {
                                    strSelectedTrxStatus = dsData.Tables[0].Rows[intSelectedTrxStatus - 1]["Status_Code"].ToString();
                                    strWhere += " AND FILE_STATUS = '" + strSelectedTrxStatus + "' ";
                                }
                            }

                            intPageIndex = 0;
                            if (Session["intPageIndex_OutgoingFile"] != null)
                            {
                                intPageIndex = Int32.Parse(Session["intPageIndex_OutgoingFile"].ToString());
                            }

                            // The saved page index, if any, is passed in so the grid reopens on
                            // the page the user last viewed.
                            subLoadOutgoingFile(strWhere, intPageIndex);

                            break;
                        case 1:
                            // Incoming-file tab: the filter is only type list and date, and paging
                            // restarts at 0.
                            Session["intSelectedTab"] = 1;
                            strWhere = " WHERE FILE_TYPE IN(" + this.strFileTypeI + ") AND TRX_DATE = '" + this.DateToString(txtDate.Text) + "' ";
                            subLoadIncomingFile(strWhere, 0);

                            break;

                        // Outgoing-letters-by-database tab; its filters are rebuilt inside
                        // subLoadOutTrans_DB from Session, so only the page index is passed.
                        case 2:
                            Session["intSelectedTab"] = 2;
                            intPageIndex = 0;
                            if (Session["intPageIndex_grvOutgoingProcessByDB"] != null)
                            {
                                intPageIndex = Int32.Parse(Session["intPageIndex_grvOutgoingProcessByDB"].ToString());
                            }
                            subLoadOutTrans_DB("", intPageIndex);

                            break;

                        case 3:
                            // When the incoming-by-database grid already has rows, its header
                            // filters are copied to Session first so the reload keeps them; on a
                            // fresh request the grid is empty and this block is skipped.
                            if (this.grvIncomingProcessByDB.Rows.Count > 0)
                            {
                                Session["SerianNo_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                                Session["RelationNo_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInSerial_No_Org")).Text;
                                Session["OCICODE_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                                Session["Amount_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
                            }
                            Session["intSelectedTab"] = 3;
                            intPageIndex = 0;
                            if (Session["intPageIndex_grvIncomingProcessByDB"] != null)
                            {
                                intPageIndex = Int32.Parse(Session["intPageIndex_grvIncomingProcessByDB"].ToString());
                            }

                            subLoadInTrans_DB("", intPageIndex);

                            break;
                    }

                    // Clears m_CheckedFileName and records ErrorPage_Module under
                    // intErrorPageParent in Session.
                    Session["m_CheckedFileName"] = null;
                    Session["intErrorPageParent"] = (int)CITAD.Common.ErrorLevels.ErrorPage_Module;

                }
                catch (Exception ex)
                {
                    clsCommon.fcnWriteLogFile("CITAD.Modules.CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.Page_Load", ex.Message);
                }
            }
        }

        /// <summary>
        /// Runs before Page_Load and sends the user to ~/Default.aspx unless the Monitoring_letter
        /// function number appears in the comma-separated access list returned for the logged-in
        /// ID.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int iIntCurrentMenu = (int)CITAD.Common.UserFunction.Monitoring_letter;
                String iStrAccess = CITAD.Common.clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]);
                // Commas are added on both sides so only whole entries match: for access "1,23,4"
                // and a function number of 3, ",1,23,4," does not contain ",3,", whereas a plain
                // Contains("3") would succeed.
                String iMenuAccess = "," + iStrAccess + ",";
                if (!iMenuAccess.Contains("," + iIntCurrentMenu + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any failure while reading the login or the access list also leads to
                // ~/Default.aspx.
                Response.Redirect("~/Default.aspx");
            }
        }

        /// <summary>
        /// Runs the Query menu item for the given tab: it reads the filter controls from the header
        /// row of the relevant grid, stores them in Session so later reloads keep them, and reloads
        /// that tab's grids.
        /// </summary>
        private void fcnQuery(int i_intActiveTab)
        {
            string iStrDate = this.DateToString(txtDate.Text);
            // The type lists are reloaded from the hidden fields because the instance fields were
            // reset for this request; values outside the known set fall back to both types.
            strFileTypeO = fcnCheckFileType(this.hidFileTypeO.Value.ToString(), "'16','18'");
            strFileTypeI = fcnCheckFileType(this.hidFileTypeI.Value.ToString(), "'17','19'");

            switch (i_intActiveTab)
            {
                case (int)CITAD.Common.TAB_INDEX.Outgoing_File://File chuen di
                    // These placeholder controls stand in when the grid has no header row, giving
                    // an empty name and a status value that differs from "All".
                    TextBox objOutFile = new TextBox();
                    DropDownList ddlTrxStatus = new DropDownList();

                    if (this.dgvOutgoingFile.Rows.Count > 0)
                    {
                        // FindControl on a TableCell resolves through the row's naming container,
                        // so the lookup is by control ID within the whole header row rather than
                        // within the given cell.
                        objOutFile = (TextBox)this.dgvOutgoingFile.HeaderRow.Cells[1].FindControl("txtOutFile");
                        ddlTrxStatus = (DropDownList)this.dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus");
                    }

                    if ((this.dgvOutgoingFile.Rows.Count > 0) && (this.dgvOutgoingFile.SelectedRow.Cells[1].FindControl("lblFILE_NAME") != null))
                    {
                        string strFileName = ((LinkButton)this.dgvOutgoingFile.SelectedRow.Cells[1].FindControl("lblFILE_NAME")).Text;
                    }

                    string strWhere = " WHERE FILE_TYPE IN(" + strFileTypeO + ") AND TRX_DATE ='" + this.DateToString(txtDate.Text) + "' ";
                    if ((objOutFile != null) && (objOutFile.Text != ""))
                    {
                        // A name containing an apostrophe adds "1<>1", which is never true, so the
                        // grid shows no files instead of putting the quote into the SQL literal.
                        if (objOutFile.Text.Trim().IndexOf("'") < 0)
                        {
                            strWhere += " AND FILE_NAME LIKE '%" + objOutFile.Text + "%' ";
                        }
                        else
                        {
                            strWhere += " AND 1<>1 ";
                        }
                    }
                    // "All" from the header dropdown means no status condition; any other value
                    // becomes an exact FILE_STATUS match.
                    if ((ddlTrxStatus != null) && (ddlTrxStatus.SelectedValue != "All"))
                    {
                        strWhere += " AND FILE_STATUS = '" + ddlTrxStatus.SelectedValue + "' ";
                    }

                    Session["txtOutFile_O"] = objOutFile.Text;

                    // The selected index, not the value, is saved, so Page_Load and
                    // subLoadOutgoingFile can restore the same dropdown position later.
                    if (this.dgvOutgoingFile.Rows.Count > 0)
                    {
                        Session["cboFileStatus_O"] = ((DropDownList)this.dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedIndex;
                    }
                    else
                    {
                        Session["cboFileStatus_O"] = 0;
                    }
                    // The current page index is kept, so querying does not jump back to the first
                    // page.
                    subLoadOutgoingFile(strWhere, dgvOutgoingFile.PageIndex);
                    break;

                case (int)CITAD.Common.TAB_INDEX.Incoming_File://File chuen den
                    // Incoming-file query: only a FILE_NAME substring can be added to the type and
                    // date filter, with the same apostrophe rule as the outgoing case.
                    TextBox objIncomingFileName = new TextBox();
                    if (this.dgvIncomingFileResult.Rows.Count > 0)
                    {
                        objIncomingFileName = (TextBox)this.dgvIncomingFileResult.HeaderRow.Cells[1].FindControl("txtInFileName");
                    }
                    string strWhere1 = "";
                    strWhere1 = " WHERE FILE_TYPE IN(" + strFileTypeI + ") AND TRX_DATE ='" + this.DateToString(txtDate.Text) + "' ";
                    if ((objIncomingFileName != null) && (objIncomingFileName.Text != ""))
                    {
                        if (objIncomingFileName.Text.Trim().IndexOf("'") < 0)
                        {
                            strWhere1 += " AND FILE_NAME LIKE '%" + objIncomingFileName.Text + "%'  ";
                        }
                        else
                        {
                            strWhere1 += " AND 1<>1 ";
                        }
                    }

                    // Saves the incoming file and transaction header filters to Session; this
                    // reads both the file grid and the transaction grid headers, so both must have
                    // been filled together.
                    if (this.dgvIncomingFileResult.Rows.Count > 0)
                    {
                        Session["txtInFileName_I"] = ((TextBox)this.dgvIncomingFileResult.HeaderRow.Cells[2].FindControl("txtInFileName")).Text;
                        Session["txtSerianNo_I"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                        Session["txtInRelationNo_I"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text;
                        Session["txtOCICode_I"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                    }

                    // subLoadOutgoingFileNotTransIN fills the incoming file grid with this filter
                    // and then loads the transactions of its first row.
                    subLoadOutgoingFileNotTransIN(strWhere1, dgvIncomingFileResult.PageIndex);

                    break;

                case (int)CITAD.Common.TAB_INDEX.OutgoingProcess_ByLetterDB:

                    // Captures the outgoing-by-database header filters into Session before the
                    // reload, because subLoadOutTrans_DB takes its filter values from Session when
                    // they are present.
                    if (this.grvOutgoingProcessByDB.Rows.Count > 0)
                    {
                        Session["RelationNo_OutgoingProcessByDB"] = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                        Session["RCICode_OutgoingProcessByDB"] = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[4].FindControl("txtRCICode")).Text.Trim();
                        Session["AMT_OutgoingProcessByDB"] = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text.Trim();
                        Session["TrxStatus_OutgoingProcessByDB"] = ((DropDownList)this.grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex;
                    }
                    // The query restarts at page 0; the saved grid page index in Session is still
                    // applied inside the loader after binding.
                    subLoadOutTrans_DB("", 0);
                    break;

                case (int)CITAD.Common.TAB_INDEX.IncomingProcess_ByLetterDB:
                    subLoadInTrans_DB("", 0);
                    break;
            }
        }


        /// <summary>
        /// Runs the View menu item: on the active tab it gathers the key fields of every checked
        /// row into the four parallel lists, stores them in Session and redirects to
        /// frmLetter_View.aspx. With nothing checked it returns without touching Session or
        /// redirecting.
        /// </summary>
        private void fcnView(int i_intActiveTab)
        {
            int intSelected;
            switch (i_intActiveTab)
            {
                case (int)CITAD.Common.TAB_INDEX.Outgoing_File:
                    // A first pass only counts checked boxes, so the lists are created and the
                    // session entries replaced only when at least one row is chosen.
                    intSelected = 0;
                    if (this.dgvOutgoingTransaction.Rows.Count > 0)
                    {
                        for (int i = 0; i < this.dgvOutgoingTransaction.Rows.Count; i++)
                        {
                            HtmlInputCheckBox chkOneOutTrans = (HtmlInputCheckBox)this.dgvOutgoingTransaction.Rows[i].Cells[0].FindControl("chkOneOutTrans");
                            if (chkOneOutTrans.Checked)
                                intSelected++;
                        }
                    }
                    if (intSelected == 0)
                    {
                        return;
                    }
                    _ArrayListTRX_DATE = new System.Collections.ArrayList();
                    _ArrayListO_CI_CODE = new System.Collections.ArrayList();
                    _ArrayListSERIAL_NO = new System.Collections.ArrayList();
                    _ArrayListTRX_TYPE = new System.Collections.ArrayList();

                    if (this.dgvOutgoingTransaction.Rows.Count > 0)
                    {
                        foreach (GridViewRow oRow in this.dgvOutgoingTransaction.Rows)
                        {
                            HtmlInputCheckBox chkOneOutTrans = (HtmlInputCheckBox)oRow.FindControl("chkOneOutTrans");
                            if (chkOneOutTrans.Checked == true)
                            {
                                // DataKeys are read by these four field names, so the grid's
                                // DataKeyNames must include TRX_DATE, O_CI_CODE, SERIAL_NO and
                                // TRX_TYPE or the lookup fails.
                                _ArrayListTRX_DATE.Add(this.dgvOutgoingTransaction.DataKeys[oRow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(this.dgvOutgoingTransaction.DataKeys[oRow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListSERIAL_NO.Add(this.dgvOutgoingTransaction.DataKeys[oRow.RowIndex]["SERIAL_NO"].ToString());
                                _ArrayListTRX_TYPE.Add(this.dgvOutgoingTransaction.DataKeys[oRow.RowIndex]["TRX_TYPE"].ToString());
                            }
                        }
                    }

                    // The lists are stored as whole objects; the view page receives them in the
                    // same order, one index per chosen row.
                    Session["arlTRX_TYPE"] = _ArrayListTRX_TYPE;
                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlSERIAL_NO"] = _ArrayListSERIAL_NO;

                    // Passing false stops Response.Redirect from aborting the thread, so the rest
                    // of the page life cycle runs while the browser is sent on.
                    Response.Redirect("frmLetter_View.aspx", false);
                    break;

                // Same collection as the outgoing-file case, over the incoming transaction grid
                // and its chkOneInTrans boxes.
                case (int)CITAD.Common.TAB_INDEX.Incoming_File:
                    intSelected = 0;
                    if (this.dgvIncomingTransaction.Rows.Count > 0)
                    {
                        for (int i = 0; i < this.dgvIncomingTransaction.Rows.Count; i++)
                        {
                            HtmlInputCheckBox chkOneInTrans = (HtmlInputCheckBox)this.dgvIncomingTransaction.Rows[i].Cells[0].FindControl("chkOneInTrans");
                            if (chkOneInTrans.Checked)
                                intSelected++;
                        }
                    }
                    if (intSelected == 0)
                    {
                        return;
                    }
                    _ArrayListTRX_DATE = new System.Collections.ArrayList();
                    _ArrayListO_CI_CODE = new System.Collections.ArrayList();
                    _ArrayListSERIAL_NO = new System.Collections.ArrayList();
                    _ArrayListTRX_TYPE = new System.Collections.ArrayList();
                    if (this.dgvIncomingTransaction.Rows.Count > 0)
                    {
                        foreach (GridViewRow oRow in this.dgvIncomingTransaction.Rows)
                        {
                            HtmlInputCheckBox chkOneInTrans = (HtmlInputCheckBox)oRow.FindControl("chkOneInTrans");
                            if (chkOneInTrans.Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(this.dgvIncomingTransaction.DataKeys[oRow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(this.dgvIncomingTransaction.DataKeys[oRow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListSERIAL_NO.Add(this.dgvIncomingTransaction.DataKeys[oRow.RowIndex]["SERIAL_NO"].ToString());
                                _ArrayListTRX_TYPE.Add(this.dgvIncomingTransaction.DataKeys[oRow.RowIndex]["TRX_TYPE"].ToString());
                            }
                        }
                    }

                    Session["arlTRX_TYPE"] = _ArrayListTRX_TYPE;
                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlSERIAL_NO"] = _ArrayListSERIAL_NO;

                    Response.Redirect("frmLetter_View.aspx", false);
                    break;

                // Same collection over the outgoing-by-database grid, whose checkboxes share the
                // chkOneOutTrans ID.
                case (int)CITAD.Common.TAB_INDEX.OutgoingProcess_ByLetterDB:
                    intSelected = 0;
                    if (this.grvOutgoingProcessByDB.Rows.Count > 0)
                    {
                        for (int i = 0; i < this.grvOutgoingProcessByDB.Rows.Count; i++)
                        {
                            HtmlInputCheckBox chkOneOutTrans = (HtmlInputCheckBox)this.grvOutgoingProcessByDB.Rows[i].Cells[0].FindControl("chkOneOutTrans");
                            if (chkOneOutTrans.Checked)
                                intSelected++;
                        }
                    }
                    if (intSelected == 0)
                    {
                        return;
                    }
                    _ArrayListTRX_DATE = new System.Collections.ArrayList();
                    _ArrayListO_CI_CODE = new System.Collections.ArrayList();
                    _ArrayListSERIAL_NO = new System.Collections.ArrayList();
                    _ArrayListTRX_TYPE = new System.Collections.ArrayList();
                    if (this.grvOutgoingProcessByDB.Rows.Count > 0)
                    {
                        foreach (GridViewRow oRow in this.grvOutgoingProcessByDB.Rows)
                        {
                            HtmlInputCheckBox chkOneOutTrans = (HtmlInputCheckBox)oRow.FindControl("chkOneOutTrans");
                            if (chkOneOutTrans.Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(this.grvOutgoingProcessByDB.DataKeys[oRow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(this.grvOutgoingProcessByDB.DataKeys[oRow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListSERIAL_NO.Add(this.grvOutgoingProcessByDB.DataKeys[oRow.RowIndex]["SERIAL_NO"].ToString());
                                _ArrayListTRX_TYPE.Add(this.grvOutgoingProcessByDB.DataKeys[oRow.RowIndex]["TRX_TYPE"].ToString());
                            }
                        }
                    }

                    Session["arlTRX_TYPE"] = _ArrayListTRX_TYPE;
                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlSERIAL_NO"] = _ArrayListSERIAL_NO;

                    Response.Redirect("frmLetter_View.aspx", false);
                    break;

                // Same collection over the incoming-by-database grid and its chkOneInTrans boxes.
                case (int)CITAD.Common.TAB_INDEX.IncomingProcess_ByLetterDB:
                    intSelected = 0;
                    if (this.grvIncomingProcessByDB.Rows.Count > 0)
                    {
                        for (int i = 0; i < this.grvIncomingProcessByDB.Rows.Count; i++)
                        {
                            HtmlInputCheckBox chkOneInTrans = (HtmlInputCheckBox)this.grvIncomingProcessByDB.Rows[i].Cells[0].FindControl("chkOneInTrans");
                            if (chkOneInTrans.Checked)
                                intSelected++;
                        }
                    }
                    if (intSelected == 0)
                    {
                        return;
                    }
                    _ArrayListTRX_DATE = new System.Collections.ArrayList();
                    _ArrayListO_CI_CODE = new System.Collections.ArrayList();
                    _ArrayListSERIAL_NO = new System.Collections.ArrayList();
                    _ArrayListTRX_TYPE = new System.Collections.ArrayList();
                    if (this.grvIncomingProcessByDB.Rows.Count > 0)
                    {
                        foreach (GridViewRow oRow in this.grvIncomingProcessByDB.Rows)
                        {
                            HtmlInputCheckBox chkOneInTrans = (HtmlInputCheckBox)oRow.FindControl("chkOneInTrans");
                            if (chkOneInTrans.Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(this.grvIncomingProcessByDB.DataKeys[oRow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(this.grvIncomingProcessByDB.DataKeys[oRow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListSERIAL_NO.Add(this.grvIncomingProcessByDB.DataKeys[oRow.RowIndex]["SERIAL_NO"].ToString());
                                _ArrayListTRX_TYPE.Add(this.grvIncomingProcessByDB.DataKeys[oRow.RowIndex]["TRX_TYPE"].ToString());
                            }
                        }
                    }

                    Session["arlTRX_TYPE"] = _ArrayListTRX_TYPE;
                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlSERIAL_NO"] = _ArrayListSERIAL_NO;

                    Response.Redirect("frmLetter_View.aspx", false);
                    break;
            }
        }

        /// <summary>
        /// Builds the 55 report parameters for rptCIGATEWAY_Monitoring.rpt: 36 count and amount
        /// figures for the chosen date, the bank line, the display date and 17 message-text labels.
        /// Each figure comes from its own subRptTrxCount or subRptTrxAmount call, so subtotal cells
        /// run their queries again rather than reusing the values above them. The names and values
        /// are passed through Session and the browser is redirected to the report page.
        /// </summary>
        private void fcnPrint()
        {

            string strDate = this.DateToString(txtDate.Text);
            string strBanhName = "";

            TBLCI_LISTModule objCIModule = new TBLCI_LISTModule();
            TBLCI_LIST objCI = new TBLCI_LIST();
            // The bank comes from the BANK_ID environment value, which must be numeric; when no CI
            // is found the bank line stays empty.
            objCI = (CITAD.Core.Domain.TBLCI_LIST)objCIModule.GetById(long.Parse(CITAD.Common.clsCommon.fcnGetENVControl("BANK_ID").ToString()));

            if (objCI != null)
            {
                strBanhName = strBanhName + objCI.CI_CODE + " - " + objCI.CI_NAME;
            }
            if (Session["_TransMethod"] != null)
            {
                Session["_TransMethod"].ToString();
            }
            // The two arrays are read as pairs by position: strParaName[k] names the value in
            // strPara[k]. Slots 0 to 35 map to prv_Cell3 to prv_Cell38, so slot k feeds
            // prv_Cell(k+3).
            string[] strParaName = new string[55];
            string[] strPara = new string[55];
            strParaName[0] = "prv_Cell3";
            strParaName[1] = "prv_Cell4";
            strParaName[2] = "prv_Cell5";
            strParaName[3] = "prv_Cell6";
            strParaName[4] = "prv_Cell7";
            strParaName[5] = "prv_Cell8";
            strParaName[6] = "prv_Cell9";
            strParaName[7] = "prv_Cell10";
            strParaName[8] = "prv_Cell11";
            strParaName[9] = "prv_Cell12";
            strParaName[10] = "prv_Cell13";
            strParaName[11] = "prv_Cell14";
            strParaName[12] = "prv_Cell15";
            strParaName[13] = "prv_Cell16";
            strParaName[14] = "prv_Cell17";
            strParaName[15] = "prv_Cell18";
            strParaName[16] = "prv_Cell19";
            strParaName[17] = "prv_Cell20";
            strParaName[18] = "prv_Cell21";
            strParaName[19] = "prv_Cell22";
            strParaName[20] = "prv_Cell23";
            strParaName[21] = "prv_Cell24";
            strParaName[22] = "prv_Cell25";
            strParaName[23] = "prv_Cell26";
            strParaName[24] = "prv_Cell27";
            strParaName[25] = "prv_Cell28";
            strParaName[26] = "prv_Cell29";
            strParaName[27] = "prv_Cell30";
            strParaName[28] = "prv_Cell31";
            strParaName[29] = "prv_Cell32";
            strParaName[30] = "prv_Cell33";
            strParaName[31] = "prv_Cell34";
            strParaName[32] = "prv_Cell35";
            strParaName[33] = "prv_Cell36";
            strParaName[34] = "prv_Cell37";
            strParaName[35] = "prv_Cell38";

            // Slots 36 and 37 carry the bank line and the date; slots 38 to 54 carry label texts
            // looked up by message key.
            strParaName[36] = "prv_Nganhang";
            strParaName[37] = "prv_NgayGiaoDich";
            strParaName[38] = "pr_ThanhToanDienTuLienNganHang";
            strParaName[39] = "pr_ThongKeGiaoDichXuLyQuaCIGATEWAY";
            strParaName[40] = "pr_NgayGiaoDich";
            strParaName[41] = "pr_NganHang";
            strParaName[42] = "pr_GiaTriCao";
            strParaName[43] = "pr_GiaTriThap";
            strParaName[44] = "pr_STT";
            strParaName[45] = "pr_NoiDung";
            strParaName[46] = "pr_GiaoDichDiThanhCong";
            strParaName[47] = "pr_GiaoDichDiKhongThanhCong";
            strParaName[48] = "pr_GiaoDichDen";
            strParaName[49] = "pr_LenhChuyenCo";
            strParaName[50] = "pr_LenhChuyenNo";
            strParaName[51] = "pr_TongSo";
            strParaName[52] = "pr_SoMon";
            strParaName[53] = "pr_SoTien";
            strParaName[54] = "pr_LapBang";

            // Slots 0 to 11 use STT1. Each group of six holds a count and an amount for the
            // 'HF','HN' services, then for 'HP','PN', then their sum; the next six repeat that for
            // 'LF', 'PA' and their sum.
            strPara[0] = this.subRptTrxCount(strDate, "STT1", "'HF','HN'").ToString();
            strPara[1] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT1", "'HF','HN'"));

            strPara[2] = this.subRptTrxCount(strDate, "STT1", "'HP','PN'").ToString();
            strPara[3] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT1", "'HP','PN'"));

            // Subtotal by addition of two separate counts: for example 5 rows for 'HF','HN' and 2
            // for 'HP','PN' give "7".
            strPara[4] = (this.subRptTrxCount(strDate, "STT1", "'HF','HN'") + this.subRptTrxCount(strDate, "STT1", "'HP','PN'")).ToString();
            strPara[5] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT1", "'HF','HN'") + this.subRptTrxAmount(strDate, "STT1", "'HP','PN'"));

            strPara[6] = this.subRptTrxCount(strDate, "STT1", "'LF'").ToString();
            strPara[7] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT1", "'LF'"));

            strPara[8] = this.subRptTrxCount(strDate, "STT1", "'PA'").ToString();
            strPara[9] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT1", "'PA'"));

            strPara[10] = (this.subRptTrxCount(strDate, "STT1", "'LF'") + this.subRptTrxCount(strDate, "STT1", "'PA'")).ToString();
            strPara[11] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT1", "'LF'") + this.subRptTrxAmount(strDate, "STT1", "'PA'"));


            // Slots 12 to 23 repeat the same layout for STT2.
            strPara[12] = ((double)this.subRptTrxCount(strDate, "STT2", "'HF','HN'")).ToString();
            strPara[13] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT2", "'HF','HN'"));

            strPara[14] = this.subRptTrxCount(strDate, "STT2", "'HP','PN'").ToString();
            strPara[15] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT2", "'HP','PN'"));

            strPara[16] = (this.subRptTrxCount(strDate, "STT2", "'HF','HN'") + this.subRptTrxCount(strDate, "STT2", "'HP','PN'")).ToString();
            strPara[17] = clsCommon.fcnFomatAmount((this.subRptTrxAmount(strDate, "STT2", "'HF','HN'") + this.subRptTrxAmount(strDate, "STT2", "'HP','PN'")));

            strPara[18] = this.subRptTrxCount(strDate, "STT2", "'LF'").ToString();
            strPara[19] = clsCommon.fcnFomatAmount((this.subRptTrxAmount(strDate, "STT2", "'LF'")));

            strPara[20] = this.subRptTrxCount(strDate, "STT2", "'PA'").ToString();
            strPara[21] = clsCommon.fcnFomatAmount((this.subRptTrxAmount(strDate, "STT2", "'PA'")));

            strPara[22] = (this.subRptTrxCount(strDate, "STT2", "'LF'") + this.subRptTrxCount(strDate, "STT2", "'PA'")).ToString();
            strPara[23] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT2", "'LF'") + this.subRptTrxAmount(strDate, "STT2", "'PA'"));


            // Slots 24 to 35 repeat the same layout for STT3.
            strPara[24] = this.subRptTrxCount(strDate, "STT3", "'HF','HN'").ToString();
            strPara[25] = clsCommon.fcnFomatAmount((this.subRptTrxAmount(strDate, "STT3", "'HF','HN'")));

            strPara[26] = this.subRptTrxCount(strDate, "STT3", "'HP','PN'").ToString();
            strPara[27] = clsCommon.fcnFomatAmount((this.subRptTrxAmount(strDate, "STT3", "'HP','PN'")));

            strPara[28] = (this.subRptTrxCount(strDate, "STT3", "'HF','HN'") + this.subRptTrxCount(strDate, "STT3", "'HP','PN'")).ToString();
            strPara[29] = clsCommon.fcnFomatAmount((this.subRptTrxAmount(strDate, "STT3", "'HF','HN'") + this.subRptTrxAmount(strDate, "STT3", "'HP','PN'")));

            strPara[30] = this.subRptTrxCount(strDate, "STT3", "'LF'").ToString();
            strPara[31] = clsCommon.fcnFomatAmount((this.subRptTrxAmount(strDate, "STT3", "'LF'")));

            strPara[32] = this.subRptTrxCount(strDate, "STT3", "'PA'").ToString();
            strPara[33] = clsCommon.fcnFomatAmount((this.subRptTrxAmount(strDate, "STT3", "'PA'")));

            strPara[34] = (this.subRptTrxCount(strDate, "STT3", "'LF'") + this.subRptTrxCount(strDate, "STT3", "'PA'")).ToString();
            strPara[35] = clsCommon.fcnFomatAmount(this.subRptTrxAmount(strDate, "STT3", "'LF'") + this.subRptTrxAmount(strDate, "STT3", "'PA'"));


            strPara[36] = strBanhName;
            // strDate is already "yyyyMMdd", so StringToDate turns it back into "dd/MM/yyyy" for
            // display.
            strPara[37] = this.StringToDate(strDate);

            strPara[38] = clsCommon.fcnGetMessage("GWRpt001");
            strPara[39] = clsCommon.fcnGetMessage("GWRpt002");
            strPara[40] = clsCommon.fcnGetMessage("GWRpt003") + ": ";
            strPara[41] = clsCommon.fcnGetMessage("GWRpt004") + ": ";
            strPara[42] = clsCommon.fcnGetMessage("GWRpt005");
            strPara[43] = clsCommon.fcnGetMessage("GWRpt006");
            strPara[44] = clsCommon.fcnGetMessage("GWRpt007");
            strPara[45] = clsCommon.fcnGetMessage("GWRpt008");
            strPara[46] = clsCommon.fcnGetMessage("GWRpt009");
            strPara[47] = clsCommon.fcnGetMessage("GWRpt010");
            strPara[48] = clsCommon.fcnGetMessage("GWRpt011");
            strPara[49] = clsCommon.fcnGetMessage("GWRpt012");
            strPara[50] = clsCommon.fcnGetMessage("GWRpt013");
            strPara[51] = clsCommon.fcnGetMessage("GWRpt014");
            strPara[52] = clsCommon.fcnGetMessage("GWRpt015");
            strPara[53] = clsCommon.fcnGetMessage("GWRpt016");
            strPara[54] = clsCommon.fcnGetMessage("rptLapBang");




            // The report file name, the parameter names, their values and the current URL are left
            // in Session under fixed keys before the redirect.
            Session["TenBaoCao"] = "rptCIGATEWAY_Monitoring.rpt";
            Session["TenPara"] = strParaName;
            Session["GiaTriPara"] = strPara;
            Session["BACKURL"] = Request.Url.AbsoluteUri;
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
        }

        /// <summary>
        /// Removes the session keys written by this page's tabs so that the next visit starts from
        /// default filters, pages and tab; it is called by the Close menu item before leaving for
        /// ~/Default.aspx.
        /// </summary>
        private void fcnRemoveSession()
        {
            #region Outgoing File

            //Tab 1
            Session.Remove("arlO_CI_CODE");
            Session.Remove("arlSERIAL_NO");
            Session.Remove("arlTRX_DATE");
            Session.Remove("strDateCIGTW");
            Session.Remove("intPageIndex_OutgoingFile");
            Session.Remove("intSelectedIndex_OutgoingFile");
            Session.Remove("ProcessingTime_TRX");

            //Tab 2
            Session.Remove("txtInFileName_I");
            Session.Remove("cboInTrxType_I");
            Session.Remove("txtSerianNo_I");
            Session.Remove("txtInRelationNo_I");
            Session.Remove("txtOCICode_I");
            Session.Remove("txtInAMT_I");
            Session.Remove("cboInTrxStatus_I");

            //Tab 3
            Session.Remove("txtOutFile_O");
            Session.Remove("cboFileStatus_O");
            Session.Remove("cboOutTrxType_O");
            Session.Remove("txtOutRelationNo_O");
            Session.Remove("txtRCICode_O");
            Session.Remove("txtOutAMT_O");
            Session.Remove("cboOutTrxStatus_O");

            //Tab 4
            Session.Remove("strOutSelectedFILE_INDEX");
            Session.Remove("strOutSelectedFILE_NAME");

            #endregion

            #region Remove all session for combobox and textbox

            //Dieu huong tab001
            Session.Remove("intSelectedTab");

            //Tab02
            Session.Remove("intTrxStatus_Tab2");
            Session.Remove("intPageIndex_grvOutgoingProcessByDB");

            Session.Remove("RelationNo_OutgoingProcessByDB");
            Session.Remove("RCICode_OutgoingProcessByDB");
            Session.Remove("AMT_OutgoingProcessByDB");
            Session.Remove("TrxStatus_OutgoingProcessByDB");

            //TAB 3
            Session.Remove("SerianNo_IncomingProcessByDB");
            Session.Remove("RelationNo_IncomingProcessByDB");
            Session.Remove("OCICODE_IncomingProcessByDB");
            Session.Remove("Amount_IncomingProcessByDB");

            //Tab03
            Session.Remove("intSelectedPageIndex_Tab4");//Incomming
            Session.Remove("intSelectedPageIndex_Tab4_Trans");//Transaction

            //TAB 05
            Session.Remove("strSelectedFILE_NAME_RESULT");
            Session.Remove("intSelectedFILE_INDEX_RESULT");
            Session.Remove("strRELATION_NO_ByOutgoingFileResult");
            Session.Remove("strR_CI_CODE_ByOutgoingFileResult");

            #endregion


        }

        /// <summary>
        /// Fills the letter-type dropdown with "All", "OIL" and "OIR" items whose texts follow the
        /// session language; only "vi-VN" and "en-US" add items. It then resets both type lists to
        /// their two-value defaults and copies them into the hidden fields, so the selection and
        /// the lists start in step.
        /// </summary>
        private void subLoadTypeLetter()
        {
            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
            {
                this.ddlTypeLetter.Items.Add(new ListItem("Tất cả", "All"));
                this.ddlTypeLetter.Items.Add(new ListItem("Tra soát", "OIL"));
                this.ddlTypeLetter.Items.Add(new ListItem("Trả lời tra soát", "OIR"));
            }
            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
            {
                this.ddlTypeLetter.Items.Add(new ListItem("All", "All"));
                this.ddlTypeLetter.Items.Add(new ListItem("Letter Message", "OIL"));
                this.ddlTypeLetter.Items.Add(new ListItem("Reply Message", "OIR"));
            }

            ddlTypeLetter.SelectedIndex = 0;
            strFileTypeO = "'16','18'";
            strFileTypeI = "'17','19'";
            hidFileTypeO.Value = strFileTypeO;
            hidFileTypeI.Value = strFileTypeI;

        }
        #endregion

        #region "WEB CONTROL EVENT"

        /// <summary>
        /// Dispatches the toolbar menu by item value; the selected item decides which of the query,
        /// view or close paths runs for the active tab.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            string iStrDate = this.DateToString(txtDate.Text);

            switch (e.Item.Value)
            {
                case "tsbQuery"://Tra cuu

                    fcnQuery(TabContainer1.ActiveTabIndex);
                    break;
                case "tsbView"://Xem:
                    fcnView(TabContainer1.ActiveTabIndex);
                    break;
                // Close clears this page's session state before leaving, so returning later does
                // not reapply old filters.
                case "tsbClose":

                    this.fcnRemoveSession();
                    Response.Redirect("~/Default.aspx", false);

                    break;
            }
        }

        /// <summary>
        /// Reloads the grid of the newly active tab and records the tab index in Session, which
        /// Page_Load uses to reopen the same tab on a later fresh request.
        /// </summary>
        protected void TabContainer1_ActiveTabChanged1(object sender, EventArgs e)
        {

            // The type lists are rebuilt from the hidden fields because the instance fields were
            // reset for this request.
            strFileTypeO = fcnCheckFileType(this.hidFileTypeO.Value.ToString(), "'16','18'");
            strFileTypeI = fcnCheckFileType(this.hidFileTypeI.Value.ToString(), "'17','19'");
            switch (TabContainer1.ActiveTabIndex)
            {
                case (int)CITAD.Common.TAB_INDEX.Outgoing_File://File chuen di
                    Session["intSelectedTab"] = 0;
                    string strWhere = "";
                    strWhere = " WHERE FILE_TYPE IN(" + strFileTypeO + ") AND TRX_DATE = '" + DateToString(txtDate.Text) + "' ";
                    string strfileName = "";
                    string strFileStatus = "";

                    if (this.dgvOutgoingFile.Rows.Count > 0)
                    {
                        // The status comes from the current header dropdown when the grid has
                        // rows; otherwise it stays empty and adds no condition.
                        strFileStatus = ((DropDownList)this.dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedValue.Trim();
                    }
                    if (Session["txtOutFile_O"] != null)
                    {
                        // The file name comes from Session, saved by the last query, with
                        // apostrophes doubled for the SQL literal.
                        strfileName = Session["txtOutFile_O"].ToString().Replace("'", "''");
                    }
                    if (strfileName != "")
                    {
                        strWhere += " AND FILE_NAME like '%" + strfileName + "%' ";
                    }
                    if ((strFileStatus != "") && (strFileStatus != "All"))
                    {
                        strWhere += " AND FILE_STATUS = '" + strFileStatus + "'  ";
                    }
                    subLoadOutgoingFile(strWhere, 0);

                    break;

                case (int)CITAD.Common.TAB_INDEX.Incoming_File://File chuen den
                    // The incoming-file tab reloads with only the type and date filter, starting
                    // at page 0.
                    Session["intSelectedTab"] = 1;
                    string strWhere1 = " WHERE FILE_TYPE IN(" + strFileTypeI + ") AND TRX_DATE = '" + DateToString(txtDate.Text) + "' ";

                    subLoadIncomingFile(strWhere1, 0);

                    break;

                // The loader takes its filter values from Session, so no WHERE text is passed.
                case (int)CITAD.Common.TAB_INDEX.OutgoingProcess_ByLetterDB:
                    Session["intSelectedTab"] = 2;
                    subLoadOutTrans_DB("", 0);

                    break;
                case (int)CITAD.Common.TAB_INDEX.IncomingProcess_ByLetterDB:
                    // Copies three of the incoming-by-database header filters to Session before
                    // the reload so they survive it.
                    if (grvIncomingProcessByDB.Rows.Count > 0)
                    {
                        Session["SerianNo_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                        Session["RelationNo_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInSerial_No_Org")).Text;
                        Session["OCICODE_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                    }

                    Session["intSelectedTab"] = 3;
                    subLoadInTrans_DB("", 0);

                    break;
            }
        }

        /// <summary>
        /// Keeps the chosen date in Session so Page_Load can restore it; clearing the box stores
        /// GLOBAL_DATE in "dd/MM/yyyy" instead, so the date is never left empty.
        /// </summary>
        protected void txtDate_TextChanged(object sender, EventArgs e)
        {
            if (txtDate.Text.Trim() != "")
            {
                Session["strDateCIGTW"] = txtDate.Text;
            }
            else
            {
                Session["strDateCIGTW"] = this.StringToDate(clsCommon.fcnGetENVControl("GLOBAL_DATE"));
            }
        }

        /// <summary>
        /// Header filter handler of the incoming transaction grid: it saves the four header values
        /// under the _IS keys, reruns the transaction query for the selected incoming file and puts
        /// focus back on the text box that raised the event. Any exception inside is replaced by a
        /// new Exception thrown to ASP.NET.
        /// </summary>
        protected void txtSerianNo_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.dgvIncomingTransaction.Rows.Count > 0)
                {
                    Session["txtSerianNo_IS"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text.Trim();
                    Session["txtInRelationNo_IS"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text.Trim();
                    Session["txtOCICode_IS"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text.Trim();
                    Session["txtInAMT_IS"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[6].FindControl("txtInAMT")).Text.Trim();
                }

                string i_strFileName = "";
                if (this.dgvIncomingFileResult.Rows.Count > 0)
                {
                    // SelectedDataKey needs a selected row; the incoming file loaders set
                    // SelectedIndex to 0 after binding, which supplies one.
                    i_strFileName = this.dgvIncomingFileResult.SelectedDataKey["FILE_NAME"].ToString();
                    this.subQueryTransIN(i_strFileName, "", 0);
                }

                dgvIncomingTransaction.Focus();

                // After rebinding, the header controls are new objects, so the one with the
                // sender's ID is looked up again and focused through the script manager, which
                // also works in a partial postback.
                if (this.dgvIncomingTransaction.Rows.Count > 0 && this.dgvIncomingTransaction.HeaderRow.FindControl(((TextBox)sender).ID) != null)
                {
                    ((ScriptManager)this.ScriptManager1).SetFocus((TextBox)this.dgvIncomingTransaction.HeaderRow.FindControl(((TextBox)sender).ID));
                }
            }
            catch (Exception ex)
            {
                throw new Exception("The method or operation is not implemented.");
            }
        }

        /// <summary>
        /// Shared by the text boxes and the status dropdown in the outgoing-by-database header: it
        /// saves their values to Session, reloads the grid from page 0 and refocuses the text box
        /// that changed.
        /// </summary>
        protected void OutgoingProcessByDB_TextChanged(object sender, EventArgs e)
        {
            if (this.grvOutgoingProcessByDB.Rows.Count > 0)
            {
                Session["RelationNo_OutgoingProcessByDB"] = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text.Trim();
                Session["RCICode_OutgoingProcessByDB"] = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtRCICode")).Text.Trim();
                Session["AMT_OutgoingProcessByDB"] = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text.Trim();
                Session["TrxStatus_OutgoingProcessByDB"] = ((DropDownList)this.grvOutgoingProcessByDB.HeaderRow.Cells[7].FindControl("cboOutTrxStatus")).SelectedIndex;

                subLoadOutTrans_DB("", 0);
                this.grvOutgoingProcessByDB.Focus();

                // The type check comes before the cast in the && chain, so a dropdown sender never
                // reaches the TextBox cast.
                if (this.grvOutgoingProcessByDB.Rows.Count > 0 && sender.GetType().ToString() != "System.Web.UI.WebControls.DropDownList" && this.grvOutgoingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID) != null)
                {
                    ((ScriptManager)this.ScriptManager1).SetFocus((TextBox)this.grvOutgoingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID));
                }
            }
        }

        /// <summary>
        /// Saves the incoming-by-database header filters to Session and reloads the grid from page
        /// 0, then refocuses the sender.
        /// </summary>
        protected void IncomingProcessByDB_TextChanged(object sender, EventArgs e)
        {
            int intPageIndex = 0;

            if (this.grvIncomingProcessByDB.Rows.Count > 0)
            {
                Session["SerianNo_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                Session["RelationNo_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInSerial_No_Org")).Text;
                Session["OCICODE_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                Session["Amount_IncomingProcessByDB"] = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
            }

            subLoadInTrans_DB("", intPageIndex);

            this.grvIncomingProcessByDB.Focus();

            // The sender is cast to TextBox without a type check, so only text boxes may be wired
            // to this handler.
            if (this.grvIncomingProcessByDB.Rows.Count > 0 && this.grvIncomingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID) != null)
            {
                ((ScriptManager)this.ScriptManager1).SetFocus((TextBox)this.grvIncomingProcessByDB.HeaderRow.FindControl(((TextBox)sender).ID));
            }
        }

        /// <summary>
        /// Header filter handler of the outgoing transaction grid: it saves the header values under
        /// the _O keys, records the selected file, its index and its processing time, reruns
        /// subQueryTrans for that file and refocuses the text box. Any exception is replaced by a
        /// new Exception thrown to ASP.NET.
        /// </summary>
        protected void OutgoingTransaction_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.dgvOutgoingTransaction.Rows.Count > 0)
                {
                    Session["txtOutRelationNo_O"] = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[2].FindControl("txtOutRelationNo")).Text.Trim();
                    Session["txtRCICode_O"] = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[4].FindControl("txtRCICode")).Text;
                    Session["txtOutAMT_O"] = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text;
                    Session["cboOutTrxStatus_O"] = ((DropDownList)this.dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("cboOutTrxStatus")).SelectedIndex;
                }

                if (this.dgvOutgoingFile.Rows.Count > 0)
                {
                    string i_strFileName = this.dgvOutgoingFile.SelectedDataKey["FILE_NAME"].ToString();

                    Session["strOutSelectedFILE_NAME"] = i_strFileName;
                    Session["strOutSelectedFILE_INDEX"] = this.dgvOutgoingFile.SelectedIndex;
                    // The processing time must be in Session before subQueryTrans runs, because
                    // that query matches FileProcessingTime against it.
                    Session["ProcessingTime_TRX"] = this.dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();

                    this.subQueryTrans(i_strFileName, "", 0);
                }

                dgvOutgoingTransaction.Focus();

                // The dropdown check guards the cast to TextBox, since the status dropdown can
                // also raise this handler.
                if (this.dgvOutgoingTransaction.Rows.Count > 0 && sender.GetType().ToString() != "System.Web.UI.WebControls.DropDownList" && this.dgvOutgoingTransaction.HeaderRow.FindControl(((TextBox)sender).ID) != null)
                {
                    ((ScriptManager)this.ScriptManager1).SetFocus((TextBox)this.dgvOutgoingTransaction.HeaderRow.FindControl(((TextBox)sender).ID));
                }
            }
            catch (Exception ex)
            {
                throw new Exception("The method or operation is not implemented.");
            }
        }

        /// <summary>
        /// Maps the letter-type choice to FILE_TYPE lists: "All" keeps both values, "OIL" and "OIR"
        /// keep one each. Any other value leaves the lists unchanged. No grid reloads here; the
        /// next query or tab change reads the lists back from the hidden fields.
        /// </summary>
        protected void ddlTypeLetter_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (ddlTypeLetter.SelectedValue == "All")
            {
                strFileTypeO = "'16','18'";
                strFileTypeI = "'17','19'";
            }
            else if (ddlTypeLetter.SelectedValue == "OIL")
            {
                strFileTypeO = "'16'";
                strFileTypeI = "'17'";
            }
            else if (ddlTypeLetter.SelectedValue == "OIR")
            {
                strFileTypeO = "'18'";
                strFileTypeI = "'19'";
            }
            // The hidden fields are what survives to the next postback, since the instance fields
            // reset per request.
            hidFileTypeO.Value = strFileTypeO;
            hidFileTypeI.Value = strFileTypeI;

        }

        /// <summary>
        /// Returns the display label for the four letter directions "LO", "LI", "LRO" and "LRI":
        /// Vietnamese when the session language is "vi-VN", English otherwise. Unknown codes return
        /// an empty string.
        /// </summary>
        private string fcnGetLetterTrxType(string sType)
        {
            string sRetVal = "";
            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
            {
                switch (sType)
                {
                    case "LO": sRetVal = "Tra soát GD đi"; break;
                    case "LI": sRetVal = "Tra soát GD đến"; break;
                    case "LRO": sRetVal = "Trả lời tra soát GD đi"; break;
                    case "LRI": sRetVal = "Trả lời tra soát GD đến"; break;

                    default: sRetVal = ""; break;
                }

            }
            else
            {
                switch (sType)
                {
                    case "LO": sRetVal = "Outgoing-Trans Letter Message"; break;
                    case "LI": sRetVal = "Incoming-Trans Letter Message"; break;
                    case "LRO": sRetVal = "Outgoing-Trans Reply Message"; break;
                    case "LRI": sRetVal = "Incoming-Trans Reply Message"; break;

                    default: sRetVal = ""; break;
                }

            }
            return sRetVal;
        }
        #endregion

        #region "TAB CONTROL EVENT"
        /// <summary>
        /// Loads the outgoing file grid from TBLFILES_GTW with the given WHERE text, newest
        /// ProcessingTime first, and fills the file, success and error totals. It then restores
        /// page and selected file from Session, loads that file's transactions, translates each
        /// status code through the type "01" list and refills the header filters. A failed query
        /// shows MORG162, logs and returns without touching the grid.
        /// </summary>
        private void subLoadOutgoingFile(string i_strWhere, int i_intPageIndex)
        {
            string strSQL = "SELECT FILE_NAME,TRX_DATE,CREATE_TIME,FILE_STATUS,FILE_TYPE, TRX_CNT, SUCC_CNT, ERR_CNT, FileErrorMsg, ProcessingTime FROM TBLFILES_GTW ";

            // i_strWhere must begin with its own " WHERE"; an empty string loads every file.
            if (i_strWhere.Length > 0)
            {
                strSQL += i_strWhere;
            }
            strSQL += " ORDER BY ProcessingTime DESC ";

            DataSet dsData = new DataSet();
            clsDataAccess objDataAccess = new clsDataAccess();


            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subLoadOutgoingFile", ex.Message);

                return;
            }

            if (dsData == null)
            {
                this.lblTotalOutFile.Text = " 0";
                this.lblTotalSucc_Trx.Text = " 0";
                this.lblTotalErr_Trx.Text = " 0";
            }

            else
            {
                // The totals are computed before the blank placeholder row is added below, so an
                // empty result shows 0 files, not 1.
                this.lblTotalOutFile.Text = " " + dsData.Tables[0].Rows.Count;

                long intSUCC = 0;
                for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
                {
                    // Each SUCC_CNT and ERR_CNT must hold a number; a null value reaches
                    // long.Parse as an empty string and throws.
                    intSUCC += long.Parse(dsData.Tables[0].Rows[i]["SUCC_CNT"].ToString());
                }
                this.lblTotalSucc_Trx.Text = intSUCC.ToString();

                long intERR = 0;
                for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
                {
                    intERR += long.Parse(dsData.Tables[0].Rows[i]["ERR_CNT"].ToString());
                }
                this.lblTotalErr_Trx.Text = intERR.ToString();
            }

            if (dsData != null)
            {
                // A blank row is added to an empty result so the grid still creates its header row
                // with the filter controls read elsewhere.
                if (dsData.Tables[0].Rows.Count == 0)
                {
                    dsData.Tables[0].Rows.Add(dsData.Tables[0].NewRow());
                }

                dgvOutgoingFile.DataSource = dsData.Tables[0];
                dgvOutgoingFile.PageIndex = i_intPageIndex;
                dgvOutgoingFile.DataBind();

                // A page index saved in Session replaces the one just used for binding.
                if (Session["intPageIndex_OutgoingFile"] != null)
                {
                    dgvOutgoingFile.PageIndex = Int32.Parse(Session["intPageIndex_OutgoingFile"].ToString());
                }
                if (Session["strOutSelectedFILE_INDEX"] != null)
                {
                    // A saved selection beyond the rows now shown falls back to the first row, so
                    // SelectedDataKey below always has a row to read.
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
                if (this.dgvOutgoingFile.Rows.Count > 0)
                {
                    // The processing time of the selected file is saved first because
                    // subQueryTrans filters on it.
                    Session["ProcessingTime_TRX"] = this.dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();
                }

                string strFileName = "";

                if (dgvOutgoingFile.Rows.Count > 0)
                {
                    strFileName = dgvOutgoingFile.SelectedDataKey["FILE_NAME"].ToString();
                }
                // Loads the transaction grid for the selected file; with no rows an empty name is
                // passed.
                subQueryTrans(strFileName, "", 0);

                Label lblFILE_STATUS = new Label();

                foreach (GridViewRow oRow in dgvOutgoingFile.Rows)
                {
                    lblFILE_STATUS = ((Label)((Label)oRow.Cells[2].FindControl("lblFILE_STATUS")));

                    DataSet ods_Status_List = new DataSet();
                    // One status lookup per row: a code not found in type "01" blanks the label, a
                    // found code shows Desc_VN or Desc_EN for the session language.
                    ods_Status_List = subGetParams("01", lblFILE_STATUS.Text.Trim());

                    if (ods_Status_List != null && ods_Status_List.Tables[0].Rows.Count == 0)
                    {
                        lblFILE_STATUS.Text = "";
                    }

                    if (ods_Status_List != null && ods_Status_List.Tables[0].Rows.Count > 0)
                    {
                        if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            lblFILE_STATUS.Text = ods_Status_List.Tables[0].Rows[0]["Desc_VN"].ToString();
                        }
                        else if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
                        {
                            lblFILE_STATUS.Text = ods_Status_List.Tables[0].Rows[0]["Desc_EN"].ToString();
                        }
                    }
                }

                if (dgvOutgoingFile.Rows.Count > 0)
                {
                    // The header dropdown is filled only while it has no items, and the saved
                    // index is applied right after filling.
                    if (((DropDownList)this.dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).Items.Count == 0)
                    {
                        subLoadFileStatus(((DropDownList)this.dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")));

                        if (Session["cboFileStatus_O"] != null)
                        {
                            ((DropDownList)this.dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedIndex = (int)Session["cboFileStatus_O"];
                        }
                    }
                    if (Session["txtOutFile_O"] != null)
                    {
                        ((TextBox)this.dgvOutgoingFile.HeaderRow.Cells[1].FindControl("txtOutFile")).Text = Session["txtOutFile_O"].ToString();
                    }
                }
            }

            // A single row with an empty file link is the blank placeholder, so its row number and
            // the controls in cell 6 are hidden.
            if (dgvOutgoingFile.Rows.Count == 1)
            {
                if (((LinkButton)dgvOutgoingFile.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text.Trim() == "")
                {
                    for (int i = 0; i < dgvOutgoingFile.Rows[0].Cells[6].Controls.Count; i++)
                    {
                        dgvOutgoingFile.Rows[0].Cells[6].Controls[i].Visible = false;
                    }
                    dgvOutgoingFile.Rows[0].Cells[0].Text = "";
                }
            }
        }

        /// <summary>
        /// Loads the letter rows of one file into the outgoing transaction grid. The fifth
        /// character of the file name picks the table, the saved processing time and the date
        /// narrow the rows, and the header filters are first restored from Session and then turned
        /// into extra conditions. The loaded rows receive a formatted AMOUNT_ORG and a LETTER_TYPE
        /// label; the status column and the header status dropdown are then filled from status type
        /// "13".
        /// </summary>
        private void subQueryTrans(string i_strFileName, string i_strWhereForm, int i_iPageIndex)
        {
            clsDataAccess objDataAccess = new clsDataAccess();

            string strFileProcessingTime = "";
            // Without a saved processing time the filter compares FileProcessingTime with an empty
            // string.
            if (Session["ProcessingTime_TRX"] != null)
            {
                strFileProcessingTime = Session["ProcessingTime_TRX"].ToString();
            }

            string strTableName = "TBLLETTERMSG_GTW";
            // A name whose character at index 4 is 'R' reads TBLLETTERMSGX_GTW, any other
            // character TBLLETTERMSG_GTW; the name must then have at least five characters or
            // Substring throws.
            if (i_strFileName != "" && i_strFileName.Substring(4, 1).ToString() == "R")
            {
                strTableName = "TBLLETTERMSGX_GTW";
            }

            string strSQL = "";

            strSQL = @"SELECT distinct TRX_TYPE, RELATION_NO_ORG, R_CI_CODE, AMOUNT_ORG, O_CI_CODE, CHECK_CODE, SERIAL_NO, O_CI_CODE_ORG,R_CI_CODE_ORG, TRX_DATE, TRX_DATE_ORG, FileProcessingTime, LinePosition  FROM  " + strTableName + "  WHERE FILE_NAME = '" + i_strFileName + "' AND FileProcessingTime = '" + strFileProcessingTime + "' ";
            // The passed WHERE text is discarded; conditions come only from the header controls
            // below.
            i_strWhereForm = "";

            if (this.dgvOutgoingTransaction.Rows.Count > 0)
            {
                // Header controls are set from Session before being read, so the saved values, not
                // the posted ones, drive the query; a missing key clears the control.
                if (Session["txtOutRelationNo_O"] != null)
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["txtOutRelationNo_O"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = "";
                }
                if (Session["txtRCICode_O"] != null)
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtRCICode")).Text = Session["txtRCICode_O"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtRCICode")).Text = "";
                }
                if (Session["txtOutAMT_O"] != null)
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text = Session["txtOutAMT_O"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text = "";
                }
                if (Session["cboOutTrxStatus_O"] != null)
                {
                    ((DropDownList)this.dgvOutgoingTransaction.HeaderRow.Cells[7].FindControl("cboOutTrxStatus")).SelectedIndex = System.Convert.ToInt32(Session["cboOutTrxStatus_O"].ToString());
                }
                else
                {
                    ((DropDownList)this.dgvOutgoingTransaction.HeaderRow.Cells[7].FindControl("cboOutTrxStatus")).SelectedIndex = 0;
                }

                string strRELATION_NO_ORG = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                string strR_CI_CODE = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtRCICode")).Text;
                string strAMOUNT_ORG = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text;
                string strCHECK_CODE = ((DropDownList)this.dgvOutgoingTransaction.HeaderRow.Cells[7].FindControl("cboOutTrxStatus")).SelectedValue;
                // A relation number or receiver code with an apostrophe adds "1<>1" and so returns
                // no rows; otherwise it is matched as a substring.
                if (strRELATION_NO_ORG != "")
                {
                    if (strRELATION_NO_ORG.IndexOf("'") < 0)
                    {
                        i_strWhereForm += " AND RELATION_NO_ORG LIKE '%" + strRELATION_NO_ORG + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                if (strR_CI_CODE != "")
                {
                    if (strR_CI_CODE.IndexOf("'") < 0)
                    {
                        i_strWhereForm += " AND R_CI_CODE LIKE '%" + strR_CI_CODE + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }

                }
                if (strAMOUNT_ORG != "")
                {
                    // The amount filter accepts digits only: "1500" is matched as a substring of
                    // AMOUNT_ORG, while "1,500" or "15.00" fails the pattern and yields no rows.
                    System.Text.RegularExpressions.Regex rxFromAmt = new System.Text.RegularExpressions.Regex(@"^\d*$");

                    if (rxFromAmt.IsMatch(strAMOUNT_ORG))
                    {
                        i_strWhereForm += " AND AMOUNT_ORG LIKE '%" + strAMOUNT_ORG + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }

                // "All" or an empty value adds no status condition.
                if (strCHECK_CODE != "" && strCHECK_CODE != "All")
                {
                    i_strWhereForm += " AND CHECK_CODE = '" + strCHECK_CODE + "' ";
                }
            }


            strSQL += i_strWhereForm;

            // The date is appended after the header conditions, in "yyyyMMdd" form.
            strSQL += " AND TRX_DATE = '" + DateToString(txtDate.Text.Trim()) + "'";

            strSQL += " ORDER BY LinePosition  ";

            DataSet dsData = new DataSet();
            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            // The blank row keeps the header row, with its filter controls, on screen when nothing
            // matches.
            if (dsData.Tables[0].Rows.Count == 0)
            {
                dsData.Tables[0].Rows.Add(dsData.Tables[0].NewRow());
            }

            // LETTER_TYPE is added in code after the query, so it exists only in this DataTable
            // for binding.
            dsData.Tables[0].Columns.Add("LETTER_TYPE", System.Type.GetType("System.String"));

            for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
            {
                // A real row without an amount shows "0"; the blank placeholder has a null
                // O_CI_CODE and keeps its null amount.
                if (Convert.IsDBNull(dsData.Tables[0].Rows[i]["AMOUNT_ORG"]) && !Convert.IsDBNull(dsData.Tables[0].Rows[i]["O_CI_CODE"]))
                {
                    dsData.Tables[0].Rows[i]["AMOUNT_ORG"] = "0";
                }

                if ((!Convert.IsDBNull(dsData.Tables[0].Rows[i]["AMOUNT_ORG"])))
                {
                    dsData.Tables[0].Rows[i]["AMOUNT_ORG"] = clsCommon.fcnFormatAmountGTW(dsData.Tables[0].Rows[i]["AMOUNT_ORG"].ToString());
                }

                // For a letter file ('L' at index 4) a row whose sender equals the original sender
                // is outgoing and one equal to the original receiver is incoming; for a reply file
                // ('R') the receiver test comes first. Rows with no R_CI_CODE, including the
                // placeholder, get an empty label.
                if (i_strFileName != "")
                {

                    if (i_strFileName.Substring(4, 1).ToString() == "L")
                    {
                        if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LO");//"Tra soát GD đi";
                        }
                        else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LI"); //"Tra soát GD đến";

                        }
                    }
                    else if (i_strFileName.Substring(4, 1).ToString() == "R")
                    {
                        if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRO"); // "Trả lời tra soát GD đi";

                        }
                        else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRI"); //"Trả lời tra soát GD đến";

                        }
                    }
                    if (dsData.Tables[0].Rows[i]["R_CI_CODE"].ToString() == "")
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = "";
                    }
                }
                else
                {
                    dsData.Tables[0].Rows[i]["LETTER_TYPE"] = "";
                }

            }

            dgvOutgoingTransaction.DataSource = dsData.Tables[0];
            dgvOutgoingTransaction.PageIndex = i_iPageIndex;
            dgvOutgoingTransaction.DataBind();

            DataSet ods_Status_List_T = new DataSet();
            // Status type "13" translates each CHECK_CODE label; a code with no matching entry
            // keeps its raw text.
            ods_Status_List_T = subGetParams("13");

            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                Label lblCHECK_CODE = new Label();

                foreach (GridViewRow oRow in dgvOutgoingTransaction.Rows)
                {
                    lblCHECK_CODE = ((Label)oRow.Cells[7].FindControl("lblCHECK_CODE"));

                    if (ods_Status_List_T != null)
                    {
                        for (int i = 0; i < ods_Status_List_T.Tables[0].Rows.Count; i++)
                        {
                            if (lblCHECK_CODE == null)
                            {
                                lblCHECK_CODE.Text = "";
                            }
                            else if (lblCHECK_CODE.Text == ods_Status_List_T.Tables[0].Rows[i]["Status_code"].ToString())
                            {
                                // The label shows Desc_VN or Desc_EN depending on the session
                                // language; other languages leave the code as is.
                                if (Session["gstrLanguage"].ToString() == "vi-VN")
                                {
                                    lblCHECK_CODE.Text = ods_Status_List_T.Tables[0].Rows[i]["Desc_VN"].ToString();
                                }
                                else if (Session["gstrLanguage"].ToString() == "en-US")
                                {
                                    lblCHECK_CODE.Text = ods_Status_List_T.Tables[0].Rows[i]["Desc_EN"].ToString();
                                }
                            }
                        }
                    }
                }
            }
            DropDownList ddl_cboOutTrxStatus = new DropDownList();


            if (dgvOutgoingTransaction.Rows.Count > 0)
            {
                ddl_cboOutTrxStatus = ((DropDownList)this.dgvOutgoingTransaction.HeaderRow.Cells[7].FindControl("cboOutTrxStatus"));

                ddl_cboOutTrxStatus.DataSource = null;
                // The header dropdown lists codes "00" to "04" with the Status_code as value, and
                // an "All" item is inserted at index 0 after binding, so index n maps to the nth
                // listed code.
                ddl_cboOutTrxStatus.DataSource = subGetParams("13", "", "'00','01','02','03','04'").Tables[0];
                ddl_cboOutTrxStatus.DataValueField = "Status_code";
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    ddl_cboOutTrxStatus.DataTextField = "Desc_VN";
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    ddl_cboOutTrxStatus.DataTextField = "Desc_EN";
                }
                ddl_cboOutTrxStatus.DataBind();

                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    ddl_cboOutTrxStatus.Items.Insert(0, new ListItem("Tất cả", "All"));
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    ddl_cboOutTrxStatus.Items.Insert(0, new ListItem("All", "All"));
                }
                // With no saved index the dropdown opens on index 3; a saved index is restored as
                // an int, so Session must hold a boxed int there.
                if (Session["cboOutTrxStatus_O"] == null)
                {
                    if (subGetParams("13", "", "'00','01','02','03','04'").Tables[0].Rows.Count >= 2)
                    {
                        ddl_cboOutTrxStatus.SelectedIndex = 3;
                    }
                }
                else
                {
                    ddl_cboOutTrxStatus.SelectedIndex = (int)Session["cboOutTrxStatus_O"];
                }

                // The text filters are written back to the new header controls so they keep
                // showing what the query used.
                if (Session["txtOutRelationNo_O"] != null)
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["txtOutRelationNo_O"].ToString();
                }
                if (Session["txtRCICode_O"] != null)
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtRCICode")).Text = Session["txtRCICode_O"].ToString();
                }
                if (Session["txtOutAMT_O"] != null)
                {
                    ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text = Session["txtOutAMT_O"].ToString();
                }
            }
        }

        /// <summary>
        /// Runs when a different outgoing file is selected: it saves the current transaction
        /// filters, clears them when the file actually changed, records the new selection and its
        /// processing time in Session, and reloads the transactions of that file from page 0.
        /// </summary>
        protected void dgvOutgoingFile_SelectedIndexChanged(object sender, EventArgs e)
        {
            string strSelectedOldFILE_NAME = "";
            if (Session["strOutSelectedFILE_NAME"] != null && Session["strOutSelectedFILE_NAME"].ToString() != "")
            {
                strSelectedOldFILE_NAME = Session["strOutSelectedFILE_NAME"].ToString();
            }

            if (this.dgvOutgoingTransaction.Rows.Count > 0)
            {
                Session["txtOutRelationNo_O"] = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                Session["txtRCICode_O"] = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[5].FindControl("txtRCICode")).Text;
                Session["txtOutAMT_O"] = ((TextBox)this.dgvOutgoingTransaction.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text;
                Session["cboOutTrxStatus_O"] = ((DropDownList)this.dgvOutgoingTransaction.HeaderRow.Cells[7].FindControl("cboOutTrxStatus")).SelectedIndex;

                // Rows whose error count is "0" have the text of cell 6 cleared.
                foreach (GridViewRow oOut_gvrow in this.dgvOutgoingFile.Rows)
                {
                    if (((Label)oOut_gvrow.Cells[5].FindControl("lblERR_CNT")).Text == "0")
                    {
                        oOut_gvrow.Cells[6].Text = "";
                    }
                }
            }

            if (dgvOutgoingFile.Rows.Count > 0)
            {
                string strSelectedFILE_NAME = dgvOutgoingFile.SelectedDataKey["FILE_NAME"].ToString();

                // Transaction filters belong to one file, so switching files drops them along with
                // the old processing time.
                if (strSelectedOldFILE_NAME != strSelectedFILE_NAME)
                {
                    Session.Remove("txtOutRelationNo_O");
                    Session.Remove("txtRCICode_O");
                    Session.Remove("txtOutAMT_O");
                    Session.Remove("cboOutTrxStatus_O");

                    Session.Remove("ProcessingTime_TRX");
                }

                Session["strOutSelectedFILE_NAME"] = strSelectedFILE_NAME;
                Session["strOutSelectedFILE_INDEX"] = dgvOutgoingFile.SelectedIndex;
                // The _EL keys carry the selected file, date and processing time in Session for
                // use after leaving this page.
                Session["strFILE_NAME_EL"] = strSelectedFILE_NAME;
                Session["strTRX_DATE_EL"] = DateToString(txtDate.Text);
                Session["ProcessingTime_EL"] = this.dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();

                Session["ProcessingTime_TRX"] = this.dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();

                subQueryTrans(strSelectedFILE_NAME, "", 0);
            }
        }

        protected void lbtErrorList_Click(object sender, EventArgs e)
        {
            // Redirects without query parameters; context must already be in Session, such as the
            // _EL keys written on selection or paging.
            Response.Redirect("frmErrorList.aspx", false);
        }

        /// <summary>
        /// Formats each data row of the outgoing file grid: an error-detail link text when ERR_CNT
        /// is not "0", a running row number across pages, and ProcessingTime shown as "dd/MM/yyyy
        /// HH:mm:ss".
        /// </summary>
        protected void dgvOutgoingFile_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int intPageIndex = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                GridViewRow oGridViewRow = e.Row;
                Label lblFILE_STATUS = ((Label)oGridViewRow.Cells[2].FindControl("lblFILE_STATUS"));

                if (DataBinder.Eval(e.Row.DataItem, "ERR_CNT").ToString() != "0")
                {
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        ((LinkButton)e.Row.FindControl("lbtErrorList")).Text = "Chi tiết lỗi";
                    }
                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        ((LinkButton)e.Row.FindControl("lbtErrorList")).Text = "Error detail";
                    }
                }
                // The number continues across pages: with a page size of 10, page index 2 and row
                // index 4 it gives 10 * 2 + 5 = 25.
                intPageIndex = e.Row.RowIndex + 1;
                long intCurPageIndex = dgvOutgoingFile.PageSize * dgvOutgoingFile.PageIndex + intPageIndex;
                e.Row.Cells[0].Text = intCurPageIndex.ToString();

                // The blank placeholder row has an empty ProcessingTime and is skipped here.
                if (DataBinder.Eval(e.Row.DataItem, "ProcessingTime").ToString() != "")
                {
                    string strProcessingTime = DataBinder.Eval(e.Row.DataItem, "ProcessingTime").ToString();
                    e.Row.Cells[7].Text = clsCommon.fcnDateExact(strProcessingTime).ToString("dd/MM/yyyy HH:mm:ss");
                }
            }

        }

        /// <summary>
        /// Rebuilds the file filter from the header text box and status dropdown, saves the new
        /// page index and current selection to Session, and reloads the grid on the new page.
        /// </summary>
        protected void dgvOutgoingFile_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            string strFileName = "";
            string strFileSaved = "";
            string strWhere = "";

            strFileTypeO = fcnCheckFileType(this.hidFileTypeO.Value.ToString(), "'16','18'");

            if (dgvOutgoingFile.Rows.Count > 0)
            {
                strFileName = ((TextBox)dgvOutgoingFile.HeaderRow.Cells[1].FindControl("txtOutFile")).Text.Replace("'", "''");
                strFileSaved = ((DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedValue;
            }

            // The four branches cover every combination of name present or absent and status "All"
            // or not; each adds the date, and the type list is appended afterwards.
            if (strFileName != "" && strFileSaved != "All")
            {
                strWhere = " WHERE FILE_NAME like '%" + strFileName + "%' AND FILE_STATUS = '" + strFileSaved + "' AND TRX_DATE = '" + DateToString(txtDate.Text) + "' ";
            }
            if (strFileName != "" && strFileSaved == "All")
            {
                strWhere = " WHERE FILE_NAME like '%" + strFileName + "%' AND TRX_DATE = '" + DateToString(txtDate.Text) + "' ";
            }
            if (strFileName == "" && strFileSaved != "All")
            {
                strWhere = " WHERE FILE_STATUS = '" + strFileSaved + "' AND TRX_DATE = '" + DateToString(txtDate.Text) + "'   ";
            }
            if (strFileName == "" && strFileSaved == "All")
            {
                strWhere = " WHERE TRX_DATE = '" + DateToString(txtDate.Text) + "'   ";
            }
            if (strWhere != "")
            {
                strWhere += " AND FILE_TYPE IN(" + strFileTypeO + ")";
            }
            else
            {
                strWhere = " WHERE FILE_TYPE IN(" + strFileTypeO + ")";
            }

            // Saved before reloading, since subLoadOutgoingFile applies the session page index
            // after binding.
            Session["intPageIndex_OutgoingFile"] = e.NewPageIndex;
            string strSelectedFILE_NAME = "";

            if (dgvOutgoingFile.Rows.Count > 0)
            {
                strSelectedFILE_NAME = dgvOutgoingFile.SelectedDataKey["FILE_NAME"].ToString();
                Session["strOutSelectedFILE_NAME"] = strSelectedFILE_NAME;
                Session["strOutSelectedFILE_INDEX"] = dgvOutgoingFile.SelectedIndex;
                Session["strFILE_NAME_EL"] = strSelectedFILE_NAME;
                Session["strTRX_DATE_EL"] = DateToString(txtDate.Text);
                Session["ProcessingTime_EL"] = this.dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();
            }

            subLoadOutgoingFile(strWhere, e.NewPageIndex);

        }

        /// <summary>
        /// Rows without R_CI_CODE, such as the blank placeholder, lose their checkbox and get no
        /// key attributes; other rows carry TRX_DATE, SERIAL_NO, O_CI_CODE and TRX_TYPE as HTML
        /// attributes.
        /// </summary>
        protected void dgvOutgoingTransaction_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                if (((Label)e.Row.Cells[5].FindControl("lblR_CI_CODE")).Text == "")
                {
                    ((HtmlInputCheckBox)e.Row.Cells[0].FindControl("chkOneOutTrans")).Visible = false;
                    return;
                }

                e.Row.Attributes.Add("TRX_DATE", DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString());
                e.Row.Attributes.Add("SERIAL_NO", DataBinder.Eval(e.Row.DataItem, "SERIAL_NO").ToString());
                e.Row.Attributes.Add("O_CI_CODE", DataBinder.Eval(e.Row.DataItem, "O_CI_CODE").ToString());
                e.Row.Attributes.Add("TRX_TYPE", DataBinder.Eval(e.Row.DataItem, "TRX_TYPE").ToString());
            }

        }

        /// <summary>
        /// Takes the file name from the link text of the selected file row and reloads its
        /// transactions on the new page.
        /// </summary>
        protected void dgvOutgoingTransaction_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            string strFileName = "";

            if (dgvOutgoingFile.Rows.Count > 0)
            {
                strFileName = ((LinkButton)dgvOutgoingFile.SelectedRow.Cells[1].FindControl("lblFILE_NAME")).Text;
            }

            this.subQueryTrans(strFileName, "", e.NewPageIndex);
        }

        /// <summary>
        /// Opens a single transaction: the four lists are rebuilt with the selected row's keys
        /// only, replacing any earlier session lists, and the browser goes to frmLetter_View.aspx.
        /// </summary>
        protected void dgvOutgoingTransaction_SelectedIndexChanged(object sender, EventArgs e)
        {
            Session["arlTRX_DATE"] = null;
            Session["arlO_CI_CODE"] = null;
            Session["arlSERIAL_NO"] = null;
            Session["arlTRX_TYPE"] = null;
            _ArrayListTRX_DATE = new System.Collections.ArrayList();
            _ArrayListO_CI_CODE = new System.Collections.ArrayList();
            _ArrayListSERIAL_NO = new System.Collections.ArrayList();
            _ArrayListTRX_TYPE = new System.Collections.ArrayList();

            _ArrayListTRX_DATE.Add(this.dgvOutgoingTransaction.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(this.dgvOutgoingTransaction.SelectedDataKey["O_CI_CODE"].ToString());
            _ArrayListSERIAL_NO.Add(this.dgvOutgoingTransaction.SelectedDataKey["SERIAL_NO"].ToString());
            _ArrayListTRX_TYPE.Add(this.dgvOutgoingTransaction.SelectedDataKey["TRX_TYPE"].ToString());
            Session["arlTRX_TYPE"] = _ArrayListTRX_TYPE;
            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlSERIAL_NO"] = _ArrayListSERIAL_NO;

            Response.Redirect("frmLetter_View.aspx", false);
        }
        #region Tab2

        /// <summary>
        /// Loads the letter rows of one incoming file into the incoming transaction grid. The table
        /// is chosen by the fifth character of the file name, the date comes from
        /// clsCommon.subDateToString, and filters on serial number, original serial number and
        /// sender code are restored from the _IS session keys. On a query failure FLmsg5 is shown,
        /// the error is logged and the exception is rethrown.
        /// </summary>
        private void subQueryTransIN(string i_strFileName, string i_strWhereForm, int i_iPageIndex)
        {
            clsDataAccess objDataAccess = new clsDataAccess();

            string strTableName = "TBLLETTERMSG_GTW";
            // 'R' at index 4 selects TBLLETTERMSGX_GTW; the name must have at least five
            // characters for that test.
            if (i_strFileName != "" && i_strFileName.Substring(4, 1).ToString() == "R")
            {
                strTableName = "TBLLETTERMSGX_GTW";
            }

            string strSQL = "SELECT TRX_TYPE, SERIAL_NO_ORG, R_CI_CODE, LETTER_CONTENT,  O_CI_CODE, CHECK_CODE, SERIAL_NO, TRX_DATE, O_CI_CODE_ORG, R_CI_CODE_ORG, TRX_DATE_ORG, LINEPOSITION  FROM " + strTableName + "  WHERE FILE_NAME = '" + i_strFileName + "' AND TRX_DATE = '" + clsCommon.subDateToString(txtDate.Text.Trim()) + "' ";
            // The passed WHERE text is replaced by conditions built from the header controls.
            i_strWhereForm = "";

            if (this.dgvIncomingTransaction.Rows.Count > 0)
            {
                if (Session["txtSerianNo_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["txtSerianNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = "";
                }

                if (Session["txtInRelationNo_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text = Session["txtInRelationNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text = "";
                }

                if (Session["txtOCICode_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["txtOCICode_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = "";
                }

                string strSerianNo = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                string strINRELATIONNo = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text;
                string strCICode = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                // Each text filter is a substring match; a value with an apostrophe adds "1<>1"
                // and returns no rows.
                if (strSerianNo != "")
                {
                    if (strSerianNo.IndexOf("'") < 0)
                    {
                        i_strWhereForm += " AND SERIAL_NO LIKE '%" + strSerianNo + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                if (strINRELATIONNo != "")
                {
                    if (strINRELATIONNo.IndexOf("'") < 0)
                    {
                        i_strWhereForm += " AND SERIAL_NO_ORG LIKE '%" + strINRELATIONNo + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                if (strCICode != "")
                {
                    if (strCICode.IndexOf("'") < 0)
                    {
                        i_strWhereForm += " AND O_CI_CODE LIKE '%" + strCICode + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
            }

            strSQL += i_strWhereForm;
            // The statement is trimmed before ORDER BY is added, so the final text is the same
            // apart from surrounding spaces.
            strSQL = strSQL.Trim();
            strSQL += " ORDER BY LINEPOSITION ";

            DataSet dsData = new DataSet();
            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);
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

                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subQueryTransIn", ex.Message);

                throw ex;
            }
            // An empty result still gets one blank row so the header filters are created.
            if (dsData.Tables[0].Rows.Count == 0)
            {
                dsData.Tables[0].Rows.Add(dsData.Tables[0].NewRow());
            }

            dsData.Tables[0].Columns.Add("LETTER_TYPE", System.Type.GetType("System.String"));

            for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
            {
                // Labels follow the same sender rules as the outgoing transaction grid; here a row
                // without O_CI_CODE, such as the placeholder, gets an empty label.
                if (i_strFileName != "")
                {
                    if (i_strFileName.Substring(4, 1).ToString() == "L")
                    {
                        if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LO");//"Tra soát GD đi";
                        }
                        else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LI"); //"Tra soát GD đến";

                        }
                    }
                    else if (i_strFileName.Substring(4, 1).ToString() == "R")
                    {
                        if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRO"); // "Trả lời tra soát GD đi";

                        }
                        else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRI"); //"Trả lời tra soát GD đến";

                        }
                    }
                    if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == "")
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = "";
                    }
                }
                else
                {
                    dsData.Tables[0].Rows[i]["LETTER_TYPE"] = "";
                }
            }

            dgvIncomingTransaction.DataSource = dsData.Tables[0];
            dgvIncomingTransaction.PageIndex = i_iPageIndex;
            dgvIncomingTransaction.DataBind();

            // After binding the header controls are new, so the saved filter texts are written
            // back to them.
            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                if (Session["txtSerianNo_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["txtSerianNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = "";
                }

                if (Session["txtInRelationNo_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text = Session["txtInRelationNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text = "";
                }

                if (Session["txtOCICode_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["txtOCICode_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = "";
                }
            }
        }

        /// <summary>
        /// Loads the incoming file grid ordered by FILE_NAME with the given WHERE text, updates the
        /// file total, selects the first row and loads that file's transactions. A failed query
        /// shows MORG162, logs and returns.
        /// </summary>
        private void subLoadIncomingFile(string i_strWhere, int i_intPageIndex)
        {

            string strSQL = "SELECT FILE_NAME,TRX_DATE,CREATE_TIME,FILE_STATUS,FILE_TYPE, TRX_CNT, SUCC_CNT, ERR_CNT, FileErrorMsg FROM TBLFILES_GTW ";

            if (i_strWhere.Length > 0)
            {
                strSQL += i_strWhere;
            }
            DataSet dsData = new DataSet();
            clsDataAccess objDataAccess = new clsDataAccess();

            strSQL += " ORDER BY FILE_NAME ";
            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {

                this.MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subLoadIncomingFile", ex.Message);

                return;
            }

            if (dsData == null)
            {
                this.lblTotalInFile.Text = " 0";
            }
            else
            {
                // The total is taken before the blank placeholder is added, so an empty result
                // shows 0.
                this.lblTotalInFile.Text = " " + dsData.Tables[0].Rows.Count;
            }

            if (dsData != null)
            {
                if (dsData.Tables[0].Rows.Count == 0)
                {
                    dsData.Tables[0].Rows.Add(dsData.Tables[0].NewRow());
                }

                dgvIncomingFileResult.DataSource = dsData.Tables[0];
                dgvIncomingFileResult.PageIndex = i_intPageIndex;
                dgvIncomingFileResult.DataBind();

                // Selecting row 0 gives handlers such as txtSerianNo_TextChanged a SelectedDataKey
                // to read.
                dgvIncomingFileResult.SelectedIndex = 0;
                string strFileName = "";

                // After the placeholder step the table always has a row, so the first file's
                // transactions are loaded; for the placeholder the name is empty.
                if (dsData.Tables[0].Rows.Count > 0)
                {
                    strFileName = dsData.Tables[0].Rows[0]["FILE_NAME"].ToString();

                    subQueryTransIN(strFileName, "", 0);
                }

                // A single row with an empty file link is the placeholder, so its row number is
                // cleared.
                if (dgvIncomingFileResult.Rows.Count == 1)
                {
                    if (((LinkButton)dgvIncomingFileResult.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text == "")
                    {
                        dgvIncomingFileResult.Rows[0].Cells[0].Text = "";
                    }
                }

            }
        }

        /// <summary>
        /// Variant of subQueryTransIN used when an incoming file is selected: same table choice and
        /// header filters from the _IS keys, but without the date condition or ORDER BY. Rows
        /// without SERIAL_NO get an empty LETTER_TYPE.
        /// </summary>
        private void subSelectRowInTrans(string i_strFileName, string i_strWhereForm, int i_iPageIndex)
        {
            clsDataAccess objDataAccess = new clsDataAccess();

            string strTableName = "TBLLETTERMSG_GTW";
            if (i_strFileName != "" && i_strFileName.Substring(4, 1).ToString() == "R")
            {
                strTableName = "TBLLETTERMSGX_GTW";
            }

            // Only FILE_NAME limits the rows here, before the header filters are appended.
            string strSQL = "SELECT TRX_TYPE, SERIAL_NO_ORG, R_CI_CODE, LETTER_CONTENT,  O_CI_CODE, CHECK_CODE, SERIAL_NO, TRX_DATE, O_CI_CODE_ORG, R_CI_CODE_ORG, TRX_DATE_ORG, LinePosition  FROM " + strTableName + "  WHERE FILE_NAME = '" + i_strFileName + "' ";
            i_strWhereForm = "";

            if (this.dgvIncomingTransaction.Rows.Count > 0)
            {
                if (Session["txtSerianNo_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["txtSerianNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = "";
                }

                if (Session["txtInRelationNo_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text = Session["txtInRelationNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text = "";
                }

                if (Session["txtOCICode_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["txtOCICode_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = "";
                }

                string strSerianNo = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                string strINRELATIONNo = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text;
                string strCICode = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
                if (strSerianNo != "")
                {

                    if (strSerianNo.IndexOf("'") < 0)
                    {
                        i_strWhereForm += " AND SERIAL_NO LIKE '%" + strSerianNo + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                if (strINRELATIONNo != "")
                {

                    if (strINRELATIONNo.IndexOf("'") < 0)
                    {
                        i_strWhereForm += " AND SERIAL_NO_ORG LIKE '%" + strINRELATIONNo + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }
                }
                if (strCICode != "")
                {

                    if (strCICode.IndexOf("'") < 0)
                    {
                        i_strWhereForm += " AND O_CI_CODE LIKE '%" + strCICode + "%' ";
                    }
                    else
                    {
                        i_strWhereForm += " AND 1<>1 ";
                    }

                }
            }

            strSQL += i_strWhereForm;
            strSQL = strSQL.Trim();

            DataSet dsData = new DataSet();
            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);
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

                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subQueryTransIn", ex.Message);

                throw ex;
            }
            if (dsData.Tables[0].Rows.Count == 0)
            {
                dsData.Tables[0].Rows.Add(dsData.Tables[0].NewRow());
            }

            dsData.Tables[0].Columns.Add("LETTER_TYPE", System.Type.GetType("System.String"));

            for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
            {
                if (i_strFileName != "")
                {
                    if (i_strFileName.Substring(4, 1).ToString() == "L")
                    {
                        if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LO");//"Tra soát GD đi";
                        }
                        else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LI"); //"Tra soát GD đến";

                        }
                    }
                    else if (i_strFileName.Substring(4, 1).ToString() == "R")
                    {
                        if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRO"); // "Trả lời tra soát GD đi";

                        }
                        else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                        {
                            dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRI"); //"Trả lời tra soát GD đến";

                        }
                    }
                    // The blank placeholder has no SERIAL_NO, so its label is cleared.
                    if (dsData.Tables[0].Rows[i]["SERIAL_NO"].ToString() == "")
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = "";
                    }
                }
                else
                {
                    dsData.Tables[0].Rows[i]["LETTER_TYPE"] = "";
                }
            }

            dgvIncomingTransaction.DataSource = dsData.Tables[0];
            dgvIncomingTransaction.PageIndex = i_iPageIndex;
            dgvIncomingTransaction.DataBind();

            if (dgvIncomingTransaction.Rows.Count > 0)
            {
                if (Session["txtSerianNo_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["txtSerianNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = "";
                }

                if (Session["txtInRelationNo_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text = Session["txtInRelationNo_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text = "";
                }

                if (Session["txtOCICode_IS"] != null)
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["txtOCICode_IS"].ToString();
                }
                else
                {
                    ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = "";
                }
            }
        }

        /// <summary>
        /// Used by the Query menu on the incoming-file tab: loads TBLFILES_GTW with the given
        /// filter and no ORDER BY, updates the file total, selects row 0, restores the saved
        /// file-name filter and loads the transactions of the first row. A failed query shows
        /// MORG162, logs and returns.
        /// </summary>
        private void subLoadOutgoingFileNotTransIN(string i_strWhere, int i_intPageIndex)
        {

            string strSQL = "SELECT FILE_NAME,TRX_DATE,CREATE_TIME,FILE_STATUS,FILE_TYPE, TRX_CNT, SUCC_CNT, ERR_CNT FROM TBLFILES_GTW ";

            if (i_strWhere.Length > 0)
            {
                strSQL += i_strWhere;
            }
            DataSet dsData = new DataSet();
            clsDataAccess objData = new clsDataAccess();

            try
            {
                dsData = objData.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subLoadOutgoingFileNotTransIN", ex.Message);

                return;
            }

            if (dsData == null)
            {
                lblTotalInFile.Text = " 0";
            }
            else
            {
                this.lblTotalInFile.Text = " " + dsData.Tables[0].Rows.Count;
            }

            if (dsData != null)
            {
                if (dsData.Tables[0].Rows.Count == 0)
                {
                    dsData.Tables[0].Rows.Add(dsData.Tables[0].NewRow());
                }

                dgvIncomingFileResult.DataSource = dsData.Tables[0];
                dgvIncomingFileResult.PageIndex = i_intPageIndex;
                dgvIncomingFileResult.DataBind();

                dgvIncomingFileResult.SelectedIndex = 0;

                // The file-name filter box is refilled from Session because binding recreated the
                // header row.
                if (Session["txtInFileName_I"] != null)
                {
                    ((TextBox)this.dgvIncomingFileResult.HeaderRow.Cells[2].FindControl("txtInFileName")).Text = Session["txtInFileName_I"].ToString();
                }


                if (dgvIncomingFileResult.Rows.Count == 1)
                {
                    if (((LinkButton)dgvIncomingFileResult.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text == "")
                    {
                        dgvIncomingFileResult.Rows[0].Cells[0].Text = "";
                    }
                }

                // Row 0 always exists here thanks to the placeholder; its link text, possibly
                // empty, names the file whose transactions are loaded.
                string strFileName = ((LinkButton)dgvIncomingFileResult.Rows[0].Cells[1].FindControl("lblFILE_NAME")).Text;
                this.subQueryTransIN(strFileName, "", 0);
            }
        }

        /// <summary>
        /// Numbers each incoming file row across pages (page size times page index plus the
        /// one-based row index) and adds FILE_NAME as an HTML attribute.
        /// </summary>
        protected void dgvIncomingFileResult_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int intPageIndex = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                intPageIndex = e.Row.RowIndex + 1;
                long intCurPageIndex = dgvIncomingFileResult.PageSize * dgvIncomingFileResult.PageIndex + intPageIndex;

                e.Row.Cells[0].Text = intCurPageIndex.ToString();

                e.Row.Attributes.Add("FILE_NAME", DataBinder.Eval(e.Row.DataItem, "FILE_NAME").ToString());
            }

        }
        /// <summary>
        /// Rebuilds the incoming file filter from the hidden type list and the date and reloads on
        /// the new page; the WHERE text has no leading space, which works because the base SELECT
        /// ends with one.
        /// </summary>
        protected void dgvIncomingFileResult_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            strFileTypeI = fcnCheckFileType(this.hidFileTypeI.Value.ToString(), "'17','19'");
            this.subLoadIncomingFile("WHERE FILE_TYPE IN(" + strFileTypeI + ") AND TRX_DATE = '" + DateToString(txtDate.Text.Trim()) + "'", e.NewPageIndex);

        }

        /// <summary>
        /// Numbers each incoming transaction row across pages in cell 1. Rows without O_CI_CODE,
        /// such as the placeholder, lose the number and their checkbox; others carry their key
        /// fields and LETTER_CONTENT as HTML attributes.
        /// </summary>
        protected void dgvIncomingTransaction_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int intPageIndex = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                intPageIndex = e.Row.RowIndex + 1;
                long intCurPageIndex = dgvIncomingTransaction.PageSize * dgvIncomingTransaction.PageIndex + intPageIndex;

                e.Row.Cells[1].Text = intCurPageIndex.ToString();

                if (((Label)e.Row.Cells[5].FindControl("lblO_CI_CODE")).Text == "")
                {
                    e.Row.Cells[1].Text = "";
                    ((HtmlInputCheckBox)e.Row.Cells[0].FindControl("chkOneInTrans")).Visible = false;
                    return;
                }

                e.Row.Attributes.Add("TRX_DATE", DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString());
                e.Row.Attributes.Add("SERIAL_NO", DataBinder.Eval(e.Row.DataItem, "SERIAL_NO").ToString());
                e.Row.Attributes.Add("SERIAL_NO_ORG", DataBinder.Eval(e.Row.DataItem, "SERIAL_NO_ORG").ToString());
                e.Row.Attributes.Add("O_CI_CODE", DataBinder.Eval(e.Row.DataItem, "O_CI_CODE").ToString());
                e.Row.Attributes.Add("TRX_TYPE", DataBinder.Eval(e.Row.DataItem, "TRX_TYPE").ToString());
                e.Row.Attributes.Add("LETTER_CONTENT", DataBinder.Eval(e.Row.DataItem, "LETTER_CONTENT").ToString());
            }

        }

        /// <summary>
        /// Opens one incoming transaction by filling the four lists with the selected row's keys
        /// and redirecting to frmLetter_View.aspx.
        /// </summary>
        protected void dgvIncomingTransaction_SelectedIndexChanged(object sender, EventArgs e)
        {
            _ArrayListTRX_DATE = new System.Collections.ArrayList();
            _ArrayListO_CI_CODE = new System.Collections.ArrayList();
            _ArrayListSERIAL_NO = new System.Collections.ArrayList();
            _ArrayListTRX_TYPE = new System.Collections.ArrayList();

            _ArrayListTRX_DATE.Add(this.dgvIncomingTransaction.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(this.dgvIncomingTransaction.SelectedDataKey["O_CI_CODE"].ToString());
            _ArrayListSERIAL_NO.Add(this.dgvIncomingTransaction.SelectedDataKey["SERIAL_NO"].ToString());
            _ArrayListTRX_TYPE.Add(this.dgvIncomingTransaction.SelectedDataKey["TRX_TYPE"].ToString());
            Session["arlTRX_TYPE"] = _ArrayListTRX_TYPE;
            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlSERIAL_NO"] = _ArrayListSERIAL_NO;

            Response.Redirect("frmLetter_View.aspx", false);

        }

        /// <summary>
        /// Saves the current incoming transaction filters to the _IS keys and loads the rows of the
        /// newly selected file through subSelectRowInTrans, passing the file grid's page index as
        /// the transaction page index.
        /// </summary>
        protected void dgvIncomingFileResult_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.dgvIncomingTransaction.Rows.Count > 0)
            {
                Session["txtSerianNo_IS"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                Session["txtInRelationNo_IS"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[4].FindControl("txtSerial_No_Org")).Text;
                Session["txtOCICode_IS"] = ((TextBox)this.dgvIncomingTransaction.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
            }

            // The file name is the link text in the selected row of the current page.
            string strFileName = ((LinkButton)(dgvIncomingFileResult.Rows[dgvIncomingFileResult.SelectedIndex].Cells[1].FindControl("lblFILE_NAME"))).Text;

            subSelectRowInTrans(strFileName, "", dgvIncomingFileResult.PageIndex);

        }

        /// <summary>
        /// Reloads the transactions of the selected incoming file on the new page.
        /// </summary>
        protected void dgvIncomingTransaction_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            string strFileName = ((LinkButton)(dgvIncomingFileResult.Rows[dgvIncomingFileResult.SelectedIndex].Cells[1].FindControl("lblFILE_NAME"))).Text;
            this.subQueryTransIN(strFileName, "", e.NewPageIndex);
        }

        #endregion

        #region Tab3

        /// <summary>
        /// Loads outgoing letters for this bank directly from TBLLETTERMSG_GTW and
        /// TBLLETTERMSGX_GTW, limited to O_CI_CODE equal to the BANK_CODE environment value and the
        /// chosen date. The letter-type dropdown decides whether one table or both through UNION
        /// ALL are read, and header filters restored from Session are appended to each half. Rows
        /// receive LETTER_TYPE labels and formatted amounts, the page size comes from GRID_SIZE,
        /// and the status labels and header dropdown are filled from status type "13".
        /// </summary>
        private void subLoadOutTrans_DB(string i_strWhereForm, int i_intPageIndex)
        {
            clsDataAccess objDataAccess = new clsDataAccess();

            string strSQL = "";
            string strSQL1 = "";

            strSQL = @"SELECT  TRX_TYPE, RELATION_NO_ORG, R_CI_CODE, AMOUNT_ORG, O_CI_CODE, CHECK_CODE, O_CI_CODE_ORG, R_CI_CODE_ORG, 
                SERIAL_NO, TRX_DATE, TRX_DATE_ORG, FILE_NAME
                FROM  TBLLETTERMSG_GTW 
                WHERE O_CI_CODE='" + clsCommon.fcnGetENVControl("BANK_CODE") + "' AND TRX_DATE = '" + clsCommon.subDateToString(txtDate.Text.Trim()) + @"' ";

            strSQL1 = @"SELECT  TRX_TYPE, RELATION_NO_ORG, R_CI_CODE, AMOUNT_ORG, O_CI_CODE, CHECK_CODE, O_CI_CODE_ORG, R_CI_CODE_ORG, 
                SERIAL_NO, TRX_DATE, TRX_DATE_ORG, FILE_NAME
                FROM  TBLLETTERMSGX_GTW 
                WHERE O_CI_CODE='" + clsCommon.fcnGetENVControl("BANK_CODE") + "' AND TRX_DATE = '" + clsCommon.subDateToString(txtDate.Text.Trim()) + @"' ";

            // The passed WHERE text is replaced by conditions built below.
            i_strWhereForm = "";

            // Saved header filters are written into the existing header controls before they are
            // read.
            if (this.grvOutgoingProcessByDB.Rows.Count > 0)
            {
                if (Session["RelationNo_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["RelationNo_OutgoingProcessByDB"].ToString();
                }

                if (Session["RCICode_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtRCICode")).Text = Session["RCICode_OutgoingProcessByDB"].ToString();
                }

                if (Session["AMT_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text = Session["AMT_OutgoingProcessByDB"].ToString();
                }

                if (Session["TrxStatus_OutgoingProcessByDB"] != null)
                {
                    ((DropDownList)this.grvOutgoingProcessByDB.HeaderRow.Cells[7].FindControl("cboOutTrxStatus")).SelectedIndex = Int32.Parse(Session["TrxStatus_OutgoingProcessByDB"].ToString());
                }
            }

            string strRELATION_NO_ORG = "";
            string strR_CI_CODE = "";
            string strAMOUNT_ORG = "";
            string strSTATUS = "";

            if (this.grvOutgoingProcessByDB.Rows.Count > 0)
            {
                strRELATION_NO_ORG = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text;
                strR_CI_CODE = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtRCICode")).Text;
                strAMOUNT_ORG = ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text;
                strSTATUS = ((DropDownList)this.grvOutgoingProcessByDB.HeaderRow.Cells[7].FindControl("cboOutTrxStatus")).SelectedValue;
            }

            // Values in Session take precedence over what the header controls held, so the saved
            // filters drive the query.
            if (Session["RelationNo_OutgoingProcessByDB"] != null)
            {
                strRELATION_NO_ORG = Session["RelationNo_OutgoingProcessByDB"].ToString();
            }
            if (Session["RCICode_OutgoingProcessByDB"] != null)
            {
                strR_CI_CODE = Session["RCICode_OutgoingProcessByDB"].ToString();
            }
            if (Session["AMT_OutgoingProcessByDB"] != null)
            {
                strAMOUNT_ORG = Session["AMT_OutgoingProcessByDB"].ToString();
            }
            // Index 0 is "All"; index n reads row n-1 of the "00" to "04" status list, the same
            // query that binds the header dropdown, so positions agree. For example index 3 reads
            // row 2.
            if (Session["TrxStatus_OutgoingProcessByDB"] != null)
            {
                int intTxrStatus = Int32.Parse(Session["TrxStatus_OutgoingProcessByDB"].ToString());
                if (intTxrStatus > 0)
                {
                    if (subGetParams("13", "", "'00','01','02','03','04'").Tables[0].Rows[intTxrStatus - 1]["Status_code"] != null)
                    {
                        strSTATUS = subGetParams("13", "", "'00','01','02','03','04'").Tables[0].Rows[intTxrStatus - 1]["Status_code"].ToString();
                    }
                    else
                    {
                        strSTATUS = "";
                    }
                }
            }

            // Unlike the file tabs, a value containing an apostrophe is left out, so that filter
            // is simply not applied.
            if (strRELATION_NO_ORG != "")
            {
                if (strRELATION_NO_ORG.IndexOf("'") < 0)
                {
                    i_strWhereForm += " AND RELATION_NO_ORG LIKE '%" + strRELATION_NO_ORG + "%' ";
                }

            }
            if (strR_CI_CODE != "")
            {
                if (strR_CI_CODE.IndexOf("'") < 0)
                {
                    i_strWhereForm += " AND R_CI_CODE LIKE '%" + strR_CI_CODE + "%' ";
                }
            }

            // Only a digits-only amount becomes a substring match on AMOUNT_ORG; other amounts are
            // ignored.
            if (strAMOUNT_ORG != "")
            {
                System.Text.RegularExpressions.Regex rxFromAmt = new System.Text.RegularExpressions.Regex(@"^\d*$");

                if (rxFromAmt.IsMatch(strAMOUNT_ORG))
                {
                    i_strWhereForm += " AND AMOUNT_ORG LIKE '%" + strAMOUNT_ORG + "%' ";
                }
            }
            if (strSTATUS != "" && strSTATUS != "All")
            {
                i_strWhereForm += " AND CHECK_CODE = '" + strSTATUS + "' ";
            }

            // Choosing "All" excludes CHECK_CODE '05', the code subLoadInTrans_DB keeps, so the
            // two database tabs do not show the same letters under "All".
            if (strSTATUS != "" && strSTATUS == "All")
            {
                i_strWhereForm += " AND CHECK_CODE != '05' ";
            }
            string i_strWhereForm1 = "";
            // "All" reads both tables with the same extra conditions on each half; "OIL" reads
            // only TBLLETTERMSG_GTW and "OIR" only TBLLETTERMSGX_GTW.
            if (this.ddlTypeLetter.SelectedValue == "All")
            {
                i_strWhereForm1 = strSQL + i_strWhereForm + " UNION ALL " + strSQL1 + i_strWhereForm;
            }
            else if (this.ddlTypeLetter.SelectedValue == "OIL")
            {
                i_strWhereForm1 = strSQL + i_strWhereForm;
            }
            else if (this.ddlTypeLetter.SelectedValue == "OIR")
            {
                i_strWhereForm1 = strSQL1 + i_strWhereForm;
            }
            DataSet dsData = new DataSet();
            try
            {
                dsData = objDataAccess.ExecuteDataSet(i_strWhereForm1);
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subLoadOutTrans_DB", ex.Message);

                return;
            }

            if (dsData == null)
            {
                lblTotalOutTrx.Text = " 0";
            }
            else
            {
                // The total counts real rows, taken before the blank placeholder is added.
                lblTotalOutTrx.Text = " " + dsData.Tables[0].Rows.Count;
            }

            if (dsData.Tables[0].Rows.Count == 0)
            {
                dsData.Tables[0].Rows.Add(dsData.Tables[0].NewRow());
            }

            // LETTER_TYPE exists only in this DataTable and is filled row by row below.
            dsData.Tables[0].Columns.Add("LETTER_TYPE", System.Type.GetType("System.String"));

            for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
            {
                // Rows without O_CI_CODE, including the placeholder, get an empty label. For "OIL"
                // and "OIR" the sender comparisons match the file-based grids.
                if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == "")
                {
                    dsData.Tables[0].Rows[i]["LETTER_TYPE"] = "";
                }
                else if (this.ddlTypeLetter.SelectedValue == "OIL")
                {
                    if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LO");//"Tra soát GD đi";
                    }
                    else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LI"); //"Tra soát GD đến";

                    }
                }
                else if (this.ddlTypeLetter.SelectedValue == "OIR")
                {
                    if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRO"); // "Trả lời tra soát GD đi";

                    }
                    else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRI"); //"Trả lời tra soát GD đến";

                    }
                }
                else if (this.ddlTypeLetter.SelectedValue == "All")
                {
                    // With "All" the row kind is read from TRX_TYPE: a '2' at index 5 uses the
                    // reply labels, a '1' the letter labels. TRX_TYPE must then have at least six
                    // characters.
                    if (dsData.Tables[0].Rows[i]["TRX_TYPE"].ToString() != "")
                    {
                        if (dsData.Tables[0].Rows[i]["TRX_TYPE"].ToString().Substring(5, 1) == "2")
                        {
                            if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                            {
                                dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRO"); // "Trả lời tra soát GD đi";

                            }
                            else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                            {
                                dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRI"); //"Trả lời tra soát GD đến";

                            }
                        }
                        else if (dsData.Tables[0].Rows[i]["TRX_TYPE"].ToString().Substring(5, 1) == "1")
                        {
                            if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                            {
                                dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LO");//"Tra soát GD đi";
                            }
                            else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                            {
                                dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LI"); //"Tra soát GD đến";

                            }
                        }
                    }
                }
                // A real row without an amount shows "0"; other amounts pass through
                // fcnFormatAmountGTW.
                if (Convert.IsDBNull(dsData.Tables[0].Rows[i]["AMOUNT_ORG"]) && dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() != "")
                {
                    dsData.Tables[0].Rows[i]["AMOUNT_ORG"] = "0";
                }
                else if ((!Convert.IsDBNull(dsData.Tables[0].Rows[i]["AMOUNT_ORG"])))
                {
                    dsData.Tables[0].Rows[i]["AMOUNT_ORG"] = clsCommon.fcnFormatAmountGTW(dsData.Tables[0].Rows[i]["AMOUNT_ORG"].ToString());
                }
            }
            // An empty GRID_SIZE gives 10 rows per page; any other value must parse as an integer
            // or Int32.Parse throws.
            string strDisPlayLine = clsCommon.fcnGetENVControl("GRID_SIZE");
            if (strDisPlayLine == "")
            {
                this.grvOutgoingProcessByDB.PageSize = 10;
            }
            else
            {
                this.grvOutgoingProcessByDB.PageSize = Int32.Parse(strDisPlayLine);
            }

            grvOutgoingProcessByDB.DataSource = dsData.Tables[0];
            grvOutgoingProcessByDB.PageIndex = i_intPageIndex;
            grvOutgoingProcessByDB.DataBind();

            // A saved page index replaces the one used for binding; without one, 0 is stored so
            // the key exists for later reloads.
            if (Session["intPageIndex_grvOutgoingProcessByDB"] != null)
            {
                grvOutgoingProcessByDB.PageIndex = Int32.Parse(Session["intPageIndex_grvOutgoingProcessByDB"].ToString());
            }
            else
            {
                Session["intPageIndex_grvOutgoingProcessByDB"] = 0;
            }

            // A single row with an empty relation-number link is the placeholder, so the controls
            // in its first cell, such as the checkbox, are hidden.
            if (grvOutgoingProcessByDB.Rows.Count == 1)
            {
                if (((LinkButton)grvOutgoingProcessByDB.Rows[0].Cells[3].FindControl("lblRELATION_NO")).Text == "")
                {
                    for (int i = 0; i < grvOutgoingProcessByDB.Rows[0].Cells[0].Controls.Count; i++)
                    {
                        grvOutgoingProcessByDB.Rows[0].Cells[0].Controls[i].Visible = false;
                    }
                }
            }

            DataSet ods_Status_List_T = new DataSet();
            // Status type "13" translates each row's CHECK_CODE label into the session language.
            ods_Status_List_T = subGetParams("13");

            if (grvOutgoingProcessByDB.Rows.Count > 0)
            {
                Label lblCHECK_CODE = new Label();

                foreach (GridViewRow oRow in grvOutgoingProcessByDB.Rows)
                {
                    lblCHECK_CODE = ((Label)oRow.Cells[7].FindControl("lblCHECK_CODE"));

                    for (int i = 0; i < ods_Status_List_T.Tables[0].Rows.Count; i++)
                    {
                        if (lblCHECK_CODE == null)
                        {
                            lblCHECK_CODE.Text = "";
                        }
                        else if (lblCHECK_CODE.Text == ods_Status_List_T.Tables[0].Rows[i]["Status_code"].ToString())
                        {
                            if (Session["gstrLanguage"].ToString() == "vi-VN")
                            {
                                lblCHECK_CODE.Text = ods_Status_List_T.Tables[0].Rows[i]["Desc_VN"].ToString();
                            }
                            else if (Session["gstrLanguage"].ToString() == "en-US")
                            {
                                lblCHECK_CODE.Text = ods_Status_List_T.Tables[0].Rows[i]["Desc_EN"].ToString();
                            }
                        }
                    }

                }
            }

            DropDownList ddl_cboOutTrxStatus = new DropDownList();

            if (grvOutgoingProcessByDB.Rows.Count > 0)
            {
                ddl_cboOutTrxStatus = ((DropDownList)this.grvOutgoingProcessByDB.HeaderRow.Cells[7].FindControl("cboOutTrxStatus"));
                ddl_cboOutTrxStatus.DataSource = null;
                // The header dropdown lists "00" to "04" with an "All" item inserted at index 0
                // after binding.
                ddl_cboOutTrxStatus.DataSource = subGetParams("13", "", "'00','01','02','03','04'").Tables[0];
                ddl_cboOutTrxStatus.DataValueField = "Status_code";
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    ddl_cboOutTrxStatus.DataTextField = "Desc_VN";
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    ddl_cboOutTrxStatus.DataTextField = "Desc_EN";
                }
                ddl_cboOutTrxStatus.DataBind();

                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    ddl_cboOutTrxStatus.Items.Insert(0, new ListItem("Tất cả", "All"));
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    ddl_cboOutTrxStatus.Items.Insert(0, new ListItem("All", "All"));
                }
                // The dropdown opens on the intTrxStatus_Tab2 index when saved, otherwise on index
                // 3; a saved TrxStatus_OutgoingProcessByDB index set further down overrides both.
                if (Session["intTrxStatus_Tab2"] != null)
                {
                    ddl_cboOutTrxStatus.SelectedIndex = Int32.Parse(Session["intTrxStatus_Tab2"].ToString());
                }
                else
                {
                    ddl_cboOutTrxStatus.SelectedIndex = 3;//THEM CAU NAY VAO DO TEXT MAC PELRORO LA " DA DUOC KIEM TRA HOP LE "
                }

                if (Session["RelationNo_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["RelationNo_OutgoingProcessByDB"].ToString();
                }

                if (Session["RCICode_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[5].FindControl("txtRCICode")).Text = Session["RCICode_OutgoingProcessByDB"].ToString();
                }

                if (Session["AMT_OutgoingProcessByDB"] != null)
                {
                    ((TextBox)this.grvOutgoingProcessByDB.HeaderRow.Cells[6].FindControl("txtOutAMT")).Text = Session["AMT_OutgoingProcessByDB"].ToString();
                }

                if (Session["TrxStatus_OutgoingProcessByDB"] != null)
                {
                    ((DropDownList)this.grvOutgoingProcessByDB.HeaderRow.Cells[7].FindControl("cboOutTrxStatus")).SelectedIndex = Int32.Parse(Session["TrxStatus_OutgoingProcessByDB"].ToString());
                }


            }
        }

        /// <summary>
        /// Numbers real rows across pages in cell 1, leaving the placeholder (no R_CI_CODE)
        /// unnumbered, and adds the key fields as HTML attributes on every data row.
        /// </summary>
        protected void grvOutgoingProcessByDB_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int intPageIndex = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                if (DataBinder.Eval(e.Row.DataItem, "R_CI_CODE").ToString() != "")
                {
                    intPageIndex = e.Row.RowIndex + 1;
                    long intCurPageIndex = grvOutgoingProcessByDB.PageIndex * grvOutgoingProcessByDB.PageSize + intPageIndex;

                    e.Row.Cells[1].Text = intCurPageIndex.ToString();
                }

                e.Row.Attributes.Add("TRX_DATE", DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString());
                e.Row.Attributes.Add("SERIAL_NO", DataBinder.Eval(e.Row.DataItem, "SERIAL_NO").ToString());
                e.Row.Attributes.Add("O_CI_CODE", DataBinder.Eval(e.Row.DataItem, "O_CI_CODE").ToString());
                e.Row.Attributes.Add("TRX_TYPE", DataBinder.Eval(e.Row.DataItem, "TRX_TYPE").ToString());
            }
        }

        /// <summary>
        /// Saves the new page index before reloading, since the loader reapplies the session index
        /// after binding.
        /// </summary>
        protected void grvOutgoingProcessByDB_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            Session["intPageIndex_grvOutgoingProcessByDB"] = e.NewPageIndex;
            this.subLoadOutTrans_DB("", e.NewPageIndex);
        }

        /// <summary>
        /// Opens one outgoing letter by filling the four lists with the selected row's keys and
        /// redirecting to frmLetter_View.aspx.
        /// </summary>
        protected void grvOutgoingProcessByDB_SelectedIndexChanged(object sender, EventArgs e)
        {
            _ArrayListTRX_DATE = new System.Collections.ArrayList();
            _ArrayListO_CI_CODE = new System.Collections.ArrayList();
            _ArrayListSERIAL_NO = new System.Collections.ArrayList();
            _ArrayListTRX_TYPE = new System.Collections.ArrayList();

            _ArrayListTRX_DATE.Add(this.grvOutgoingProcessByDB.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(this.grvOutgoingProcessByDB.SelectedDataKey["O_CI_CODE"].ToString());
            _ArrayListSERIAL_NO.Add(this.grvOutgoingProcessByDB.SelectedDataKey["SERIAL_NO"].ToString());
            _ArrayListTRX_TYPE.Add(this.grvOutgoingProcessByDB.SelectedDataKey["TRX_TYPE"].ToString());
            Session["arlTRX_TYPE"] = _ArrayListTRX_TYPE;
            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlSERIAL_NO"] = _ArrayListSERIAL_NO;

            Response.Redirect("frmLetter_View.aspx", false);
        }
        #endregion

        #region Tab4

        /// <summary>
        /// Loads incoming letters with CHECK_CODE '05' for the chosen date from one or both letter
        /// tables, picked by the letter-type dropdown, with no bank-code condition. Serial number,
        /// original serial number and sender filters are restored from Session into the header and
        /// appended as substring matches. Rows receive LETTER_TYPE labels and the page size comes
        /// from GRID_SIZE.
        /// </summary>
        private void subLoadInTrans_DB(string i_strWhereForm, int i_intPageIndex)
        {
            clsDataAccess objDataAccess = new clsDataAccess();

            string strSQL = "";
            string strSQL1 = "";

            strSQL = @"SELECT TRX_TYPE, SERIAL_NO_ORG, R_CI_CODE, LETTER_CONTENT, O_CI_CODE, CHECK_CODE, O_CI_CODE_ORG, R_CI_CODE_ORG, SERIAL_NO, TRX_DATE, TRX_DATE_ORG, FILE_NAME 
                FROM  TBLLETTERMSG_GTW 
                WHERE TRX_DATE = '" + clsCommon.subDateToString(txtDate.Text.Trim()) + @"' AND CHECK_CODE= '05' ";

            strSQL1 = @"SELECT TRX_TYPE, SERIAL_NO_ORG, R_CI_CODE, LETTER_CONTENT, O_CI_CODE, CHECK_CODE, O_CI_CODE_ORG, R_CI_CODE_ORG, SERIAL_NO, TRX_DATE, TRX_DATE_ORG, FILE_NAME 
                FROM  TBLLETTERMSGX_GTW 
                WHERE TRX_DATE = '" + clsCommon.subDateToString(txtDate.Text.Trim()) + @"' AND CHECK_CODE= '05' ";

            i_strWhereForm = "";

            // Saved filters are written into the header controls first so the values read just
            // after are the saved ones.
            if (this.grvIncomingProcessByDB.Rows.Count > 0)
            {
                if (Session["SerianNo_IncomingProcessByDB"] != null)
                {
                    ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["SerianNo_IncomingProcessByDB"].ToString();
                }
                if (Session["RelationNo_IncomingProcessByDB"] != null)
                {
                    ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInSerial_No_Org")).Text = Session["RelationNo_IncomingProcessByDB"].ToString();
                }
                if (Session["OCICODE_IncomingProcessByDB"] != null)
                {
                    ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["OCICODE_IncomingProcessByDB"].ToString();
                }
            }

            string strSERIAL_NO = "";
            string strSERIAL_NO_ORG = "";
            string strO_CI_CODE = "";

            if (this.grvIncomingProcessByDB.Rows.Count > 0)
            {
                strSERIAL_NO = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
                strSERIAL_NO_ORG = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInSerial_No_Org")).Text;
                strO_CI_CODE = ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;

                // A filter containing an apostrophe is left out rather than matched.
                if (strSERIAL_NO != "" && strSERIAL_NO.IndexOf("'") < 0)
                {
                    i_strWhereForm += " AND SERIAL_NO LIKE '%" + strSERIAL_NO + "%' ";
                }
                if (strSERIAL_NO_ORG != "" && strSERIAL_NO_ORG.IndexOf("'") < 0)
                {
                    i_strWhereForm += " AND SERIAL_NO_ORG LIKE '%" + strSERIAL_NO_ORG + "%' ";
                }
                if (strO_CI_CODE != "" && strO_CI_CODE.IndexOf("'") < 0)
                {
                    i_strWhereForm += " AND O_CI_CODE LIKE '%" + strO_CI_CODE + "%' ";
                }
            }

            DataSet dsData = new DataSet();

            string i_strWhereForm1 = "";
            // "All" joins both tables with UNION ALL using the same conditions on each half; "OIL"
            // and "OIR" read one table each.
            if (this.ddlTypeLetter.SelectedValue == "All")
            {
                i_strWhereForm1 = strSQL + i_strWhereForm + " UNION ALL " + strSQL1 + i_strWhereForm;
            }
            else if (this.ddlTypeLetter.SelectedValue == "OIL")
            {
                i_strWhereForm1 = strSQL + i_strWhereForm;
            }
            else if (this.ddlTypeLetter.SelectedValue == "OIR")
            {
                i_strWhereForm1 = strSQL1 + i_strWhereForm;
            }

            try
            {
                dsData = objDataAccess.ExecuteDataSet(i_strWhereForm1);

            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subLoadIncomingFile", ex.Message);
                return;


            }

            if (dsData == null)
            {
                lblTotalInTrx.Text = " 0";
            }
            else
            {
                // The total counts real rows, taken before the blank placeholder is added.
                this.lblTotalInTrx.Text = " " + dsData.Tables[0].Rows.Count;
            }

            if (dsData.Tables[0].Rows.Count == 0)
            {
                dsData.Tables[0].Rows.Add(dsData.Tables[0].NewRow());
            }

            dsData.Tables[0].Columns.Add("LETTER_TYPE", System.Type.GetType("System.String"));

            // Label rules match subLoadOutTrans_DB: empty O_CI_CODE gives no label, "OIL" and
            // "OIR" compare senders, and "All" reads the kind from the character at index 5 of
            // TRX_TYPE.
            for (int i = 0; i < dsData.Tables[0].Rows.Count; i++)
            {
                if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == "")
                {
                    dsData.Tables[0].Rows[i]["LETTER_TYPE"] = "";
                }
                else if (this.ddlTypeLetter.SelectedValue == "OIL")
                {
                    if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LO");//"Tra soát GD đi";
                    }
                    else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LI"); //"Tra soát GD đến";

                    }
                }
                else if (this.ddlTypeLetter.SelectedValue == "OIR")
                {
                    if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRO"); // "Trả lời tra soát GD đi";

                    }
                    else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                    {
                        dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRI"); //"Trả lời tra soát GD đến";

                    }
                }
                else if (this.ddlTypeLetter.SelectedValue == "All")
                {
                    if (dsData.Tables[0].Rows[i]["TRX_TYPE"].ToString() != "")
                    {
                        if (dsData.Tables[0].Rows[i]["TRX_TYPE"].ToString().Substring(5, 1) == "2")
                        {
                            if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                            {
                                dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRO"); // "Trả lời tra soát GD đi";

                            }
                            else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                            {
                                dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LRI"); //"Trả lời tra soát GD đến";

                            }
                        }
                        else if (dsData.Tables[0].Rows[i]["TRX_TYPE"].ToString().Substring(5, 1) == "1")
                        {
                            if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["O_CI_CODE_ORG"].ToString())
                            {
                                dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LO");//"Tra soát GD đi";
                            }
                            else if (dsData.Tables[0].Rows[i]["O_CI_CODE"].ToString() == dsData.Tables[0].Rows[i]["R_CI_CODE_ORG"].ToString())
                            {
                                dsData.Tables[0].Rows[i]["LETTER_TYPE"] = fcnGetLetterTrxType("LI"); //"Tra soát GD đến";

                            }
                        }
                    }
                }
            }

            // An empty GRID_SIZE gives 10 rows per page; any other value must parse as an integer.
            string strDisPlayLine = clsCommon.fcnGetENVControl("GRID_SIZE");
            if (strDisPlayLine == "")
            {
                this.grvIncomingProcessByDB.PageSize = 10;
            }
            else
            {
                this.grvIncomingProcessByDB.PageSize = Int32.Parse(strDisPlayLine);
            }

            grvIncomingProcessByDB.DataSource = dsData.Tables[0];
            grvIncomingProcessByDB.PageIndex = i_intPageIndex;
            grvIncomingProcessByDB.DataBind();

            // A saved page index replaces the one used for binding; otherwise 0 is stored for
            // later reloads.
            if (Session["intPageIndex_grvIncomingProcessByDB"] != null)
            {
                grvIncomingProcessByDB.PageIndex = Int32.Parse(Session["intPageIndex_grvIncomingProcessByDB"].ToString());
            }
            else
            {
                Session["intPageIndex_grvIncomingProcessByDB"] = 0;
            }

            // Whenever exactly one row is shown, which includes the blank placeholder, the
            // controls in its first cell are hidden.
            if (grvIncomingProcessByDB.Rows.Count == 1)
            {
                for (int i = 0; i < grvIncomingProcessByDB.Rows[0].Cells[0].Controls.Count; i++)
                {
                    grvIncomingProcessByDB.Rows[0].Cells[0].Controls[i].Visible = false;
                }
            }

            // The saved filter texts are written back into the recreated header controls.
            if (grvIncomingProcessByDB.Rows.Count > 0)
            {
                if (Session["SerianNo_IncomingProcessByDB"] != null)
                {
                    ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["SerianNo_IncomingProcessByDB"].ToString();
                }
                if (Session["RelationNo_IncomingProcessByDB"] != null)
                {
                    ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInSerial_No_Org")).Text = Session["RelationNo_IncomingProcessByDB"].ToString();
                }
                if (Session["OCICODE_IncomingProcessByDB"] != null)
                {
                    ((TextBox)this.grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["OCICODE_IncomingProcessByDB"].ToString();
                }
            }
        }

        /// <summary>
        /// Saves the new page index before reloading, because the loader reapplies the session
        /// index after binding.
        /// </summary>
        protected void grvIncomingProcessByDB_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            Session["intPageIndex_grvIncomingProcessByDB"] = e.NewPageIndex;
            this.subLoadInTrans_DB("", e.NewPageIndex);
        }

        /// <summary>
        /// Numbers rows that have an O_CI_CODE across pages and adds key fields and LETTER_CONTENT
        /// as HTML attributes on every data row.
        /// </summary>
        protected void grvIncomingProcessByDB_RowDataBound(object sender, GridViewRowEventArgs e)
        {

            int intPageIndex = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                if (DataBinder.Eval(e.Row.DataItem, "O_CI_CODE").ToString() != "")
                {
                    intPageIndex = e.Row.RowIndex + 1;
                    long intCurPageIndex = grvIncomingProcessByDB.PageSize * grvIncomingProcessByDB.PageIndex + intPageIndex;

                    e.Row.Cells[1].Text = intCurPageIndex.ToString();
                }
                e.Row.Attributes.Add("TRX_DATE", DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString());
                e.Row.Attributes.Add("SERIAL_NO", DataBinder.Eval(e.Row.DataItem, "SERIAL_NO").ToString());
                e.Row.Attributes.Add("SERIAL_NO_ORG", DataBinder.Eval(e.Row.DataItem, "SERIAL_NO_ORG").ToString());
                e.Row.Attributes.Add("O_CI_CODE", DataBinder.Eval(e.Row.DataItem, "O_CI_CODE").ToString());
                e.Row.Attributes.Add("TRX_TYPE", DataBinder.Eval(e.Row.DataItem, "TRX_TYPE").ToString());
                e.Row.Attributes.Add("LETTER_CONTENT", DataBinder.Eval(e.Row.DataItem, "LETTER_CONTENT").ToString());
            }
        }

        /// <summary>
        /// Opens one incoming letter by filling the four lists with the selected row's keys and
        /// redirecting to frmLetter_View.aspx.
        /// </summary>
        protected void grvIncomingProcessByDB_SelectedIndexChanged(object sender, EventArgs e)
        {

            _ArrayListTRX_DATE = new System.Collections.ArrayList();
            _ArrayListO_CI_CODE = new System.Collections.ArrayList();
            _ArrayListSERIAL_NO = new System.Collections.ArrayList();
            _ArrayListTRX_TYPE = new System.Collections.ArrayList();

            _ArrayListTRX_DATE.Add(this.grvIncomingProcessByDB.SelectedDataKey["TRX_DATE"].ToString());
            _ArrayListO_CI_CODE.Add(this.grvIncomingProcessByDB.SelectedDataKey["O_CI_CODE"].ToString());
            _ArrayListSERIAL_NO.Add(this.grvIncomingProcessByDB.SelectedDataKey["SERIAL_NO"].ToString());
            _ArrayListTRX_TYPE.Add(this.grvIncomingProcessByDB.SelectedDataKey["TRX_TYPE"].ToString());
            Session["arlTRX_TYPE"] = _ArrayListTRX_TYPE;
            Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
            Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
            Session["arlSERIAL_NO"] = _ArrayListSERIAL_NO;

            Response.Redirect("frmLetter_View.aspx", false);
        }
        #endregion

        #endregion

        #region "METHOD"

        /// <summary>
        /// Lets a FILE_TYPE list through only when it is exactly one of six known strings,
        /// otherwise returns the caller's default. For example "'16'" comes back unchanged, while
        /// "'16','17'" or an empty hidden field yields the default, so only these fixed lists are
        /// pasted into SQL.
        /// </summary>
        private string fcnCheckFileType(string i_strFileType, string i_strDefault)
        {
            switch (i_strFileType)
            {
                case "'16','18'":
                case "'16'":
                case "'18'":
                case "'17','19'":
                case "'17'":
                case "'19'":
                    return i_strFileType;
                default:
                    return i_strDefault;
            }
        }

        /// <summary>
        /// Reads the status entries of one type and one exact code, ordered by Desc_VN. On failure
        /// it shows FLmsg5, logs and rethrows, so callers do not see a null result from this
        /// overload.
        /// </summary>
        private DataSet subGetParams(string i_strStatus_Type, string i_strStatus_Code)
        {
            clsDataAccess objDataAccess = new clsDataAccess();

            DataSet dsData = new DataSet();

            string strSQL = " SELECT Status_type, Status_code, Desc_VN, Desc_EN " +
                " FROM Status_list WHERE Status_type='" + i_strStatus_Type + "' AND Status_code ='" + i_strStatus_Code + "' ORDER BY Desc_VN ";

            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);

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

                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subGetParams", ex.Message);

                throw ex;
            }

            return dsData;
        }

        /// <summary>
        /// Reads status entries of one type, either for one exact code when i_strIN is blank or for
        /// a quoted IN list such as "'00','01'". It has no ORDER BY, so row order is left to the
        /// database; on failure it shows FLmsg5, logs and rethrows.
        /// </summary>
        private DataSet subGetParams(string i_strStatus_Type, string i_strStatus_Code, string i_strIN)
        {
            clsDataAccess objDataAccess = new clsDataAccess();

            DataSet dsData = new DataSet();
            string strSQL = "";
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
                dsData = objDataAccess.ExecuteDataSet(strSQL);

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

                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subGetParams", ex.Message);

                throw ex;
            }

            return dsData;
        }

        /// <summary>
        /// Reads all status entries of one type ordered by Desc_VN. Unlike the other overloads it
        /// shows MORG162, logs and returns null on failure, so callers check for null before using
        /// Tables[0].
        /// </summary>
        private DataSet subGetParams(string i_strStatus_Type)
        {
            clsDataAccess objDataAccess = new clsDataAccess();

            DataSet dsData = new DataSet();

            string strSQL = " SELECT Status_type, Status_code, Desc_VN, Desc_EN " + " FROM Status_list WHERE Status_type='" + i_strStatus_Type + "' ORDER BY Desc_VN ";

            try
            {
                dsData = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MORG162: " + clsCommon.fcnGetMessage("MORG162"), MessageBoxType.Error);
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmLetterGWMonitoring.subGetParams", ex.Message);


                return null;
            }

            return dsData;
        }

        /// <summary>
        /// Binds the status type "01" list to a dropdown with Status_code as value and the
        /// session-language description as text, then inserts "All" at index 0 and selects it.
        /// Because the list is ordered by Desc_VN, dropdown index n matches row n-1 of
        /// subGetParams("01"), which Page_Load relies on. A failed lookup leaves the dropdown bound
        /// to nothing.
        /// </summary>
        private void subLoadFileStatus(DropDownList i_ddlDDL)
        {
            DataSet dsData = new DataSet();
            dsData = subGetParams("01");

            i_ddlDDL.DataSource = null;

            if (dsData == null)
            {
                i_ddlDDL.DataSource = null;
                i_ddlDDL.DataBind();
                return;
            }

            i_ddlDDL.DataSource = dsData.Tables[0];
            i_ddlDDL.DataValueField = "Status_code";

            if (Session["gstrLanguage"].ToString() == "vi-VN")
            {
                i_ddlDDL.DataTextField = "Desc_VN";
            }
            if (Session["gstrLanguage"].ToString() == "en-US")
            {
                i_ddlDDL.DataTextField = "Desc_EN";
            }
            i_ddlDDL.DataBind();

            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "vi-VN")
            {
                i_ddlDDL.Items.Insert(0, new ListItem("Tất cả", "All"));
            }
            if (Session["gstrLanguage"] != null && Session["gstrLanguage"].ToString() == "en-US")
            {
                i_ddlDDL.Items.Insert(0, new ListItem("All", "All"));
            }

            i_ddlDDL.SelectedIndex = 0;
        }
        #endregion
        #region "Localization and Exception Class"
        /// <summary>
        /// Sets the thread culture and UI culture from Session["gstrLanguage"] before controls are
        /// built, so culture-aware formatting and resources follow the user's language; without a
        /// session value the default culture stays. A name that is not a valid culture makes the
        /// CultureInfo constructor throw, and the exception is rethrown.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string culture = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(culture);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw (ex);
            }
        }
        #endregion
    }
}
