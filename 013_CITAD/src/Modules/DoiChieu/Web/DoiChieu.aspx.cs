/*
 * Reconciles one day's successful transactions for the bank whose id is in
 * Application["gstrCI_ID"] by comparing rows read from TBLTRANSACTIONMSG_ORG (the CI side) with
 * rows from TBLHV_COMPARE or TBLLV_COMPARE (the RPC side). btnDoiChieu_Click checks the date, the
 * required files and the collect status, then clears the cached result and calls subShow. When
 * nothing is cached, subShow runs fcnCompare. fcnCompare builds both queries with fcnCreateSQL,
 * totals amounts with fcnCaculate, matches rows on SERIAL_NO and O_CI_ID, and checks matched pairs
 * field by field with fcnKiemTra. The result DataSet is cached in Session under C_DS_RESULT so
 * paging can rebind it, and a table of the differing rows goes to Session["ds"], which subPrint
 * passes to the report viewer. The direction radios (rdbdi, rdbDen) and the service radios are
 * read directly inside the query builders and the totals, so results depend on the control state
 * at the moment of the call.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using CITAD.Data;
using CITAD.Common;
using CITAD.Core.Domain;

namespace CITAD.Modules.DoiChieu.Web
{
    public partial class DoiChieu : System.Web.UI.Page
    {
        /// <summary>
        /// Session key for the full comparison DataSet, reused by paging so the database is not
        /// queried again. It is removed on first load, before each new comparison and on close.
        /// </summary>
        private const String C_DS_RESULT = "DS_COMPARE";
        /// <summary>
        /// Shared data-access object: fcnCompare runs both queries through it, and fcnCreateSQL
        /// reads its DataBaseType to choose the SQL dialect.
        /// </summary>
        clsDAL objDAL = new clsDAL();
        /// <summary>
        /// Used to turn the numeric bank id of the other party into the CI_CODE shown in each
        /// result row.
        /// </summary>
        private TBLCI_LISTModule moduleCIList = new TBLCI_LISTModule();
        TBLSERVICE_LISTModule mdService = new TBLSERVICE_LISTModule();
        /// <summary>
        /// Holds the comparison result for the current request only, because ASP.NET creates a new
        /// page instance for every request; results that must survive between requests are kept in
        /// Session instead.
        /// </summary>
        DataSet ds = new DataSet();
        /// <summary>
        /// Builds the CI-side SELECT in the same shape as the CI branch of fcnCreateSQL, but
        /// without MSG_KEY, and in the non-rdbdi branch it filters only on TRX_Status and PROCESS,
        /// not on RESPONSE_CODE.
        /// </summary>
        private string fcnCreatSQL_CI( string i_strService, string i_strCI_Date)
        {
            string s;
            s = "";
            s += " SELECT C.R_CI_ID, C.TRX_TYPE, C.O_CI_ID, C.RESPONSE_CODE, C.SERIAL_NO, C.O_INDIRECT_ID, ";
            s += " C.R_INDIRECT_ID, C.AMOUNT, C.SD_NAME, C.SD_ADDR, C.SD_ACCNT, C.RV_NAME, C.RV_ADDR, C.RV_ACCNT, ";
            s += " TBLSERVICE_LIST.SERV_CODE ";
            s += " FROM TBLTRANSACTIONMSG_ORG C ";
            s += "   INNER JOIN TBLSERVICE_LIST ON C.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE ";
            // The date is put inside quotes and compared with TRX_DATE as text, so it must already
            // be in the stored format.
            s += " WHERE TRX_DATE = '" + i_strCI_Date + "' ";
            // Direction decides which id column must equal this bank's id: O_CI_ID when rdbdi is
            // checked, R_CI_ID otherwise.
            if (rdbdi.Checked == true)
            {
                // long.Parse throws if the application value is not numeric, and ToString throws
                // if the entry is missing; either exception reaches the caller.
                s += " AND C.O_CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString());
                // SUBSTRING(x,2,3) takes characters 2 to 4 (1-based), so a code "1000" passes and
                // "0000" is removed by the last clause.
                s += " AND (SUBSTRING(C.TRX_Status,8,1) <> '0' AND SUBSTRING(C.RESPONSE_CODE,2,3) = '000' AND C.RESPONSE_CODE <> '0000') ";
            }
            else
            {
                s += " AND C.R_CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString());
                s += " AND SUBSTRING(C.TRX_Status,6,1) = '1' AND PROCESS <> 13 ";
            }
            // Any service value other than HV or LV adds no SERV_CODE filter, so every service of
            // the day is returned.
            if (i_strService == "HV")
            {
                s += " AND TBLSERVICE_LIST.SERV_CODE IN ('HF','HP','HN','PN') ";
            }
            else if (i_strService == "LV")
            {
                s += " AND TBLSERVICE_LIST.SERV_CODE IN ('LF','PA') ";
            }
            // Oracle spells the function SUBSTR with the same (text, start, length) arguments, so
            // a plain text replace converts the whole statement.
            if (new clsDAL().DataBaseType == eDataBaseType.ORACLE)
            {
                s = s.Replace("SUBSTRING", "SUBSTR");
            }
            return s;
        }

        /// <summary>
        /// Builds the RPC-side SELECT. Callers must pass HV or LV, because only those two values
        /// put a table name after FROM.
        /// </summary>
        private string fcnCreatSQL_RPC(string i_strService, string i_strCI_Date)
        {
            string s;
            s = "";
            s += " SELECT C.R_CI_ID, C.TRX_TYPE, C.O_CI_ID, C.RESPONSE_CODE, C.SERIAL_NO, C.O_INDIRECT_ID, ";
            s += " C.R_INDIRECT_ID, C.AMOUNT, C.SD_NAME, C.SD_ADDR, C.SD_ACCNT, C.RV_NAME, C.RV_ADDR, C.RV_ACCNT, ";
            s += " TBLSERVICE_LIST.SERV_CODE ";
            s += " FROM ";
            if (i_strService == "HV")
            {
                s += " TBLHV_COMPARE C ";
            }
            else if (i_strService == "LV")
            {
                s += " TBLLV_COMPARE C ";
            }
            s += " INNER JOIN TBLSERVICE_LIST ON C.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE ";
            // Unlike the CI query, the date column is qualified with the alias C here.
            s += " WHERE C.TRX_DATE = '" + i_strCI_Date + "' ";
            if (rdbdi.Checked == true)
            {
                s += " AND C.O_CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString());
            }
            else
            {
                s += " AND C.R_CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString());
            }
            // The same success filter applies in both directions. No SERV_CODE filter is added
            // because the chosen table already limits the rows to HV or LV.
            s += " AND SUBSTRING(C.RESPONSE_CODE,2,3)= '000' AND C.RESPONSE_CODE <> '0000' ";

            if (new clsDAL().DataBaseType == eDataBaseType.ORACLE)
            {
                s = s.Replace("SUBSTRING", "SUBSTR");
            }
            return s;
        }
        
        // 3 tham so đầu vào: CI/RPC, HV/LV, dateString (20070108)
        private string fcnCreateSQL(string DBpos, string Service, string i_strCI_Date)
        {
            // The catch only rethrows, so any failure while building the query, such as long.Parse
            // on a bad gstrCI_ID, reaches fcnCompare.
            try
            {
                string strSQL = "";

                // DBpos "CI" reads TBLTRANSACTIONMSG_ORG and "RPC" reads a compare table; any
                // other value returns an empty string.
                if(DBpos == "CI")
                {
                    // MSG_KEY is selected only on the CI side; the matching in fcnCompare and the
                    // field checks in fcnKiemTra do not read it.
                    strSQL += " SELECT C.MSG_KEY, C.R_CI_ID, C.TRX_TYPE, C.O_CI_ID, C.RESPONSE_CODE, C.SERIAL_NO, C.O_INDIRECT_ID, ";
                    strSQL += " C.R_INDIRECT_ID, C.AMOUNT, C.SD_NAME, C.SD_ADDR, C.SD_ACCNT, C.RV_NAME, C.RV_ADDR, C.RV_ACCNT, ";
                    strSQL += " TBLSERVICE_LIST.SERV_CODE FROM TBLTRANSACTIONMSG_ORG C ";
                    strSQL += " INNER JOIN TBLSERVICE_LIST ON C.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE ";
                    strSQL += " WHERE TRX_DATE = '" + i_strCI_Date + "'";

                    // Outgoing case (rdbdi): this bank is O_CI_ID and character 8 of TRX_Status
                    // must not be '0'. Otherwise this bank is R_CI_ID, character 6 must be '1' and
                    // PROCESS must not be 13. Both cases require a success response code.
                    if (rdbdi.Checked == true)
                    {
                        strSQL += " AND C.O_CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString()); 
                        strSQL += " AND SUBSTRING(C.TRX_Status,8,1) <> '0' ";
                        strSQL += " AND SUBSTRING(C.RESPONSE_CODE,2,3) = '000' ";
                        strSQL += " AND C.RESPONSE_CODE <> '0000' ";
                    }
                    else
                    {
                        strSQL += " AND C.R_CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString()); 
                        strSQL += " AND SUBSTRING(C.RESPONSE_CODE,2,3) = '000' ";
                        strSQL += " AND SUBSTRING(C.TRX_Status,6,1) = '1' ";
                        strSQL += " AND C.RESPONSE_CODE <> '0000' ";
                        strSQL += " AND PROCESS <> 13  ";
                    }
                    
                    // The two checks are independent ifs; a value other than HV or LV leaves the
                    // CI query without a service filter.
                    if (Service == "HV")
                    {
                        strSQL += " AND TBLSERVICE_LIST.SERV_CODE IN ('HF','HP','HN','PN') ";
                    }

                    if (Service == "LV")
                    {
                        strSQL += " AND TBLSERVICE_LIST.SERV_CODE IN ('LF','PA') "; //Low value credit transfer or A debit transfer
                    }
                }
                else if(DBpos == "RPC")
                {
                    strSQL = "";
                    strSQL += " SELECT C.R_CI_ID, C.TRX_TYPE, C.O_CI_ID, C.RESPONSE_CODE, C.SERIAL_NO, C.O_INDIRECT_ID, ";
                    strSQL += " C.R_INDIRECT_ID, C.AMOUNT, C.SD_NAME, C.SD_ADDR, C.SD_ACCNT, C.RV_NAME, C.RV_ADDR, C.RV_ACCNT, ";
                    strSQL += " TBLSERVICE_LIST.SERV_CODE ";
                    strSQL += " FROM ";
                    // As in fcnCreatSQL_RPC, only HV or LV produces a table after FROM, so the RPC
                    // branch needs one of them.
                    if (Service == "HV")
                    {
                        strSQL += " TBLHV_COMPARE C ";
                    }

                    if (Service == "LV")
                    {
                        strSQL += " TBLLV_COMPARE C ";
                    }
                    
                    strSQL += " INNER JOIN TBLSERVICE_LIST ON C.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE ";
                    strSQL += " WHERE C.TRX_DATE = '" + i_strCI_Date + "' ";

                    if (rdbdi.Checked == true)
                    {
                        strSQL += " AND C.O_CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString());
                    }
                    else
                    {
                        strSQL += " AND C.R_CI_ID = " + long.Parse(Application["gstrCI_ID"].ToString());
                    }

                    strSQL += " AND SUBSTRING(C.RESPONSE_CODE,2,3) = '000' AND C.RESPONSE_CODE <> '0000' "; // status of transaction is success
                }

                // Uses the shared objDAL field for the dialect check rather than a new clsDAL.
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    strSQL = strSQL.Replace("SUBSTRING", "SUBSTR");
                }

                // Each call returns a single SELECT with no ORDER BY, so fcnCompare can join two
                // results with UNION, which also drops rows that are identical in every column.
                return strSQL;                    
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Writes a running row number into cell 0 of each visible grid row, continuing across
        /// pages. For example, with PageSize 20 on PageIndex 2 the first row shows 41. It must run
        /// after DataBind, or the binding would replace the numbers.
        /// </summary>
        private void subLoadSTT()
        {
            try
            {
                int i = 1;
                int index = 0;
                for (int k = 0; k < grvDoiChieu.Rows.Count; k++)
                {
                    grvDoiChieu.Rows[k].Cells[index].Text = (grvDoiChieu.PageIndex * grvDoiChieu.PageSize + i).ToString();
                    i++;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Sums AMOUNT over the rows whose SERV_CODE falls in one of two code groups. Which group
        /// counts as debit depends on the direction radio, read here from rdbdi itself.
        /// </summary>
        private decimal fcnCaculate(Boolean Way, String Mode, DataSet Ds)
        {
            try
            {
                decimal result = 0;
                foreach (DataRow aDrow in Ds.Tables[0].Rows)
                {
                    // Any Mode other than "Debit" is treated as credit.
                    if (Mode == "Debit") // Debit
                    {
                        if (rdbdi.Checked == true)
                        {
                            // Contains is a substring test against the comma-separated text; for
                            // example, "PN" is found at the end of "HP,PA,PN".
                            if ("HP,PA,PN".Contains(aDrow["SERV_CODE"].ToString()))
                            {
                                // The column lookup by name is case-insensitive, so "Amount" finds
                                // AMOUNT. decimal.Parse uses the thread culture set in
                                // InitializeCulture, and a parse failure stops the whole
                                // comparison.
                                result = result + decimal.Parse(aDrow["Amount"].ToString());
                            }
                        }
                        else
                        {
                            // When rdbdi is not checked the groups swap: debit counts HF, LF and
                            // HN, and credit counts HP, PA and PN.
                            if ("HF,LF,HN".Contains(aDrow["SERV_CODE"].ToString()))
                            {
                                result = result + decimal.Parse(aDrow["Amount"].ToString());
                            }
                        }
                    }
                    else // Credit
                    {
                        if (rdbdi.Checked == true)
                        {
                            if ("HF,LF,HN".Contains(aDrow["SERV_CODE"].ToString()))
                            {
                                result = result + decimal.Parse(aDrow["Amount"].ToString());
                            }
                        }
                        else
                        {
                            if ("HP,PA,PN".Contains(aDrow["SERV_CODE"].ToString()))
                            {
                                result = result + decimal.Parse(aDrow["Amount"].ToString());
                            }
                        }
                    }
                }

                return result;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Re-enables the print button according to the user's PRINT right after every display.
        /// This undoes the disabling done by the input-change handlers once a fresh result is
        /// shown.
        /// </summary>
        private void subUpdateUI()
        {
            btnIn.Enabled = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), 51, "PRINT");

            // The header row is changed only when there are data rows, since an empty grid may
            // render no header to change.
            if (grvDoiChieu.Rows.Count > 0)
            {
                if (rdbDen.Checked == true)
                    grvDoiChieu.HeaderRow.Cells[1].Text = clsCommon.fcnGetMessage("rptNganHangGui");
                else
                    grvDoiChieu.HeaderRow.Cells[1].Text = clsCommon.fcnGetMessage("rptNganHangNhan");
            }
        }

        #region Compare
        /// <summary>
        /// Produces the result rows for the grid and fills o_CompareValue with counts and totals.
        /// It also stores a table of the differing rows in Session["ds"] for printing, on every
        /// return path.
        /// </summary>
        private DataSet fcnCompare(out CompareValue o_CompareValue)
        {
            // Created before the queries so each branch below can add its counts to it; the caller
            // reads it even when no differences are found.
            o_CompareValue = new CompareValue();
            try
            {
                // ParseExact accepts only dd/MM/yyyy and throws otherwise. btnDoiChieu_Click
                // validates the text first, but paging calls this again without checking.
                string strNgayGiaoDich = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(txtNgayGiaoDich.Text, "dd/MM/yyyy", new DateTimeFormatInfo()));

                string strCheckStatusCI_ID;

                // The CI_CODE shown is that of the other party: the queries fix O_CI_ID to this
                // bank when rdbdi is checked, so R_CI_ID identifies the counterpart, and the
                // reverse applies otherwise.
                if (rdbdi.Checked == true)
                    strCheckStatusCI_ID = "R_CI_ID";
                else
                    strCheckStatusCI_ID = "O_CI_ID";

                TBLCI_LIST objCIList = new TBLCI_LIST();

                DataSet dsCI = new DataSet();
                DataSet dsRPC = new DataSet();
                DataSet dsKetQua = new DataSet(); // luu ket qua doi chieu
                DataSet dsOrgCheckedDifferent = new DataSet();

                // The result table has four untyped columns; STT is left empty here and numbered
                // on screen by subLoadSTT.
                dsKetQua.Tables.Add("tblKetQua");
                DataColumnCollection dtCol = dsKetQua.Tables["tblKetQua"].Columns;
                dtCol.Add("STT");
                dtCol.Add("CI_CODE");
                dtCol.Add("Serial_no");
                dtCol.Add("ChuThichVN");

                // Clone copies only the schema, so the table of differences starts empty with the
                // same columns.
                dsOrgCheckedDifferent = dsKetQua.Clone();

                DataRow mydr;

                //  Doi chieu theo : TrxDate, (O/R)CI_ID, RESPONSE_CODE, SERIAL_NO, (O/R)INDIRECT_ID, AMOUNT, SD_NAME, SD_ADDR, SD_ACCNT, RV_NAME, RV_ADDR, RV_ACCNT, SERV_CODE
                String strSQL_CI = "";
                String strSQL_RPC = "";
                // The service radio picks LV, HV or both; for both, each side is the UNION of its
                // LV and HV queries.
                if (rdbgiatrithap.Checked == true)
                {
                    strSQL_CI = fcnCreateSQL("CI", "LV", strNgayGiaoDich);
                }
                else if (rdbgiatricao.Checked == true)
                {
                    strSQL_CI = fcnCreateSQL("CI", "HV", strNgayGiaoDich);
                }
                else if (rdbtatca.Checked == true)
                {
                    strSQL_CI = fcnCreateSQL("CI", "LV", strNgayGiaoDich) + " UNION " + fcnCreateSQL("CI", "HV", strNgayGiaoDich);
                }

                if (rdbgiatrithap.Checked == true)
                {
                    strSQL_RPC = fcnCreateSQL("RPC", "LV", strNgayGiaoDich);
                }
                else if (rdbgiatricao.Checked == true)
                {
                    strSQL_RPC = fcnCreateSQL("RPC", "HV", strNgayGiaoDich);
                }
                else if (rdbtatca.Checked == true)
                {
                    strSQL_RPC = fcnCreateSQL("RPC", "LV", strNgayGiaoDich) + " UNION " + fcnCreateSQL("RPC", "HV", strNgayGiaoDich);
                }

                // Both sides are read in full before any matching, and only Tables[0] of each
                // result is used.
                dsCI = objDAL.fcnExecQuery(strSQL_CI);// dsCI : Tap hop cac giao dich can kiem tra ( tu 2 file Org/Ver_CI)
                dsRPC = objDAL.fcnExecQuery(strSQL_RPC); // dsRPC : Tap hop cac giao dich can kiem tra ( tu 2 file LV_Compare/HV_Compare)

                // Thong ke luong giao dich
                o_CompareValue.TotalCI = dsCI.Tables[0].Rows.Count;
                o_CompareValue.TotalRPC = dsRPC.Tables[0].Rows.Count;
                // Debit and credit totals cover every fetched row on each side, matched or not.
                o_CompareValue.DebitCI = fcnCaculate(rdbdi.Checked, "Debit", dsCI);
                o_CompareValue.CreditCI = fcnCaculate(rdbdi.Checked, "Credit", dsCI);
                o_CompareValue.DebitRPC = fcnCaculate(rdbdi.Checked, "Debit", dsRPC);
                o_CompareValue.CreditRPC = fcnCaculate(rdbdi.Checked, "Credit", dsRPC);

                // kiem tra so luong giao dich.
                // Luong giao dich succ tu CI = 0 && Succ tu RPC = 0 => o_CompareValue.CINotRPC = o__CompareValue.RPCNotCI = 0
                // Luong giao dich succ tu CI >0 && Succ tu RPC = 0 => o_CompareValue.CINotRPC >0 o__CompareValue.RPC NotCI = 0
                // Luong giao dich succ tu CI =0 && Succ tu RPC > 0 => o_CompareValue.CINotRPC =0 o__CompareValue.RPC NotCI > 0

                if (dsCI.Tables[0].Rows.Count == 0 && dsRPC.Tables[0].Rows.Count == 0) // 1. So giao dich TU (2 file Compare cac dich vu can xu li) & (2 file Org YrCode/YrVer) == 0
                {
                    // Even with no rows, Session["ds"] is replaced, so a later print cannot show a
                    // previous comparison's differences.
                    Session["ds"] = dsOrgCheckedDifferent;
                    return dsKetQua;
                }

                // When the RPC side is empty, every CI row is reported as missing there with
                // message MORG106, and CINotRPC ends equal to the CI row count.
                if (dsCI.Tables[0].Rows.Count > 0 && dsRPC.Tables[0].Rows.Count == 0) // 2. So giao dich TU (2 file Compare cac dich vu can xu li) > 0 & (2 file Org/Ver_CI) == 0
                {
                    foreach (DataRow dr in dsCI.Tables[0].Rows)
                    {
                        o_CompareValue.CINotRPC ++;
                        mydr = dsKetQua.Tables[0].NewRow();

                        try
                        {
                            // Any exception from parsing the id or from the lookup leaves CI_CODE
                            // empty instead of aborting the comparison.
                            mydr["CI_CODE"] = moduleCIList.GetById(long.Parse(dr[strCheckStatusCI_ID].ToString())).CI_CODE;
                        }
                        catch
                        {
                            mydr["CI_CODE"] = "";
                        }

                        // "Serial_No" and the declared "Serial_no" refer to the same column,
                        // because DataTable column names are matched case-insensitively.
                        mydr["Serial_No"] = dr["Serial_No"].ToString();
                        mydr["ChuThichVn"] = clsCommon.fcnGetMessage("MORG106");
                        dsKetQua.Tables[0].Rows.Add(mydr);
                        // In this branch Session["ds"] and the returned DataSet end up as the same
                        // object, whereas the general case below copies rows into a separate
                        // table.
                        dsOrgCheckedDifferent = dsKetQua;
                    }
                    Session["ds"] = dsOrgCheckedDifferent;
                    return dsKetQua;
                }

                // When the CI side is empty, every RPC row is reported as missing from CI with
                // message MORG105.
                if (dsCI.Tables[0].Rows.Count == 0 && dsRPC.Tables[0].Rows.Count > 0) // 3. So giao dich TU (2 file Compare cac dich vu can xu li) = 0 & (2 file Org/Ver_CI) >  0
                {
                    foreach (DataRow dr in dsRPC.Tables[0].Rows)
                    {
                        o_CompareValue.RPCNotCI ++;
                        mydr = dsKetQua.Tables[0].NewRow();

                        try
                        {
                            mydr["CI_CODE"] = moduleCIList.GetById(long.Parse(dr[strCheckStatusCI_ID].ToString())).CI_CODE;
                        }
                        catch
                        {
                            mydr["CI_CODE"] = "";
                        }

                        mydr["Serial_No"] = dr["Serial_No"].ToString();
                        mydr["ChuThichVn"] = clsCommon.fcnGetMessage("MORG105");
                        dsKetQua.Tables[0].Rows.Add(mydr);

                        dsOrgCheckedDifferent = dsKetQua;
                    }

                    Session["ds"] = dsOrgCheckedDifferent;
                    return dsKetQua;
                }

                DataRow[] dr1; // tu CI
                DataRow dr2; // tu COMPARE
                DataRow drRPC;
                DataRow drCI;
                string ChuThichVN;
                
                //4. So giao dich TU (2 file Compare cac dich vu can xu li) >  0 & (2 file Org/Ver_CI) > 0. kiem tra tinh day du cua giao dich
                foreach (DataRow dr in dsCI.Tables[0].Rows)
                {
                    // dr1 : odsOrg, dr2 : yrCompare
                    dr1 = dsRPC.Tables[0].Select("SERIAL_NO=" + dr["SERIAL_NO"] + " AND O_CI_ID = " + dr["O_CI_ID"]);

                    // A CI row with no RPC partner increments CINotRPC and is written to both the
                    // result table and the table of differences.
                    if (dr1.Length == 0)
                    {
                        o_CompareValue.CINotRPC ++;
                        
                        mydr = dsKetQua.Tables[0].NewRow();

                        try
                        {
                            mydr["CI_CODE"] = moduleCIList.GetById(long.Parse(dr[strCheckStatusCI_ID].ToString())).CI_CODE;
                        }
                        catch
                        {
                            mydr["CI_CODE"] = "";
                        }

                        mydr["SERIAL_NO"] = dr["SERIAL_NO"].ToString();
                        mydr["ChuThichVn"] = clsCommon.fcnGetMessage("MORG106");
                        dsKetQua.Tables[0].Rows.Add(mydr);
                        //add vao dt chenh lech
                        drCI = dsOrgCheckedDifferent.Tables[0].NewRow();
                        drCI["CI_CODE"] = mydr["CI_CODE"];
                        drCI["SERIAL_NO"] = mydr["SERIAL_NO"];
                        drCI["ChuThichVn"] = mydr["ChuThichVn"];
                        dsOrgCheckedDifferent.Tables[0].Rows.Add(drCI);
                        
                    }
                    else //tim duoc
                    {
                        // If several RPC rows share the key, only the first is compared.
                        dr2 = dr1[0];
                        // A matched pair that differs increments NotCompare and uses fcnKiemTra's
                        // description as its note; pairs that agree add no row at all.
                        if (fcnKiemTra(dr, dr2, out ChuThichVN) == false)
                        {
                            o_CompareValue.NotCompare += 1;
                            mydr = dsKetQua.Tables[0].NewRow();

                            try
                            {
                                mydr["CI_CODE"] = moduleCIList.GetById(long.Parse(dr[strCheckStatusCI_ID].ToString())).CI_CODE;
                            }
                            catch
                            {
                                mydr["CI_CODE"] = "";
                            }

                            mydr["SERIAL_NO"] = dr["SERIAL_NO"].ToString();
                            mydr["ChuThichVn"] = ChuThichVN;
                            dsKetQua.Tables[0].Rows.Add(mydr);
                        
                            // them vao dt chenh lech
                            drRPC = dsOrgCheckedDifferent.Tables[0].NewRow();

                            drRPC["CI_CODE"] = mydr["CI_CODE"];
                            drRPC["SERIAL_NO"] = mydr["SERIAL_NO"];
                            drRPC["ChuThichVn"] = mydr["ChuThichVn"];
                            
                            dsOrgCheckedDifferent.Tables[0].Rows.Add(drRPC);
                        }
                    }
                }

                //5. So giao dich TU (2 file Compare cac dich vu can xu li) >  0 & (2 file Org/Ver_CI) > 0. kiem tra tinh day du cua giao dich
                foreach (DataRow dr in dsRPC.Tables[0].Rows)
                {
                    dr1 = dsCI.Tables[0].Select("SERIAL_NO=" + dr["SERIAL_NO"] + " AND O_CI_ID = " + dr["O_CI_ID"]);

                    if (dr1.Length == 0)
                    {
                        o_CompareValue.RPCNotCI ++;
                        mydr = dsKetQua.Tables[0].NewRow();

                        try
                        {
                            // Here dr is an RPC row; the RPC query selects both id columns, so
                            // strCheckStatusCI_ID exists in it too.
                            mydr["CI_CODE"] = moduleCIList.GetById(long.Parse(dr[strCheckStatusCI_ID].ToString())).CI_CODE;
                        }
                        catch
                        {
                            mydr["CI_CODE"] = "";
                        }

                        mydr["Serial_No"] = dr["Serial_No"].ToString();
                        mydr["ChuThichVn"] = clsCommon.fcnGetMessage("MORG105");
                        dsKetQua.Tables[0].Rows.Add(mydr);
                        //add vao dt chenh lech
                        drCI = dsOrgCheckedDifferent.Tables[0].NewRow();
                        drCI["CI_CODE"] = mydr["CI_CODE"];
                        drCI["SERIAL_NO"] = mydr["SERIAL_NO"];
                        drCI["ChuThichVn"] = mydr["ChuThichVn"];
                        dsOrgCheckedDifferent.Tables[0].Rows.Add(drCI);
                    }
                }
                
                // In this general case the grid result and the print table hold the same rows but
                // are separate DataSets.
                Session["ds"] = dsOrgCheckedDifferent;
                return dsKetQua;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Compares eight fields of a matched pair by their string form. For each field that
        /// differs, it adds a label and both values to per-side texts. It returns true with a
        /// success note only when all eight agree; otherwise it returns false with a note listing
        /// the differences.
        /// </summary>
        private bool fcnKiemTra(DataRow rowCI, DataRow rowRPC, out string ChuThichVN)
        {
            try
            {
                bool Amount = false;
                bool R_CI_ID = false;
                bool SD_NAME = false;
                bool SD_ACCNT = false;
                bool O_INDIRECT_ID = false;
                bool RV_NAME = false;
                bool RV_ACCNT = false;
                bool R_INDIRECT_ID = false;

                string strRPC = "";
                string strCI = "";

                // Assigned first so the out parameter is set on every path.
                ChuThichVN = "";

                // The comparison uses text, so equal amounts with different text forms, such as
                // 100 and 100.00, would count as different.
                if (rowCI["AMOUNT"].ToString() == rowRPC["AMOUNT"].ToString())
                {
                    Amount = true;
                }
                else
                {
                    // A missing session language casts to null and fails this test, so the English
                    // labels are the default.
                    if ((string)Session["gstrLanguage"] == "vi-VN")
                    {
                        strCI = strCI + " Số tiền: " + rowCI["AMOUNT"].ToString() + " , ";
                        strRPC = strRPC + " Số tiền: " + rowRPC["AMOUNT"].ToString() + " , ";
                    }
                    else
                    {
                        strCI = strCI + " Amount: " + rowCI["AMOUNT"].ToString() + " , ";
                        strRPC = strRPC + " Amount: " + rowRPC["AMOUNT"].ToString() + " , ";
                    }
                }

                if (rowCI["R_CI_ID"].ToString() == rowRPC["R_CI_ID"].ToString())
                {
                    R_CI_ID = true;
                }
                else
                {
                    if ((string)Session["gstrLanguage"] == "vi-VN")
                    {
                        strCI = strCI + " Ngân hàng nhận: " + rowCI["R_CI_ID"].ToString() + " , ";
                        strRPC = strRPC + " Ngân hàng nhận: " + rowRPC["R_CI_ID"].ToString() + " , ";
                    }
                    else
                    {
                        strCI = strCI + " ReceivingBank: " + rowCI["R_CI_ID"].ToString() + " , ";
                        strRPC = strRPC + " ReceivingBank: " + rowRPC["R_CI_ID"].ToString() + " , ";
                    }
                }


                if (rowCI["SD_NAME"].ToString() == rowRPC["SD_NAME"].ToString())
                {
                    SD_NAME = true;
                }
                else
                {
                    if ((string)Session["gstrLanguage"] == "vi-VN")
                    {
                        strCI = strCI + " Người gửi : " + rowCI["SD_NAME"].ToString() + " , ";
                        strRPC = strRPC + " Người gửi: " + rowRPC["SD_NAME"].ToString() + " , ";
                    }
                    else
                    {
                        strCI = strCI + " SD NAME: " + rowCI["SD_NAME"].ToString() + " , ";
                        strRPC = strRPC + " SD NAME: " + rowRPC["SD_NAME"].ToString() + " , ";
                    }
                }

                if (rowCI["SD_ACCNT"].ToString() == rowRPC["SD_ACCNT"].ToString())
                {
                    SD_ACCNT = true;
                }
                else
                {
                    if ((string)Session["gstrLanguage"] == "vi-VN")
                    {
                        strCI = strCI + " Tài khoản người gửi : " + rowCI["SD_ACCNT"].ToString() + " , ";
                        strRPC = strRPC + " Tài khoản người gửi : " + rowRPC["SD_ACCNT"].ToString() + " , ";
                    }
                    else
                    {
                        strCI = strCI + " Send account : " + rowCI["SD_ACCNT"].ToString() + " , ";
                        strRPC = strRPC + " Send account : " + rowRPC["SD_ACCNT"].ToString() + " , ";
                    }
                }

                if (rowCI["O_INDIRECT_ID"].ToString() == rowRPC["O_INDIRECT_ID"].ToString())
                {
                    O_INDIRECT_ID = true;
                }
                else
                {
                    if ((string)Session["gstrLanguage"] == "vi-VN")
                    {
                        strCI = strCI + " Ngân hàng người gửi : " + rowCI["O_INDIRECT_ID"].ToString() + " , ";
                        strRPC = strRPC + " Ngân hàng người gửi : " + rowRPC["O_INDIRECT_ID"].ToString() + " , ";
                    }
                    else
                    {
                        strCI = strCI + " O_INDIRECT_ID : " + rowCI["O_INDIRECT_ID"].ToString() + " , ";
                        strRPC = strRPC + " O_INDIRECT_ID: " + rowRPC["O_INDIRECT_ID"].ToString() + " , ";
                    }
                }

                if (rowCI["RV_NAME"].ToString() == rowRPC["RV_NAME"].ToString())
                {
                    RV_NAME = true;
                }
                else
                {
                    if ((string)Session["gstrLanguage"] == "vi-VN")
                    {
                        strCI = strCI + " Người nhận : " + rowCI["RV_NAME"].ToString() + " , ";
                        strRPC = strRPC + " Người nhận: " + rowRPC["RV_NAME"].ToString() + " , ";
                    }
                    else
                    {
                        strCI = strCI + " RV NAME: " + rowCI["RV_NAME"].ToString() + " , ";
                        strRPC = strRPC + " RV NAME: " + rowRPC["RV_NAME"].ToString() + " , ";
                    }
                }

                if (rowCI["RV_ACCNT"].ToString() == rowRPC["RV_ACCNT"].ToString())
                {
                    RV_ACCNT = true;
                }
                else
                {
                    if ((string)Session["gstrLanguage"] == "vi-VN")
                    {
                        strCI = strCI + " Tài khoản người nhận : " + rowCI["RV_ACCNT"].ToString() + " , ";
                        strRPC = strRPC + " Tài khoản người nhận : " + rowRPC["RV_ACCNT"].ToString() + " , ";
                    }
                    else
                    {
                        strCI = strCI + "  , RV account : " + rowCI["RV_ACCNT"].ToString() + " , ";
                        strRPC = strRPC + " RV account : " + rowRPC["RV_ACCNT"].ToString() + " , ";
                    }
                }

                if (rowCI["R_INDIRECT_ID"].ToString() == rowRPC["R_INDIRECT_ID"].ToString())
                {
                    R_INDIRECT_ID = true;
                }
                else
                {
                    if ((string)Session["gstrLanguage"] == "vi-VN")
                    {
                        strCI = strCI + " Ngân hàng người nhận : " + rowCI["R_INDIRECT_ID"].ToString() + " , ";
                        strRPC = strRPC + " Ngân hàng người nhận : " + rowRPC["R_INDIRECT_ID"].ToString() + " , ";
                    }
                    else
                    {
                        strCI = strCI + " R_INDIRECT_ID : " + rowCI["R_INDIRECT_ID"].ToString() + " , ";
                        strRPC = strRPC + " R_INDIRECT_ID: " + rowRPC["R_INDIRECT_ID"].ToString() + " , ";
                    }
                }

                // The nested checks are equivalent to requiring all eight flags to be true.
                if (Amount == true)
                {
                    if (R_CI_ID == true)
                    {
                        if (SD_NAME == true)
                        {
                            if (SD_ACCNT == true)
                            {
                                if (O_INDIRECT_ID == true)
                                {
                                    if (RV_NAME == true)
                                    {
                                        if (RV_ACCNT == true)
                                        {
                                            if (R_INDIRECT_ID == true)
                                            {
                                                if ((string)Session["gstrLanguage"] == "vi-VN")
                                                {
                                                    ChuThichVN = "Thành công";
                                                }
                                                else
                                                {
                                                    ChuThichVN = "Success";
                                                }

                                                return true;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                // The RPC values come first. For example, amounts of 100 at CI and 90 at RPC give
                // "Different RPC - CI: At RPC(  Amount: 90 ,  ) At CI(  Amount: 100 ,  ) ".
                if ((string)Session["gstrLanguage"] == "vi-VN")
                {
                    ChuThichVN = "Chênh lệch RPC - CI: tại RPC( " + strRPC + " ) Tại CI( " + strCI + " ) ";
                }
                else
                {
                    ChuThichVN = "Different RPC - CI: At RPC( " + strRPC + " ) At CI( " + strCI + " ) ";
                }
                return false;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        #endregion

        /// <summary>
        /// On a cache miss it runs the comparison, caches it, binds the grid and fills the summary
        /// labels. On a hit it only rebinds the cached set at the requested page, leaving the
        /// summary labels unchanged.
        /// </summary>
        private void subShow(int i_intPageIndex)
        {
            try
            {
                if (Session[C_DS_RESULT] == null)
                {
                    CompareValue myCompareValue = new CompareValue();
                    // The comparison also replaces Session["ds"], so printing afterwards uses this
                    // run's differences.
                    ds = fcnCompare(out myCompareValue);   // Call Funcion Compare
                    Session[C_DS_RESULT] = ds;

                    grvDoiChieu.DataSource = ds.Tables[0];
                    grvDoiChieu.PageIndex = i_intPageIndex;
                    grvDoiChieu.DataBind();

                    lblCount.Visible = true;
                    lblTongSo.Visible = true;
                    lblCount.Text = ds.Tables[0].Rows.Count.ToString();
                    // The count label and its caption are hidden when the result has no rows.
                    if (lblCount.Text.Equals("0"))
                    {
                        lblCount.Visible = false;
                        lblTongSo.Visible = false;
                    }

                    // Must follow DataBind, because the numbering writes into the rows that
                    // DataBind just created.
                    subLoadSTT();

                    //Show Comparepanel value
                    lblCreditCI.Text = clsCommon.fcnFomatAmount(myCompareValue.CreditCI.ToString());
                    lblCreditRPC.Text = clsCommon.fcnFomatAmount(myCompareValue.CreditRPC.ToString());
                    lblDebitCI.Text = clsCommon.fcnFomatAmount(myCompareValue.DebitCI.ToString());
                    lblDebitRPC.Text = clsCommon.fcnFomatAmount(myCompareValue.DebitRPC.ToString());
                    lbliCI.Text = myCompareValue.CINotRPC.ToString();
                    lbliCmp.Text = myCompareValue.NotCompare.ToString();
                    lbliRPC.Text = myCompareValue.RPCNotCI.ToString();
                    lblTotalCI.Text = myCompareValue.TotalCI.ToString();
                    lblTotalRPC.Text = myCompareValue.TotalRPC.ToString();

                }
                else
                {
                    // Binding a DataSet makes the GridView use its first table, the same tblKetQua
                    // that the miss branch binds directly.
                    grvDoiChieu.DataSource = (DataSet)Session[C_DS_RESULT];
                    grvDoiChieu.PageIndex = i_intPageIndex;
                    grvDoiChieu.DataBind();

                    lblCount.Visible = true;
                    lblTongSo.Visible = true;
                    lblCount.Text = ((DataSet)Session[C_DS_RESULT]).Tables[0].Rows.Count.ToString();
                    if (lblCount.Text.Equals("0"))
                    {
                        lblCount.Visible = false;
                        lblTongSo.Visible = false;
                    }

                    subLoadSTT();
                }

                subUpdateUI();
            }
            catch (Exception ex)
            {
                // Rewrapped with only the message, so the caller sees a plain Exception.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Fills two parallel arrays in which TenPara[i] names a report parameter and GiaTriPara[i]
        /// holds its value. Titles and captions are chosen by language and direction. The data
        /// comes from Session["ds"], and everything is passed to XemBaoCao.aspx through Session.
        /// </summary>
        private void subPrint()
        {
            try
            {
                // This local ds hides the page field of the same name.
                DataSet ds = new DataSet();
                
                string[] TenPara = new string[13];
                string[] GiaTriPara = new string[13];

                TenPara[0] = "TieuDe";
                TenPara[1] = "NgayGiaoDich";
                string NgayGiaoDich = txtNgayGiaoDich.Text;
                GiaTriPara[1] = NgayGiaoDich;

                TenPara[2] = "MaNganHang";
                // The same bank code fills both MaNganHang and CI_CODE.
                string strMaNganHang = clsCommon.fcnGetCICode_ByCI_ID(Application["gstrCI_ID"].ToString());
                GiaTriPara[2] = strMaNganHang;

                TenPara[3] = "DichVu";

                TenPara[4] = "lblNgayGiaoDich";
                TenPara[5] = "lblNganHang";
                TenPara[6] = "lblDichVu";
                TenPara[7] = "lblNHGui";
                TenPara[8] = "lblSoHieu";
                TenPara[9] = "lblChuThich";
                TenPara[10] = "lblSoTT";

                TenPara[11] = "CI_CODE";
                GiaTriPara[11] = strMaNganHang;

                TenPara[12] = "CI_VERSION";
                GiaTriPara[12] = clsCommon.fcnGetENVControl("CI_VERSION");

                // Any language other than vi-VN, including a missing one, falls to the English
                // texts.
                if ((string)Session["gstrLanguage"] == "vi-VN")
                {
                    if (rdbdi.Checked == true)
                    {
                        GiaTriPara[0] = "DANH SÁCH CÁC GIAO DỊCH CHÊNH LỆCH ĐI";
                    }
                    else
                    {
                        GiaTriPara[0] = "DANH SÁCH CÁC GIAO DỊCH CHÊNH LỆCH ĐẾN";
                    }

                    if (rdbgiatricao.Checked == true)
                    {
                        GiaTriPara[3] = "HV";
                    }
                    else if (rdbgiatrithap.Checked == true)
                    {
                        GiaTriPara[3] = "LV";
                    }
                    else
                    {
                        GiaTriPara[3] = "Tất cả(HV,LV)";
                    }

                    GiaTriPara[4] = "Ngày giao dịch";
                    GiaTriPara[5] = "Tên ngân hàng";
                    GiaTriPara[6] = "Loại dịch vụ";
                    if (rdbdi.Checked == true)
                    {
                        GiaTriPara[7] = "Ngân hàng nhận";
                    }
                    else
                    {
                        GiaTriPara[7] = "Ngân hàng gửi";
                    }

                    GiaTriPara[8] = "Số hiệu GD";
                    GiaTriPara[9] = "Chú thích";
                    GiaTriPara[10] = "STT";
                }
                else //en-US default
                {
                    if (rdbdi.Checked == true)
                    {
                        GiaTriPara[0] = " LIST OF DIFFERENCE OUTGOING TRANSACTION";
                    }
                    else
                    {
                        GiaTriPara[0] = "LIST OF DIFFERENCE INCOMING TRANSACTION";
                    }

                    if (rdbgiatricao.Checked == true)
                    {
                        GiaTriPara[3] = "HV";
                    }
                    else if (rdbgiatrithap.Checked == true)
                    {
                        GiaTriPara[3] = "LV";
                    }
                    else
                    {
                        GiaTriPara[3] = "All";
                    }

                    GiaTriPara[4] = "Trx Date";
                    GiaTriPara[5] = "Bank name";
                    GiaTriPara[6] = "Service";
                    if (rdbdi.Checked == true)
                    {
                        GiaTriPara[7] = "Receving bank";
                    }
                    else
                    {
                        GiaTriPara[7] = "Sending bank";
                    }

                    GiaTriPara[8] = "Serial no";
                    GiaTriPara[9] = "Note";
                    GiaTriPara[10] = "No";
                }
                // This is the table of differing rows from the last comparison in this session,
                // not the grid's cached result.
                ds = (DataSet)Session["ds"];
                //Gan ket qua query vao
                Session["Data"] = ds;
                //Gan ten param cua report
                Session["TenPara"] = TenPara;
                //Gan gia tri Param cua report
                Session["GiaTriPara"] = GiaTriPara;
                //Gan ten cua bao cao
                Session["TenBaoCao"] = "rptBCDoiChieuSoLieu.rpt";
                // Stored so the report viewer can send the user back to this page.
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");
            }
            catch(Exception ex)
            {
                throw ex;
            }
            
        }
        #region events
        /// <summary>
        /// The page size is set on every request, before any binding, so that paging and the row
        /// numbers in subLoadSTT use the configured size.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                grvDoiChieu.PageSize = clsCommon.fcnGetGRID_SIZE();
                if (!Page.IsPostBack)
                {
                    // A fresh visit discards any cached result, so the first comparison always
                    // queries the database.
                    Session.Remove(C_DS_RESULT);

                    //Get CI_DATE
                    string strCI_Date = Application["gstrCI_Date"].ToString();
                    // The default date comes from the application-wide CI date and is shown in the
                    // dd/MM/yyyy form that the compare code parses.
                    txtNgayGiaoDich.Text = clsCommon.fcnShortDateExact(strCI_Date).ToString("dd/MM/yyyy");

                    // The compare button depends on the user's COMPARE right for application id
                    // 51.
                    btnDoiChieu.Enabled = clsCommon.fcnGetActionRight(Session["gstrLoginID"].ToString(), 51, "COMPARE");
                    

                    txtNgayGiaoDich.Focus();

                }
            }
            catch
            {
            }
            
        }

        /// <summary>
        /// Sends users to the home page unless id 51 is in their menu access list, or if the check
        /// itself fails.
        /// </summary>
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                int intAppId = 51;
                // Commas are added around the list so the test matches whole items. For example,
                // "5,51,6" becomes ",5,51,6," and contains ",51,", while a list holding only 510
                // would not.
                string strAccessAppIdList = "," + clsCommon.fcnGetMenuAccess((string)System.Web.HttpContext.Current.Session["gstrLoginID"]) + ",";
                if (strAccessAppIdList.Contains("," + intAppId + ",") == false)
                {
                    Response.Redirect("~/Default.aspx");    // Redirect to Home Page
                }
            }
            catch (Exception)
            {
                Response.Redirect("~/Default.aspx");
            }
        }
        
        /// <summary>
        /// Checks run in order: date format, required files, then collect status. Any failure shows
        /// a message and returns before the cached result is cleared.
        /// </summary>
        protected void btnDoiChieu_Click(object sender, EventArgs e)
        {
            txtNgayGiaoDich.Text = txtNgayGiaoDich.Text.Trim();
            if (clsCommon.fcnValidDate(txtNgayGiaoDich.Text.Trim()) == false)
            {
                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20")    // Ngay giao dich khong hop le
                    , MessageBoxType.Error);
                return;
            }
            
            DateTime strShortNgayGiaoDich;

            strShortNgayGiaoDich = DateTime.ParseExact(txtNgayGiaoDich.Text, "dd/MM/yyyy", new DateTimeFormatInfo());

            // The yyyyMMdd form is used only for the file and collect checks below.
            string strNgayGiaoDich = strShortNgayGiaoDich.ToString("yyyyMMdd");
            string strCiID = Application["gstrCI_ID"].ToString();
            // Stays "ALL" when neither LV nor HV is chosen; in that case both the RLV_CR and
            // RHV_CR files are required.
            string strServiceType = "ALL";
            
            // radiobuton
            if (rdbgiatrithap.Checked == true) // LV
            {
                if (clsCommon.fcnCheckExistsFile(strNgayGiaoDich, "RLV_CR") == false)
                {
                    MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23") + " FILE RLV_CR "
                        , MessageBoxType.Error);
                    return;
                }
                strServiceType = "LV";
            }
            else if (rdbgiatricao.Checked == true) // HV
            {
                if (clsCommon.fcnCheckExistsFile(strNgayGiaoDich, "RHV_CR") == false)
                {
                    MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23") + " FILE RHV_CR "
                        , MessageBoxType.Error);
                    return;
                }
                strServiceType = "HV";
            }
            else // ALL
            {
                if (clsCommon.fcnCheckExistsFile(strNgayGiaoDich, "RLV_CR") == false)
                {
                    MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23") + " FILE RLV_CR "
                        , MessageBoxType.Error);
                    return;
                }
                if (clsCommon.fcnCheckExistsFile(strNgayGiaoDich, "RHV_CR") == false)
                {
                    MessageBox1.Show("SVMSG23: " + clsCommon.fcnGetMessage("SVMSG23") + " FILE RHV_CR "
                        , MessageBoxType.Error);
                    return;
                }
            }

            // rdbDen maps to "IN"; every other state maps to "OUT".
            string strInOut = (rdbDen.Checked == true) ? "IN" : "OUT";
            if (clsCommon.fcnCheckCollect(strNgayGiaoDich, strCiID, strServiceType, strInOut) == false)
            {
                MessageBox1.Show("MSG400: " + clsCommon.fcnGetMessage("MSG400")
                    , MessageBoxType.Error);
                return;
            }
            
            // Clearing the cache forces subShow to run a new comparison with the current inputs.
            Session.Remove(C_DS_RESULT);

            subShow(0);
        }

        protected void btnIn_Click(object sender, EventArgs e)
        {
            subPrint();
        }

        /// <summary>
        /// Paging reuses the cached result. If the session entry is gone, subShow recomputes with
        /// the current control values.
        /// </summary>
        protected void grvDoiChieu_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            subShow(e.NewPageIndex);
        }

        protected void grvDoiChieu_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Relies on a client-side row_ChangeBackColor function being available on the
                // page.
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this, true);");
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this, false);");
            }
        }

        /// <summary>
        /// Both session result sets are dropped. Redirect with false does not end the request
        /// immediately.
        /// </summary>
        protected void btnClose_Click(object sender, EventArgs e)
        {
            Session.Remove("ds");
            Session.Remove(C_DS_RESULT);
            Response.Redirect("../../", false);
        }

        protected void txtNgayGiaoDich_TextChanged(object sender, EventArgs e)
        {
            // Any change to an input disables printing until a new comparison runs and subUpdateUI
            // re-enables it, so an older Session["ds"] is not printed for new inputs.
            btnIn.Enabled = false;
        }

        protected void rdbdi_CheckedChanged(object sender, EventArgs e)
        {
            // Same rule as the date change: a direction change disables printing until the next
            // comparison.
            btnIn.Enabled = false;
        }

        protected void rdbDen_CheckedChanged(object sender, EventArgs e)
        {
            btnIn.Enabled = false;
        }

        protected void rdbgiatrithap_CheckedChanged(object sender, EventArgs e)
        {
            btnIn.Enabled = false;
        }

        protected void rdbgiatricao_CheckedChanged(object sender, EventArgs e)
        {
            btnIn.Enabled = false;
        }

        protected void rdbtatca_CheckedChanged(object sender, EventArgs e)
        {
            btnIn.Enabled = false;
        }
        #region Event ID Language
        /// <summary>
        /// Runs before controls load, so the session language sets the thread cultures used by
        /// parsing and formatting in this request. An unknown culture name throws, and the
        /// exception is rewrapped; with no session language the default culture stays.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(selectedLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = ci;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion
        #endregion
    }
}
