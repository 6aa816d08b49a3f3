/*
 * Builds a dashboard of today's counts of outgoing and incoming CITAD messages and received files,
 * and on a first load starts a background warm-up request for the report page. Page_Load runs the
 * same steps on every request: subLoadGiaoDichDi fills rows 1 to 11 of tblGiaoDichDi and a totals
 * row 12, subGiaoDichDen fills rows 1 to 9 of tblGiaoDichDen and a totals row 10, and
 * subLoadFileNhan fills four text boxes. Every query is scoped by the date in
 * Application["gstrCI_Date"], and most are also scoped by the institution id in
 * Application["gstrCI_ID"]. The per-row loaders append cells in a fixed order, and the totals
 * loops read those cells back by index, so the loaders must run before their totals.
 */
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using CITAD.Common;
using CITAD.Web.Common;
using CITAD.Controls;
using CITAD.Data;
using CITAD.Core.Domain;
using System.Globalization;
using System.Threading;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;





namespace CITAD.Web
{
    public partial class Default : System.Web.UI.Page
    {

        #region initiation form


        /// <summary>
        /// Registers a startup script that, on window load, sends one asynchronous GET to
        /// XemBaoCao.aspx?mode=init and sets the client variable v_isCIInit to true once the
        /// response completes (readyState 4).
        /// </summary>
        private void fcnInitClientEvent()
        {
            // The script tries the Msxml2 ActiveX object, then the older Microsoft one, and shows
            // an alert and stops if neither can be created. BASE_URL is resolved on the server, so
            // the request path is correct whatever folder the site runs under.
            string xscript = @"
                <script type=""text/javascript"">
                    var BASE_URL = '" + clsCommon.GetBaseURL(Request) + @"';

                    function InitReportForm()
                    {
                        var xmlHttp;
                        //Internet Explorer
                        try
                        {
                            xmlHttp = new ActiveXObject('Msxml2.XMLHTTP');
                            xmlHttpOp = new ActiveXObject('Msxml2.XMLHTTP');
                        }
                        catch (e)
                        {
                            try
                            {
                                xmlHttp = new ActiveXObject('Microsoft.XMLHTTP');
                                xmlHttpOp = new ActiveXObject('Microsoft.XMLHTTP');
                            }
                            catch (e)
                            {
                                alert('Your browser does not support AJAX!');
                                return false;
                            }
                        }
                        
                        xmlHttp.onreadystatechange = function()
                        {
                            if(xmlHttp.readyState==4)
                            {
                                v_isCIInit = true;
                            }
                        }
                        xmlHttp.open('GET', BASE_URL + 'Modules/ViewReport/XemBaoCao.aspx?mode=init',true);
                        xmlHttp.send(null);
                    }

                    window.onload = InitReportForm;
                </script>
                ";
            // Assigning window.onload replaces any onload handler set earlier. The fixed key "js"
            // means a second registration with the same type and key in one request adds no second
            // copy.
            ClientScript.RegisterStartupScript(this.Page.GetType(), "js", xscript);
        }
        #endregion

        //Cap nhat Du lieu Giao dich di theo CURRENT_DATE
        #region "Read Sent Transaction"
        //doc thong tin Giao dich di
        //tao chuoi SQL cho Giao dich di
        private string fcnCreatSQL_GiaoDichDi(string i_strTABLE_NAME, string i_strArrSERV_CODE)
        {
            // Turns a comma list into the inner part of a quoted SQL list: "X1,X2" becomes
            // "X1','X2", which the surrounding quotes in IN ('...') turn into IN ('X1','X2').
            string l_strARR_SERV_CODE = i_strArrSERV_CODE.Replace(",", "','");

            // The text keeps the placeholders {0}, {1} and {2} for the caller to fill. {0} sits
            // where a substring function name belongs, {1} is inside the quoted TRX_DATE value,
            // and {2} is compared with O_CI_ID. Each count is left with an open parenthesis, which
            // the SELECT list closes later.
            string l_strSQL_GiaoDichDi = @"
                (SELECT COUNT(MSG_KEY) 
                FROM " + i_strTABLE_NAME + @"
                WHERE TRX_DATE = '{1}'
            ";

            // Only the transaction table is filtered by the two-character service prefix of
            // MSG_KEY here. The other tables are matched on date, plus O_CI_ID where that applies.
            if (i_strTABLE_NAME == clsCITAD.TBLTRANSACTIONMSG_ORG)
                l_strSQL_GiaoDichDi += " AND {0}(MSG_KEY,1,2) IN ('" + l_strARR_SERV_CODE + "')";

            // The inquiry and cancel tables are not narrowed to the sending institution. Every
            // other table is narrowed by O_CI_ID = {2}.
            switch (i_strTABLE_NAME)
            {
                case clsCITAD.TBLINQ_TRX:
                case clsCITAD.TBLINQ_BALANCE:
                case clsCITAD.TBLINQ_OVERALL_LIMIT:
                case clsCITAD.TBLCANCEL_TRX:
                    break;
                default:
                    l_strSQL_GiaoDichDi += " AND O_CI_ID = {2} ";
                    break;
            }

            // Each status count reads one character of TRX_STATUS as a flag. Position 1 is
            // combined with PROCESS <> 1, and positions 2 and 4 stand alone. A row with TRX_STATUS
            // "1101" and PROCESS 0 is counted in all three.
            string l_strKiemTraCu = l_strSQL_GiaoDichDi + " AND {0}(TRX_STATUS,1,1) = '1' AND PROCESS <> 1";
            string l_strKhongThanhCong = l_strSQL_GiaoDichDi + " AND {0}(TRX_STATUS,2,1) = '1'";
            string l_strSaiLuuhanh = l_strSQL_GiaoDichDi + " AND {0}(TRX_STATUS,4,1) = '1'";

            // Counts queue rows still marked PROCESS = 'F' for the same date and prefixes. This
            // count ignores the table name and the institution id.
            string l_strQUEUE = @"
                (SELECT COUNT(MSG_KEY) 
                FROM " + clsCITAD.TBLMESSAGE_QUEUE + @"
                WHERE TRX_DATE = '{1}'
                    AND {0}(MSG_KEY,1,2) IN ('" + l_strARR_SERV_CODE + @"')
                    AND PROCESS = 'F'
            ";

            string l_strSelect = "SELECT ";
            l_strSelect += l_strSQL_GiaoDichDi + ") AS COL_TONGSO ,";
            l_strSelect += l_strKiemTraCu + ") AS COL_KTGD ,";
            l_strSelect += l_strKhongThanhCong + ") AS COL_KTLH ,";
            l_strSelect += l_strSaiLuuhanh + ") AS COL_KSLH ,";
            // Each subquery is closed and aliased, giving one result row of five counts:
            // COL_TONGSO, COL_KTGD, COL_KTLH, COL_KSLH, COL_CHOGUI.
            l_strSelect += l_strQUEUE + ") AS COL_CHOGUI \r\n\r\n            ;";

            return l_strSelect;
        }//ham tinh ket qua cua Giao dich di (tong so,kiem tra cu, khong thanh cong, sai luu hanh)
        /// <summary>
        /// Appends five cells to row i_strRowIndex of tblGiaoDichDi, in this order: row total,
        /// PROCESS 1 or 4, PROCESS 2 or 6, PROCESS 3, and the pending queue count. With bolType
        /// false, the third and fourth cells are blank (when rows exist) or left out of the totals.
        /// The totals loop reads Cells[1] to Cells[5], so each row must already hold one cell
        /// before these five are appended.
        /// </summary>
        private void subLoadGiaoDichDi(string strTableName, string strArrServ_Code, int i_strRowIndex, bool bolType)
        {
            ArrayList arrsGiaoDichDi = new ArrayList();
            try
            {
                clsDAL objDAL = new clsDAL();
                DataSet dstGiaoDichDi = new DataSet();
                string l_strTABLE_NAME = "";
                // Both values come from application state, so every user sees the same business
                // date and institution id.
                string l_strTRX_DATE = (string)Application["gstrCI_Date"];
                string l_strR_CI_ID = (string)Application["gstrCI_ID"];

                // The inquiry and cancel tables are filtered by date and prefix only. The other
                // tables also require O_CI_ID to equal the current institution id.
                switch (strTableName)
                {
                    case clsCITAD.TBLINQ_TRX:
                    case clsCITAD.TBLINQ_BALANCE:
                    case clsCITAD.TBLINQ_OVERALL_LIMIT:
                    case clsCITAD.TBLCANCEL_TRX:
                        l_strTABLE_NAME = "SELECT MSG_KEY, TRX_STATUS, PROCESS" + " FROM " + strTableName
                             + " WHERE TRX_DATE = '" + l_strTRX_DATE + @"' and SUBSTRING(MSG_KEY,1,2) IN('" + strArrServ_Code.Replace(",", "','") + "')";
                        break;
                    default:
                        l_strTABLE_NAME = "SELECT MSG_KEY, TRX_STATUS, PROCESS" + " FROM " + strTableName
                        + " WHERE O_CI_ID ='" + l_strR_CI_ID + "' and TRX_DATE = '" + l_strTRX_DATE + @"' and SUBSTRING(MSG_KEY,1,2) IN('" + strArrServ_Code.Replace(",", "','") + "')";
                        break;
                }                
                // The query is written with SUBSTRING and rewritten to SUBSTR when the data layer
                // reports an Oracle database.
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    l_strTABLE_NAME = l_strTABLE_NAME.Replace("SUBSTRING", "SUBSTR");
                }
                dstGiaoDichDi = objDAL.fcnExecQuery(l_strTABLE_NAME);

                // All counts after the first are taken in memory with DataTable.Select on the rows
                // already fetched, so each table needs only one database round trip.
                if (dstGiaoDichDi.Tables[0].Rows.Count > 0)
                {
                    arrsGiaoDichDi.Add(dstGiaoDichDi.Tables[0].Rows.Count);
                    string strCountPROCESS;
                    string strCountREFUSED;
                    string strCountERROR;

                    strCountPROCESS = "";
                    strCountREFUSED = "";
                    strCountERROR = "";
                    int intPROCESS = dstGiaoDichDi.Tables[0].Select(@"PROCESS = 1 OR PROCESS = 4").Length;
                    strCountPROCESS = intPROCESS.ToString();

                    // bolType false is used for the inquiry rows (9 to 11), which have no refused
                    // or error figures, so those cells stay blank.
                    if (bolType)
                    {
                        int intREFUSED = dstGiaoDichDi.Tables[0].Select(@"PROCESS = 2 OR PROCESS = 6").Length;
                        strCountREFUSED = intREFUSED.ToString();

                        int intERROR = dstGiaoDichDi.Tables[0].Select(@"PROCESS = 3").Length;
                        strCountERROR = intERROR.ToString();
                    }
                    else
                    {
                        strCountREFUSED = "";
                        strCountERROR = "";
                    }
                    arrsGiaoDichDi.Add(strCountPROCESS);
                    arrsGiaoDichDi.Add(strCountREFUSED);
                    arrsGiaoDichDi.Add(strCountERROR);
                }
                else
                {
                    // With no rows, numeric zeros are added. With bolType false, the last two
                    // become empty strings, which render as blank grey cells and are skipped by
                    // the totals.
                    arrsGiaoDichDi.Add(0);
                    arrsGiaoDichDi.Add(0);
                    if (bolType)
                    {
                        arrsGiaoDichDi.Add(0);
                        arrsGiaoDichDi.Add(0);
                    }
                    else
                    {
                        arrsGiaoDichDi.Add("");
                        arrsGiaoDichDi.Add("");
                    }
                }
                string l_strQUEUE = "SELECT COUNT(MSG_KEY) FROM " + clsCITAD.TBLMESSAGE_QUEUE + " WHERE TRX_DATE = '" + l_strTRX_DATE + @"' and SUBSTRING(MSG_KEY,1,2) IN('" + strArrServ_Code.Replace(",", "','") + "') and PROCESS='F'";

                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    l_strQUEUE = l_strQUEUE.Replace("SUBSTRING", "SUBSTR");
                }

                    // The queue count is read from the first column of the first row of the COUNT
                    // query and is always added as the fifth value.
                    arrsGiaoDichDi.Add(int.Parse(objDAL.fcnExecQuery(l_strQUEUE).Tables[0].Rows[0][0].ToString()));
                for (int i = 0; i < arrsGiaoDichDi.Count; i++)
                {
                    TableCell tblCell = new TableCell();
                    tblCell.Text = arrsGiaoDichDi[i].ToString();
                    // Odd row indexes get "main-row" and even ones "main-alternating", which gives
                    // striped rows. Blank values are then switched to "main-td2".
                    if (i_strRowIndex % 2 == 1)
                    {
                        tblCell.CssClass = "main-row";
                    }
                    else
                    {
                        tblCell.CssClass = "main-alternating";
                    }
                    if (tblCell.Text == "")
                    {
                        tblCell.CssClass = "main-td2";
                    }
                    tblGiaoDichDi.Rows[i_strRowIndex].Cells.Add(tblCell);
                }
                // When the ORG_READONLY environment setting equals clsCITAD.T, row 1's Cells[2]
                // (its PROCESS count) is shown as "0". This runs on every call, and the override
                // happens before subLoadGiaoDichDi() sums the columns, so the total in row 12 also
                // uses the 0.
                bool blnROG_READONLY = (clsCommon.fcnGetENVControl(clsSysParam.strORG_READONLY)) == clsCITAD.T ? true : false;
                if (blnROG_READONLY)
                {
                    tblGiaoDichDi.Rows[1].Cells[2].Text = "0";
                }
            }
            catch (Exception)
            {
            }
        } //ham lay du lieu theo chuoi SQL ham tinh tong so, kiem tra cu , khong tthanh cong, sai luu hanh 
    
        //hien thi Giao dich di
        private void subLoadGiaoDichDi()
        {
            // Row numbers are fixed: rows 1 to 11 of the markup table take one service group each,
            // and row 12 takes the totals. Adding a group means shifting these indexes and the
            // loop bound below.
            subLoadGiaoDichDi(clsCITAD.TBLTRANSACTIONMSG_ORG, clsCITAD.LF_HF_HN, 1, true);
            subLoadGiaoDichDi(clsCITAD.TBLTRANSACTIONMSG_ORG, clsCITAD.PA_HP_PN, 2, true);
            subLoadGiaoDichDi(clsCITAD.TBLPRE_AUTH_DEBITX, clsCITAD.LA_LU_HA_HU, 3, true);
            subLoadGiaoDichDi(clsCITAD.TBLCANCEL_TRX, clsCITAD.LC_HC, 4, true);
            subLoadGiaoDichDi(clsCITAD.TBLLETTER_MSG, clsCITAD.LM_HM, 5, true);
            subLoadGiaoDichDi(clsCITAD.TBLLETTER_MSGX, clsCITAD.LS_HS, 6, true);
            subLoadGiaoDichDi(clsCITAD.TBLFUND_RETURN, clsCITAD.LR_HR, 7, true);
            subLoadGiaoDichDi(clsCITAD.TBLFUND_RETURNX, clsCITAD.LE_HE_LT_HT, 8, true);
            // Inquiry tables pass false, so only their total, processed and queue columns carry
            // numbers.
            subLoadGiaoDichDi(clsCITAD.TBLINQ_TRX, clsCITAD.LI_HI, 9, false);
            subLoadGiaoDichDi(clsCITAD.TBLINQ_BALANCE, clsCITAD.BI, 10, false);
            subLoadGiaoDichDi(clsCITAD.TBLINQ_OVERALL_LIMIT, clsCITAD.OI, 11, false);

            // Sums each of the five value columns over rows 1 to 11 and skips blank cells. For
            // example, totals of 3, 0 and 2 in the first column of the only non-zero rows give 5
            // in row 12.
            for (int i = 1; i <= 5; i++)
            {
                int intCount = 0;

                for (int j = 1; j <= 11; j++)
                {
                    if (tblGiaoDichDi.Rows[j].Cells[i].Text.Trim() != "")
                    {
                        intCount = intCount + int.Parse(tblGiaoDichDi.Rows[j].Cells[i].Text.Trim());
                    }
                }

                TableCell tblCell = new TableCell();
                tblCell.CssClass = "main-td1";
                tblCell.Text = intCount.ToString();
                tblGiaoDichDi.Rows[12].Cells.Add(tblCell);
            }
        }
        #endregion

        //Giao dich den

        //tao chuoi SQL cho Giao dich den
        private string fcnCreatSQL_GiaoDichDen(string i_strTABLE_NAME, string i_strArrSERV_CODE, bool CanTraLoi)
        {
            // Same comma-to-quoted-list step as the outgoing builder. Here the base count filters
            // on the receiving institution R_CI_ID = {2}.
            string l_strARR_SERV_CODE = i_strArrSERV_CODE.Replace(",", "','");

            string l_strSQL_GiaoDichDen = @"
                (SELECT COUNT(MSG_KEY) 
                FROM " + i_strTABLE_NAME + @"
                WHERE TRX_DATE = '{1}'
                    AND R_CI_ID = {2}
            ";

            if (i_strTABLE_NAME == clsCITAD.TBLTRANSACTIONMSG_ORG)
                l_strSQL_GiaoDichDen += " AND {0}(MSG_KEY,1,2) IN ('" + l_strARR_SERV_CODE + "')";

            // For the two warning tables, the control count becomes "(0", which with the appended
            // ") AS ..." yields the constant column (0) AS COL_CHUAKIEMSOAT.
            string l_strKiemTraCu = "";
            switch (i_strTABLE_NAME)
            {
                case clsCITAD.TBLWARNING_BALANCE: 
                case clsCITAD.TBLWARNING_OVERALL_LIMIT: 
                    l_strKiemTraCu = "(0";
                    break;
                default:
                    // A '0' at position 6 of TRX_STATUS marks a message counted as not yet
                    // checked.
                    l_strKiemTraCu = l_strSQL_GiaoDichDen + " AND {0}(TRX_STATUS, 6, 1) = '0'";
                    break;
            }

            // Reply-needed counts use PROCESS = 7. For the transaction table they also require
            // AUTHORIZED = '1'. When CanTraLoi is false, the column becomes the constant (0).
            string l_strCanTraLoi = "";
            if (CanTraLoi)
            {
                switch (i_strTABLE_NAME)
                {
                    case clsCITAD.TBLTRANSACTIONMSG_ORG:
                        l_strCanTraLoi = l_strSQL_GiaoDichDen + " AND PROCESS = 7 ";
                        l_strCanTraLoi += " AND AUTHORIZED = '1' ";
                        break;
                    case clsCITAD.TBLLETTER_MSG:
                    case clsCITAD.TBLFUND_RETURN:
                        l_strCanTraLoi = l_strSQL_GiaoDichDen + " AND PROCESS = 7 ";
                        break;
                    
                    default:
                        break;
                }
            }
            else
            {
                l_strCanTraLoi = "(0";
            }

            // Produces one row with three columns: COL_TONGSO, COL_CHUAKIEMSOAT and
            // COL_CHUATAOTRALOI. The placeholders are still to be filled by the caller.
            string l_strSelect = "SELECT ";
            l_strSelect += l_strSQL_GiaoDichDen + ") AS COL_TONGSO ,";
            l_strSelect += l_strKiemTraCu + ") AS COL_CHUAKIEMSOAT ,";
            l_strSelect += l_strCanTraLoi + ") AS COL_CHUATAOTRALOI\r\n\r\n            ;";

            return l_strSelect;
        }//ham tinh tong so, kiem tra cu , cua sai luu hanh 

        //hien thi Giao dich den
        private void subLoadGiaoDichDen(string strTableName, string strArrServ_Code, int i_strRowIndex, int intTypeColumn)
        {
            // Appends three cells to row i_strRowIndex of tblGiaoDichDen: total, unchecked count,
            // and reply-needed count. intTypeColumn selects how many carry numbers: 3 fills all
            // three, 2 blanks the last, and 1 blanks both counts.
            ArrayList arrsGiaoDichDen = new ArrayList();

            try
            {
                clsDAL objDAL = new clsDAL();
                DataSet dstGiaoDichDen = new DataSet();

                string l_strTABLE_NAME = "";
                string l_strTRX_DATE = (string)Application["gstrCI_Date"];
                string l_strR_CI_ID = (string)Application["gstrCI_ID"] ;

                switch (strTableName)
                {
                    // Warning tables are read without an R_CI_ID filter and only MSG_KEY is
                    // fetched. This is enough because they are loaded with intTypeColumn 1, which
                    // needs only the row count.
                    case clsCITAD.TBLWARNING_BALANCE:
                    case clsCITAD.TBLWARNING_OVERALL_LIMIT:
                        l_strTABLE_NAME = "SELECT MSG_KEY " + " FROM " + strTableName                            
                        + " WHERE TRX_DATE = '" + l_strTRX_DATE + @"' and SUBSTRING(MSG_KEY,1,2) IN('" + strArrServ_Code.Replace(",", "','") + "')";
                        break;
                    // Only the transaction table also fetches AUTHORIZED, because its reply-needed
                    // filter below tests that column.
                    case clsCITAD.TBLTRANSACTIONMSG_ORG:
                        l_strTABLE_NAME = "SELECT MSG_KEY,TRX_STATUS, PROCESS, AUTHORIZED " + " FROM " + strTableName
                        + " WHERE R_CI_ID ='" + l_strR_CI_ID + "' and TRX_DATE = '" + l_strTRX_DATE + @"' and SUBSTRING(MSG_KEY,1,2) IN('" + strArrServ_Code.Replace(",", "','") + "')";
                        break;
                    default:
                        l_strTABLE_NAME = "SELECT MSG_KEY,TRX_STATUS, PROCESS " + " FROM " + strTableName
                        + " WHERE R_CI_ID ='" + l_strR_CI_ID + "' and TRX_DATE = '" + l_strTRX_DATE + @"' and SUBSTRING(MSG_KEY,1,2) IN('" + strArrServ_Code.Replace(",", "','") + "')";
                        break;
                }
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    l_strTABLE_NAME = l_strTABLE_NAME.Replace("SUBSTRING", "SUBSTR");
                }
                dstGiaoDichDen = objDAL.fcnExecQuery(l_strTABLE_NAME);

                if (dstGiaoDichDen.Tables[0].Rows.Count > 0)
                {
                    // DataTable.Select expressions support SUBSTRING with 1-based positions. These
                    // filters run in memory, so they keep SUBSTRING even on Oracle.
                    string strSub = "SUBSTRING"; // tao ra bien de chay cho day du

                    arrsGiaoDichDen.Add(dstGiaoDichDen.Tables[0].Rows.Count.ToString());
                    int intNOPROCESSING = 0, intUNPROCESSING = 0;

                    // For example, type 3 with 10 rows, 4 of which have '0' at TRX_STATUS position
                    // 6 and 2 of which have PROCESS 7, adds "10", "4", "2".
                    if (intTypeColumn == 3)
                    {
                        if (strTableName == clsCITAD.TBLTRANSACTIONMSG_ORG)
                        {
                            intNOPROCESSING = dstGiaoDichDen.Tables[0].Select(strSub + "(TRX_STATUS,6,1)='0'").Length;

                            intUNPROCESSING = dstGiaoDichDen.Tables[0].Select(@"PROCESS = 7 AND AUTHORIZED ='1'").Length;
                        }
                        else
                        {
                            intNOPROCESSING = dstGiaoDichDen.Tables[0].Select(strSub + "(TRX_STATUS,6,1)='0'").Length;

                            intUNPROCESSING = dstGiaoDichDen.Tables[0].Select(@"PROCESS = 7").Length;
                        }
                        arrsGiaoDichDen.Add(intNOPROCESSING.ToString());
                        arrsGiaoDichDen.Add(intUNPROCESSING.ToString());
                    }
                    else if (intTypeColumn == 2)
                    {
                        intNOPROCESSING = dstGiaoDichDen.Tables[0].Select(strSub + "(TRX_STATUS,6,1)='0'").Length;
                        arrsGiaoDichDen.Add(intNOPROCESSING.ToString());
                        arrsGiaoDichDen.Add("");
                    }
                    else if (intTypeColumn == 1)
                    {
                        arrsGiaoDichDen.Add("");
                        arrsGiaoDichDen.Add("");
                    }
                }
                else
                {
                    // With no rows, the cells that would carry numbers get "0" and the others get
                    // "", matching the blank pattern of each type.
                    if (intTypeColumn == 3)
                    {
                        arrsGiaoDichDen.Add("0");
                        arrsGiaoDichDen.Add("0");
                        arrsGiaoDichDen.Add("0");
                    }
                    else if (intTypeColumn == 2)
                    {
                        arrsGiaoDichDen.Add("0");
                        arrsGiaoDichDen.Add("0");
                        arrsGiaoDichDen.Add("");
                    }
                    else
                    {
                        arrsGiaoDichDen.Add("0");
                        arrsGiaoDichDen.Add("");
                        arrsGiaoDichDen.Add("");
                    }
                }

                // Uses the same striping and blank styling as the outgoing table, so blank cells
                // are skipped by the totals in subGiaoDichDen.
                for (int i = 0; i < arrsGiaoDichDen.Count; i++)
                {
                    TableCell tblCell = new TableCell();
                    tblCell.Text = arrsGiaoDichDen[i].ToString();
                    if (i_strRowIndex % 2 == 1)
                    {
                        tblCell.CssClass = "main-row";
                    }
                    else
                    {
                        tblCell.CssClass = "main-alternating";
                    }
                    if (tblCell.Text == "")
                    {
                        tblCell.CssClass = "main-td2";
                    }
                    tblGiaoDichDen.Rows[i_strRowIndex].Cells.Add(tblCell);
                }
            }
            catch (Exception ex)
            {
                // Errors pass to the caller. Page_Load then logs them and shows message MSG001.
                throw ex;
            }
        }
        /// <summary>
        /// Fixed rows 1 to 9 take one group each and row 10 takes the totals. Types 3 and 2
        /// alternate according to whether a group has a reply step.
        /// </summary>
        private void subGiaoDichDen()
        {
            subLoadGiaoDichDen(clsCITAD.TBLTRANSACTIONMSG_ORG, clsCITAD.LF_HF_HN, 1, 2);
            subLoadGiaoDichDen(clsCITAD.TBLTRANSACTIONMSG_ORG, clsCITAD.PA_HP_PN, 2, 3);
            subLoadGiaoDichDen(clsCITAD.TBLPRE_AUTH_DEBITX, clsCITAD.LA_LU_HA_HU, 3, 2);
            subLoadGiaoDichDen(clsCITAD.TBLLETTER_MSG, clsCITAD.LM_HM, 4, 3);
            subLoadGiaoDichDen(clsCITAD.TBLLETTER_MSGX, clsCITAD.LS_HS, 5, 2);
            subLoadGiaoDichDen(clsCITAD.TBLFUND_RETURN, clsCITAD.LR_HR, 6, 3);
            subLoadGiaoDichDen(clsCITAD.TBLFUND_RETURNX, clsCITAD.LE_HE_LT_HT, 7, 2);
            subLoadGiaoDichDen(clsCITAD.TBLWARNING_BALANCE, clsCITAD.WN, 8, 1);
            subLoadGiaoDichDen(clsCITAD.TBLWARNING_OVERALL_LIMIT, clsCITAD.OI, 9, 1);

            // Sums the three value columns over rows 1 to 9, skipping blank cells, into row 10.
            for (int i = 1; i <= 3; i++)
            {
                int intCount = 0;
                for (int j = 1; j <= 9; j++)
                {
                    if (tblGiaoDichDen.Rows[j].Cells[i].Text.Trim() != "")
                    {
                        intCount = intCount + int.Parse(tblGiaoDichDen.Rows[j].Cells[i].Text.Trim());
                    }
                }
                TableCell tblCell = new TableCell();
                tblCell.CssClass = "main-td1";
                tblCell.Text = intCount.ToString();
                tblGiaoDichDen.Rows[10].Cells.Add(tblCell);
            }
        }

        /// <summary>
        /// Fills the completed, pending and error counts of received files for the current date,
        /// then their sum. Failures are written to the log file and do not reach Page_Load.
        /// </summary>
        private void subLoadFileNhan()
        {
            try
            {
                String strSQL = "";
                clsDAL objDAL = new clsDAL();
                DataSet dst;
                decimal sum;

                // The three counts are separate rules: Update_Succ 'A' with FILE_STATUS '01',
                // Update_Succ 'N' with FILE_STATUS '00', and Update_Succ 'U' with any status.
                String l_CI_Date = Application["gstrCI_Date"].ToString();
                //so thu tuc hoan thanh
                strSQL = " SELECT COUNT(*) FROM tblFile_List WHERE TRX_DATE = '" + l_CI_Date + "' ";
                strSQL += " AND Update_Succ = 'A' ";
                strSQL += " AND FILE_STATUS = '01'";
                dst = objDAL.fcnExecQuery(strSQL);
                txtFileHoanThanh.Text = dst.Tables[0].Rows[0][0].ToString();

                //so thu tuc chua xu ly
                dst = new DataSet();
                strSQL = "";
                strSQL += " SELECT COUNT(*) FROM tblFile_List WHERE TRX_DATE = '" + l_CI_Date + "' ";
                strSQL += " AND Update_Succ = 'N'";
                strSQL += " AND FILE_STATUS = '00'";
                dst = objDAL.fcnExecQuery(strSQL);
                txtFileChuaXuLy.Text = dst.Tables[0].Rows[0][0].ToString();

                //so thu tuc xu ly bi loi
                strSQL = "";
                dst = new DataSet();
                strSQL += " SELECT COUNT(*) FROM tblFile_List WHERE TRX_DATE = '" + l_CI_Date + "' ";
                strSQL += " AND Update_Succ = 'U' ";
                dst = objDAL.fcnExecQuery(strSQL);
                txtFileLoi.Text = dst.Tables[0].Rows[0][0].ToString();

                //so thu tuc tong so
                sum = Convert.ToDecimal(txtFileHoanThanh.Text) + Convert.ToDecimal(txtFileChuaXuLy.Text) + Convert.ToDecimal(txtFileLoi.Text);
                // The total is the sum of the three displayed counts, so 5 completed, 2 pending
                // and 1 error show 8. Rows that match none of the three rules are not counted.
                txtFileTongSo.Text = sum.ToString();

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("Main.frmMain.subGetFileNhan", ex.Message);
            }
        }
        #region Page_Load
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // The warm-up script and hiding the master page's title panel are needed only on
                // the first GET. The panel's visibility is then kept across postbacks by view
                // state.
                if (!Page.IsPostBack)
                {
                    // The warm-up script is sent only while Application["FORM_LOADED_REPORT"] is
                    // unset.
                    if (Application["FORM_LOADED_REPORT"] == null)
                    {
                        fcnInitClientEvent();
                    }
                    //An linh vuc cap Menu
                    Panel pnlFormTitle = (Panel)Master.FindControl("pnlFormTitle");
                    pnlFormTitle.Visible = false;
                }
                // Cells added in code are not restored from view state, so all three sections are
                // rebuilt on every request, postbacks included.
                subLoadGiaoDichDi();

                subGiaoDichDen();

                subLoadFileNhan();
            }
            catch (Exception ex)
            {
                // Any failure in the loaders that rethrow ends up here. It is logged, and the user
                // sees message MSG001.
                clsCommon.fcnWriteLogFile("Default.Page_Load", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Info);
            }
        }
        #endregion

        #region InitializeCulture
        /// <summary>
        /// Applies the session's language as both the formatting culture and the resource culture
        /// before controls are built. Without a session value, the thread's existing culture stays.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string l_culture = (string)Session["gstrLanguage"];
                    // An unknown culture name throws here, and the catch passes it on to the
                    // caller.
                    CultureInfo ci = new CultureInfo(l_culture);
                    Thread.CurrentThread.CurrentCulture = ci;
                    Thread.CurrentThread.CurrentUICulture = ci;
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
