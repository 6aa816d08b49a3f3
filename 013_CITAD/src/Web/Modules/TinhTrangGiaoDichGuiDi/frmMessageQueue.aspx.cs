/*
 * Lists queued outgoing messages joined to the transaction table chosen in cboTrx_Type. The list
 * is filtered by serial number, an optional transaction date and, for most tables, this bank's CI
 * ID. The date box holds dd/MM/yyyy text, which fcnConvertDate turns into yyyyMMdd for the SQL;
 * the RowDataBound handler turns the stored strings back into readable dates. The first load, the
 * query menu and paging all call subUpLoadList, which re-runs the query and rebinds the whole
 * result to the grid at the requested page.
 */
using System;
using System.Data;
using System.Globalization;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using CITAD.Common;
using CITAD.Data;

namespace CITAD.Web.Modules.TinhTrangGiaoDichGuiDi
{
    public partial class frmMessageQueue : System.Web.UI.Page
    {
        /// <summary>
        /// Counts the data rows bound in this request. It starts at 0 because each request uses a
        /// new page object, and it is added to PageIndex * PageSize to number the rows.
        /// </summary>
        private int m_intGridIndex;

        private clsDAL v_objDAL = new clsDAL();

        /// <summary>
        /// The table name comes from the dropdown value and is inserted directly into the SQL. The
        /// serial number is matched as a substring, with single quotes doubled. The date filter
        /// applies only to an exact eight-character value, so the "" that fcnConvertDate returns
        /// turns it off.
        /// </summary>
        private void subUpLoadList(string v_tblTableName, string v_strSerial_No, string v_strTrxDate, int iPageNumber)
        {
            string strSQL = "";

            strSQL = "SELECT B.MSG_KEY, B.MSG_KEY AS ID, B.SERIAL_NO, B.TRX_DATE, B.SQ, B.SD_TIME, B.TRX_TYPE, B.R_CI_ID, B.RESPONSE_CODE ";
            strSQL = strSQL + " FROM " + v_tblTableName + " A";
            strSQL += " INNER JOIN TBLMESSAGE_QUEUE B ON A.MSG_KEY =  B.MSG_KEY";
            // "1=1" lets every optional filter below start with AND.
            strSQL += " WHERE 1=1 ";

            if (v_strSerial_No != "")
            {
                strSQL = strSQL + " AND B.SERIAL_NO like '%" + v_strSerial_No.Replace("'", "''") + "%' ";
            }

            if (v_strTrxDate.Length == 8)
            {
                strSQL = strSQL + " AND b.TRX_DATE = '" + v_strTrxDate.Replace("'", "''") + "' ";
            }

            // TBLCANCEL_TRX and TBLINQ_TRX are not limited by O_CI_ID. Every other table is
            // limited to Application["gstrCI_ID"].
            if (v_tblTableName != "TBLCANCEL_TRX" & v_tblTableName != "TBLINQ_TRX")
            {
                strSQL = strSQL + " AND A.O_CI_ID = " + Application["gstrCI_ID"].ToString();
            }

            DataSet dsList = v_objDAL.fcnExecQuery(strSQL);

            grvDanhSachGD.DataSource = dsList.Tables[0];

            // Reads the GRID_SIZE setting. An empty value uses 10 rows per page, and a non-numeric
            // value makes int.Parse throw.
            string strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");

            if (strGridSize == "")
            {
                grvDanhSachGD.PageSize = 10;
            }
            else
            {
                grvDanhSachGD.PageSize = int.Parse(strGridSize);
            }

            grvDanhSachGD.PageIndex = iPageNumber;
            grvDanhSachGD.DataBind();

            // Shows the total row count across all pages. For example, 23 rows with a page size of
            // 10 shows 23 while the grid displays up to 10.
            if (dsList.Tables[0].Rows.Count > 0)
            {
                lblCount.Visible = true;
                lblTongSo.Visible = true;
                lblCount.Text = dsList.Tables[0].Rows.Count.ToString();
            }
            else
            {
                lblCount.Visible = false;
                lblTongSo.Visible = false;
            }
        }

        /// <summary>
        /// Rearranges dd/MM/yyyy into yyyyMMdd by character position. Only the length is checked
        /// here, so fcnCheckTrxDate must validate the format first. Any length other than 10 gives
        /// "".
        /// </summary>
        private string fcnConvertDate(string i_strDate)
        {
            if (i_strDate.Length == 10)
            {
                return i_strDate.Substring(6, 4) + i_strDate.Substring(3, 2) + i_strDate.Substring(0, 2);
            }

            return "";
        }

        private bool fcnCheckTrxDate()
        {
            DateTime dtTrxDate;

            // Empty text passes and simply drops the date filter. Otherwise the text must parse
            // exactly as dd/MM/yyyy.
            if (txtTrx_Date.Text.Trim() != "" && !DateTime.TryParseExact(txtTrx_Date.Text.Trim(), "dd/MM/yyyy", null, DateTimeStyles.None, out dtTrxDate))
            {
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Error);
                return false;
            }

            return true;
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ScriptManager1;

            if (!IsPostBack)
            {
                cboTrx_Type.SelectedIndex = 0;
                chkTRX_Date.Checked = true;
                txtTrx_Date.Enabled = true;
                // The checkbox is set true just above, so the first load always filters on the
                // application's current date.
                txtTrx_Date.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");

                string strTrxDate = "";

                if (chkTRX_Date.Checked)
                {
                    strTrxDate = fcnConvertDate(txtTrx_Date.Text.Trim());
                }

                subUpLoadList(cboTrx_Type.SelectedItem.Value.ToString(), txtSerial_No.Text.Trim(), strTrxDate, 0);

                txtSerial_No.Focus();
            }
        }

        /// <summary>
        /// If the date text is invalid, the message is shown and the page does not change. The
        /// filters are read from the controls as they are now, even if they were edited without
        /// running a new query.
        /// </summary>
        protected void grvDanhSachGD_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            if (!fcnCheckTrxDate())
            {
                return;
            }

            string strTrxDate = fcnConvertDate(txtTrx_Date.Text.Trim());

            subUpLoadList(cboTrx_Type.SelectedItem.Value.ToString(), txtSerial_No.Text.Trim(), strTrxDate, e.NewPageIndex);
        }

        protected void grvDanhSachGD_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType != DataControlRowType.DataRow)
            {
                return;
            }

            // For example, the third row on page index 1 with a page size of 10 is numbered 1 * 10
            // + 3 = 13.
            m_intGridIndex = m_intGridIndex + 1;
            e.Row.Cells[0].Text = (grvDanhSachGD.PageIndex * grvDanhSachGD.PageSize + m_intGridIndex).ToString();

            object objTrxDate = DataBinder.Eval(e.Row.DataItem, "TRX_DATE");
            if (objTrxDate != null && objTrxDate.ToString() != "")
            {
                string strDate = objTrxDate.ToString();
                // Cells are addressed by fixed position. TRX_DATE is expected as yyyyMMdd and
                // shown as dd/MM/yyyy, and shorter strings make Substring throw.
                e.Row.Cells[3].Text = strDate.Substring(6, 2) + "/" + strDate.Substring(4, 2) + "/" + strDate.Substring(0, 4);
            }

            object objSQ = DataBinder.Eval(e.Row.DataItem, "SQ");
            if (objSQ != null && objSQ.ToString() != "")
            {
                string strSQ = objSQ.ToString();
                // SQ and SD_TIME below need at least 14 characters (yyyyMMddHHmmss) and are shown
                // as dd/MM/yyyy HH:mm:ss.
                e.Row.Cells[4].Text = strSQ.Substring(6, 2) + "/" + strSQ.Substring(4, 2) + "/" + strSQ.Substring(0, 4) + " "
                    + strSQ.Substring(8, 2) + ":" + strSQ.Substring(10, 2) + ":" + strSQ.Substring(12, 2);
            }

            object objSDTime = DataBinder.Eval(e.Row.DataItem, "SD_TIME");
            if (objSDTime != null && objSDTime.ToString() != "")
            {
                string strSDTime = objSDTime.ToString();
                e.Row.Cells[5].Text = strSDTime.Substring(6, 2) + "/" + strSDTime.Substring(4, 2) + "/" + strSDTime.Substring(0, 4) + " "
                    + strSDTime.Substring(8, 2) + ":" + strSDTime.Substring(10, 2) + ":" + strSDTime.Substring(12, 2);
            }

            object objTrxType = DataBinder.Eval(e.Row.DataItem, "TRX_TYPE");
            if (objTrxType != null && objTrxType.ToString() != "")
            {
                // The transaction type, receiving CI ID and response code are replaced by the
                // names that the clsCommon lookups return.
                e.Row.Cells[6].Text = clsCommon.fcnGetServiceNameByID(objTrxType.ToString());
            }

            object objRCIID = DataBinder.Eval(e.Row.DataItem, "R_CI_ID");
            if (objRCIID != null && objRCIID.ToString() != "")
            {
                e.Row.Cells[7].Text = clsCommon.fcnGetCICode_ByCI_ID(objRCIID.ToString());
            }

            object objResponseCode = DataBinder.Eval(e.Row.DataItem, "RESPONSE_CODE");
            if (objResponseCode != null && objResponseCode.ToString() != "")
            {
                e.Row.Cells[8].Text = clsCommon.fcnGetReponseDescription(objResponseCode.ToString());
            }

            e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
            e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            // The ID column is MSG_KEY through the "AS ID" alias in subUpLoadList's SELECT.
            e.Row.Attributes.Add("ID", DataBinder.Eval(e.Row.DataItem, "ID").ToString());
        }

        protected override void InitializeCulture()
        {
            // en-US is the default when the session has no language.
            string strLang = "en-US";

            if (Session["gstrLanguage"] != null)
            {
                strLang = (string)Session["gstrLanguage"];
            }

            // en-US is applied through the page's Culture and UICulture properties; other
            // languages are applied to the thread directly.
            if (strLang == "en-US")
            {
                Culture = strLang;
                UICulture = strLang;
            }
            else
            {
                CultureInfo ci = new CultureInfo(strLang);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }

            base.InitializeCulture();
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value)
            {
                case "mnuClose":
                    Response.Redirect("~/Default.aspx");
                    break;
                case "mnuQuery":
                    // An invalid date empties the grid and returns focus to the date box, and
                    // lblCount keeps its earlier text.
                    if (!fcnCheckTrxDate())
                    {
                        txtTrx_Date.Focus();
                        grvDanhSachGD.DataSource = null;
                        grvDanhSachGD.DataBind();
                        return;
                    }

                    string strTrxDate = fcnConvertDate(txtTrx_Date.Text.Trim());

                    // A new query always starts at page 0.
                    subUpLoadList(cboTrx_Type.SelectedItem.Value.ToString(), txtSerial_No.Text.Trim(), strTrxDate, 0);
                    break;
            }
        }

        protected void chkTRX_Date_CheckedChanged(object sender, EventArgs e)
        {
            fcnSetCheckBoxTRX_Date();
        }

        /// <summary>
        /// Checking the box restores the application date and enables the calendar and the input
        /// mask. Unchecking clears the text, so the converted date is "" and no date filter
        /// applies. The list is not re-queried until the next query or page change.
        /// </summary>
        private void fcnSetCheckBoxTRX_Date()
        {
            if (chkTRX_Date.Checked)
            {
                txtTrx_Date.Enabled = true;
                CalendarExtender1.Enabled = true;
                mee.Enabled = true;
                txtTrx_Date.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");
                txtTrx_Date.Focus();
            }
            else
            {
                txtTrx_Date.Text = "";
                txtTrx_Date.Enabled = false;
                CalendarExtender1.Enabled = false;
                mee.Enabled = false;
            }
        }
    }
}
