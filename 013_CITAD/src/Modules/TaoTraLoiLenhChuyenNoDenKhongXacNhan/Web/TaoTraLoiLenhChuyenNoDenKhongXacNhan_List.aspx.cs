/*
 * Lists original transaction messages received by this CI on the current CI date, each joined with
 * its service, its sending CI and, when present, its matching TBLPRE_AUTH_DEBITX record. The user
 * can open chosen rows in frmPAD_Create.aspx. Page_Load creates the CITADSession for C_ARR_MSG_KEY
 * on every request and, on the first one, sets the page size, binds the client script, fills the
 * status list and runs subQuery. Inquiry and paging rerun subQuery, while Open and row selection
 * clear that session object, add the chosen MSG_KEY values and redirect. Exceptions from the
 * helpers are rethrown and shown by the handlers as MSG001.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using CITAD.Common;
using CITAD.Controls;
using CITAD.Data;

namespace CITAD.Modules.TaoTraLoiLenhChuyenNoDenKhongXacNhan.Web
{
    public class TaoTraLoiLenhChuyenNoDenKhongXacNhan : System.Web.UI.Page
    {
        // khai báo sử dụng session object
        private CITADSession objCITADSession;
        private const string C_ARR_MSG_KEY = "arrID_TAOTRALOILENHCHUYENNODENKHONGXACNHAN";
        private const string C_DETAIL_FORM = "frmPAD_Create.aspx";

        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected Menu Menu1;
        protected Label Label4;
        protected Label Label1;
        protected TextBox txtSerial_No;
        protected Label Label2;
        protected TextBox txtBankB;
        protected Label Label3;
        protected DropDownList cboTrxStatus;
        protected Label lblTongSo;
        protected Label lblCount;
        protected GridView grvTrxList;
        protected MessageBox MessageBox1;

        /// <summary>
        /// Counts data rows bound in this request so grvTrxList_RowDataBound can number them across
        /// pages.
        /// </summary>
        private int m_intIndex;

        /// <summary>
        /// Fills the status filter; each value is a case of the switch in subQuery, except "15",
        /// which has no case and so adds no status condition. "7" is preselected.
        /// </summary>
        private void fcnLoadCboTrxStatus()
        {
            try
            {
                cboTrxStatus.Items.Clear();
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG11"), "8"));// T? ch?i I
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG12"), "7"));// Ph?c h?i
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG2"), "10"));
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG4"), "11"));
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG5"), "12"));// T? ch?i II
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG14"), "9"));// T? ch?i v?nh vi?n
                cboTrxStatus.Items.Add(new ListItem(clsCommon.fcnGetMessage("STMSG15"), "15"));

                // defaut value
                cboTrxStatus.SelectedValue = "7";
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        private void fcnInitClientEvent()
        {
            txtBankB.Attributes.Add("onkeydown", "javascript:fcnShowCIList('" + txtBankB.ClientID + "');");
        }

        /// <summary>
        /// Builds and runs the list query for the given page, binds grvTrxList, and then updates
        /// the count labels and the Open menu item.
        /// </summary>
        private void subQuery(int i_intPageIndex)
        {
            string l_strSQL = "";
            try
            {
                clsDAL objCls = new clsDAL();
                // Oracle uses SUBSTR; every other database type uses SUBSTRING.
                string l_srtSubStr = objCls.DataBaseType == eDataBaseType.ORACLE ? "SUBSTR" : "SUBSTRING";

                l_strSQL += " SELECT X.MSG_KEY AS AUTH_KEY, O.MSG_KEY, O.RELATION_NO, O.SERIAL_NO, O.AMOUNT, O.PROCESS, ";
                l_strSQL += "   tblserv.NAME_E, tblserv.NAME_V, tblci.CI_CODE ";
                l_strSQL += " FROM TBLTRANSACTIONMSG_ORG O ";
                l_strSQL += " INNER JOIN TBLSERVICE_LIST tblserv ON O.TRX_TYPE = tblserv.TRX_TYPE ";
                l_strSQL += " INNER JOIN TBLCI_LIST tblci ON O.O_CI_ID = tblci.CI_ID ";
                // The LEFT JOIN keeps original messages that have no TBLPRE_AUTH_DEBITX record.
                // For those rows, AUTH_KEY and every X column are null, so the X.PROCESS filters
                // below drop them while the O.PROCESS filters keep them.
                l_strSQL += " LEFT JOIN TBLPRE_AUTH_DEBITX X ON O.TRX_DATE = X.TRX_DATE_ORG ";
                l_strSQL += "   AND O.SERIAL_NO = X.SERIAL_NO_ORG ";
                l_strSQL += "   AND O.O_CI_ID = X.O_CI_ID_ORG ";
                l_strSQL += " WHERE ";

                // Rows are always limited to the current CI date, to messages received by this CI
                // (R_CI_ID), and to AUTHORIZED values 1, 2 or 3; the date is not a user filter on
                // this page.
                l_strSQL += "     O.TRX_DATE = '" + Application["gstrCI_Date"] + "' ";
                l_strSQL += " AND O.R_CI_ID = " + Application["gstrCI_ID"].ToString();
                l_strSQL += "     AND O.AUTHORIZED IN ('1','2','3') ";

                switch (cboTrxStatus.SelectedValue)
                {
                    case "7":    // Chua xac nhan / ph?c h?i
                    case "8":   // B? t? ch?i I
                        // For "7" and "8", the selected value itself is compared with the
                        // original's PROCESS; the other cases test the PROCESS of the matching X
                        // record instead.
                        l_strSQL += " AND O.PROCESS = " + cboTrxStatus.SelectedValue + " ";
                        break;
                    case "10":  // Da xac nhan
                        l_strSQL += " AND X.PROCESS = 3 ";
                        break;
                    case "11":  // thanh cong
                        l_strSQL += " AND X.PROCESS = 5 ";
                        break;
                    case "12":   // T? ch?i II
                        l_strSQL += " AND X.PROCESS = 6 ";
                        break;
                    case "9":  // T? ch?i v?nh vi?n:
                            l_strSQL += " AND X.PROCESS = 9 ";
                        break;
                }

                if (this.txtSerial_No.Text.Trim() != "")
                {
                    // The serial number may match anywhere in the value; single quotes are doubled
                    // so the text stays within the SQL literal.
                    l_strSQL += " AND O.SERIAL_NO LIKE '%" + this.txtSerial_No.Text.Trim().Replace("'", "''") + "%' ";
                }

                if (this.txtBankB.Text.Trim().Length > 0)
                {
                    l_strSQL += " AND tblci.CI_CODE = '" + this.txtBankB.Text.Trim().Replace("'", "''") + "' ";
                }

                // Service codes allowed on this screen are turned into transaction types, and the
                // first two characters of MSG_KEY must be one of them. A list A,B becomes IN
                // ('A','B') after the Replace and the surrounding quotes.
                string l_strServCodeAccess = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), (int)eScreenID.TaoTraLoiLenhChuyenNoKhongXacNhan);
                string l_strTRXTypeAccess = clsCommon.fcnGetAccessTRX_TYPE(l_strServCodeAccess, Session["gstrLoginID"].ToString());
                l_strTRXTypeAccess = l_strTRXTypeAccess.Replace(",", "','");
                l_strSQL += " AND (" + l_srtSubStr + "(O.MSG_KEY ,1,2) IN ('" + l_strTRXTypeAccess + "'))";
                DataSet ds = objCls.fcnExecQuery(l_strSQL);

                this.grvTrxList.DataSource = ds;
                this.grvTrxList.PageIndex = i_intPageIndex;
                this.grvTrxList.DataBind();

                // Both labels are shown and then hidden again when the query returns no rows.
                lblCount.Visible = true;
                lblTongSo.Visible = true;
                this.lblCount.Text = ds.Tables[0].Rows.Count.ToString();
                if ("0".Equals(this.lblCount.Text))
                {
                    lblCount.Visible = false;
                    lblTongSo.Visible = false;
                }
                // Set focus
                ((ScriptManager)this.ScriptManager1).SetFocus(txtSerial_No);
                // Runs after binding because subUpdateUI reads the grid's row count.
                subUpdateUI();
            }
            catch (Exception ex)
            {
             throw ex;
            }
        }

        /// <summary>
        /// Enables menu item 1 only when the bound grid has rows on the current page.
        /// </summary>
        private void subUpdateUI()
        {
            if (grvTrxList.Rows.Count > 0)
                Menu1.Items[1].Enabled = true;
            else
                Menu1.Items[1].Enabled = false;
        }

        #region event handlers

        /// <summary>
        /// The session object is built on every request because the menu and grid handlers use it
        /// on postbacks; any failure here shows MSG001.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                objCITADSession = new CITADSession(C_ARR_MSG_KEY);

                if (!Page.IsPostBack)
                {
                    this.grvTrxList.PageSize = clsCommon.fcnGetGRID_SIZE();

                    fcnInitClientEvent();

                    fcnLoadCboTrxStatus();
                    subQuery(0);
                }
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Redirects to the default page unless this screen's ID is a whole entry of the
        /// comma-wrapped menu access list; any exception during the check also redirects.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intScreenID = (int)eScreenID.TaoTraLoiLenhChuyenNoKhongXacNhan;
                String strList = ",";
                String strGroupAccess = clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]);
                strList = strList + strGroupAccess + ",";

                if (!strList.Contains("," + intScreenID + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception ex)
            {
                Response.Redirect("~/Default.aspx");
            }
        }

        // # TH09 - Tao Tra Loi Lenh Chuyen No khong Xac Nhan - START
        protected void grvTrxList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            try
            {
                // subQuery sets PageIndex before binding, so the grid shows the new page.
                subQuery(e.NewPageIndex);
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// mnuIquiry reruns the query from page 0. mnuOpen replaces the stored keys with those of
        /// ticked rows on the visible page and redirects only if at least one is ticked, otherwise
        /// it shows MORG114. mnuClose disposes the session object and redirects two folders up.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            try
            {
                // kiem tra thao tac tuong ung voi nut duoc chon
                switch (e.Item.Value.ToString())
                {
                    case "mnuIquiry":
                        subQuery(0);
                        break;
                    case "mnuOpen":

                        // clear danh sach cac item duoc check truoc do
                        objCITADSession.Clear();

                        foreach (GridViewRow gdvrItem in grvTrxList.Rows)
                        {
                            HtmlInputCheckBox chkSelect = (HtmlInputCheckBox)gdvrItem.FindControl("chkOne");
                            // RowIndex is the row's position on the page, which is also its index
                            // into DataKeys.
                            if (chkSelect.Checked)
                            {
                                // add MSG_KEY cac item  da check
                                objCITADSession.Add(grvTrxList.DataKeys[gdvrItem.RowIndex]["MSG_KEY"].ToString());
                            }
                        }
                        if (objCITADSession.Count > 0)
                        {
                            // goi form TaoTraLoiLenhChuyenNoDenKhongXacNhan/frmPAD_Create.aspx de hien thi danh sach cac item da chon
                            Response.Redirect(C_DETAIL_FORM, false);
                        }
                        else
                        {
                            this.MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Error);
                        }
                        break;
                    case "mnuClose":
                        objCITADSession.Dispose();
                        Response.Redirect("../../",false);
                        break;
                }
            }
            catch (Exception ex)
            {
                this.MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Fills display cells from the data item. Cell 1 numbers the row as PageIndex*PageSize
        /// plus the running count, so the first row of page index 1 with size 20 shows 1*20+1 = 21.
        /// Cell 3 shows Trxmsg47 for a PA prefix and Trxmsg48 for any other prefix.
        /// </summary>
        protected void grvTrxList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    // TT
                    e.Row.Cells[1].Text = (grvTrxList.PageIndex * grvTrxList.PageSize +
                                           (++m_intIndex)).ToString();

                    // Loai GD
                    e.Row.Cells[3].Text = clsCommon.fcnGetMessage("PA".Equals(DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString().Substring(0, 2)) ? "Trxmsg47" : "Trxmsg48");

                    // Tinh trang
                    if (DataBinder.Eval(e.Row.DataItem, "AUTH_KEY").ToString().Length > 0) // kiem tra thong tin da xac thuc va khong phai null
                    {
                        // A non-empty AUTH_KEY means the joined TBLPRE_AUTH_DEBITX record exists,
                        // so its status is shown. A null AUTH_KEY converts to an empty string and
                        // falls back to the original message's status.
                        e.Row.Cells[5].Text = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "AUTH_KEY").ToString(), "TBLPRE_AUTH_DEBITX");
                    } else // Tinh trang chua xac nhan
                    {
                        e.Row.Cells[5].Text = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString(), "TBLTRANSACTIONMSG_ORG");
                    }
                   
                    // Formart Amount
                    e.Row.Cells[4].Text = clsCommon.fcnFomatAmount(DataBinder.Eval(e.Row.DataItem, "AMOUNT").ToString());

                    //selected row change backcolor
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                }
            }
            
            catch (Exception ex)
            {
                this.MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Opening one row replaces any stored keys with just its MSG_KEY; SelectedDataKey must
        /// include MSG_KEY among the grid's data key names.
        /// </summary>
        protected void grvTrxList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // clear danh sach cac item duoc check truoc do
                objCITADSession.Clear();

                // add MSG_KEY
                objCITADSession.Add(grvTrxList.SelectedDataKey["MSG_KEY"].ToString());

                // goi form TaoTraLoiLenhChuyenNoDenKhongXacNhan/frmPAD_Create.aspx de hien thi danh sach cac item da chon
                Response.Redirect(C_DETAIL_FORM, false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoTraLoiLenhChuyenNoDenKhongXacNhan.frmTrx_PAD_C.grvTrxList_SelectedIndexChanged", ex.Message);
                this.MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        #endregion

        //Access Page
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (String)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(selectedLanguage);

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
    }
}
