/*
 * Shows the error details for one processed file in a paged grid, joining FileErrorDetail to
 * TBLLISTRESPONSECODE to get response-code descriptions. The file name, transaction date and
 * processing time used as filters are read from the session keys strFILE_NAME_EL, strTRX_DATE_EL
 * and ProcessingTime_EL. The calling page sets these, together with intErrorPageParent, which
 * chooses where the menu goes back to. The grid is loaded on the first request and again on every
 * page change. Row binding reformats the dates, numbers rows across pages and builds the error
 * text in the session language.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using CIGATEWAY;
using CITAD.Web.Modules.CIGATEWAY_Monitoring.control;
using CITAD.Common;

namespace CITAD.Web.Modules.CIGATEWAY_Monitoring
{
    public partial class frmErrorList : System.Web.UI.Page
    {
        /// <summary>
        /// Binds only on the first request; later pages come through the paging handler. A missing
        /// session value becomes an empty string, and that then matches only rows whose column is
        /// empty.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                string strFile_Name = "";
                if (Session["strFILE_NAME_EL"] != null)
                {
                    strFile_Name = Session["strFILE_NAME_EL"].ToString();
                }

                string strTRX_DATE = "";
                if (Session["strTRX_DATE_EL"] != null)
                {
                    strTRX_DATE = Session["strTRX_DATE_EL"].ToString();
                }

                subLoadGrid(strFile_Name, strTRX_DATE, 0);
            }
            
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // Clears the stored error list and processing-time filter before leaving, so the next
            // visit does not pick them up.
            Session.Remove("errorList");
            Session.Remove("ProcessingTime_EL");       
            // Throws if intErrorPageParent is missing or not numeric. Redirect with false does not
            // end the request, so the third check below still runs whatever the first two found.
            if (Int32.Parse(Session["intErrorPageParent"].ToString()) == (int)clsConstants.PARENTERROR.WEBFRMCIGATEWAYPROC)
            {
                Response.Redirect("frmCIGateWayProc.aspx", false);
            }
            else if (Int32.Parse(Session["intErrorPageParent"].ToString()) == (int)clsConstants.PARENTERROR.WEBFRMLETTERGWMONITORING)
            {
                Response.Redirect("frmLetterGWMonitoring.aspx", false);
            }
            
            if (Int32.Parse(Session["intErrorPageParent"].ToString()) == (int)clsConstants.PARENTERROR.WEBFRMCIGATEWAYPROCERROR)
            {
                Response.Redirect("frmCIGateWayProcError.aspx", false);
            }
            
            
        }

        protected void dgvErrorList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            string strFile_Name = "";
            if (Session["strFILE_NAME_EL"] != null)
            {
                strFile_Name = Session["strFILE_NAME_EL"].ToString();
            }

            string strTRX_DATE = "";
            if (Session["strTRX_DATE_EL"] != null)
            {
                strTRX_DATE = Session["strTRX_DATE_EL"].ToString();
            }
            // Reads the same session filters again and rebinds at the requested page.
            subLoadGrid(strFile_Name, strTRX_DATE,e.NewPageIndex);
        }

        protected void dgvErrorList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int iRowIndex = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                if (DataBinder.Eval(e.Row.DataItem, "trx_date").ToString() != "")
                {
                    // trx_date is held as yyyyMMdd text and is shown as dd/MM/yyyy in cell 2.
                    string trx_date = StringToDate(DataBinder.Eval(e.Row.DataItem, "trx_date").ToString());
                    e.Row.Cells[2].Text = trx_date;
                }

                if (DataBinder.Eval(e.Row.DataItem, "ProcessingTime").ToString() != "")
                {
                    DateTime dttProcessingTime = global::CITAD.Common.clsCommon.fcnDateExact(DataBinder.Eval(e.Row.DataItem, "ProcessingTime").ToString());
                    e.Row.Cells[3].Text = dttProcessingTime.ToString("dd/MM/yyyy HH:mm:ss");
                }
                long lngCount;
                if (DataBinder.Eval(e.Row.DataItem, "File_Name").ToString() != "")
                {
                    iRowIndex = e.Row.RowIndex + 1;
                    // Numbers rows across pages: page index 2, page size 10 and the third row
                    // (RowIndex 2) give 2*10+3 = 23. The blank placeholder row has no File_Name,
                    // so it gets no number.
                    lngCount = dgvErrorList.PageIndex * dgvErrorList.PageSize + iRowIndex;
                    e.Row.Cells[0].Text = lngCount.ToString();
                }

                // Throws if gstrLanguage is absent. Languages other than vi-VN and en-US leave
                // cell 4 as it was bound. A code with no matching description shows as "code: ".
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                

                    e.Row.Cells[4].Text = DataBinder.Eval(e.Row.DataItem, "ErrorMsg").ToString() + ": " +
                        DataBinder.Eval(e.Row.DataItem, "DESCRIPTION_V").ToString();

                          
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    e.Row.Cells[4].Text = DataBinder.Eval(e.Row.DataItem, "ErrorMsg").ToString() + ": " +
                        DataBinder.Eval(e.Row.DataItem, "DESCRIPTION_E").ToString();

                    
                }

            }

        }

        private void subLoadGrid(string i_strFILE_NAME, string i_strTRX_DATE, int i_intPageIndex)
        {
            string strProcessingTime_EL = "";
            if (Session["ProcessingTime_EL"] != null)
            {
                strProcessingTime_EL = Session["ProcessingTime_EL"].ToString();
            }

            string strSQL = "";
            strSQL = " SELECT " +
                        " trx_date, File_Name , MsgContent, ErrorMsg, CreatedOn, " +
                        " DESCRIPTION_E, DESCRIPTION_V, ProcessingTime " +
                        " FROM " +
                        " FileErrorDetail " +
                        "  LEFT OUTER JOIN " +
                            " TBLLISTRESPONSECODE " +
                            " ON " +
                        " FileErrorDetail.ErrorMsg = TBLLISTRESPONSECODE.RESPONSE_CODE " +
                        " WHERE FileErrorDetail.File_Name ='" + (i_strFILE_NAME ?? "").Replace("'", "''") + "' " +
                        " AND FileErrorDetail.trx_date = '" + (i_strTRX_DATE ?? "").Replace("'", "''") + "' " +
                        " AND FileErrorDetail.ProcessingTime = '" + strProcessingTime_EL.Replace("'", "''") + "' " ;
            clsDataAccess objDataAccess = new clsDataAccess();
            DataSet dsErrorList = new DataSet();
            try
            {
                dsErrorList = objDataAccess.ExecuteDataSet(strSQL);
            }
            catch (Exception ex)
            {
                // Shows a message in the session language, logs under this method's name and
                // rethrows, so the request still fails.
                if (Session["gstrLanguage"].ToString() == "vi-VN")
                {
                    MessageBox1.Show("Có lỗi xảy ra trong quá trình xử lý dữ liệu");
                }
                else if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    MessageBox1.Show("Errors occured in data processing");
                }
                clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmErrorList.subLoadGrid", ex.Message);
                throw ex;
            }
            // An empty result gets one blank row, so the grid renders a row instead of nothing.
            // Row binding then skips the fields that are empty. Tables[0] is assumed to exist.
            if (dsErrorList != null && dsErrorList.Tables[0].Rows.Count == 0)
            {
                dsErrorList.Tables[0].Rows.Add(dsErrorList.Tables[0].NewRow());                
            }

            // After the step above this holds whenever the data set is not null.
            if (dsErrorList != null && dsErrorList.Tables[0].Rows.Count > 0)
			{
				dgvErrorList.DataSource = dsErrorList;
                dgvErrorList.PageIndex = i_intPageIndex;
				dgvErrorList.DataBind();
			}
        }

        /// <summary>
        /// Turns dd/MM/yyyy into yyyyMMdd by taking day from positions 0-1, month from 3-4 and year
        /// from 6-9. The empty check comes before Trim, so an all-space string gets past it and
        /// then throws, as does any input shorter than 10 characters.
        /// </summary>
        private string DateToString(string _InputStringDate)
        {
            if (_InputStringDate.Length == 0)
            {
                return "";
            }
            _InputStringDate = _InputStringDate.Trim();

            string sDateString, sDay, sMonth, sYear;
            sDay = _InputStringDate.Substring(0, 2);
            sMonth = _InputStringDate.Substring(3, 2);
            sYear = _InputStringDate.Substring(6, 4);

            sDateString = sYear + sMonth + sDay;

            return sDateString;

        }

        /// <summary>
        /// Reverse of the method above: takes yyyy from 0-3, MM from 4-5 and dd from 6-7, and joins
        /// them as dd/MM/yyyy. Input needs at least 8 characters after trimming.
        /// </summary>
        private string StringToDate(string _InputStringDate)
        {
            if (_InputStringDate.Length == 0)
            {
                return "";
            }
            _InputStringDate = _InputStringDate.Trim();

            string sDateString, sDay, sMonth, sYear;

            sYear = _InputStringDate.Substring(0, 4);
            sMonth = _InputStringDate.Substring(4, 2);
            sDay = _InputStringDate.Substring(6, 2);

            sDateString = sDay + "/" + sMonth + "/" + sYear;

            return sDateString;

        }
        #region " InitializeCulture "
        protected override void InitializeCulture()
        {
            try
            {
                // Without a session language the thread keeps its default culture. An unknown
                // culture name throws and is rethrown.
                if (Session["gstrLanguage"] != null)
                {
                    string strLanguage = (String)Session["gstrLanguage"];

                    System.Globalization.CultureInfo culture = new System.Globalization.CultureInfo(strLanguage);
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
        #endregion

    }
}
