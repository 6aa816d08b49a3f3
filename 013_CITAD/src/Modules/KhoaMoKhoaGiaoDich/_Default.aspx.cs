/*
 * Lists the day's transaction messages from TBLTRANSACTIONMSG_ORG for the institution in
 * Application["gstrCI_ID"], in one of three modes picked by radio buttons: messages locked by the
 * chosen user (filter 1), messages whose status flag is '1' with no lock row that day (filter 2),
 * or messages whose flag is '0' (filter 3). subUploadList builds and runs the query, fills the
 * display columns, binds dgvList and sets menu items 1 and 2. The lock and unlock menu actions
 * walk the checked grid rows, pass each message to clsCommon.fcnLockTransaction, commit, then
 * reload the list. Every handler reads Session["gstrLoginID"] and Application["gstrCI_Date"],
 * which must already be set.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;
using System.Web.UI;
using System.Web.UI.WebControls;
using NHibernate;
using System.Data.SqlClient;
using System.Data;
using CITAD.Common;
using System.Collections.Generic;

namespace CITAD.Modules.KhoaMoKhoaGiaoDich
{
    public partial class _Default : System.Web.UI.Page
    {
        #region variable

        /// <summary>
        /// Asks the session manager for a session on every access; nothing is cached in this page.
        /// </summary>
        private static ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }

        #endregion variable

        #region internal functions

        /// <summary>
        /// Only bytFilter values 1, 2 and 3 build a query. iPageIndex is the grid page shown after
        /// binding.
        /// </summary>
        private void subUploadList(byte bytFilter, int iPageIndex)
        {
            String strSQL = "";
            String strCondition = "";

            // The grid is cleared first because it is only rebound when the query returns rows, so
            // an empty result leaves it blank.
            dgvList.DataSource = null;
            dgvList.DataBind();

            clsDAL DAL = new clsDAL();
            DataSet dst = new DataSet();
            // SQL Server uses SUBSTRING, Oracle uses SUBSTR, and any other database type keeps the
            // SUBSTR default.
            String MID = "SUBSTR";

            if (DAL.DataBaseType == eDataBaseType.MSSQL)
                MID = "SUBSTRING";

            if (DAL.DataBaseType == eDataBaseType.ORACLE)
                MID = "SUBSTR";

            String strJoinCondition = "";
            // Each fragment starts with AND because it is appended after the date predicate in the
            // WHERE clause built below.
            strCondition += "AND org.O_CI_ID='" + Application["gstrCI_ID"].ToString() + "'";


            switch (bytFilter)
            {
                //Theo User
                case 1:
                    cboNguoiDung.Enabled = true;
                    // Filter 1 inner-joins the lock and user tables, so only messages with a lock
                    // row appear. No, LOAIGIAODICH and NOCO are placeholder columns filled in the
                    // row loop.
                    strSQL = " SELECT '0'AS No,org.RELATION_NO AS RELATION_NO,org.SERIAL_NO,'' as LOAIGIAODICH,'' as NOCO,usr.USER_NAME,trx.TIME_LOCK,org.MSG_KEY AS KHOA  FROM TBLTRANSACTIONMSG_ORG org ";
                    strJoinCondition = " INNER JOIN TBLTRX_LOCK trx ON org.MSG_KEY=trx.MSG_KEY INNER JOIN  TBLUSER usr ON trx.USER_ID=usr.USER_ID";
                    // Without a selected user, no user or lock-date restriction is added, and
                    // locks of any user and any day are listed.
                    if (cboNguoiDung.SelectedItem != null)
                    {
                        strCondition += "AND usr.USER_ID='" + cboNguoiDung.SelectedValue.Trim().Replace("'", "''") + "'";
                        // Compares the first eight characters of TIME_LOCK with the first eight of
                        // the working date, so only that day's locks match.
                        strCondition += "AND " + MID + "(trx.TIME_LOCK,1,8) = '" + Application["gstrCI_Date"].ToString().Substring(0, 8) + "'";
                    }
                    break;
                //Theo Error Process
                case 2:
                    // Filter 2 takes messages whose 14th TRX_STATUS character is '1' and drops any
                    // message with a lock row dated the working day.
                    strSQL = " SELECT '0'AS No,org.RELATION_NO AS RELATION_NO,org.SERIAL_NO,'' as LOAIGIAODICH,'' as NOCO,'' as USER_NAME,'' as TIME_LOCK,org.MSG_KEY AS KHOA  FROM TBLTRANSACTIONMSG_ORG org ";

                    strCondition += "AND " + MID + "(org.TRX_STATUS,14,1)='1'";
                    strCondition += "AND org.MSG_KEY NOT IN (SELECT MSG_KEY FROM TBLTRX_LOCK where " + MID + "(TIME_LOCK,1,8) = '" + Application["gstrCI_Date"].ToString().Substring(0, 8) + "' )";
                    break;
                //Theo All
                case 3:
                    // Filter 3 takes messages whose 14th TRX_STATUS character is '0', with no
                    // check against the lock table.
                    strSQL = " SELECT '0'AS No,org.RELATION_NO AS RELATION_NO,org.SERIAL_NO,'' as LOAIGIAODICH,'' as NOCO,'' as USER_NAME,'' as TIME_LOCK,org.MSG_KEY AS KHOA  FROM TBLTRANSACTIONMSG_ORG org ";
                    strCondition += "AND " + MID + "(org.TRX_STATUS,14,1)='0'";
                    break;
            }

            if (strJoinCondition != "")
            {
                strSQL += strJoinCondition;
            }
            if (strCondition != string.Empty)
            {
                // strCondition always holds the institution clause from above, so the date
                // predicate is always added. For example, the query ends as WHERE
                // SUBSTR(org.TRX_DATE,1,8) = '<first 8 of date>' AND org.O_CI_ID='...' plus the
                // filter clauses.
                strSQL += " WHERE " + MID + "(org.TRX_DATE,1,8) = '" + Application["gstrCI_Date"].ToString().Substring(0, 8) + "' " + strCondition;
            }

            dst = DAL.fcnExecQuery(strSQL);

            if (dst.Tables[0] != null)
            {
                if (dst.Tables[0].Rows.Count > 0)
                {
                    int i = 0;
                    // Each row gets a sequence number, a type text from the key prefix, NOCO text
                    // Trxmsg56 for prefixes PA, HP and PN (Trxmsg57 otherwise), and TIME_LOCK
                    // reformatted by strTimeLock. TIME_LOCK becomes empty for filters 2 and 3,
                    // whose column is ''.
                    foreach (DataRow drow in dst.Tables[0].Rows)
                    {
                        // Numbers run 1..n over the whole result, not per page, because numbering
                        // happens before the grid pages the data.
                        drow["No"] = i + 1;

                        //Xác định loại giao dịch
                        string keygd = drow["KHOA"].ToString().Substring(0, 2);
                        // The first two characters of the message key decide the type. PA, LF and
                        // LN get Trxmsg47, HF, HP, PN and HN get Trxmsg48, and other prefixes stay
                        // empty. A key shorter than two characters makes Substring throw.
                        if ("PA,LF,LN".IndexOf(keygd) > -1)
                        {
                            drow["LOAIGIAODICH"] = CITAD.Common.clsCommon.fcnGetMessage("Trxmsg47");
                        }
                        if ("HF,HP,PN,HN".IndexOf(keygd) > -1)
                        {
                            drow["LOAIGIAODICH"] = CITAD.Common.clsCommon.fcnGetMessage("Trxmsg48");
                        }

                        //Ghi Nợ_Có
                        drow["NOCO"] = CITAD.Common.clsCommon.fcnGetMessage("PA,HP,PN".Contains(keygd) ? "Trxmsg56" : "Trxmsg57");

                        //Cho biết giao dịch bị khóa lúc nào
                        drow["TIME_LOCK"] = strTimeLock(drow["TIME_LOCK"].ToString());

                        i += 1;
                    }

                    // In user mode, menu item 1 is disabled. Item 2 is enabled only for the ADMIN
                    // login or when the login equals the selected user, compared
                    // case-insensitively.
                    if (bytFilter == 1)
                    {
                        Menu1.Items[1].Enabled = false;
                        if (Session["gstrLoginID"].ToString().ToUpper() == "ADMIN")
                        {
                            Menu1.Items[2].Enabled = true;
                        }
                        else if (Session["gstrLoginID"].ToString().ToUpper() == cboNguoiDung.SelectedValue.ToUpper())
                        {
                            Menu1.Items[2].Enabled = true;
                        }
                        else
                        {
                            Menu1.Items[2].Enabled = false;
                        }
                    }


                    // Marks the in-memory edits as accepted before binding. The data set is only
                    // displayed and is not sent back to the database here.
                    dst.Tables[0].AcceptChanges();

                     // An empty GRID_SIZE setting gives 10 rows per page. A non-numeric value
                     // makes int.Parse throw.
                     string strGridSize = CITAD.Common.clsCommon.fcnGetENVControl("GRID_SIZE");
                     if (strGridSize == "")
                     {
                         dgvList.PageSize = 10;
                     }
                     else
                     {
                         dgvList.PageSize = int.Parse(strGridSize);
                     }

                     dgvList.DataSource = dst;
                     dgvList.PageIndex = iPageIndex;
                     dgvList.DataBind();
                }
                else
                {
                    // With no rows, both menu items are disabled and the grid stays cleared.
                    Menu1.Items[1].Enabled = false;
                    Menu1.Items[2].Enabled = false;
                }
            }
        }

        /// <summary>
        /// Loads every TBLUSER entity into the drop-down, with ID as the value and USER_NAME as the
        /// text, then selects the first entry.
        /// </summary>
        private void SubLoadUser()
        {
            cboNguoiDung.Items.Clear();
            TBLUSERModule usermd = new TBLUSERModule();
            List<TBLUSER> lstTBLUSER = usermd.GetByQueryString("FROM TBLUSER");
            if (lstTBLUSER.Count > 0)
            {
                cboNguoiDung.DataValueField = "ID";
                cboNguoiDung.DataTextField = "USER_NAME";
                cboNguoiDung.DataSource = lstTBLUSER;
                cboNguoiDung.DataBind();
            }
            cboNguoiDung.SelectedIndex = 0;
        }

        /// <summary>
        /// Matches strUser against item values case-insensitively. When no item matches it returns
        /// 0, so the first user stays selected.
        /// </summary>
        private int fcnIndexUser(string strUser)
        {
            for (int i = 0; i < cboNguoiDung.Items.Count; i++)
            {
                if (strUser.ToUpper() == cboNguoiDung.Items[i].Value.ToUpper())
                {
                    return i;
                }
            }
            return 0;
        }

        /// <summary>
        /// Fills the drop-down with users that own lock rows, using USER_ID as the value. The join
        /// gives one row per lock, so a user with several locks appears once per lock. Each loop
        /// pass rebinds the same table.
        /// </summary>
        private void fncLoadUser()
        {
            string strSQL = "";

            try
            {
                strSQL = "SELECT * FROM TBLUSER u INNER JOIN TBLTRX_LOCK l ON u.[USER_ID]=l.[USER_ID]";
                clsDAL dal = new clsDAL();
                DataSet dst = new DataSet();

                cboNguoiDung.Items.Clear();

                dst = dal.fcnExecQuery(strSQL);

                if (dst.Tables[0] != null)
                {
                    if (dst.Tables[0].Rows.Count > 0)
                    {
                        DataRow row;
                        DataTable tbl = dst.Tables[0];
                        foreach (object row_loopVariable in tbl.Rows)
                        {
                            row = (DataRow)row_loopVariable;
                            cboNguoiDung.DataValueField = "USER_ID";
                            cboNguoiDung.DataTextField = "USER_NAME";
                            cboNguoiDung.DataSource = tbl;
                            cboNguoiDung.DataBind();
                        }
                    }
                    cboNguoiDung.SelectedIndex = 0;
                }
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }

        /// <summary>
        /// Only checked rows are processed, and only when the login equals the selected user or is
        /// ADMIN. Other checked rows are skipped without notice. The helper receives final argument
        /// 1, where the locking path passes 0. The caller reloads the list afterwards.
        /// </summary>
        private void fncUnLockTransaction(int iPageIndex)
        {
            string strID = "";

            try
            {
                // Cap nhat lai
                TBLTRANSACTIONMSG_ORGModule orgmd = new TBLTRANSACTIONMSG_ORGModule();
                for (int i = 0; i < dgvList.Rows.Count; i++)
                {
                    GridViewRow row = dgvList.Rows[i];

                    // The check box is an HTML input control found by id "chk" in each grid row.
                    // Only rows on the current page are visited.
                    System.Web.UI.HtmlControls.HtmlInputCheckBox chk = (System.Web.UI.HtmlControls.HtmlInputCheckBox)(row.FindControl("chk"));
                    if (chk.Checked)
                    {
                        TBLTRANSACTIONMSG_ORG tbl = new TBLTRANSACTIONMSG_ORG();
                        // DataKeys[i] belongs to the same row index on the current page, and its
                        // value is the id passed to GetById.
                        strID = dgvList.DataKeys[i].Value.ToString();
                        tbl = orgmd.GetById(strID);

                        //Neu la admin hoac la nguoi dang dang nhap
                        if (Session["gstrLoginID"].ToString().ToUpper() == cboNguoiDung.SelectedValue.Trim().ToUpper()
                            || Session["gstrLoginID"].ToString().ToUpper()=="ADMIN")
                        {
                            clsCommon.fcnLockTransaction("TBLTRANSACTIONMSG_ORG", tbl.TRX_STATUS.ToString(), Application["gstrCI_Date"].ToString().Substring(0, 8), Session["gstrLoginID"].ToString(), tbl.ID.ToString(), 1);
                        }
                    }
                }
                // A single commit covers every row handled in the loop.
                orgmd.Commit();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Skips the first eight characters and formats the next six as hh:mm:ss. For example,
        /// "ABCDEFGH093045" becomes "093045" and then "09:30:45". A string shorter than 14
        /// characters throws, and the catch returns "".
        /// </summary>
        private string strTimeLock(string strTime)
        {
            try
            {
                string stroutTime = strTime.Substring(8);
                return stroutTime.Substring(0, 2) + ":" + stroutTime.Substring(2, 2) + ":" + stroutTime.Substring(4, 2);
            }
            catch (Exception)
            {

                return "";
            }
        }

        /// <summary>
        /// Unlike unlocking, there is no login check: every checked row goes to the helper with
        /// final argument 0. Afterwards the page switches to the not-locked mode and reloads page 0
        /// of filter 3.
        /// </summary>
        private void fncLockTransaction(int iPageIndex)
        {
            string strID = "";
            TBLTRANSACTIONMSG_ORGModule orgmd = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG tbl = new TBLTRANSACTIONMSG_ORG();

            for (int i = 0; i < dgvList.Rows.Count; i++)
            {
                GridViewRow row = dgvList.Rows[i];

                System.Web.UI.HtmlControls.HtmlInputCheckBox chk = (System.Web.UI.HtmlControls.HtmlInputCheckBox)(row.FindControl("chk"));
                if (chk.Checked)
                {
                    strID = dgvList.DataKeys[i].Value.ToString();
                    tbl = orgmd.GetById(strID);
                    clsCommon.fcnLockTransaction("TBLTRANSACTIONMSG_ORG", tbl.TRX_STATUS.ToString(), Application["gstrCI_Date"].ToString().Substring(0, 8), Session["gstrLoginID"].ToString(), tbl.ID.ToString(), 0);
                }
            }
            orgmd.Commit();
            rdbUnLock.Checked = true;
            subUploadList(3, 0);
        }
        #endregion internal function

        #region event control

        /// <summary>
        /// Falls back to vi-VN when the session has no language, then applies that culture to both
        /// formatting and UI resources before the base call.
        /// </summary>
        protected override void InitializeCulture()
        {
            if (Session["gstrLanguage"] == null)
                Session["gstrLanguage"] = "vi-VN";
            if (Session["gstrLanguage"] != null)
            {
                String selectedLanguage = (String)Session["gstrLanguage"];
                System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(selectedLanguage);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }

            base.InitializeCulture();
        }

        /// <summary>
        /// On the first request, the page selects the logged-in user (or the first entry if absent)
        /// and disables both menu items before listing filter 1. subUploadList may then re-enable
        /// item 2.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                SubLoadUser();

                //chọn user tương ứng
                cboNguoiDung.SelectedIndex = fcnIndexUser(Session["gstrLoginID"].ToString());
                Menu1.Items[1].Enabled = false;
                Menu1.Items[2].Enabled = false;
                subUploadList(1, 0);
            }
        }

        /// <summary>
        /// MNUCLOSE does nothing on the server. After unlocking, the list reloads filter 1 when
        /// user mode is checked and filter 2 in every other case.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToUpper())
            {
                case "MNUCLOSE":
                    break;
                case "MNULOCK":
                    fncLockTransaction(0);
                    break;
                case "MNUUNLOCK":
                    fncUnLockTransaction(0);
                    cboNguoiDung.SelectedIndex = fcnIndexUser(Session["gstrLoginID"].ToString());
                    if (rdbUser.Checked == true)
                    {
                        subUploadList(1, 0);
                    }
                    else
                    {
                        subUploadList(2, 0);
                    }
                    break;
            }
        }

        protected void rdbLoiXuLy_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                subUploadList(2, 0);
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }

        /// <summary>
        /// Disables the user choice and item 2, enables item 1, then lists filter 3.
        /// </summary>
        protected void rdbKhongKhoa_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                cboNguoiDung.Enabled = false;
                Menu1.Items[2].Enabled = false;
                Menu1.Items[1].Enabled = true;
                subUploadList(3, 0);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Only data rows receive the msg_key attribute, taken from KHOA, and the client
        /// mouse-over, mouse-out and double-click handlers. Header and footer rows get none.
        /// </summary>
        protected void dgvList_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                e.Row.Attributes.Add("msg_key", DataBinder.Eval(e.Row.DataItem, "KHOA").ToString());
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                e.Row.Attributes.Add("ondblclick", "row_ondblclick(this);");
            }
        }

        /// <summary>
        /// Changing the user reloads the grid only in user mode.
        /// </summary>
        protected void cboNguoiDung_SelectedIndexChanged1(object sender, EventArgs e)
        {
            try
            {
                if (rdbUser.Checked == true)
                {
                    subUploadList(1, 0);
                }
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }

        /// <summary>
        /// Reruns the query for whichever mode is checked, using the new page index. If no mode is
        /// checked, nothing is reloaded.
        /// </summary>
        protected void dgvList_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            dgvList.PageIndex = e.NewPageIndex;

            if (rdbUser.Checked == true)
            {
                subUploadList(1, e.NewPageIndex);

                return;
            }
            else if (rdbErrProcess.Checked == true)
            {
                subUploadList(2, e.NewPageIndex);

                return;

            }
            else if (rdbUnLock.Checked == true)
            {
                subUploadList(3, e.NewPageIndex);

                return;
            }
        }

        protected void rdbUser_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                subUploadList(1, 0);
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }

        /// <summary>
        /// The menu states are set after subUploadList, so they override whatever it set, whether
        /// or not rows were found.
        /// </summary>
        protected void rdbErrProcess_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                subUploadList(2, 0);
                Menu1.Items[1].Enabled = false;
                Menu1.Items[2].Enabled = true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// As in the error mode handler, the menu states here are forced after the list loads.
        /// </summary>
        protected void rdbUnLock_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                subUploadList(3, 0);
                Menu1.Items[1].Enabled = true;
                Menu1.Items[2].Enabled = false;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #endregion event control
    }
}
