/*
 * Lists today's outgoing transactions from the table chosen in cboTrx_Type that may be sent again,
 * and lets the user mark checked rows for resending. Page_PreLoad first checks menu access.
 * Page_Load fills the grid on the first request, and subUpLoadList rebuilds the query and rebinds
 * the grid for every later query, page change or reply. On reply, fcnCheckStatus requires at least
 * one checked row, then SubReplyTrx sets each checked row's queue entry PROCESS to "F", each in
 * its own transaction, and the list is reloaded from page 0. The query only returns rows whose
 * queue PROCESS is 'P', so handled rows drop out of the reloaded list.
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



using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Common;


namespace CITAD.Modules.GuiLaiLenhChuyenDi.Web
{
    public partial class frmReply_Trx : System.Web.UI.Page
    {
        /// <summary>
        /// Data access object for this page instance. Its DataBaseType picks the substring function
        /// name in subUpLoadList, and it runs the list query.
        /// </summary>
        private clsDAL v_objDAL = new clsDAL();
        private CITADSession objCITADSession;
        /// <summary>
        /// Applies the language stored in Session["gstrLanguage"], or "en-US" when the session
        /// holds none. "en-US" is set through the page's Culture and UICulture. Any other name is
        /// turned into a CultureInfo and put on the current thread, and a name the framework does
        /// not know makes that constructor throw. base.InitializeCulture runs after either branch.
        /// </summary>
        protected override void InitializeCulture()
        {
            string Language = "en-US";
            if (Session["gstrLanguage"] != null)
            {
                Language = (string)Session["gstrLanguage"];
            }

            if (Language == "en-US")
            {
                this.Culture = Language;
                this.UICulture = Language;

            }
            else
            {
                System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(Language);
                System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
            }

            base.InitializeCulture();
        }
        #region Function & Subs
        /// <summary>
        /// Returns true when at least one grid row on the current page has its "chkOne" checkbox
        /// ticked. With none ticked it shows message IGB00R4 and returns false, so the reply path
        /// stops before any database work.
        /// </summary>
        private Boolean fcnCheckStatus()
        {
            Boolean blnIsSuccess;
            int iCheckedCount;
            try
            {
                blnIsSuccess = false;
                iCheckedCount = 0;
                //---------------------------------
                foreach (GridViewRow grvRow in grvDanhSachGD.Rows)
                {
                    if (((HtmlInputCheckBox)grvRow.FindControl("chkOne")).Checked == true)
                    {
                        iCheckedCount += 1;
                    }
                };
                //---------------------------------- 
                if (iCheckedCount == 0)
                {
                    MessageBox1.Show("IGB00R4: " + clsCommon.fcnGetMessage("IGB00R4"), (CITAD.Common.MessageBoxType)2);
                    blnIsSuccess = false;
                }
                else
                {
                    blnIsSuccess = true;
                }
                //--------------------------------------
                return blnIsSuccess;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Builds and runs the list query for table v_tblTableName, binds the result to
        /// grvDanhSachGD at page iPageNumber, and enables the second menu item only when rows came
        /// back. A non-empty v_strSerial_No adds a substring filter on SERIAL_NO.
        /// </summary>
        private void subUpLoadList(string v_tblTableName, string v_strSerial_No, int iPageNumber)
        {
            string v_sqlStr = "";
            string ssql = "";
            string sqlJOIN = "";
            string v_vit = "";
            // Oracle names the function SUBSTR and other databases SUBSTRING. Both take (text,
            // start, length) with start counting from 1, so the same filter text serves both.
            if (v_objDAL.DataBaseType == eDataBaseType.ORACLE)
            {
                v_vit = "SUBSTR";
            }
            else
            {
                v_vit = "SUBSTRING";
            }
            // Only these five tables are joined to TBLCI_LIST to return the receiving CI code as
            // R_CI_ID. Every other table returns an empty R_CI_ID, and sqlJOIN stays empty.
            if (v_tblTableName == "TBLLETTER_MSG" | v_tblTableName == "TBLFUND_RETURN" | v_tblTableName == "TBLPRE_AUTH_DEBITX" | v_tblTableName == "TBLLETTER_MSGX" | v_tblTableName == "TBLFUND_RETURNX")
            {

                v_sqlStr = "SELECT A.MSG_KEY AS ID, A.SERIAL_NO, A.TRX_TYPE, A.TRX_STATUS, CILIST.CI_CODE AS R_CI_ID, A.SD_TIME, A.RESPONSE_CODE, A.TRX_DATE, A.PROCESS ";
                sqlJOIN = "LEFT OUTER JOIN TBLCI_LIST CILIST ON A.R_CI_ID = CILIST.CI_ID ";
            }
            else
            {
                v_sqlStr = "SELECT A.MSG_KEY AS ID, A.SERIAL_NO, A.TRX_TYPE, A.TRX_STATUS, '' AS R_CI_ID, A.SD_TIME, A.RESPONSE_CODE, A.TRX_DATE, A.PROCESS ";
            }



            ssql = v_sqlStr + " FROM (" + v_tblTableName + " A";
            ssql = ssql + "  INNER JOIN TBLMESSAGE_QUEUE ON A.MSG_KEY =  TBLMESSAGE_QUEUE.MSG_KEY) " + sqlJOIN;
            // Keeps rows whose eighth TRX_STATUS character is not '0', whose queue entry is still
            // 'P', and whose RESPONSE_CODE characters 2 to 4 are not '000'. For example,
            // RESPONSE_CODE "0000" gives "000" and is left out, while "0123" gives "123" and
            // stays.
            ssql = ssql + " WHERE " + v_vit + "(A.TRX_STATUS, 8, 1) <> '0' ";
            ssql = ssql + " AND TBLMESSAGE_QUEUE.PROCESS ='P'";
            ssql = ssql + " AND " + v_vit + "(A.RESPONSE_CODE, 2, 3) <> '000' ";
            ssql = ssql + " AND A.PROCESS = 9 ";
            if (v_strSerial_No != "")
            {
                // Single quotes in the typed serial are doubled so the text stays inside the
                // quoted LIKE pattern. The % on both sides matches it anywhere in SERIAL_NO.
                ssql = ssql + " AND A.SERIAL_NO like '%" + v_strSerial_No.Replace("'", "''") + "%' ";
            }
            // Limits rows to the CI date held in application state, compared as a quoted string.
            ssql = ssql + " AND A.TRX_DATE = '" + Application["gstrCI_Date"].ToString() + "' ";
            // TBLCANCEL_TRX and TBLINQ_TRX are not filtered by originating CI. Every other table
            // is limited to rows whose O_CI_ID equals the application's CI ID.
            if (v_tblTableName != "TBLCANCEL_TRX" & v_tblTableName != "TBLINQ_TRX")
            {
                ssql = ssql + " AND A.O_CI_ID = " + Application["gstrCI_ID"].ToString();
            }
            //---------Check ResponseCode---------------
            ssql = ssql + " AND A.RESPONSE_CODE In (SELECT RESPONSE_CODE FROM TBLLISTRESPONSECODE WHERE RESEND = 'T')";
            // The query is rebuilt and rerun on every call, so paging and menu actions show
            // current data. Only the first result table is used.
            DataSet dsData = v_objDAL.fcnExecQuery(ssql);
            grvDanhSachGD.DataSource = dsData.Tables[0];
            // PageIndex is set before DataBind so the grid renders the requested page of the full
            // result.
            grvDanhSachGD.PageIndex = iPageNumber;
            grvDanhSachGD.DataBind();
            // The second menu item is enabled only when the list has rows.
            if (dsData.Tables[0].Rows.Count > 0)
            {
                mnuItem.Items[1].Enabled = true;
            }
            else
            {
                mnuItem.Items[1].Enabled = false;
            }
        }
        /// <summary>
        /// Handles each checked row on the current grid page in turn, each in its own transaction
        /// on objMessageDAL. A failure on one row rolls back only that row and ends the loop, and
        /// rows committed before it stay committed. The outer catch throws a new exception carrying
        /// only the message text.
        /// </summary>
        private void SubReplyTrx()
        {
            TBLMESSAGE_QUEUEModule objMessageDAL = new TBLMESSAGE_QUEUEModule();
            try
            {
                foreach (GridViewRow grvRow in grvDanhSachGD.Rows)
                {
                    if (((HtmlInputCheckBox)grvRow.FindControl("chkOne")).Checked == true)
                    {
                        // The row's first data key is MSG_KEY, selected as ID. The grid's data
                        // keys must also include TRX_TYPE, which together with it forms the
                        // TBLMESSAGE_QUEUE key.
                        string sMSG_Key = grvDanhSachGD.DataKeys[grvRow.RowIndex].Value.ToString();
                        string sTrx_Status = grvDanhSachGD.DataKeys[grvRow.RowIndex]["TRX_TYPE"].ToString();

                        objMessageDAL.BeginTransaction();
                        //---lay ra thong tin TBLMESSAGE_QUEUE---------------------
                        TBLMESSAGE_QUEUE objRsMessageInfo = new TBLMESSAGE_QUEUE();
                        TBLMESSAGE_QUEUE.DomainObjectID objRsMessageInfo_PK = new TBLMESSAGE_QUEUE.DomainObjectID(sMSG_Key.ToString(),sTrx_Status);
                        objRsMessageInfo = objMessageDAL.GetById(objRsMessageInfo_PK, true);
                        // A missing queue entry shows CUMSG14, rolls back the transaction just
                        // begun, and moves on to the next checked row.
                        if (objRsMessageInfo == null)
                        {
                            MessageBox1.Show("CUMSG14: " + clsCommon.fcnGetMessage("CUmsg14"), (CITAD.Common.MessageBoxType)3);
                            objMessageDAL.Rollback();
                            continue;
                        }
                        //---------------------------------------------
                        try
                        {
                            //---update trang thai Process cua giao dich cho phep reply lai, ko cho phep tren nữa---------------------
                            objRsMessageInfo.PROCESS = "F";
                            // Setting PROCESS to "F" takes the entry out of the 'P' filter in
                            // subUpLoadList, so the row vanishes from the list after the reload.
                            objMessageDAL.Update(objRsMessageInfo);
                           

                            
                            //------------------------------------------------------
                            objMessageDAL.Commit();
                            // Success is reported once for each committed row.
                            MessageBox1.Show("IGB00R13: " + clsCommon.fcnGetMessage("IGB00R13"), (CITAD.Common.MessageBoxType)1);
                        }
                        catch (Exception ex)
                        {
                            // Rolls back only while a transaction is still open, since the failure
                            // may come after Commit has finished.
                            if (objMessageDAL.HaveTransaction()) { objMessageDAL.Rollback(); }

                            MessageBox1.Show("CUMSG14: " + clsCommon.fcnGetMessage("CUmsg14"), (CITAD.Common.MessageBoxType)3);
                            MessageBox1.Show("MORG48: " + clsCommon.fcnGetMessage("MORG48"), (CITAD.Common.MessageBoxType)3);
                            throw ex;
                        }
                    }
                };
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion
        /// <summary>
        /// MessageBox1 is wired to the script manager on every request, postbacks included. The
        /// grid is filled here only on the first request, with the first transaction type and page
        /// 0.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            MessageBox1.ScriptManager1 = ToolkitScriptManager1;
            if (!Page.IsPostBack)
            {
                cboTrx_Type.SelectedIndex = 0;
                subUpLoadList(cboTrx_Type.SelectedItem.Value.ToString(), txtSerial_No.Text.Trim(), 0);
                txtSerial_No.Focus();
            }
        }

        /// <summary>
        /// Allows the page only when menu id 73 is in the user's menu access list. Otherwise, or if
        /// reading the list throws, it redirects to Default.aspx.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                // Wrapping the list in commas makes the check match whole ids: "5,73,12" becomes
                // ",5,73,12," which contains ",73,", while an id such as 173 never matches.
                string pstrQuery = "," + CITAD.Common.clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                int pintMenuIndex = 73;

                if (pstrQuery.Contains("," + pintMenuIndex + ","))
                {
                    //OK
                }
                else
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception ex)
            {
                Response.Redirect("~/Default.aspx");
            }
        }
        //--phan trang grvDanhSachGD-----------------------------------
        protected void grvDanhSachGD_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // Re-queries with the current filter instead of reusing earlier data, then shows page
            // e.NewPageIndex.
            subUpLoadList(cboTrx_Type.SelectedItem.Value.ToString(), txtSerial_No.Text.Trim(), e.NewPageIndex);
        }

        /// <summary>
        /// Replaces raw values in each data row with display text. TRX_TYPE becomes the service
        /// name, the status is looked up by message ID and the selected table, and SD_TIME is
        /// formatted as dd/MM/yyyy HH:mm:ss. Empty values leave the cell blank.
        /// </summary>
        protected void grvDanhSachGD_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                string v_strTrx_Type;
                string v_strStatus;
                string v_strCI_Code;
                string v_strSD_Time;

                v_strTrx_Type = "";
                v_strStatus = "";
                v_strCI_Code = "";
                v_strSD_Time = "";

                if (DataBinder.Eval(e.Row.DataItem, "TRX_TYPE") != null & DataBinder.Eval(e.Row.DataItem, "TRX_TYPE").ToString() != "")
                {
                    v_strTrx_Type = clsCommon.fcnGetServiceNameByID(DataBinder.Eval(e.Row.DataItem, "TRX_TYPE").ToString());
                }
                if (DataBinder.Eval(e.Row.DataItem, "TRX_STATUS") != null & DataBinder.Eval(e.Row.DataItem, "TRX_STATUS").ToString() != "")
                {
                    v_strStatus = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), cboTrx_Type.SelectedItem.Value.ToString());
                }
                if (DataBinder.Eval(e.Row.DataItem, "R_CI_ID") != null & DataBinder.Eval(e.Row.DataItem, "R_CI_ID").ToString() != "")
                {
                    v_strCI_Code = clsCommon.fcnGetCICode_ByCI_ID(DataBinder.Eval(e.Row.DataItem, "R_CI_ID").ToString());
                }
                if (DataBinder.Eval(e.Row.DataItem, "SD_TIME") != null & DataBinder.Eval(e.Row.DataItem, "SD_TIME").ToString() != "")
                {
                    v_strSD_Time = clsCommon.fcnDateExact(DataBinder.Eval(e.Row.DataItem, "SD_TIME").ToString()).ToString("dd/MM/yyyy HH:mm:ss");
                }


                // RowIndex counts within the current page, so numbering restarts at 1 on every
                // page, and the second row of any page shows 2.
                int i = (e.Row.RowIndex) + 1;
                // Cell positions 1, 3, 4 and 6 follow the column order declared in the page
                // markup.
                e.Row.Cells[1].Text = i.ToString();

                e.Row.Cells[3].Text = v_strTrx_Type;
                e.Row.Cells[4].Text = v_strStatus;

                e.Row.Cells[6].Text = v_strSD_Time;

                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                //----------------------------------------
                e.Row.Attributes.Add("ID", DataBinder.Eval(e.Row.DataItem, "ID").ToString());
            }
        }

        /// <summary>
        /// Dispatches the three menu commands by item value: reply, query and close.
        /// </summary>
        protected void mnuItem_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "mnuReply":
                    {
                        // Reply stops here when no row is checked, leaving the grid unchanged.
                        if (fcnCheckStatus() == false)
                        {
                            return;
                        }
                        SubReplyTrx();
                        // Reloading from page 0 drops the rows just handled.
                        subUpLoadList(cboTrx_Type.SelectedItem.Value.ToString(), txtSerial_No.Text.Trim(), 0);
                        break;
                    }
                case "mnuQuery":
                    {
                        subUpLoadList(cboTrx_Type.SelectedItem.Value.ToString(), txtSerial_No.Text.Trim(), 0);
                        break;
                    }
                case "mnuClose":
                    {
                        Response.Redirect("~/Default.aspx");
                        break;
                    }
            }
        }
    }
}
