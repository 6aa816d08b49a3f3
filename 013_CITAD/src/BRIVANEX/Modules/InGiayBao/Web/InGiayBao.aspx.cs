/*
 * Lists interbank transfer transactions for one transaction date and prints notices for the rows
 * the user ticks. fncQuery builds a SQL query from the page filters, reformats the rows for
 * display, binds them to grvInGiayBao and enables or disables the print items of Menu1. Printing
 * runs fcnPrint, then bolCheck, then subPrintReport. subPrintReport checks each ticked row's MAC.
 * For an original it first marks the row printed through subUpdatePrinter, and for an incoming row
 * with a bad MAC it resets the row through subUpdateTrxStatusFalse. It then runs a second, wider
 * query, fills the report parameter arrays and hands everything to the report viewer page through
 * Session. Both queries read the sort column and direction that grvInGiayBao_Sorting keeps in
 * ViewState.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using System.Resources;
using System.Threading;
using BAOCAO_20;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Common;

namespace BRIVANEX.Modules.InGiayBao.Web
{
    public partial class InGiayBao1: System.Web.UI.Page
    {
        #region method
        /// <summary>
        /// In 
        /// </summary>
        /// <param name="i_blPrint"></param>
        private void fcnPrint(bool i_blPrint)
        {
            // Nothing is printed unless at least one grid row on the current page has its chkOne
            // checkbox ticked.
            bool blCheck = bolCheck();
            if (!blCheck)
            {
                // Falls back to the MORG114 text when no IGB0011 message is configured, so the
                // user always sees some error.
                if (clsCommon.fcnGetMessage("IGB0011") != null)
                    MessageBox1.Show("IGB0011: " + clsCommon.fcnGetMessage("IGB0011"), CITAD.Common.MessageBoxType.Error);
                else
                    MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), CITAD.Common.MessageBoxType.Error);
                return;
            }
            // subPrintReport overwrites this with the page's absolute URL just before it redirects
            // to the viewer.
            Session["BACKURL"] = "InGiayBao/InGiayBao.aspx";
            // mnuPrint with rdbNoPrint ticked prints originals, which marks the rows printed, and
            // with the other filter it prints copies. mnuReprint always passes false for the copy
            // flag. The report direction follows rdbDi.
            if (i_blPrint)
            {
                if (rdbNoPrint.Checked)
                    subPrintReport(this.rdbDi.Checked, false);
                else
                    subPrintReport(this.rdbDi.Checked, true);
            }
            else
                subPrintReport(this.rdbDi.Checked, false);
            // Reached only when subPrintReport returns without redirecting, for example when no
            // ticked row passed the MAC check, because Response.Redirect(string) ends the request.
            // The grid is then refreshed at page 0.
            fncQuery(0);
        }

        private void fncQuery(int intPageIndex)
        {
            // Turns the comma list of transaction types the user may access into a quoted SQL
            // list. For example, A,B becomes 'A','B' for the IN clause.
            string str_TRX_TYPE = "'" + clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.InGiayBao).Replace(",", "','") + "'";
            // The grid, the count label and the print items are cleared first, so a failed date
            // check leaves an empty list that cannot be printed.
            Menu1.Items[1].Enabled = false;
            Menu1.Items[2].Enabled = false;
            grvInGiayBao.DataSource = null;
            grvInGiayBao.DataBind();
            this.lblTong.Text = "0";
            // Resets the total label to a zero count, using the localized prefix and suffix
            // messages.
            this.lblTong.Text = clsCommon.fcnGetMessage("IGB000T") + ": 0 " + clsCommon.fcnGetMessage("IGB00T1");
            // The transaction date is mandatory, and the search stops here when it is blank.
            if (dtpNgayGD.Text.Trim() == "")
            {
                MessageBox1.Show("MORG122: " + clsCommon.fcnGetMessage("MORG122"), CITAD.Common.MessageBoxType.Error);
                return;
            }
            DateTime tempDate;
            // Only dd/MM/yyyy is accepted. The fixed-position Substring calls below depend on this
            // exact layout.
            if (dtpNgayGD.Text.Trim() != "" && !DateTime.TryParseExact(dtpNgayGD.Text.Trim(), "dd/MM/yyyy", null, System.Globalization.DateTimeStyles.None, out tempDate))
            {
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), CITAD.Common.MessageBoxType.Error);
                return;
            }
            clsDAL objConn = new clsDAL();
            // The substring function name depends on the database. MSSQL uses SUBSTRING, and
            // Oracle or any other type keeps SUBSTR.
            string DB_SUBSTR = "SUBSTR";
            if (objConn.DataBaseType == eDataBaseType.MSSQL)
                DB_SUBSTR = "SUBSTRING";
            else if (objConn.DataBaseType == eDataBaseType.ORACLE)
                DB_SUBSTR = "SUBSTR";
            //Giao dịch đi ở NH Phát lệnh và giao dịch đến ở NH NHAN
            string strSelect = "SELECT  '0' AS No,'' as LOAIGIAODICH,tblTrans.SERIAL_NO ,tblTrans.MSG_KEY ,tblTrans.RELATION_NO , tblCI.CI_CODE , tblCI.CI_NAME ,tblTrans.AMOUNT ,tblTrans.SD_TIME ,tblTrans.MSG_KEY  FROM TBLTRANSACTIONMSG_ORG tblTrans  ";
            // Only transaction types the logged-in user may access are listed. Every later clause
            // is appended with AND.
            string strWhere = " tblTrans.TRX_TYPE IN(" + str_TRX_TYPE + ") ";
            string strJoin = "";
            string DB_TRX_DATE = "";
            // Reorders the dd/MM/yyyy text into yyyyMMdd by taking characters 6–9, then 3–4, then
            // 0–1. TRX_DATE is compared as that string.
            DB_TRX_DATE = dtpNgayGD.Text.Trim().Substring(6, 4) + dtpNgayGD.Text.Trim().Substring(3, 2) + dtpNgayGD.Text.Trim().Substring(0, 2);
            strWhere += "AND tblTrans.TRX_DATE = '" + DB_TRX_DATE + "'";
            // Serial number and relation number are partial matches through LIKE with % on both
            // sides. Single quotes are doubled before the value goes into the SQL text.
            if (txtSoHieuGD.Text.Trim() != "")
                strWhere += "AND tblTrans.SERIAL_NO like '%" + txtSoHieuGD.Text.Trim().Replace("'", "''") + "%'";
            if (txtSoButtoan.Text.Trim() != "")
                strWhere += "AND tblTrans.RELATION_NO like '%" + txtSoButtoan.Text.Trim().Replace("'", "''") + "%'";

            // For outgoing rows the CI join uses R_CI_ID, so CI_CODE and CI_NAME show the
            // receiving bank. O_CI_ID must equal this bank's Application gstrCI_ID.
            if (rdbDi.Checked)
            {
                //NH nhan
                strJoin = strJoin + " INNER JOIN TBLCI_LIST tblCI ON tblTrans.R_CI_ID = tblCI.CI_ID ";
                // SUBSTR and SUBSTRING are 1-based, so characters 2–4 of RESPONSE_CODE must be 000
                // while the whole code is not 0000.
                strWhere += "AND " + DB_SUBSTR + "(tblTrans.RESPONSE_CODE,2,3) = '000' ";
                strWhere += "AND tblTrans.RESPONSE_CODE <> '0000' ";
                // Character 11 of TRX_STATUS is the print flag. '0' means not printed, and
                // subUpdatePrinter sets it to '1'. With neither print radio ticked, no print
                // filter is added.
                if (rdbNoPrint.Checked)
                    strWhere += "AND " + DB_SUBSTR + "(tblTrans.TRX_STATUS,11,1) = '0' ";
                else if (rdbPrinted.Checked)
                    strWhere += " AND " + DB_SUBSTR + "(tblTrans.TRX_STATUS,11,1) <> '0' ";
                strWhere += " AND tblTrans.O_CI_ID='" + Application["gstrCI_ID"].ToString() + "' ";
                if (this.txtOCI_Code.Text.Trim() != "")
                    strWhere += " AND TBLCI.CI_CODE Like '%" + this.txtOCI_Code.Text.Trim().Replace("'", "''") + "%' ";

            }
            else if (rdbDen.Checked)
            {
                //NH gui
                strJoin = strJoin + " INNER JOIN TBLCI_LIST tblCI ON tblTrans.O_CI_ID=tblCI.CI_ID ";
                // Incoming rows with PROCESS 8 or 13 are hidden. subUpdateTrxStatusFalse sets
                // PROCESS to 8, so rows it resets drop out of this list.
                strWhere += " AND NOT tblTrans.PROCESS IN (8,13) ";
                strWhere += " AND " + DB_SUBSTR + "(tblTrans.RESPONSE_CODE,2,3)='000' ";
                strWhere += " AND tblTrans.RESPONSE_CODE <> '0000' ";
                if (rdbNoPrint.Checked)
                    strWhere += " AND " + DB_SUBSTR + "(tblTrans.TRX_STATUS,11,1)= '0' ";
                else if (rdbPrinted.Checked)
                    strWhere += " AND " + DB_SUBSTR + "(tblTrans.TRX_STATUS,11,1)<> '0' ";
                // For incoming rows the CI join uses O_CI_ID, showing the sending bank, and the
                // receiver must be this bank.
                strWhere += " AND tblTrans.R_CI_ID='" + Application["gstrCI_ID"].ToString() + "' ";
                if (this.txtOCI_Code.Text.Trim() != "")
                    strWhere += " AND TBLCI.CI_CODE Like '%" + this.txtOCI_Code.Text.Trim().Replace("'", "''") + "%' ";
            }
            // The REFERENCE filter has three choices. rbCoTTNS keeps only rows whose REFERENCE
            // equals the literal and that have CONTENT_EX. rbKhongCoTTNS keeps rows with a
            // different or null REFERENCE. rbTatCaGiaoDich adds no condition.
            if(rbCoTTNS.Checked)
            {
                strWhere += " AND tblTrans.REFERENCE = 'IBPSVST000' AND tblTrans.CONTENT_EX is not null ";
            }else if(rbKhongCoTTNS.Checked)
            {
                strWhere += " AND ( tblTrans.REFERENCE <> 'IBPSVST000' OR tblTrans.REFERENCE is null ) ";
            }

            // strWhere starts with the TRX_TYPE clause, so the join and the WHERE clause are
            // always added.
            if (strWhere != String.Empty)
            {
                strSelect = strSelect + strJoin;
                strSelect = strSelect + " WHERE " + strWhere;
            }
            // The ORDER BY comes from the sort state saved in ViewState by grvInGiayBao_Sorting.
            // An empty string means the database's own row order is used.
            string strOrderTruvanTin = CitadSortGrid.OrderString(objConn.DataBaseType, ViewState);
            if (strOrderTruvanTin != "")
            {
                strSelect = strSelect + " ORDER BY " + strOrderTruvanTin;
            }
            DataSet dsTrvTin = new DataSet();
            dsTrvTin = objConn.fcnExecQuery(strSelect);
            // Each row gets a 1-based sequence number in result order. Its type label comes from
            // the first two characters of MSG_KEY, matched against two comma lists. A prefix found
            // in neither list leaves the label empty.
            if (dsTrvTin.Tables[0] != null)
            {
                if (dsTrvTin.Tables[0].Rows.Count > 0)
                {
                    int no = 0;
                    foreach (DataRow dr in dsTrvTin.Tables[0].Rows)
                    {
                        dr["No"] = (no + 1);
                        no++;
                        // MSG_KEY must be at least two characters long, or Substring throws.
                        string xx = dr["MSG_KEY"].ToString().Substring(0, 2);
                        if ("PA,LF,LN".IndexOf(xx) > -1)
                            dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg47");
                        else if ("HF,HP,PN,HN".IndexOf(xx) > -1)
                            dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg48");
                        // Amounts are replaced by formatted text for display. Null amounts are
                        // left as they are.
                        if (dr["AMOUNT"] != DBNull.Value)
                            dr["AMOUNT"] = clsCommon.fcnFomatAmount(dr["AMOUNT"]);
                        if (dr["SD_TIME"] != DBNull.Value){
                            // Only a 14-character yyyyMMddHHmmss value is shortened to its time
                            // part. For example, a value ending in 093015 shows as 09:30:15. Any
                            // other length is shown unchanged.
                            if (dr["SD_TIME"].ToString().Length==14)
                            {
                                string tem = dr["SD_TIME"].ToString().Substring(8, 2) + ":" + dr["SD_TIME"].ToString().Substring(10, 2) + ":" +
                                    dr["SD_TIME"].ToString().Substring(12, 2);
                                dr["SD_TIME"] = tem;
                            }
                        }
                    }
                    // Commits the display edits in the table before it is bound.
                    dsTrvTin.Tables[0].AcceptChanges();
                    grvInGiayBao.DataSource = dsTrvTin;
                    // The page index is set before DataBind, and the GridView pages the whole
                    // result set itself.
                    grvInGiayBao.PageIndex = intPageIndex;
                    grvInGiayBao.DataBind();
                    // On the not-printed list only item 1 is enabled. Otherwise item 2 also needs
                    // menu id 28 in the user's access list. The list is wrapped in commas so that
                    // an id such as 128 does not match 28.
                    if (rdbNoPrint.Checked)
                    {
                        Menu1.Items[1].Enabled = true;
                        Menu1.Items[2].Enabled = false;
                    }
                    else
                    {
                        int maChucNang = 28;
                        string sChucNang = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                        Menu1.Items[1].Enabled = true;
                        Menu1.Items[2].Enabled = sChucNang.Contains("," + maChucNang + ",");
                    }

                }
                {
                    // This block runs whether or not rows were found, so the label always shows
                    // the row count, including 0.
                    int i = dsTrvTin.Tables[0].Rows.Count;
                    lblTong.Text = clsCommon.fcnGetMessage("IGB000T") + ": " + i.ToString() + " " + clsCommon.fcnGetMessage("IGB00T1");
                }
            }
        }

        /// <summary>
        /// Marks one transaction as printed, and only while rdbNoPrint is ticked. For any other
        /// filter it returns true without touching the database. A false result makes
        /// subPrintReport leave that row out of the report.
        /// </summary>
        private bool subUpdatePrinter(string i_strMSG_KEY)
        {
            string strTrxStatus = "";
            if (rdbNoPrint.Checked)
                strTrxStatus = "11";
            else
                //Khong cap nhat tinh' trang. in giao dich
                return true;
            TBLTRANSACTIONMSG_ORGModule objTransMsgModule = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG objTransMsg = new TBLTRANSACTIONMSG_ORG();
            objTransMsgModule.BeginTransaction();
            int intAttempt = 0;
            while (intAttempt < 5)
            {
                try
                {
                    objTransMsgModule.BeginTransaction();
                    // The row is loaded inside a transaction. Any exception while loading rolls
                    // back and returns false, and a successful load leaves the loop.
                    objTransMsg = objTransMsgModule.GetById(i_strMSG_KEY, true);
                }
                catch (Exception exp)
                {
                    objTransMsgModule.Rollback();
                    intAttempt += 1;
                    clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdatePrinter", objTransMsg.SERIAL_NO + "Không cập nhật được tình trạng in giao dịch");
                    return false;
                }
                break;
            }
            try
            {
                //Danh dau den? da~ in
                //0:Chu+a in | 1: Da~ in                
                objTransMsg.TRX_STATUS = objTransMsg.TRX_STATUS.Substring(0, 10) + strTrxStatus + objTransMsg.TRX_STATUS.Substring(12, 3);
                string strMakeMessage = clsCommon.fcnMakeMessage(objTransMsg);
                // When no message text can be built, false is returned and nothing is written.
                if (strMakeMessage == "")
                {
                    clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdatePrinter", objTransMsg.SERIAL_NO + "MakeMessage null");
                    return false;
                }
                // The MAC is rebuilt from the message text, the new TRX_STATUS, PROCESS and the
                // inbound approval fields, so the stored MAC matches the changed status before
                // Update and Commit.
                objTransMsg.MAC = clsCommon.fcnCreateMAC(strMakeMessage, objTransMsg.TRX_STATUS, (int)objTransMsg.PROCESS, objTransMsg.APPR_IN_ID, objTransMsg.APPR_IN_TIME);
                //Update giao dich
                objTransMsgModule.Update(objTransMsg);
                objTransMsgModule.Commit();
                return true;
            }
            catch (Exception exp)
            {
                objTransMsgModule.Rollback();
                clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdatePrinter", objTransMsg.SERIAL_NO + "Không cập nhật được tình trạng in giao dịch");
                return false;
            }
        }

        /// <summary>
        /// Used for incoming rows whose MAC check failed. It sets PROCESS to 8 and TRX_STATUS to
        /// fifteen zeros, commits, and logs the serial number with the new values. PROCESS 8 hides
        /// the row from the incoming list in fncQuery.
        /// </summary>
        private void subUpdateTrxStatusFalse(string i_strMSG_KEY)
        {
            TBLTRANSACTIONMSG_ORGModule objTransMsgModule = new TBLTRANSACTIONMSG_ORGModule();
            TBLTRANSACTIONMSG_ORG objTransMsg = new TBLTRANSACTIONMSG_ORG();
            objTransMsgModule.BeginTransaction();
            int intAttempt = 0;
            while (intAttempt < 5)
            {
                try
                {
                    objTransMsgModule.BeginTransaction();
                    // If loading fails, the transaction is rolled back and the method returns
                    // without changing the row.
                    objTransMsg = objTransMsgModule.GetById(i_strMSG_KEY, true);
                }
                catch (Exception exp)
                {
                    objTransMsgModule.Rollback();
                    intAttempt += 1;
                    return;
                }
                break;
            }
            try
            {
                string strMakeMessage = clsCommon.fcnMakeMessage(objTransMsg);
                // The row is left unchanged and only a log line is written when fcnMakeMessage
                // returns an empty string.
                if (strMakeMessage == "")
                {
                    clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdateTrxStatusFalse", objTransMsg.SERIAL_NO + "MakeMessage null");
                    return;
                }
                objTransMsg.PROCESS = 8;
                objTransMsg.TRX_STATUS = "000000000000000";
                //Update giao dich
                objTransMsgModule.Update(objTransMsg);
                objTransMsgModule.Commit();
                string str = "SERIAL_NO:" + objTransMsg.SERIAL_NO + " PROCESS:" + objTransMsg.PROCESS + " TRX_STATUS:" + objTransMsg.TRX_STATUS;
                clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdateTrxStatusFalse GD sai MAC:", str);
            }
            catch (Exception exp)
            {
                // Any failure during the update is logged with the exception message and rolled
                // back. Nothing is reported back to the caller.
                clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdateTrxStatusFalse GD sai MAC Exception ", exp.Message);
                objTransMsgModule.Rollback();
            }

        }
        /// <summary>
        /// Returns true at the first row on the current grid page whose chkOne checkbox is ticked,
        /// and false when none is ticked or the grid is empty.
        /// </summary>
        private bool bolCheck()
        {
            for (int i = 0; i < grvInGiayBao.Rows.Count; i++)
            {
                GridViewRow row = grvInGiayBao.Rows[i];
                HtmlInputCheckBox chk = (HtmlInputCheckBox)row.FindControl("chkOne");
                if (chk.Checked)
                    return true;
            }
            return false;
        }
        /// <summary>
        /// In giay bao
        /// </summary>
        /// <param name="i_blIsOUT">Đi hay đến</param>
        /// <param name="i_blIsCopy">In bản sao hay bản chính</param>
        private void subPrintReport(bool i_blIsOUT, bool i_blIsCopy)
        {
            // Filters the ticked rows by MAC and print update, then reloads the rows that survive
            // with full sender, receiver and budget details. It fills 73 report parameters, stores
            // data and parameters in Session and redirects to the viewer. When no row survives, it
            // shows the bad-MAC serial numbers, or nothing, and returns.
            try
            {
                bool blIs_CI_TYPE_HS = false;
                TBLCI_LISTModule objCI_LISTModule = new TBLCI_LISTModule();
                TBLCI_LIST objCI = new TBLCI_LIST();
                // Loads this bank's own CI record. The receiver ID column (CMND_NguoiNhan) is kept
                // only when CI_TYPE is H and CI_CLASS is S.
                objCI = objCI_LISTModule.GetById(Convert.ToInt64(Application["gstrCI_ID"].ToString()));
                blIs_CI_TYPE_HS = (objCI.CI_TYPE == "H" && objCI.CI_CLASS == "S");
                string str_Select = "";
                string str_SerialSaiMAC = "";
                TBLTRANSACTIONMSG_ORGModule objTransMsgModule = new TBLTRANSACTIONMSG_ORGModule();
                TBLTRANSACTIONMSG_ORG objTransMsg ;
                clsDAL objConn = new clsDAL();
                 string DB_NAME_V = "NAME_V";
                // The transaction type name column switches from NAME_V to NAME_E when the session
                // language is en-US.
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                     DB_NAME_V = "NAME_E";
                }
                 //--26/09/2013: Mẫu báo cáo TTLNH-04 
                 string prKeyReport="rptInGiayBao.rpt";  
                 string DB_APPR_ID = "APPR_ID";
                 // The approving user is joined through APPR_ID for outgoing rows and APPR_IN_ID
                 // for incoming rows. Their USER_NAME fills CMND_NguoiNhan.
                 if (rdbDen.Checked)
                 {
                     DB_APPR_ID = "APPR_IN_ID";
                 }
                 // TBLCI_LIST is joined four times: sender, receiver and the two indirect banks.
                 // The inner joins keep only transactions where all four CI ids resolve. The
                 // empty-string columns are placeholders that the row loop fills from CONTENT_EX.
                 str_Select = @"
SELECT O.TAX_CODE AS MSG_KEY,O.TRX_DATE,TBLCI_LIST.CI_NAME AS TenNHGui, 
 TBLCI_LIST.CI_CODE AS MaNHGui, TBLCI_LIST_1.CI_CODE AS MaNHNhan, TBLCI_LIST_1.CI_NAME AS TenNHNhan, TBLCI_LIST_2.CI_CODE AS MaNHGuiUQ,   
 TBLCI_LIST_2.CI_NAME AS TenNHGuiUQ, TBLCI_LIST_3.CI_CODE AS MaNHNhanUQ,  
 TBLCI_LIST_3.CI_NAME AS TenNHNhanUQ,  O.APPR_ID AS MaKS,   
 S." + DB_NAME_V + @" AS LoaiGD, 
 O.SERIAL_NO AS SoHieuGD, O.MSG_KEY AS MSG_KEY_GD,
 O.RELATION_NO AS SoButoan,  
 O.SD_NAME AS TenNguoiGui, 
 O.SD_ADDR AS DiaChiNguoiGui,
 O.REFERENCE AS CMND_NguoiGui,
 O.SD_ACCNT AS TaiKhoan_NguoiGui,
 O.RV_NAME AS TenNguoiNhan,  
 O.RV_ADDR AS DiaChiNguoiNhan,  
 O.RV_ACCNT AS TaiKhoan_NguoiNhan,  
 O.CONTENT AS NoiDung,
 O.AMOUNT AS SoTien,  
 O.APPR_IN_TIME, O.REFERENCE, O.CONTENT_EX,  
 '' AS STH1,'' AS NDK1, '' AS MCH1, '' as STN1, '' AS STH2,'' AS NDK2, '' AS MCH2, '' as STN2, '' AS STH3,'' AS NDK3, '' AS MCH3, '' as STN3, 
 '' AS STH4,'' AS NDK4, '' AS MCH4, '' as STN4, '' AS STH5,'' AS NDK5, '' AS MCH5, '' as STN5,  
 '' AS STK1,'' AS NTK1, '' AS STH1, '' AS STK2,'' AS NTK2, '' AS STH2, '' AS STK3,'' AS NTK3, '' AS STH3, '' AS STK4,'' AS NTK4, '' AS STH4, 
 '' AS STK5,'' AS NTK5, '' AS STH5,'' AS MST, '' AS CQT, '' AS TCQ, '' AS XNK ,'' AS LTH, '' AS NNT,'' AS TNT, '' AS DNT, '' AS MDT, '' AS SKH, '' AS SMA, '' AS CQP, '' AS TKH,  
 O.SD_TIME,BALANCE_TIME AS ThoiGianNhan,'' AS TKNo,  
 '' AS TKCo,'' AS LenhChuyenCo,'' AS NgayGioLap_Label,O.TRX_DATE AS ThoiGianIn,  
 '' AS SoTienBangChu,O.O_CI_ID,O.R_CI_ID,  
 O.O_INDIRECT_ID,O.R_INDIRECT_ID,O.OPERT2, TBLUSER.USER_NAME AS CMND_NguoiNhan" +
 " FROM TBLTRANSACTIONMSG_ORG O INNER JOIN TBLSERVICE_LIST S ON O.TRX_TYPE = S.TRX_TYPE " + 
 " INNER JOIN TBLCI_LIST ON TBLCI_LIST.CI_ID = O.O_CI_ID "+ 
 " INNER JOIN TBLCI_LIST TBLCI_LIST_1 ON O.R_CI_ID = TBLCI_LIST_1.CI_ID "+  
 " INNER JOIN TBLCI_LIST TBLCI_LIST_2 ON O.O_INDIRECT_ID = TBLCI_LIST_2.CI_ID "+  
 " INNER JOIN TBLCI_LIST TBLCI_LIST_3 ON O.R_INDIRECT_ID = TBLCI_LIST_3.CI_ID " +  
 " LEFT JOIN TBLUSER ON TBLUSER.USER_ID = O." + DB_APPR_ID;
                // arrPara holds the report parameter names, and arrValue holds the value at the
                // same index. The report receives both arrays as a pair, so an index must not be
                // shifted in one without the other.
                string[] arrPara = new string[73];
                string[] arrValue = new string[73];
                arrPara[0] = "paraBanSao";
                arrPara[1] = "prThanhToanDienTuLienNganHang";
                arrPara[2] = "prMaKS";
                arrPara[3] = "prLoaiGiaoDich";
                arrPara[4] = "prSoButToan";
                arrPara[5] = "prThoiDiemTrungTamXL";
                arrPara[6] = "prMaNH";
                arrPara[7] = "prNguoiPhatLenh";
                arrPara[8] = "prNguoiNhanLenh";
                arrPara[9] = "prTaiKhoan";
                arrPara[10] = "prNganHang";
                arrPara[11] = "prNoiDung";
                arrPara[12] = "prSoTienBangSo";
                arrPara[13] = "prSoTienBangChu";
                arrPara[14] = "prKeToan";
                arrPara[15] = "prKiemSoat";
                arrPara[16] = "prChuTaiKhoan";
                arrPara[17] = "prDiaChi";
                arrPara[18] = "prCMND";
                arrPara[19] = "prSoHieuGiaoDich";
                arrPara[20] = "prNganHangGui";
                arrPara[21] = "prNganHangNhan";
                arrPara[22] = "prChuTaiKhoan";
                arrPara[23] = "prPageBreak";
                arrPara[24] = "prNumberCopy";
                arrPara[25] = "prMaSoThue";
                arrPara[26] = "prMauSo";
                arrPara[27] = "prREFERENCE";
                arrPara[28] = "prIsOut";
                arrPara[29] = "prTrxDate";
                arrPara[30] = "prSD_Time";
                arrPara[31] = "prMST";
                arrPara[32] = "prMaCQT";
                arrPara[33] = "prTenCQT";
                arrPara[34] = "prTaxType";
                arrPara[35] = "prTaxDate";
                arrPara[36] = "prSTK";
                arrPara[37] = "prNTK";
                arrPara[38] = "prCQP";
                arrPara[39] = "prTKH";
                arrPara[40] = "prTNT";
                arrPara[41] = "prDNT";
                arrPara[42] = "prMDT";
                arrPara[43] = "prSTK1";
                arrPara[44] = "prSTK2";
                arrPara[45] = "prSTK3";
                arrPara[46] = "prSTK4";
                arrPara[47] = "prSTK5";
                arrPara[48] = "prNTK1";
                arrPara[49] = "prNTK2";
                arrPara[50] = "prNTK3";
                arrPara[51] = "prNTK4";
                arrPara[52] = "prNTK5";
                arrPara[53] = "prSTH1";
                arrPara[54] = "prSTH2";
                arrPara[55] = "prSTH3";
                arrPara[56] = "prSTH4";
                arrPara[57] = "prSTH5";
                arrPara[58] = "prNDK1";
                arrPara[59] = "prNDK2";
                arrPara[60] = "prNDK3";
                arrPara[61] = "prNDK4";
                arrPara[62] = "prNDK5";
                arrPara[63] = "prMCH1";
                arrPara[64] = "prMCH2";
                arrPara[65] = "prMCH3";
                arrPara[66] = "prMCH4";
                arrPara[67] = "prMCH5";
                arrPara[68] = "prSTN1";
                arrPara[69] = "prSTN2";
                arrPara[70] = "prSTN3";
                arrPara[71] = "prSTN4";
                arrPara[72] = "prSTN5";
                ArrayList arrNoPrintID = new ArrayList();
                string strMSG_KEY = "";
                string strMSG_KEYIn = "";
                bool blIsMac = false;
                // Visits every grid row on the current page and handles only ticked ones. The
                // MSG_KEY is read from DataKeys, the row is reloaded and its MAC is checked before
                // it may be printed.
                foreach (GridViewRow gvr in grvInGiayBao.Rows)
                {
                    HtmlInputCheckBox checkRow = (HtmlInputCheckBox)gvr.FindControl("chkOne");
                    if (checkRow.Checked)
                    {
                        strMSG_KEYIn = grvInGiayBao.DataKeys[gvr.RowIndex].Value.ToString();
                        objTransMsg = objTransMsgModule.GetById(strMSG_KEYIn);
                        blIsMac = clsCommon.fcnCheckMAC(objTransMsg);
                        if (blIsMac)
                        {
                            // An original is printed only if marking it printed succeeded. A
                            // failed status update skips the row without an error message.
                            if (!i_blIsCopy)
                            {
                                //bán chính phải Cập nhật
                                bool isUpdatePrinter = subUpdatePrinter(strMSG_KEYIn);
                                if (!isUpdatePrinter)
                                    continue;
                            }
                            // Builds the key list with a leading comma, for example ,'k1','k2'.
                            // Substring(1) further down removes the first comma before the IN
                            // clause.
                            strMSG_KEY = strMSG_KEY + ",'" + strMSG_KEYIn + "'";
                            arrNoPrintID.Add(strMSG_KEYIn);
                        }
                        else
                        {
                            // An incoming row with a bad MAC is also reset by
                            // subUpdateTrxStatusFalse. An outgoing one is only logged. In both
                            // cases its serial number is collected for the error message and the
                            // row is skipped.
                            if (rdbDen.Checked)
                            {
                                string message="";
                                message = " O_CI_ID:" + objTransMsg.O_CI_ID + " R_CI_ID:" + objTransMsg.R_CI_ID + " SERIAL_NO:" + objTransMsg.SERIAL_NO + " DATE:" + objTransMsg.TRX_DATE;
                                subUpdateTrxStatusFalse(strMSG_KEYIn.ToString());
                                clsCommon.fcnWriteLogFileBankCode("InGiayBao.subPrintReport GD sai MAC => reUpdate status:", message);
                                str_SerialSaiMAC += ", '" + objTransMsg.SERIAL_NO + "'";
                            }
                            else
                            {
                                string message = "";
                                message = " O_CI_ID:" + objTransMsg.O_CI_ID + " R_CI_ID:" + objTransMsg.R_CI_ID + " SERIAL_NO:" + objTransMsg.SERIAL_NO + " DATE:" + objTransMsg.TRX_DATE;
                                clsCommon.fcnWriteLogFileBankCode("InGiayBao.subPrintReport GD đi sai MAC ", message);
                                str_SerialSaiMAC += ", '" + objTransMsg.SERIAL_NO + "'";
                            }
                            continue;
                        }
                    }
                }
                // With no printable row, the collected serial numbers are shown without their
                // leading ", " and the method returns before any redirect. If no serial was
                // collected either, it returns silently.
                if (strMSG_KEY == "")
                {
                    if(str_SerialSaiMAC!="")
                    {
                        if (rdbDen.Checked)
                        {
                            str_SerialSaiMAC= str_SerialSaiMAC.Substring(2);
                            MessageBox1.Show("MORG128: " + clsCommon.fcnGetMessage("MORG128") + " Hãy cập nhật lại file chứa các giao dịch này sau đó kiểm soát lại: " + str_SerialSaiMAC, CITAD.Common.MessageBoxType.Error);
                        }
                        else
                        {
                            str_SerialSaiMAC = str_SerialSaiMAC.Substring(2);
                            MessageBox1.Show("MORG128: " + clsCommon.fcnGetMessage("MORG128") + " Hãy kiểm tra lại các giao dịch này: " + str_SerialSaiMAC, CITAD.Common.MessageBoxType.Error);
                        }
                        
                    }
                    return;
                }
                strMSG_KEY = strMSG_KEY.Substring(1);
                str_Select = str_Select + " WHERE O.MSG_KEY IN (" + strMSG_KEY + ")";
                // Reuses the grid's sort. A CI_CODE sort is prefixed with TBLCI_LIST_1, the
                // receiver alias, because four joined CI tables share that column name.
                // RELATION_NO ascending is added as a second key unless it is already part of the
                // sort.
                string strOrder = CitadSortGrid.OrderString(objConn.DataBaseType, ViewState);
                if (strOrder != "")
                {
                    if (strOrder.Contains("CI_CODE"))//Sort theo NH nhận
                       strOrder = "TBLCI_LIST_1." + strOrder;
                    str_Select = str_Select + " ORDER BY " + strOrder;
                    if(!strOrder.Contains("RELATION_NO"))
                        str_Select = str_Select+", RELATION_NO ASC";
                }

                DataSet dsTrvTin = new DataSet();
                dsTrvTin = objConn.fcnExecQuery(str_Select);
                // The parameters are filled with localized caption texts. Most captions get a
                // trailing colon when the trimmed text does not already end in one. Each such
                // message must be non-empty after Trim, or Substring throws.
                arrValue[1] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
                arrValue[2] = clsCommon.fcnGetMessage("rptMaKS");
                if (arrValue[2].Trim().Substring(arrValue[2].Trim().Length - 1, 1) != ":")
                    arrValue[2] = arrValue[2] + ":";
                arrValue[3] = clsCommon.fcnGetMessage("rptLoaiGiaoDich");
                if (arrValue[3].Trim().Substring(arrValue[3].Trim().Length - 1, 1) != ":")
                    arrValue[3] = arrValue[3] + ":";
                arrValue[4] = clsCommon.fcnGetMessage("rptSoButToan");
                if (arrValue[4].Trim().Substring(arrValue[4].Trim().Length - 1, 1) != ":")
                    arrValue[4] = arrValue[4] + ":";
                arrValue[5] = clsCommon.fcnGetMessage("rptThoiDiemTrungTamXL");
                if (arrValue[5].Trim().Substring(arrValue[5].Trim().Length - 1, 1) != ":")
                    arrValue[5] = arrValue[5] + ":";
                arrValue[6] = clsCommon.fcnGetMessage("rptMaNH");
                if (arrValue[6].Trim().Substring(arrValue[6].Trim().Length - 1, 1) != ":")
                    arrValue[6] = arrValue[6] + ":";
                arrValue[7] = clsCommon.fcnGetMessage("rptNguoiPhatLenh");
                if (arrValue[7].Trim().Substring(arrValue[7].Trim().Length - 1, 1) != ":")
                    arrValue[7] = arrValue[7] + ":";
                arrValue[8] = clsCommon.fcnGetMessage("rptNguoiNhanLenh");
                if (arrValue[8].Trim().Substring(arrValue[8].Trim().Length - 1, 1) != ":")
                    arrValue[8] = arrValue[8] + ":";
                arrValue[9] = clsCommon.fcnGetMessage("rptTaiKhoan");
                if (arrValue[9].Trim().Substring(arrValue[9].Trim().Length - 1, 1) != ":")
                    arrValue[9] = arrValue[9] + ":";
                arrValue[10] = clsCommon.fcnGetMessage("rptTaiNH");
                if (arrValue[10].Trim().Substring(arrValue[10].Trim().Length - 1, 1) != ":")
                    arrValue[10] = arrValue[10] + ":";
                arrValue[11] = clsCommon.fcnGetMessage("rptNoiDung");
                if (arrValue[11].Trim().Substring(arrValue[11].Trim().Length - 1, 1) != ":")
                    arrValue[11] = arrValue[11] + ":";
                arrValue[12] = clsCommon.fcnGetMessage("rptSoTienBangSo");
                if (arrValue[12].Trim().Substring(arrValue[12].Trim().Length - 1, 1) != ":")
                    arrValue[12] = arrValue[12] + ":";
                arrValue[13] = clsCommon.fcnGetMessage("rptSoTienBangChu");
                if (arrValue[13].Trim().Substring(arrValue[13].Trim().Length - 1, 1) != ":")
                    arrValue[13] = arrValue[13] + ":";
                arrValue[14] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
                arrValue[15] = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper();
                arrValue[16] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();
                arrValue[17] = clsCommon.fcnGetMessage("rptDiaChiCMND");
                if (arrValue[17].Trim().Substring(arrValue[17].Trim().Length - 1, 1) != ":")
                    arrValue[17] = arrValue[17] + ":";
                arrValue[18] = clsCommon.fcnGetMessage("rptChuongLoaiKhoanMuc")+":";
                arrValue[19] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
                if (arrValue[19].Trim().Substring(arrValue[19].Trim().Length - 1, 1) != ":")
                    arrValue[19] = arrValue[19] + ":";
                arrValue[20] = clsCommon.fcnGetMessage("rptNganHangGui");
                if (arrValue[20].Trim().Substring(arrValue[20].Trim().Length - 1, 1) != ":")
                    arrValue[20] = arrValue[20] + ":";
                arrValue[21] = clsCommon.fcnGetMessage("rptNganHangNhan");
                if (arrValue[21].Trim().Substring(arrValue[21].Trim().Length - 1, 1) != ":")
                    arrValue[21] = arrValue[21] + ":";
                arrValue[22] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();
                // Parameter 0 carries the copy caption for copies and is empty for originals.
                if (i_blIsCopy)
                    arrValue[0] = clsCommon.fcnGetMessage("rptBanSao");
                else
                    arrValue[0] = "";
               
                // Characters 2–4 of this bank's CI_ID select the layout. For the three listed
                // codes, page-break and number-of-copies values come from ENV control settings,
                // with defaults when unset.
                string stB1001= Application["gstrCI_ID"].ToString();
               if (stB1001.Substring(2, 3) == "101" || stB1001.Substring(2, 3) == "701" 
                   || stB1001.Substring(2, 3) == "906")
                {
                    if (i_blIsOUT)
                    {
                        string IN_1TRANG_DI = CITAD.Common.clsCommon.fcnGetENVControl("IN_1TRANG_DI");
                        // An empty IN_1TRANG_DI setting falls back to 0. The copy counts for both
                        // original and copy fall back to 1.
                        arrValue[23] = String.IsNullOrEmpty(IN_1TRANG_DI) ? "0" : IN_1TRANG_DI;//--Mặc định không in tách
                        if (i_blIsCopy)
                        {
                            string IN_SOLIENBANSAO_DI = CITAD.Common.clsCommon.fcnGetENVControl("IN_SOLIENBANSAO_DI");
                            arrValue[24] = String.IsNullOrEmpty(IN_SOLIENBANSAO_DI) ? "1" : IN_SOLIENBANSAO_DI;//--Mặc định in 1 liên bản sao
                        }
                        else
                        {
                            string IN_SOLIENBANCHINH_DI = CITAD.Common.clsCommon.fcnGetENVControl("IN_SOLIENBANCHINH_DI");
                            arrValue[24] = String.IsNullOrEmpty(IN_SOLIENBANCHINH_DI) ? "1" : IN_SOLIENBANCHINH_DI;//--Mặc định in 1 liên bản chính
                        }
                    }
                    else
                    {
                        // This overload supplies 0 as the default page-break value for incoming
                        // prints.
                        arrValue[23] = CITAD.Common.clsCommon.fcnGetENVControl("IN_1TRANG_DEN", "0");//--Mặc định in tất cả trên 1 trang
                        if (i_blIsCopy)
                        {
                            string IN_SOLIENBANSAO_DEN = CITAD.Common.clsCommon.fcnGetENVControl("IN_SOLIENBANSAO_DEN");
                            arrValue[24] = String.IsNullOrEmpty(IN_SOLIENBANSAO_DEN) ? "1" : IN_SOLIENBANSAO_DEN;//--Mặc định in 1 liên bản sao
                        }
                        else
                        {
                            string IN_SOLIENBANCHINH_DEN = CITAD.Common.clsCommon.fcnGetENVControl("IN_SOLIENBANCHINH_DEN");
                            arrValue[24] = String.IsNullOrEmpty(IN_SOLIENBANCHINH_DEN) ? "1" : IN_SOLIENBANCHINH_DEN;//--Mặc định in 1 liên bản chính
                        }
                    }
                }
                else
                {
                    // Every other bank gets no page-break setting and a fixed count of 1 for
                    // outgoing or 2 for incoming.
                    arrValue[23] = "0";
                    arrValue[24] = i_blIsOUT ? "1" : "2";
                }
                //In mã số thuế
                if (Session["gstrLanguage"].ToString() == "en-US")
                {
                    arrValue[25] = "Tax code:";
                }
                else
                {
                    arrValue[25] = "Mã số thuế:";
                }
                //Mẫu số in
                arrValue[26] = "TTLNH-04";
                // Each result row is reformatted in place for the report: dates, debit and credit
                // captions, amount in words, time stamp and the budget fields parsed from
                // CONTENT_EX.
                foreach (DataRow dr in dsTrvTin.Tables[0].Rows)
                {
                    // When OPERT2 has no TBLOPERATION2 record, a REFERENCE starting with
                    // VSDGOVBOND keeps only its text from index 25 and parameter 27 is empty. When
                    // a record exists, such a value is cleared and the REFERENCE goes into
                    // parameter 27. DataRow column lookup ignores case, so cmnd_nguoigui finds
                    // CMND_NguoiGui.
                    string OPERT2 = dr["OPERT2"].ToString();
                    TBLOPERATION2 objTBLOPERATION2 = new TBLOPERATION2Module().GetById(OPERT2);
                    if (objTBLOPERATION2 == null)
                    {
                        if (dr["cmnd_nguoigui"].ToString().StartsWith("VSDGOVBOND"))
                            dr["cmnd_nguoigui"] = dr["cmnd_nguoigui"].ToString().Substring(25);
                        arrValue[27] = "";
                    }
                    else
                    {
                        if (dr["cmnd_nguoigui"].ToString().StartsWith("VSDGOVBOND"))
                            dr["cmnd_nguoigui"] ="";
                        arrValue[27] = dr["cmnd_nguoigui"].ToString();
                    }

                    // ThoiGianIn is selected from TRX_DATE, so normally the first branch reformats
                    // it to dd/MM/yyyy. An empty value falls back to TRX_DATE.
                    if (dr["ThoiGianIn"].ToString()!="")
                        dr["ThoiGianIn"] = clsCommon.fcnShortDateExact(dr["ThoiGianIn"].ToString()).ToString("dd/MM/yyyy");
                    else
                        dr["ThoiGianIn"] = clsCommon.fcnShortDateExact(dr["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
                    // For MSG_KEY prefixes PA, HP and PN, the order caption and the debit and
                    // credit account captions are swapped relative to every other prefix.
                    if (dr["MSG_KEY_GD"].ToString().Substring(0, 2) == "PA" || dr["MSG_KEY_GD"].ToString().Substring(0, 2) == "HP" || dr["MSG_KEY_GD"].ToString().Substring(0, 2) == "PN")
                    {

                        dr["LenhChuyenCo"] = clsCommon.fcnGetMessage("XBCLenhChuyenNo");
                        dr["TKNo"] = clsCommon.fcnGetMessage("XBCTKCo");
                        dr["TKCo"] = clsCommon.fcnGetMessage("XBCTKNo");
                    }
                    else
                    {
                        dr["LenhChuyenCo"] = clsCommon.fcnGetMessage("XBCLenhChuyenCo");
                        dr["TKNo"] = clsCommon.fcnGetMessage("XBCTKNo");
                        dr["TKCo"] = clsCommon.fcnGetMessage("XBCTKCo");
                    }
                    // The amount in words is built from the raw SoTien before it is replaced by
                    // formatted text on the next line, so this order must stay. vi-VN gets
                    // Vietnamese words plus đồng, any other language gets English plus VNĐ.
                    if (Session["gstrlanguage"].ToString() == "vi-VN")
                        dr["SoTienBangChu"] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(decimal.Parse(dr["SoTien"].ToString()))) + " đồng";
                    else
                        dr["SoTienBangChu"] = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(decimal.Parse(dr["SoTien"].ToString()), "ENGLISH")) + " VNĐ";
                    dr["SoTien"] = clsCommon.fcnFomatAmount(dr["SoTien"]);
                    
                    // Outside the H/S bank type, the approving user's name is blanked on the
                    // notice.
                    if (!blIs_CI_TYPE_HS)
                        dr["CMND_NguoiNhan"] = "";
                    // Outgoing notices show SD_TIME as full date and time, or the TRX_DATE when
                    // SD_TIME is empty.
                    if (i_blIsOUT)
                    {
                        dr["NgayGioLap_Label"] = clsCommon.fcnGetMessage("XBCNgayGioGui");
                        if (dr["SD_TIME"].ToString() != "")
                            dr["SD_TIME"] = clsCommon.fcnDateExact(dr["SD_TIME"].ToString()).ToString("dd/MM/yyyy HH:mm:ss");
                        else
                            dr["SD_TIME"] = clsCommon.fcnShortDateExact(dr["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
                    }
                    else
                    {
                        // Incoming notices take BALANCE_TIME first, then APPR_IN_TIME, then
                        // TRX_DATE, and label the value as the receive time.
                        dr["NgayGioLap_Label"] = clsCommon.fcnGetMessage("XBCNgayGioNhan");
                        dr["SD_TIME"] = dr["ThoiGianNhan"];
                        if (dr["SD_TIME"].ToString() != "")
                            dr["SD_TIME"] = clsCommon.fcnDateExact(dr["SD_TIME"].ToString()).ToString("dd/MM/yyyy HH:mm:ss");
                        else
                        {
                            dr["SD_TIME"] = dr["APPR_IN_TIME"];
                            if (dr["SD_TIME"].ToString() != "")
                                dr["SD_TIME"] = clsCommon.fcnDateExact(dr["SD_TIME"].ToString()).ToString("dd/MM/yyyy HH:mm:ss");
                            else
                                dr["SD_TIME"] = clsCommon.fcnShortDateExact(dr["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
                        }
                    }
                    // prIsOut is 1 for outgoing and 0 for incoming.
                    if (rdbDi.Checked)
                        arrValue[28] = "1";
                    else if (rdbDen.Checked)
                        arrValue[28] = "0";

                    // Budget details are read only when CONTENT_EX has text. Single VST tags fill
                    // row columns directly. Repeated VSTD tags are returned through vslTag and
                    // written to numbered columns 1 to 5.
                    String strText = dr["CONTENT_EX"].ToString();
                    if (!String.IsNullOrEmpty(strText))
                    {
                        List<string> vslTag = new List<string>();
                        // The transaction date and time parameters are taken from the first result
                        // row, after that row's SD_TIME has already been reformatted.
                        arrValue[29] = clsCommon.fcnShortDateExact(dsTrvTin.Tables[0].Rows[0]["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
                        arrValue[30] = dsTrvTin.Tables[0].Rows[0]["SD_TIME"].ToString();
                        
                        dr["TNT"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "TNT", ref vslTag);
                        dr["DNT"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "DNT", ref vslTag);
                        dr["MST"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "MST", ref vslTag);
                        dr["XNK"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "MDB", ref vslTag);
                        dr["CQT"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "CQT", ref vslTag);
                        dr["TCQ"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "TCQ", ref vslTag);
                        dr["SMA"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "STC", ref vslTag);
                        dr["CQP"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "SCT", ref vslTag);
                        dr["TKH"] = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "KCT", ref vslTag);
                        String LTH = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "LTH", ref vslTag);
                        if (!String.IsNullOrEmpty(LTH))
                        {
                            DataSet dsLTH = new DataSet();
                            // The LTH code is resolved to its NAME_V text from TBLVST_TAX. An
                            // unknown code leaves the LTH column empty.
                            dsLTH = objConn.fcnExecQuery("SELECT T.NAME_V FROM TBLVST_TAX T WHERE T.CODE='" + LTH.Replace("'", "''") + "'");
                            if (dsLTH.Tables.Count > 0 && dsLTH.Tables[0].Rows.Count > 0)
                            {
                                dr["LTH"] = dsLTH.Tables[0].Rows[0][0].ToString();
                            }
                        }
                        String TKN = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "TKN", ref vslTag);
                        // TKN values 01, 02 and 03 map to fixed texts. Any other value leaves MDT
                        // empty. KLN below maps 01 to 04 the same way into SKH.
                        if (TKN == "01")
                            dr["MDT"] = "Nộp vào NSNN";
                        else if (TKN == "02")
                            dr["MDT"] = "TK tạm thu ";
                        else if (TKN == "03")
                            dr["MDT"] = "TK thu hồi quỹ hoàn thuế GTGT";
                        String KLN = clsCommon.fcnGetValueXMLTag(strText, "VST", "", "KLN", ref vslTag);
                        if (KLN == "01")
                            dr["SKH"] = "Kiểm toán nhà nước";
                        else if (KLN == "02")
                            dr["SKH"] = "Thanh tra Tài chính";
                        else if (KLN == "03")
                            dr["SKH"] = "Thanh tra chính phủ";
                        else if (KLN == "04")
                            dr["SKH"] = "Cơ quan có thẩm quyền khác";
                        if (!String.IsNullOrEmpty(clsCommon.fcnGetValueXMLTag(strText, "VST", "", "NNT", ref vslTag)))
                        {
                            // Only the first eight characters of the NNT value are passed to
                            // subStringToDate.
                            dr["NNT"] = clsCommon.subStringToDate(clsCommon.fcnGetValueXMLTag(strText, "VST", "", "NNT", ref vslTag).Substring(0, 8));
                        }
                        Int32 i = 0;
                        // Each call refills vslTag with every occurrence of one repeated tag, and
                        // entry j goes to column j+1. Only columns 1 to 5 exist, and each
                        // parameter group has five slots starting at 43, 58, 63 and 68.
                        clsCommon.fcnGetValueXMLTag(strText, "VST", "VSTD", "STK", ref vslTag);
                        for (int j = 0; j < vslTag.Count; j++)
                        {
                            i = j + 1;
                            dr["STK" + i + ""] = vslTag[j].ToString();
                        }
                        clsCommon.fcnGetValueXMLTag(strText, "VST", "VSTD", "NTK", ref vslTag);
                        for (int j = 0; j < vslTag.Count; j++)
                        {
                            i = j + 1;
                            dr["NTK" + i + ""] = vslTag[j].ToString();
                        }
                        clsCommon.fcnGetValueXMLTag(strText, "VST", "VSTD", "NDN", ref vslTag);
                        // STH joins STK, NTK and NDN with "; ", skipping empty STK or NTK parts.
                        // For example, STK A, empty NTK and NDN B give A; B. With STK and NTK both
                        // empty the result is ; B.
                        for (int j = 0; j < vslTag.Count; j++)
                        {
                            i = j + 1;
                            dr["STH" + i + ""] = "";
                            if (!String.IsNullOrEmpty(dr["STK" + i + ""].ToString()))
                                dr["STH" + i + ""] = dr["STK" + i + ""].ToString();
                            if (!String.IsNullOrEmpty(dr["NTK" + i + ""].ToString()))
                                dr["STH" + i + ""] = dr["STH" + i + ""].ToString() + String.Format("; {0}",dr["NTK" + i + ""].ToString());
                            dr["STH" + i + ""] = dr["STH" + i + ""].ToString()+String.Format("; {0}",vslTag[j].ToString());
                            arrValue[43+j] = vslTag[j].ToString();
                        }
                        clsCommon.fcnGetValueXMLTag(strText, "VST", "VSTD", "MND", ref vslTag);
                        for (int j = 0; j < vslTag.Count; j++)
                        {
                            i = j + 1;
                            dr["NDK" + i + ""] = vslTag[j].ToString();
                            arrValue[58 + j] = vslTag[j].ToString();
                        }
                        clsCommon.fcnGetValueXMLTag(strText, "VST", "VSTD", "MCH", ref vslTag);
                        for (int j = 0; j < vslTag.Count; j++)
                        {
                            i = j + 1;
                            dr["MCH" + i + ""] = vslTag[j].ToString();
                            arrValue[63 + j] = vslTag[j].ToString();
                        }
                        clsCommon.fcnGetValueXMLTag(strText, "VST", "VSTD", "STN", ref vslTag);
                        for (int j = 0; j < vslTag.Count; j++)
                        {
                            i = j + 1;
                            // Amounts from the repeated STN tags are formatted the same way as the
                            // main amount, both in the row and in the parameters.
                            dr["STN" + i + ""] = clsCommon.fcnFomatAmount(vslTag[j].ToString());
                            arrValue[68 + j] = clsCommon.fcnFomatAmount(vslTag[j].ToString());
                        }

                    }
                }


                // Parameters that no branch filled become empty strings, so the report never
                // receives a null value.
                for (int j = 0; j < arrValue.Length; j++)
                    if (arrValue[j] == null)
                        arrValue[j] = "";
                dsTrvTin.Tables[0].AcceptChanges();
                // The dataset, report file name and parameter arrays are passed through Session to
                // XemBaoCao.aspx. BACKURL points back here so the viewer can return.
                Session["Data"] = dsTrvTin;
                Session["TenBaoCao"] = prKeyReport;
                Session["TenPara"] = arrPara;
                Session["GiaTriPara"] = arrValue;
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");
            }
            catch (Exception exc)
            {
                // Any failure is logged under the name InGiayBao.fcnPrint and then rethrown to the
                // page.
                clsCommon.fcnWriteLogFileBankCode("InGiayBao.fcnPrint", exc.Message);
                throw exc;
            }
        }

        /// <summary>
        /// Phục vụ in trực tiếp không phải qua form viewreport ở sự kiện in lại
        /// </summary>
        private void PrintReportToPDF()
        {
            // Rebuilds the report from the report name and parameters in Session, as left by
            // subPrintReport. It streams the report as a PDF attachment named rptInGiayBao instead
            // of going through the viewer page.
            clsBaoCao objclsBaoCao = new clsBaoCao();
            CrystalDecisions.CrystalReports.Engine.ReportDocument crpt = objclsBaoCao.fcnReportFromDataSet(Session["TenBaoCao"].ToString(), null, Session["TenPara"], Session["GiaTriPara"]);
            crpt.ExportToHttpResponse(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, Response, true, "rptInGiayBao");
        }
        #endregion
        #region Event
        protected void Page_Load(object sender, System.EventArgs e)
        {
            // The message box needs the page's script manager on every request, postbacks
            // included.
            MessageBox1.ScriptManager1 = ScriptManager1;
            if (!Page.IsPostBack)
            {
                // On first load, the grid page size comes from configuration. The date box is
                // filled from the yyyyMMdd business date in Application and turned into
                // dd/MM/yyyy, and an initial search runs.
                grvInGiayBao.PageSize = CITAD.Common.clsCommon.fcnGetGRID_SIZE();
                Menu1.Items[1].Enabled = false;
                Menu1.Items[2].Enabled = false;
                dtpNgayGD.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);
                fncQuery(0);
                dtpNgayGD.Focus();
            }
        }
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                // The page requires menu id 54 in the user's comma-wrapped access list. A missing
                // id, or any exception such as a missing login in Session, sends the user to
                // Default.aspx.
                int maChucNang = 54;
                string sChucNang = "," + CITAD.Common.clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!sChucNang.Contains("," + maChucNang + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception exp)
            {
                Response.Redirect("~/Default.aspx");
            }

        }
        /// <summary>
        /// The whole query is run again for the new page, since the grid is not kept between
        /// postbacks.
        /// </summary>
        protected void grvInGiayBao_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            grvInGiayBao.PageIndex = e.NewPageIndex;
            fncQuery(e.NewPageIndex);
        }
        protected void grvInGiayBao_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Each data row carries its MSG_KEY as an HTML attribute and calls the client-side
                // row_ChangeBackColor on hover.
                e.Row.Attributes.Add("msg_key", DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString());
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
            }
        }
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (e.Item.Value.ToString())
            {
                case "mnuClose":
                    // Passing false lets the rest of the request finish instead of ending it at
                    // the redirect.
                    Response.Redirect("~/Default.aspx",false);
                    break;
                case "mnuPrint":
                    fcnPrint(true);
                    break;
                case "mnuReprint":
                    fcnPrint(false);
                    break;
                case "mnuIquiry":
                    fncQuery(0);
                    break;
            }
        }
        /// <summary>
        /// Changing any filter disables both print items, so the user must search again before
        /// printing rows that match the new filters.
        /// </summary>
        protected void rdbDi_CheckedChanged(object sender, EventArgs e)
        {
            fcnUpdateUI();
        }
        protected void rdbDen_CheckedChanged(object sender, EventArgs e)
        {
            fcnUpdateUI();
        }
        protected void rdbNoPrint_CheckedChanged(object sender, EventArgs e)
        {
            fcnUpdateUI();
        }
        protected void rdbPrinted_CheckedChanged(object sender, EventArgs e)
        {
            fcnUpdateUI();
        }
        protected void dtpNgayGD_TextChanged(object sender, EventArgs e)
        {
            fcnUpdateUI();
        }
        private void fcnUpdateUI()
        {
            Menu1.Items[1].Enabled = false;
            Menu1.Items[2].Enabled = false;
        }
        /// <summary>
        /// Applies the session language to both culture settings before the page is processed.
        /// Without a language in Session, the defaults stay.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String langValue = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(langValue);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception objExp)
            {
                throw new Exception(objExp.Message);
            }
        }
        protected void grvInGiayBao_Sorting(object sender, GridViewSortEventArgs e)
        {
            // Clicking the same column again while it is sorted ascending switches it to
            // descending. Any other click keeps the direction the grid supplies.
            if ((e.SortExpression == (string)ViewState["_SortExpression"]) && ((SortDirection)ViewState["_SortDirection"] == System.Web.UI.WebControls.SortDirection.Ascending))
                e.SortDirection = System.Web.UI.WebControls.SortDirection.Descending;

            // AMOUNT is flagged for numeric sorting. Every other column clears the flag. Both
            // flags are stored for the sort helper.
            ViewState["_ConvertToNumber"] = false;
            if (e.SortExpression == "AMOUNT")
                ViewState["_ConvertToNumber"] = true;

            ViewState["_SortDirection"] = e.SortDirection;
            ViewState["_SortExpression"] = e.SortExpression;

            // Runs the query again with the new sort, keeping the current page.
            fncQuery(grvInGiayBao.PageIndex);
        }
        #endregion
    }
}
