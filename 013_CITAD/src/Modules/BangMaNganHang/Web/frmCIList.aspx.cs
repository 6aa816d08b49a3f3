/*
 * Lists bank (CI) records from TBLCI_LIST and lets the user open, add, delete or export them.
 * subLoadCIList builds one SQL string from the code text box and the radio-button filters, binds
 * the grid, and saves that string in view state under C_SQL. subExportCILIST later re-runs that
 * saved string, so an export needs an earlier load on the same page. Opening a record, from the
 * Edit menu or a grid selection, puts its ID in Session under C_CIID and then redirects to
 * frmBankDetail.aspx. grvCIList_RowDataBound turns the stored codes into display text and uses
 * m_intGridIndex to number the rows.
 */
using System;
using System.Data;
using CITAD.Common;
using CITAD.Data;
using NHibernate;
using System.IO;
using System.Text;
using Microsoft.VisualBasic;
using System.Threading;
using System.Globalization;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using AjaxControlToolkit;
using System.Web.UI;

namespace CITAD.Modules.BangMaNganHang.Web
{
    public partial class frmCIList : System.Web.UI.Page
    {
        /// <summary>
        /// Session key that carries the chosen record's ID to frmBankDetail.aspx; Close, New and
        /// Edit remove it first so the detail page never gets an ID left over from an earlier
        /// choice.
        /// </summary>
        private const string C_CIID = "arrID_frmCIList";
        /// <summary>
        /// View-state key for the last query that was run; export reads it back so the file matches
        /// the filter of the last load.
        /// </summary>
        private const string C_SQL = "strSQL_frmCIList";
        /// <summary>
        /// Each access asks the session manager for its session; subDeleteCI brackets its use with
        /// the manager's BeginTransaction and Commit.
        /// </summary>
        private static ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }
        /// <summary>
        /// Counts data rows during one bind, starting from 0 on each request, because every request
        /// builds a new page instance.
        /// </summary>
        private int m_intGridIndex = 0;
        /// <summary>
        /// Only warns when no row is ticked; it deletes nothing. Errors are rethrown as a new
        /// exception that carries only the message, so the menu handler's catch shows MSG001.
        /// </summary>
        private void subCheckStatus()
        {
            try
            {
                bool check = false;
                foreach (GridViewRow row in grvCIList.Rows)
                {
                    // The cast assumes every grid row holds an HtmlInputCheckBox with the id
                    // chkOne.
                    HtmlInputCheckBox chkBox = (HtmlInputCheckBox)row.FindControl("chkOne");
                    if (chkBox.Checked)
                    {
                        check = true;
                    }
                }
                if (!check) { MessageBox1.Show("GLMSG03: " + clsCommon.fcnGetMessage("GLMSG03"), MessageBoxType.Warning); };
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }
        /// <summary>
        /// Example: code "01" with "active" chosen gives WHERE (CI_CODE LIKE '%01%' Or CI_NAME LIKE
        /// '%01%') AND USED = 'U'; with no text and status "all" it gives WHERE (1=1).
        /// </summary>
        private void subLoadCIList(int i_intPageIndex)
        {
            try
            {
                string strSQL = "";
                strSQL += " SELECT tblci_list.CI_ID ID, tblci_list.CI_CODE, tblci_list.CI_NAME, tblci_list.BRANCH_NAME, tblci_list.USED, tblci_list.CI_CLASS, tblci_list.DIRECT_TYPE, tblci_list.CI_TYPE ";
                strSQL += " FROM TBLCI_LIST  tblci_list ";


                string strWhere1 = "";
                string strWhere2 = "";
                if (txtCICode.Text.Trim().Length > 0)//ma ngan hang
                {
                    // Doubling single quotes keeps a typed quote inside the SQL string literal.
                    string strCICode = txtCICode.Text.Trim().Replace("'", "''");
                    strWhere1 = " (tblci_list.CI_CODE LIKE '%" + strCICode + "%' Or tblci_list.CI_NAME LIKE '%" + strCICode + "%') ";
                }
                // The third status button (all) adds no condition.
                if (rbtDangHoatDong.Checked)// trang thai HD
                {
                    strWhere2 += " tblci_list.USED = 'U' ";
                }
                else if (rbtKhongHoatDong.Checked)
                {
                    // There is no leading space, but the " WHERE " or " AND " put in front of it
                    // ends in one.
                    strWhere2 += "tblci_list.USED <> 'U' ";
                }
                if (strWhere1.Length > 0)
                {
                    strSQL += " WHERE " + strWhere1;
                    if (strWhere2.Length > 0) { strSQL += " AND " + strWhere2; }
                }
                else if (strWhere2.Length > 0) { strSQL += " WHERE " + strWhere2; }

                // Makes sure a WHERE clause exists so the AND conditions below always join onto
                // it; the FROM text ends in a space, so the missing leading space is harmless.
                if (strWhere2.Length == 0 && strWhere1.Length == 0) { strSQL += "WHERE (1=1) "; }


                // Each "All" button in these groups adds nothing, and only one button per group is
                // expected to be checked.
                if (rdoCI_S.Checked) { strSQL += " AND (tblci_list.CI_CLASS = 'S') "; }
                if (rdoCI_C.Checked) { strSQL += " AND (tblci_list.CI_CLASS = 'C') "; }
                if (rdoHO.Checked) { strSQL += " AND (tblci_list.CI_TYPE = 'H') "; }
                if (rdoBranch.Checked) { strSQL += " AND (tblci_list.CI_TYPE = 'B') "; }
                // A null DIRECT_TYPE counts as direct, which matches the default branch in
                // grvCIList_RowDataBound.
                if (rdoDirect.Checked) { strSQL += " AND (tblci_list.DIRECT_TYPE = '1' Or tblci_list.DIRECT_TYPE is null) "; }
                if (rdoInDirect.Checked) { strSQL += " AND (tblci_list.DIRECT_TYPE = '0') "; }
                clsDAL objDAL = new clsDAL();
                DataSet ds = new DataSet();
                strSQL += " Order by tblci_list.CI_CODE ";
                // The query fetches every matching row; the GridView does the paging itself from
                // the full table.
                ds = objDAL.fcnExecQuery(strSQL);
                // The same text goes to the hidden field and to view state; export reads only the
                // view-state copy.
                hidSQL.Value = strSQL;
                ViewState[C_SQL] = strSQL;
                if (ds.Tables[0].Rows.Count < 1)
                {
                    // Menu item 3 is taken to be Export, so it is disabled when the result is
                    // empty.
                    Menu1.Items[3].Enabled = false;//export
                }
                else { Menu1.Items[3].Enabled = true; }//export

                grvCIList.DataSource = ds.Tables[0];
                // The page index must be set before DataBind; paging calls this method again with
                // the new index and re-runs the whole query.
                grvCIList.PageIndex = i_intPageIndex;
                grvCIList.DataBind();
                // Shows the total number of matches, not the number of rows on the current page.
                lblCount.Text = ds.Tables[0].Rows.Count.ToString();

                ScriptManager1.SetFocus(txtCICode);
            }
            catch (Exception ex)
            {
                // Logs and rethrows, so the callers' catch blocks show the error to the user.
                clsCommon.fcnWriteLogFile("frmCIList.subLoadCIList", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Runs one transaction for each record, so every delete is committed on its own. The ID
        /// comes from the grid's DataKeys and is put straight into the HQL text.
        /// </summary>
        private void subDeleteCI(string CI_ID)
        {
            try
            {
                NHibernateSessionManager.Instance.BeginTransaction();
                NHibernateSession.Delete("FROM TBLCI_LIST WHERE CI_ID = " + CI_ID);
                NHibernateSessionManager.Instance.Commit();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("frmCIList.subDeleteCI", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Writes to BaseDirectory\Export\CIList, a file with no extension. The old file is deleted
        /// first, so the appending write leaves only this export. Each row looks like
        /// "#code#name#type#used#\n". With zero rows, nothing is written and no message appears,
        /// but the old file is already gone.
        /// </summary>
        private void subExportCILIST()
        {
            try
            {
                string strline;
                int i;
                string strSeperate = "#";
                string sPathExport = AppDomain.CurrentDomain.BaseDirectory.ToString().Trim() + "Export";
                string sFile = sPathExport + "\\CIList";
                clsDAL clsDAL = new clsDAL();
                DataSet tmpds = new DataSet();
                if (!Directory.Exists(sPathExport))
                {
                    Directory.CreateDirectory(sPathExport);
                }
                if (File.Exists(sFile))
                {
                    File.Delete(sFile);
                }
                // Re-runs the query saved by subLoadCIList, so filter changes that have not been
                // loaded yet are ignored.
                tmpds = clsDAL.fcnExecQuery(Convert.ToString(ViewState[C_SQL]));
                strline = "";
                if (tmpds.Tables[0].Rows.Count > 0)
                {
                    for (i = 0; i < tmpds.Tables[0].Rows.Count; i++)
                    {
                        strline += strSeperate + tmpds.Tables[0].Rows[i]["CI_CODE"].ToString()
                                + strSeperate + tmpds.Tables[0].Rows[i]["CI_NAME"].ToString()
                                + strSeperate + tmpds.Tables[0].Rows[i]["CI_TYPE"].ToString()
                                + strSeperate + tmpds.Tables[0].Rows[i]["USED"].ToString()
                                + strSeperate + "\n";
                    }

                    // With the Unicode button chosen, the text is written unchanged.
                    if (rdoTCVN3.Checked)
                        strline = Unicode2ABC(strline);

                    subWriteLineToFile(sFile, strline);
                    // The download link is the site's base URL plus the same Export\CIList path.
                    MessageBox1.Show(clsCommon.fcnGetMessage("ExMsg01") + ": " + "<a href=" + clsCommon.GetBaseURL(Request) + "Export\\CIList>Downloads</a>", CITAD.Common.MessageBoxType.Info);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("BangMaNganHang.frmCIList.subExportCILIST", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Swaps each character for one in input1 by position. The character's code point is looked
        /// up in the number list AA, and the index found picks the matching position in input1.
        /// Characters not in the list are kept. On any error it logs and returns an empty string,
        /// so the export file is then empty.
        /// </summary>
        private string Unicode2ABC(string str)
        {
            try
            {
                if (str == "")
                {
                    return str;
                }
                int i;

                string input1 = "x¸µ¶·¹¨¾»¼½Æ©ÊÇÈÉËÐÌÎÏÑªÕÒÓÔÖÝ×ØÜÞãßáâä«èåæçé¬íêëìîóïñòô\u00ADøõö÷ùýúûüþ®¸µ¶·¹¡¡¡¡¡¡¢¢¢¢¢¢ÐÌÎÏÑ££££££Ý×ØÜÞãßáâä¤¤¤¤¤¤¥¥¥¥¥¥óïñòô¦¦¦¦¦¦ýúûüþ§";
                string input2 = "120,225,224,7843,227,7841,259,7855,7857,7859,7861,7863,226,7845,7847,7849,7851,7853,233,232,7867,7869,7865,234,7871,7873,7875,7877,7879,237,236,7881,297,7883,243,242,7887,245,7885,244,7889,7891,7893,7895,7897,417,7899,7901,7903,7905,7907,250,249,7911,361,7909,432,7913,7915,7917,7919,7921,253,7923,7927,7929,7925,273,225,224,7843,227,7841,258,7855,7857,7859,7861,7863,194,7845,7847,7849,7851,7853,233,232,7867,7869,7865,202,7871,7873,7875,7877,7879,237,236,7881,297,7883,243,242,7887,245,7885,212,7889,7891,7893,7895,7897,416,7899,7901,7903,7905,7907,250,249,7911,361,7909,431,7913,7915,7917,7919,7921,253,7923,7927,7929,7925,272";
                // AA lines up with input1 by position: entry j in AA maps to character j of
                // input1, counting from zero.
                string[] AA = input2.Split(",".ToCharArray(),StringSplitOptions.RemoveEmptyEntries);
                string strResult = "";

                // The loop counts from 1 because Strings.Mid uses 1-based positions.
                for (i = 1; i < str.Length + 1; i++)
                {
                    int p = gInd(Strings.AscW(Strings.Mid(str, i, 1)), AA);
                    // Example: a code point that equals AA[2] gives p = 2, and Mid(input1, 3, 1)
                    // takes the third character of input1. A match on AA[0] also gives p = 0, so
                    // it is handled like no match and the character is kept.
                    if (p > 0) 
                    {
                        strResult += Strings.Mid(input1, p + 1, 1); 
                    }
                    else 
                    { 
                        strResult += Strings.Mid(str, i, 1); 
                    }
                }
                return strResult;
            }
            catch (Exception ex) 
            { 
                clsCommon.fcnWriteLogFile("BangMaNganHang.frmCIList.Unicode2ABC", ex.Message); 
                return string.Empty; 
            }
        }
        /// <summary>
        /// Compares the decimal string of the code point with each entry in turn. It returns the
        /// index of the first match, or 0 when nothing matches; with duplicate entries, the first
        /// one wins.
        /// </summary>
        private int gInd(int i, string[] ii)
        {
            int j;
            int k = 0;
            for (j = 0; j < ii.Length; j++)
            {
                if (i.ToString() == ii[j]) { k = j; break; }
            }
            return k;
        }
        /// <summary>
        /// Opens in Append mode, which creates the file when it is missing. subExportCILIST deletes
        /// the file beforehand, so a new export does not add to an old one. Encoding.Unicode writes
        /// UTF-16 little-endian.
        /// </summary>
        private void subWriteLineToFile(string i_strPathFile, string i_strContent)
        {
            try
            {
                FileStream fs = new FileStream(i_strPathFile, FileMode.Append, FileAccess.Write, FileShare.Write);
                StreamWriter swr = new StreamWriter(fs, System.Text.Encoding.Unicode);
                swr.Write(i_strContent);
                swr.Flush();
                swr.Close();
                fs.Close();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("BangMaNganHang.frmCIList.subWriteLineToFile", ex.Message);
                throw ex;
            }
        }
        /// <summary>
        /// Loads only on the first request. Postbacks keep the grid from view state until a menu
        /// action, paging or delete reloads it.
        /// </summary>
        protected void Page_Load(object sender, System.EventArgs e)
        {
            try
            {
                if (!this.Page.IsPostBack)
                {
                    // The page size comes from shared configuration and must be set before the
                    // first bind.
                    grvCIList.PageSize = clsCommon.fcnGetGRID_SIZE();
                    subLoadCIList(0);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("frmCIList.Page_Load", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error); ;
            }
        }
        protected void grvCIList_PageIndexChanging(object sender, System.Web.UI.WebControls.GridViewPageEventArgs e)
        {
            // Paging re-runs the query with the current filter controls, not the saved SQL.
            subLoadCIList(e.NewPageIndex);
        }
        /// <summary>
        /// The cell indexes 1, 5, 6, 7 and 8 depend on the column order in the grid markup.
        /// </summary>
        protected void grvCIList_RowDataBound(object sender, System.Web.UI.WebControls.GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                //gan vao gridview
                TableCell tc = e.Row.Cells[1];
                // Despite its name, this holds the row offset of the current page. Example: page
                // index 2 with 10 rows per page gives 20, so the third row shows 23.
                int PageSize = (grvCIList.PageIndex) * (grvCIList.PageSize);
                tc.Text = (PageSize + (++m_intGridIndex)).ToString();

                // "D" and any other value both show as not in use, which matches the USED <> 'U'
                // filter.
                switch (DataBinder.Eval(e.Row.DataItem, "USED").ToString())
                {
                    case "D":
                        // Session["gstrLanguage"] must be set here, or ToString throws;
                        // InitializeCulture allows it to be missing, but this code does not.
                        if (Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            e.Row.Cells[5].Text = "Không hoạt động";
                        }
                        else { e.Row.Cells[5].Text = "Don't use"; }
                        break;
                    case "U":
                        if (Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            e.Row.Cells[5].Text = "Đang hoạt động";
                        }
                        else { e.Row.Cells[5].Text = "Using"; }
                        break;
                    default:
                        if (Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            e.Row.Cells[5].Text = "Không hoạt động";
                        }
                        else { e.Row.Cells[5].Text = "Don't use"; }
                        break;
                }
                // Values other than H and B leave the checkbox as the markup sets it.
                switch (DataBinder.Eval(e.Row.DataItem, "CI_TYPE").ToString())
                {
                    case "H":
                        ((CheckBox)e.Row.Cells[8].FindControl("cboCI_TYPE")).Checked = true;
                        break;
                    case "B":
                        ((CheckBox)e.Row.Cells[8].FindControl("cboCI_TYPE")).Checked = false;
                        break;
                }
                // Values other than S and C keep whatever text was bound into the cell.
                switch (DataBinder.Eval(e.Row.DataItem, "CI_CLASS").ToString())
                {
                    case "S":
                        e.Row.Cells[6].Text = "S-SBVBr";
                        break;
                    case "C":
                        e.Row.Cells[6].Text = "C";
                        break;
                }
                switch (DataBinder.Eval(e.Row.DataItem, "DIRECT_TYPE").ToString())
                {
                    case "1":
                        if (Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            e.Row.Cells[7].Text = "Trực tiếp";
                        }
                        else { e.Row.Cells[7].Text = "Direct"; }
                        break;
                    case "0":
                        if (Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            e.Row.Cells[7].Text = "Gián tiếp";
                        }
                        else { e.Row.Cells[7].Text = "Indirect"; }
                        break;
                    // Null or unknown DIRECT_TYPE shows as Direct, consistent with the direct
                    // filter in subLoadCIList.
                    default:
                        if (Session["gstrLanguage"].ToString() == "vi-VN")
                        {
                            e.Row.Cells[7].Text = "Trực tiếp";
                        }
                        else { e.Row.Cells[7].Text = "Direct"; }
                        break;
                }
                // Relies on a client-side row_ChangeBackColor function on the page.
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");

            }
        }
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            try
            {
                switch (e.Item.Value)
                {
                    case "mnuClose":
                        Session.Remove(C_CIID);
                        // This redirect has no false argument, so it ends the request at once; the
                        // other redirects pass false and let the page finish its lifecycle.
                        Response.Redirect("~/Default.aspx");
                        break;
                    case "mnuNew":
                        Session.Remove(C_CIID);
                        Response.Redirect("frmBankDetail.aspx", false);
                        break;
                    // Needs exactly one ticked row; the loop keeps the ID of the last ticked row
                    // and counts them all.
                    case "mnuEdit":
                        Session.Remove(C_CIID);
                        int intCount = 0;
                        foreach (GridViewRow row in grvCIList.Rows)
                        {
                            HtmlInputCheckBox chkBox = (HtmlInputCheckBox)row.FindControl("chkOne");
                            if (chkBox.Checked)
                            {
                                Session[C_CIID] = grvCIList.DataKeys[row.RowIndex]["ID"].ToString();
                                intCount = intCount + 1;
                            }
                        }
                        // With zero or several ticked rows, it shows the warning and clears the
                        // key so the detail page gets no partial choice.
                        if (intCount == 0 || intCount > 1)
                        {
                            MessageBox1.Show("GLMSG03: " + clsCommon.fcnGetMessage("GLMSG03"), MessageBoxType.Warning);
                            Session.Remove(C_CIID);
                            return;
                        }
                        else { Response.Redirect("frmBankDetail.aspx", false); }
                        break;
                    case "mnuDelete":
                        // Here the menu only warns when nothing is ticked; btnOKDelete_Click
                        // performs the actual deletion.
                        subCheckStatus();
                        break;
                    case "mnuQuery":
                        subLoadCIList(0);
                        break;
                    case "mnuExport":
                        subExportCILIST();
                        break;
                }
            }
            catch (Exception ex) 
            { 
                clsCommon.fcnWriteLogFile("BangMaNganHang.frmCIList.grvCIList_SelectedIndexChanged", ex.Message); 
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error); 
            }
        }
        /// <summary>
        /// Deletes each ticked row through subDeleteCI and stops at the first failure; the list is
        /// then reloaded at page 0 in every case.
        /// </summary>
        protected void btnOKDelete_Click(object sender, System.EventArgs e)
        {
            int intCount = 0;
            try
            {
                foreach (GridViewRow row in grvCIList.Rows)
                {
                    HtmlInputCheckBox chkBox = (HtmlInputCheckBox)row.FindControl("chkOne");
                    if (chkBox.Checked)
                    {
                        subDeleteCI(grvCIList.DataKeys[row.RowIndex]["ID"].ToString());
                        intCount = intCount + 1;
                    }
                }
            }
            catch (Exception)
            {
                // subDeleteCI has logged the failure; the rows deleted before it stay deleted, and
                // the list below shows what is left.
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Error);
            }
            // Outside the try block, so the reload also runs after a failure; an error thrown by
            // the reload itself is not caught here.
            subLoadCIList(0);
        }
        /// <summary>
        /// Does nothing: the grid and the ticked boxes stay as they were posted.
        /// </summary>
        protected void btnCancelDelete_Click(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Runs before Page_Load. The session language becomes both the formatting and the UI
        /// culture; without one, the default culture stays. An unknown culture name throws, and the
        /// error is rethrown with only its message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(selectedLanguage);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }
        /// <summary>
        /// Clicking a row uses the same handoff as Edit: the ID goes into Session[C_CIID] and the
        /// page redirects to the detail page.
        /// </summary>
        protected void grvCIList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                Session[C_CIID] = grvCIList.SelectedDataKey["ID"].ToString();
                Response.Redirect("frmBankDetail.aspx", false);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("BangMaNganHang.frmCIList.grvCIList_SelectedIndexChanged", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), CITAD.Common.MessageBoxType.Warning);
            }
        }
    }
}
