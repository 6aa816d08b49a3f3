/*
 * Runs the gateway monitoring page, where one transaction date drives five tabbed grids and a
 * printed summary. Menu clicks are routed by the active tab index: viewing collects the checked
 * rows of that tab's grid into three parallel session lists and redirects to the transaction view
 * page, while printing fills 55 paired report parameter names and values, stores them in session
 * and redirects to the report viewer. Closing clears the page's session keys before leaving. The
 * grid handlers number rows across pages, format times, hide checkboxes on rows without a relation
 * number, and rebuild the SQL filter from header controls and the date box when a grid changes
 * page.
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
using System.Xml.Linq;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;

namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
    public partial class frmCIGateWayProc : System.Web.UI.Page
    {
        #region Function And Subroutine Section

        // Refresh and show data
        private void fcnView(int i_intActiveTab)
        {
            // Counts the checked rows in the active grid. It is used only to leave early when
            // nothing is checked, so the session lists are rebuilt only when at least one row is
            // selected.
            int l_intRow = 0;
            int i = 0;

            // The tab index picks the grid: 0 outgoing transactions, 1 incoming transactions, 2
            // outgoing process, 3 incoming process, 4 outgoing file result. Any other index falls
            // through the switch and does nothing.
            switch (i_intActiveTab)
            {
                case 0:
                    // Outgoing Transaction
                    // Check one record for View
                    for (i = 0; i < dgvOutgoingTransaction.Rows.Count; i++)
                    {
                        // The checkbox sits in a template in cell 0. Rows whose relation number is
                        // blank have this checkbox hidden in RowDataBound, so they are not
                        // rendered and cannot be ticked.
                        if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)dgvOutgoingTransaction.Rows[i].Cells[0].FindControl("chkOneOutTrans")).Checked == true)
                        {
                            l_intRow = l_intRow + 1;
                        }
                    }

                    // With nothing checked the method returns before touching session or
                    // redirecting, so any lists stored by an earlier view stay in session
                    // unchanged.
                    if (l_intRow == 0)
                    {
                        return;
                    }

                    // New lists on every view, so earlier selections are not carried over. The
                    // three lists are parallel: entry n of each describes the same checked row.
                    _ArrayListTRX_DATE = new ArrayList();
                    _ArrayListO_CI_CODE = new ArrayList();
                    _ArrayListRELATION_NO = new ArrayList();

                    if (dgvOutgoingTransaction.Rows.Count > 0)
                    {
                        foreach (GridViewRow _grow in dgvOutgoingTransaction.Rows)
                        {
                            if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)_grow.FindControl("chkOneOutTrans")).Checked == true)
                            {
                                // Keys are read from DataKeys by RowIndex, so the grid's
                                // DataKeyNames must include TRX_DATE, O_CI_CODE and RELATION_NO.
                                // Rows are added in grid order: if rows 1 and 3 are checked, each
                                // list gets two entries, row 1's first.
                                _ArrayListTRX_DATE.Add(dgvOutgoingTransaction.DataKeys[_grow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(dgvOutgoingTransaction.DataKeys[_grow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListRELATION_NO.Add(dgvOutgoingTransaction.DataKeys[_grow.RowIndex]["RELATION_NO"].ToString());
                            }
                        }
                    }

                    // The selection is handed over only through these three session keys, and
                    // fcnRemoveSession clears them when the page is closed.
                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

                    // Passing false as the second argument ends the response without aborting the
                    // thread, so the rest of the page lifecycle still runs after this call.
                    Response.Redirect("frmTrxCore_View.aspx", false);
                    break;

                // Same steps as case 0, but on the incoming transaction grid and its chkOneInTrans
                // checkbox.
                case 1:
                    // Incoming Transaction
                    // Check one record for View
                    for (i = 0; i < dgvIncomingTransaction.Rows.Count; i++)
                    {
                        if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)dgvIncomingTransaction.Rows[i].Cells[0].FindControl("chkOneInTrans")).Checked == true)
                        {
                            l_intRow = l_intRow + 1;
                        }
                    }

                    if (l_intRow == 0)
                    {
                        return;
                    }

                    _ArrayListTRX_DATE = new ArrayList();
                    _ArrayListO_CI_CODE = new ArrayList();
                    _ArrayListRELATION_NO = new ArrayList();

                    if (dgvIncomingTransaction.Rows.Count > 0)
                    {
                        foreach (GridViewRow _grow in dgvIncomingTransaction.Rows)
                        {
                            if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)_grow.FindControl("chkOneInTrans")).Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(dgvIncomingTransaction.DataKeys[_grow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(dgvIncomingTransaction.DataKeys[_grow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListRELATION_NO.Add(dgvIncomingTransaction.DataKeys[_grow.RowIndex]["RELATION_NO"].ToString());
                            }
                        }
                    }

                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

                    Response.Redirect("frmTrxCore_View.aspx", false);

                    break;
                // Same steps on the outgoing process grid. It reuses the chkOneOutTrans ID, which
                // FindControl resolves inside each row's own naming container.
                case 2:
                    // Transaction by Outgoing Process (OutBox)
                    // Check one record for View
                    for (i = 0; i < grvOutgoingProcessByDB.Rows.Count; i++)
                    {
                        if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)grvOutgoingProcessByDB.Rows[i].Cells[0].FindControl("chkOneOutTrans")).Checked == true)
                        {
                            l_intRow = l_intRow + 1;
                        }
                    }

                    if (l_intRow == 0)
                    {
                        return;
                    }

                    _ArrayListTRX_DATE = new ArrayList();
                    _ArrayListO_CI_CODE = new ArrayList();
                    _ArrayListRELATION_NO = new ArrayList();

                    if (grvOutgoingProcessByDB.Rows.Count > 0)
                    {
                        foreach (GridViewRow _grow in grvOutgoingProcessByDB.Rows)
                        {
                            if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)_grow.FindControl("chkOneOutTrans")).Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(grvOutgoingProcessByDB.DataKeys[_grow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(grvOutgoingProcessByDB.DataKeys[_grow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListRELATION_NO.Add(grvOutgoingProcessByDB.DataKeys[_grow.RowIndex]["RELATION_NO"].ToString());
                            }
                        }
                    }

                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

                    Response.Redirect("frmTrxCore_View.aspx", false);

                    break;
                // Same steps on the incoming process grid, with the chkOneInTrans checkbox.
                case 3:
                    // Transaction by Incoming Process (InBox)
                    // Check one record for View
                    for (i = 0; i < grvIncomingProcessByDB.Rows.Count; i++)
                    {
                        if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)grvIncomingProcessByDB.Rows[i].Cells[0].FindControl("chkOneInTrans")).Checked == true)
                        {
                            l_intRow = l_intRow + 1;
                        }
                    }

                    if (l_intRow == 0)
                    {
                        return;
                    }

                    _ArrayListTRX_DATE = new ArrayList();
                    _ArrayListO_CI_CODE = new ArrayList();
                    _ArrayListRELATION_NO = new ArrayList();

                    if (grvIncomingProcessByDB.Rows.Count > 0)
                    {
                        foreach (GridViewRow _grow in grvIncomingProcessByDB.Rows)
                        {
                            if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)_grow.FindControl("chkOneInTrans")).Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(grvIncomingProcessByDB.DataKeys[_grow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(grvIncomingProcessByDB.DataKeys[_grow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListRELATION_NO.Add(grvIncomingProcessByDB.DataKeys[_grow.RowIndex]["RELATION_NO"].ToString());
                            }
                        }
                    }

                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

                    Response.Redirect("frmTrxCore_View.aspx", false);

                    break;
                // Same steps on the outgoing file result grid, whose checkbox has its own ID,
                // chkOneTrans_ByOutgoingFileResult.
                case 4:
                    // Check one record for View
                    for (i = 0; i < grvTrans_OutgoingFileResult.Rows.Count; i++)
                    {
                        if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)grvTrans_OutgoingFileResult.Rows[i].Cells[0].FindControl("chkOneTrans_ByOutgoingFileResult")).Checked == true)
                        {
                            l_intRow = l_intRow + 1;
                        }
                    }

                    if (l_intRow == 0)
                    {
                        return;
                    }
                    _ArrayListTRX_DATE = new ArrayList();
                    _ArrayListO_CI_CODE = new ArrayList();
                    _ArrayListRELATION_NO = new ArrayList();

                    if (grvTrans_OutgoingFileResult.Rows.Count > 0)
                    {
                        foreach (GridViewRow _grow in grvTrans_OutgoingFileResult.Rows)
                        {
                            if (((System.Web.UI.HtmlControls.HtmlInputCheckBox)_grow.FindControl("chkOneTrans_ByOutgoingFileResult")).Checked == true)
                            {
                                _ArrayListTRX_DATE.Add(grvTrans_OutgoingFileResult.DataKeys[_grow.RowIndex]["TRX_DATE"].ToString());
                                _ArrayListO_CI_CODE.Add(grvTrans_OutgoingFileResult.DataKeys[_grow.RowIndex]["O_CI_CODE"].ToString());
                                _ArrayListRELATION_NO.Add(grvTrans_OutgoingFileResult.DataKeys[_grow.RowIndex]["RELATION_NO"].ToString());
                            }
                        }
                    }

                    Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
                    Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
                    Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

                    Response.Redirect("frmTrxCore_View.aspx", false);
                    break;
            }
        }

        // Print report
        private void fcnPrint()
        {
            // The date text is converted once. This string is passed to every count and amount
            // query below and is converted back for display at parameter 37.
            string l_strTransDate = DateToString(txtDate.Text);

            // Information of the bank itself
            string l_strIBAN = "";
            TBLCI_LISTModule UsrTBLCI_LIST = new TBLCI_LISTModule();
            CITAD.Core.Domain.TBLCI_LIST cls_TBLCI_LIST = new TBLCI_LIST();
            // Looks up the bank's own record using the BANK_ID environment setting. long.Parse
            // throws if that setting is not numeric.
            cls_TBLCI_LIST = UsrTBLCI_LIST.GetById(long.Parse(clsCommon.fcnGetENVControl("BANK_ID").ToString()));

            if (cls_TBLCI_LIST != null)
            {
                // Builds the bank label as "CODE - NAME". If no record is found, the label stays
                // an empty string and the report shows a blank bank.
                l_strIBAN = l_strIBAN + cls_TBLCI_LIST.CI_CODE + " - " + cls_TBLCI_LIST.CI_NAME;
            }

            // Get TransMethod
            string strTransMethod = string.Empty;
            if (Session["_TransMethod"] != null)
            {
                strTransMethod = Session["_TransMethod"].ToString();
            }

            // Set Name Parameter to Display on Report
            string[] strNamePara = new string[55];
            // strNamePara and strValuePara are parallel arrays: the value at index k fills the
            // report parameter named at index k. Both must keep the same length and order as the
            // parameters in rptCIGATEWAY_Monitoring.rpt.
            strNamePara[0] = "prv_Cell3";
            strNamePara[1] = "prv_Cell4";
            strNamePara[2] = "prv_Cell5";
            strNamePara[3] = "prv_Cell6";
            strNamePara[4] = "prv_Cell7";
            strNamePara[5] = "prv_Cell8";
            strNamePara[6] = "prv_Cell9";
            strNamePara[7] = "prv_Cell10";
            strNamePara[8] = "prv_Cell11";
            strNamePara[9] = "prv_Cell12";
            strNamePara[10] = "prv_Cell13";
            strNamePara[11] = "prv_Cell14";
            strNamePara[12] = "prv_Cell15";
            strNamePara[13] = "prv_Cell16";
            strNamePara[14] = "prv_Cell17";
            strNamePara[15] = "prv_Cell18";
            strNamePara[16] = "prv_Cell19";
            strNamePara[17] = "prv_Cell20";
            strNamePara[18] = "prv_Cell21";
            strNamePara[19] = "prv_Cell22";
            strNamePara[20] = "prv_Cell23";
            strNamePara[21] = "prv_Cell24";
            strNamePara[22] = "prv_Cell25";
            strNamePara[23] = "prv_Cell26";
            strNamePara[24] = "prv_Cell27";
            strNamePara[25] = "prv_Cell28";
            strNamePara[26] = "prv_Cell29";
            strNamePara[27] = "prv_Cell30";
            strNamePara[28] = "prv_Cell31";
            strNamePara[29] = "prv_Cell32";
            strNamePara[30] = "prv_Cell33";
            strNamePara[31] = "prv_Cell34";
            strNamePara[32] = "prv_Cell35";
            strNamePara[33] = "prv_Cell36";
            strNamePara[34] = "prv_Cell37";
            strNamePara[35] = "prv_Cell38";
            strNamePara[36] = "prv_Nganhang";
            strNamePara[37] = "prv_NgayGiaoDich";
            strNamePara[38] = "pr_ThanhToanDienTuLienNganHang";
            strNamePara[39] = "pr_ThongKeGiaoDichXuLyQuaCIGATEWAY";
            strNamePara[40] = "pr_NgayGiaoDich";
            strNamePara[41] = "pr_NganHang";
            strNamePara[42] = "pr_GiaTriCao";
            strNamePara[43] = "pr_GiaTriThap";
            strNamePara[44] = "pr_STT";
            strNamePara[45] = "pr_NoiDung";
            strNamePara[46] = "pr_GiaoDichDiThanhCong";
            strNamePara[47] = "pr_GiaoDichDiKhongThanhCong";
            strNamePara[48] = "pr_GiaoDichDen";
            strNamePara[49] = "pr_LenhChuyenCo";
            strNamePara[50] = "pr_LenhChuyenNo";
            strNamePara[51] = "pr_TongSo";
            strNamePara[52] = "pr_SoMon";
            strNamePara[53] = "pr_SoTien";
            strNamePara[54] = "pr_LapBang";

            // Set Value Parameter to Display on Report            
            string[] strValuePara = new string[55];

            // Indices 0–35 form three blocks of 12, one for each of STT1, STT2 and STT3. Each
            // block holds, in order: count and amount for 'HF','HN'; count and amount for
            // 'HP','PN'; their combined count and amount; then the same six cells for 'LF', 'PA'
            // and their sum. The third argument is passed as a ready-quoted, comma-separated list
            // of codes.
            strValuePara[0] = subRptTrxCount(l_strTransDate, "STT1", "'HF','HN'").ToString();
            // Amounts go through clsCommon.fcnFomatAmount after boxing, while counts use plain
            // ToString.
            strValuePara[1] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT1", "'HF','HN'"));
            strValuePara[2] = subRptTrxCount(l_strTransDate, "STT1", "'HP','PN'").ToString();
            strValuePara[3] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT1", "'HP','PN'"));
            // Subtotals query again instead of reusing the cells above. If 'HF','HN' gives 3 and
            // 'HP','PN' gives 2, this cell is "5". Each block makes 16 queries, 48 in all.
            strValuePara[4] = (subRptTrxCount(l_strTransDate, "STT1", "'HF','HN'") + subRptTrxCount(l_strTransDate, "STT1", "'HP','PN'")).ToString();
            strValuePara[5] = clsCommon.fcnFomatAmount((object)(subRptTrxAmount(l_strTransDate, "STT1", "'HF','HN'") + subRptTrxAmount(l_strTransDate, "STT1", "'HP','PN'")));
            strValuePara[6] = subRptTrxCount(l_strTransDate, "STT1", "'LF'").ToString();
            strValuePara[7] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT1", "'LF'"));
            strValuePara[8] = subRptTrxCount(l_strTransDate, "STT1", "'PA'").ToString();
            strValuePara[9] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT1", "'PA'"));
            strValuePara[10] = (subRptTrxCount(l_strTransDate, "STT1", "'LF'") + subRptTrxCount(l_strTransDate, "STT1", "'PA'")).ToString();
            strValuePara[11] = clsCommon.fcnFomatAmount((object)(subRptTrxAmount(l_strTransDate, "STT1", "'LF'") + subRptTrxAmount(l_strTransDate, "STT1", "'PA'")));

            // The STT2 block fills indices 12–23, with the same layout as STT1 shifted by 12.
            strValuePara[12] = subRptTrxCount(l_strTransDate, "STT2", "'HF','HN'").ToString();
            strValuePara[13] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT2", "'HF','HN'"));
            strValuePara[14] = subRptTrxCount(l_strTransDate, "STT2", "'HP','PN'").ToString();
            strValuePara[15] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT2", "'HP','PN'"));
            strValuePara[16] = (subRptTrxCount(l_strTransDate, "STT2", "'HF','HN'") + subRptTrxCount(l_strTransDate, "STT2", "'HP','PN'")).ToString();
            strValuePara[17] = clsCommon.fcnFomatAmount((object)(subRptTrxAmount(l_strTransDate, "STT2", "'HF','HN'") + subRptTrxAmount(l_strTransDate, "STT2", "'HP','PN'")));
            strValuePara[18] = subRptTrxCount(l_strTransDate, "STT2", "'LF'").ToString();
            strValuePara[19] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT2", "'LF'"));
            strValuePara[20] = subRptTrxCount(l_strTransDate, "STT2", "'PA'").ToString();
            strValuePara[21] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT2", "'PA'"));
            strValuePara[22] = (subRptTrxCount(l_strTransDate, "STT2", "'LF'") + subRptTrxCount(l_strTransDate, "STT2", "'PA'")).ToString();
            strValuePara[23] = clsCommon.fcnFomatAmount((object)(subRptTrxAmount(l_strTransDate, "STT2", "'LF'") + subRptTrxAmount(l_strTransDate, "STT2", "'PA'")));

            // The STT3 block fills indices 24–35, shifted by a further 12.
            strValuePara[24] = subRptTrxCount(l_strTransDate, "STT3", "'HF','HN'").ToString();
            strValuePara[25] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT3", "'HF','HN'"));
            strValuePara[26] = subRptTrxCount(l_strTransDate, "STT3", "'HP','PN'").ToString();
            strValuePara[27] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT3", "'HP','PN'"));
            strValuePara[28] = (subRptTrxCount(l_strTransDate, "STT3", "'HF','HN'") + subRptTrxCount(l_strTransDate, "STT3", "'HP','PN'")).ToString();
            strValuePara[29] = clsCommon.fcnFomatAmount((object)(subRptTrxAmount(l_strTransDate, "STT3", "'HF','HN'") + subRptTrxAmount(l_strTransDate, "STT3", "'HP','PN'")));
            strValuePara[30] = subRptTrxCount(l_strTransDate, "STT3", "'LF'").ToString();
            strValuePara[31] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT3", "'LF'"));
            strValuePara[32] = subRptTrxCount(l_strTransDate, "STT3", "'PA'").ToString();
            strValuePara[33] = clsCommon.fcnFomatAmount((object)subRptTrxAmount(l_strTransDate, "STT3", "'PA'"));
            strValuePara[34] = (subRptTrxCount(l_strTransDate, "STT3", "'LF'") + subRptTrxCount(l_strTransDate, "STT3", "'PA'")).ToString();
            strValuePara[35] = clsCommon.fcnFomatAmount((object)(subRptTrxAmount(l_strTransDate, "STT3", "'LF'") + subRptTrxAmount(l_strTransDate, "STT3", "'PA'")));

            strValuePara[36] = l_strIBAN;
            // The date is converted back from its stored string form for display in the report
            // header.
            strValuePara[37] = StringToDate(l_strTransDate);

            // Indices 38–54 are label texts fetched from the message table by key. Indices 40 and
            // 41 get ": " appended because the date and bank values follow them.
            strValuePara[38] = clsCommon.fcnGetMessage("GWRpt001");
            strValuePara[39] = clsCommon.fcnGetMessage("GWRpt002");
            strValuePara[40] = clsCommon.fcnGetMessage("GWRpt003") + ": ";
            strValuePara[41] = clsCommon.fcnGetMessage("GWRpt004") + ": ";
            strValuePara[42] = clsCommon.fcnGetMessage("GWRpt005");
            strValuePara[43] = clsCommon.fcnGetMessage("GWRpt006");
            strValuePara[44] = clsCommon.fcnGetMessage("GWRpt007");
            strValuePara[45] = clsCommon.fcnGetMessage("GWRpt008");
            strValuePara[46] = clsCommon.fcnGetMessage("GWRpt009");
            strValuePara[47] = clsCommon.fcnGetMessage("GWRpt010");
            strValuePara[48] = clsCommon.fcnGetMessage("GWRpt011");
            strValuePara[49] = clsCommon.fcnGetMessage("GWRpt012");
            strValuePara[50] = clsCommon.fcnGetMessage("GWRpt013");
            strValuePara[51] = clsCommon.fcnGetMessage("GWRpt014");
            strValuePara[52] = clsCommon.fcnGetMessage("GWRpt015");
            strValuePara[53] = clsCommon.fcnGetMessage("GWRpt016");
            strValuePara[54] = clsCommon.fcnGetMessage("rptLapBang");

            //Send Infomation to Display Report
            Session["TenBaoCao"] = "rptCIGATEWAY_Monitoring.rpt";
            // No data source is handed to the viewer. The report is driven only by the name and
            // value arrays stored next.
            Session["Data"] = null;
            Session["TenPara"] = strNamePara;
            Session["GiaTriPara"] = strValuePara;
            // Stores this page's full URL under BACKURL next to the report settings.
            Session["BACKURL"] = Request.Url.AbsoluteUri;

            // Redirects with false, as in fcnView, so the response ends without a thread abort.
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
        }

        // Remove session
        private void fcnRemoveSession()
        {
            // 3 Session for sending multiple TrxCore (Outgoing,Incoming)
            Session.Remove("arlO_CI_CODE");
            // Removing a key that is not in session does nothing, so this method can run whether
            // or not each tab was ever used.
            Session.Remove("arlRELATION_NO");
            Session.Remove("arlTRX_DATE");

            // Clears the session copy of the date, the first key here outside the grouped sets
            // below.
            Session.Remove("strDateCIGTW");

            // 3 Session for OutgoingFile
            Session.Remove("intPageIndex_OutgoingFile");            // PageIndex for OutgoingFile
            Session.Remove("intSelectedIndex_OutgoingFile");        // Selected Index for OutgoingFile
            Session.Remove("ProcessingTime_TRX");                   // ProcessingTime Index for OutgoingFile

            // 7 Session for IncomingTrans
            Session.Remove("txtInFileName_I");
            Session.Remove("cboInTrxType_I");
            Session.Remove("txtSerianNo_I");
            Session.Remove("txtInRelationNo_I");
            Session.Remove("txtOCICode_I");
            Session.Remove("txtInAMT_I");
            Session.Remove("cboInTrxStatus_I");

            // 7 Session for OutgoingTrans
            Session.Remove("txtOutFile_O");
            Session.Remove("cboFileStatus_O");
            Session.Remove("cboOutTrxType_O");
            Session.Remove("txtOutRelationNo_O");
            Session.Remove("txtRCICode_O");
            Session.Remove("txtOutAMT_O");
            Session.Remove("cboOutTrxStatus_O");

            // 4 Session for Locating OutgoingFile when view from Outgoing Transaction (Trx)
            Session.Remove("strOutSelectedFILE_INDEX");
            Session.Remove("strOutSelectedFILE_NAME");
            Session.Remove("intSelectedTab");
            Session.Remove("intTrxStatus_Tab2");

            // 5 Session for OutgoingProcessByDB
            Session.Remove("intPageIndex_grvOutgoingProcessByDB");
            Session.Remove("RelationNo_OutgoingProcessByDB");
            Session.Remove("RCICode_OutgoingProcessByDB");
            Session.Remove("AMT_OutgoingProcessByDB");
            Session.Remove("TrxStatus_OutgoingProcessByDB");

            // 4 Session for IncomingProcessByDB
            Session.Remove("SerianNo_IncomingProcessByDB");
            Session.Remove("RelationNo_IncomingProcessByDB");
            Session.Remove("OCICODE_IncomingProcessByDB");
            Session.Remove("Amount_IncomingProcessByDB");

            // 6 Session for OutgoingFileResult
            Session.Remove("intSelectedPageIndex_Tab4");                    // SelectedPageIndex for OutgoingFile
            Session.Remove("intSelectedPageIndex_Tab4_Trans");              // SelectedPageIndex for OutgoingTrans
            Session.Remove("strSelectedFILE_NAME_RESULT");                  // SelectedFILE_NAME for OutgoingFile
            Session.Remove("intSelectedFILE_INDEX_RESULT");                 // SelectedFILE_INDEX for OutgoingFile
            Session.Remove("strRELATION_NO_ByOutgoingFileResult");          //Value of RELATION_NO
            Session.Remove("strR_CI_CODE_ByOutgoingFileResult");            //Value of R_CI_CODE
        }
        #endregion

        #region Event Handler Section

        // Click on Menu
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // 1st Tab Transaction Process Date: FormatDate (YYYYMMDD)
            string l_strTransDate = DateToString(this.txtDate.Text);

            // Routes on the menu item's Value. Unknown values reach the default case and are
            // ignored.
            switch (e.Item.Value)
            {
                case "tsbQuery":
                    // Query and View receive the active tab index, so they act on the grid
                    // currently shown. fcnView maps it as described in its switch.
                    this.fcnQuery(this.TabContainer1.ActiveTabIndex);
                    break;
                case "tsbView":
                    this.fcnView(this.TabContainer1.ActiveTabIndex);
                    break;
                case "tsbReport":
                    this.fcnPrint();
                    break;
                case "tsbClose":
                    // Session is cleared before going back to the home page, so a later visit
                    // starts without filters, page indexes or selections.
                    this.fcnRemoveSession();
                    Response.Redirect("~/Default.aspx", false);
                    break;
                default:
                    break;
            }
        }
        #endregion

        #region TabContent 1: Transaction Process Date

        // OutgoingFile
        protected void dgvOutgoingFile_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int i = 0;
            // Header, footer and pager rows are skipped. Only data rows carry a DataItem to
            // evaluate.
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                GridViewRow gvr = e.Row;
                Label _lblFILE_STATUS = (Label)gvr.Cells[2].FindControl("lblFILE_STATUS");

                // ERR_CNT is compared as text, so any value other than the exact string "0" makes
                // the row show an error link label.
                if (DataBinder.Eval(e.Row.DataItem, "ERR_CNT").ToString() != "0")
                {
                    // The link text is chosen from the session language. Only vi-VN and en-US are
                    // handled, and any other language keeps the template's text.
                    if (Session["gstrLanguage"].ToString() == "vi-VN")
                    {
                        ((LinkButton)e.Row.FindControl("lbtErrorList")).Text = "Chi tiết lỗi";
                    }

                    if (Session["gstrLanguage"].ToString() == "en-US")
                    {
                        ((LinkButton)e.Row.FindControl("lbtErrorList")).Text = "Error detail";
                    }

                }

                // Row numbers continue across pages: with PageSize 20, PageIndex 2 and RowIndex 4,
                // cell 0 shows 20 * 2 + 5 = 45.
                i = e.Row.RowIndex + 1;
                long l_intRowNum = this.dgvOutgoingFile.PageSize * this.dgvOutgoingFile.PageIndex + i;
                e.Row.Cells[0].Text = l_intRowNum.ToString();

                // An empty ProcessingTime, which is also what a DBNull gives through ToString,
                // leaves cell 7 as bound. Otherwise the value is parsed by fcnDateExact and shown
                // as day/month/year with 24-hour time.
                if (DataBinder.Eval(e.Row.DataItem, "ProcessingTime").ToString() != "")
                {
                    string l_strProcessingTime = DataBinder.Eval(e.Row.DataItem, "ProcessingTime").ToString();
                    e.Row.Cells[7].Text = clsCommon.fcnDateExact(l_strProcessingTime).ToString("dd/MM/yyyy HH:mm:ss");
                }
            }
        }

        // OutgoingFile
        protected void dgvOutgoingFile_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            string strFileName = "";
            string strFileStatus = "";
            string strWhereSQLOutgoingFile = "";
            // The filter is read from controls in the header row, which exists only when the grid
            // has rows. With no rows, both name and status stay empty.
            if (this.dgvOutgoingFile.Rows.Count > 0)
            {
                strFileName = ((System.Web.UI.WebControls.TextBox)dgvOutgoingFile.HeaderRow.Cells[1].FindControl("txtOutFile")).Text;
                strFileStatus = ((System.Web.UI.WebControls.DropDownList)dgvOutgoingFile.HeaderRow.Cells[2].FindControl("cboFileStatus")).SelectedValue;
            }

            // Single quotes are doubled because the values are joined into SQL text: O'Neil
            // becomes O''Neil.
            string strFileNameSql = strFileName.Replace("'", "''");
            string strFileStatusSql = strFileStatus.Replace("'", "''");
            // The ?? "" turns a null from DateToString into an empty date, so Replace is never
            // called on null.
            string strTransDateSql = (DateToString(this.txtDate.Text) ?? "").Replace("'", "''");

            // Exactly one of the four branches matches each name and status pair, and every branch
            // filters by TRX_DATE. With an empty name and an empty status, which is what a grid
            // without rows gives, the third branch applies and the filter becomes FILE_STATUS =
            // ''.
            if (strFileName != "" && strFileStatus != "All")
            {
                strWhereSQLOutgoingFile = " WHERE FILE_NAME like '%" + strFileNameSql + "%'" + " AND FILE_STATUS = '" + strFileStatusSql + "'" + " AND TRX_DATE = '" + strTransDateSql + "' ";
            }

            // Name "ABC" with status "All" gives WHERE FILE_NAME like '%ABC%' AND TRX_DATE =
            // '<date>', with no status test.
            if (strFileName != "" && strFileStatus == "All")
            {
                strWhereSQLOutgoingFile = " WHERE FILE_NAME like '%" + strFileNameSql + "%'" + " AND TRX_DATE = '" + strTransDateSql + "' ";
            }

            if (strFileName == "" && strFileStatus != "All")
            {
                strWhereSQLOutgoingFile = " WHERE FILE_STATUS = '" + strFileStatusSql + "'" + " AND TRX_DATE = '" + strTransDateSql + "'   ";
            }

            if (strFileName == "" && strFileStatus == "All")
            {
                strWhereSQLOutgoingFile = " WHERE TRX_DATE = '" + strTransDateSql + "'   ";
            }

            // The new page index is kept in session, alongside the other outgoing file keys
            // cleared by fcnRemoveSession.
            Session["intPageIndex_OutgoingFile"] = e.NewPageIndex;

            string l_strSelectedFILE_NAME = "";
            if (dgvOutgoingFile.Rows.Count > 0)
            {
                // Expects a selected row. SelectedDataKey is null when SelectedIndex is -1, so
                // ToString would throw here.
                l_strSelectedFILE_NAME = dgvOutgoingFile.SelectedDataKey["FILE_NAME"].ToString();
                Session["strOutSelectedFILE_NAME"] = l_strSelectedFILE_NAME;
                Session["strOutSelectedFILE_INDEX"] = dgvOutgoingFile.SelectedIndex;
                Session["strFILE_NAME_EL"] = l_strSelectedFILE_NAME;
                // Records the selected file name, the date and the processing time under the _EL
                // keys, next to the keys that locate the selection.
                Session["strTRX_DATE_EL"] = DateToString(this.txtDate.Text);
                Session["ProcessingTime_EL"] = dgvOutgoingFile.SelectedDataKey["PROCESSINGTIME"].ToString();
            }

            // Reloads the file grid with the rebuilt filter at the requested page.
            subLoadOutgoingFile(strWhereSQLOutgoingFile, e.NewPageIndex);
        }

        // OutgoingTrans
        protected void dgvOutgoingTransaction_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // A row whose relation number link in cell 3 is empty gets its checkbox hidden and
                // no key attributes, so fcnView can never pick it.
                if (((LinkButton)e.Row.Cells[3].FindControl("lblRELATION_NO")).Text == "")
                {
                    ((HtmlInputCheckBox)e.Row.Cells[0].FindControl("chkOneOutTrans")).Visible = false;
                    return;
                }

                // Copies the three keys onto the rendered table row as custom HTML attributes,
                // matching the DataKeys that fcnView reads.
                e.Row.Attributes.Add("TRX_DATE", DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString());
                e.Row.Attributes.Add("RELATION_NO", DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString());
                e.Row.Attributes.Add("O_CI_CODE", DataBinder.Eval(e.Row.DataItem, "O_CI_CODE").ToString());
            }

        }

        // OutgoingTrans
        protected void dgvOutgoingTransaction_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            string l_strFILE_NAME = "";

            // The transactions shown follow the file selected in the file grid. If that grid is
            // empty, an empty file name is passed. When it has rows, a selected row is expected,
            // because SelectedRow is null without one.
            if (dgvOutgoingFile.Rows.Count > 0)
            {
                l_strFILE_NAME = ((LinkButton)dgvOutgoingFile.SelectedRow.Cells[1].FindControl("lblFILE_NAME")).Text;
            }

            // Re-queries transactions for the selected file at the new page index, with an empty
            // second argument.
            subQueryTrans(l_strFILE_NAME, "", e.NewPageIndex);
        }

        // IncomingFile
        protected void dgvIncomingFileResult_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            int _intIncomingFileIndex = 0;
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Uses the same cross-page numbering as the outgoing file grid: PageSize *
                // PageIndex + RowIndex + 1.
                _intIncomingFileIndex = e.Row.RowIndex + 1;
                long l_intRowNum = this.dgvIncomingFileResult.PageSize * this.dgvIncomingFileResult.PageIndex + _intIncomingFileIndex;
                e.Row.Cells[0].Text = l_intRowNum.ToString();
                // Attaches the file name to the rendered row as an HTML attribute.
                e.Row.Attributes.Add("FILE_NAME", DataBinder.Eval(e.Row.DataItem, "FILE_NAME").ToString());
            }
        }

        // IncomingFile
        protected void dgvIncomingFileResult_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // The date text is trimmed before conversion here, unlike in the outgoing file paging
            // handler, and quotes are doubled for the SQL text.
            string strTransDateSql = (DateToString(this.txtDate.Text.Trim()) ?? "").Replace("'", "''");

            // Check whether checkbox to select Incoming Transaction or Incoming Result
            if (rdbIncomingTrx.Checked == true)
            {
                subLoadIncomingFile("WHERE FILE_TYPE = '03' AND TRX_DATE = '" + strTransDateSql + "'", e.NewPageIndex);
            }
            else
            {
                subLoadIncomingFile("WHERE FILE_TYPE = '04' AND TRX_DATE = '" + strTransDateSql + "'", e.NewPageIndex);
            }
        }

        // IncomingTrans
        protected void dgvIncomingTransaction_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // In this grid the relation number link is in cell 4, not cell 3 as in the
                // outgoing transaction grid. Rows where it is blank lose their checkbox and get no
                // attributes.
                if (((LinkButton)e.Row.Cells[4].FindControl("lblRELATION_NO")).Text == "")
                {
                    ((HtmlInputCheckBox)e.Row.Cells[0].FindControl("chkOneInTrans")).Visible = false;
                    return;
                }

                e.Row.Attributes.Add("TRX_DATE", DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString());
                e.Row.Attributes.Add("RELATION_NO", DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString());
                e.Row.Attributes.Add("O_CI_CODE", DataBinder.Eval(e.Row.DataItem, "O_CI_CODE").ToString());
            }
        }
        #endregion
    }
}
