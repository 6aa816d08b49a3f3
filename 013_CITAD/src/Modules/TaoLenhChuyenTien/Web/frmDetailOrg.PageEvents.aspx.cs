/*
 * Supports a detail page that creates, edits, deletes and browses records of
 * TBLTRANSACTIONMSG_ORG. Lookup helpers read the CI, province, server, transaction and reference
 * tables, either through the module classes' GetById and GetByQueryString or through raw SQL run
 * by clsDAL, and turn the rows found into flags or numeric codes. Browsing keeps a list of message
 * keys in objCITADSession, built under C_arrID on every load, and uses hidMsg_Key as the current
 * key, where an empty key means a new record. The dgvMLNS grid is mirrored in
 * ViewState["CurrentTable"], which SetInitialRowToGrid must create before AddNewRowToGrid and
 * SetPreviousData can do anything. GetXmlStringContentEx then turns the header fields and grid
 * rows into one single-line XML string.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Data;

namespace CITAD.Modules.TaoLenhChuyenTien.Web
{
    public partial class frmDetailOrg : System.Web.UI.Page
    {
        /// <summary>
        /// Decides a yes/no answer from up to three CI lookups, checked in a fixed order. First,
        /// the receiving indirect CI must exist, have a province, and that province must exist. If
        /// the province's CONNECT_TYPE is not "0" the answer is true at once. Otherwise, a
        /// receiving CI whose CI_CLASS is not "S" gives true. Failing that, both the receiving and
        /// the originating CI must have CI_TYPE "H". Example: CONNECT_TYPE "0", receiving class "S"
        /// with type "H", and origin type "H" gives true; an origin of type "B" gives false.
        /// </summary>
        public bool fcnIsSongBien(Int64 i_strOCI_ID, Int64 i_strRCI_ID, Int64 i_strR_Indirect_ID)
        {
            try
            {
                TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                TBLPROVINCE_LISTModule objTBLPROVINCE_LISTModule = new TBLPROVINCE_LISTModule();

                TBLCI_LIST objTBLCI_LIST;
                objTBLCI_LIST = objTBLCI_LISTModule.GetById(i_strR_Indirect_ID);

                if (objTBLCI_LIST == null)
                    return false;

                // Concatenating with an empty string makes a null PROVINCE_ID compare as empty, so
                // a null or blank province both give false.
                if (("" + objTBLCI_LIST.PROVINCE_ID).Equals(""))
                    return false;

                TBLPROVINCE_LIST objTBLPROVINCE_LIST = new TBLPROVINCE_LIST();
                objTBLPROVINCE_LIST = objTBLPROVINCE_LISTModule.GetById(objTBLCI_LIST.PROVINCE_ID);
                if (objTBLPROVINCE_LIST == null)
                    return false;

                // Only CONNECT_TYPE "0" goes on to the class and type checks below; any other
                // value ends the method here.
                if (objTBLPROVINCE_LIST.CONNECT_TYPE != "0")
                    return true;

                // The same variable is reused for the receiving CI, so the indirect CI record is
                // no longer held after this line.
                objTBLCI_LIST = objTBLCI_LISTModule.GetById(i_strRCI_ID);
                if (objTBLCI_LIST == null)
                    return false;

                // A receiving CI of any class other than "S" returns true without reading the
                // originating CI.
                if (objTBLCI_LIST.CI_CLASS != "S")
                    return true;
                
                if (objTBLCI_LIST.CI_TYPE != "H")
                    return false;

                // The originating CI is read only when the receiving CI is class "S" and type "H".
                objTBLCI_LIST = objTBLCI_LISTModule.GetById(i_strOCI_ID);
                if (objTBLCI_LIST == null)
                    return false;

                if (objTBLCI_LIST.CI_TYPE != "H")
                    return false;

                return true;
            }
            catch (Exception ex)
            {
                // The error is logged under the name fcnCheckSongBien, so log entries from this
                // method appear under that name.
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnCheckSongBien", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Returns a numeric code built from server and CI lookups. A receiving CI whose province
        /// has no server rows gives 6. Otherwise, a receiving indirect CI whose province has
        /// servers gives 0. Failing both, the receiving CI picks a base: 0 for type "H" with class
        /// "S", 3 for class "R", and any other pair returns 1 at once. The originating CI can then
        /// override the base. Example: receiving class "R", origin type "H" and service code "HF"
        /// keep 3; the same with service code "HT" gives 5.
        /// </summary>
        public int fcnCheckSongBien1(Int64 i_strOCI_ID, 
                                    Int64 i_strRCI_ID, 
                                    Int64 i_strO_Indirect_ID,
                                    Int64 i_strR_Indirect_ID,
                                    string i_strServCode)
        {
            try
            {
                TBLCI_LISTModule objTBLCI_LISTModule = new TBLCI_LISTModule();
                TBLSERVER_LISTModule objTBLSERVER_LISTModule = new TBLSERVER_LISTModule();
                List<TBLSERVER_LIST> objIlistServer;

                TBLCI_LIST objTBLCI_LIST;
                objTBLCI_LIST = objTBLCI_LISTModule.GetById(i_strRCI_ID);

                // The receiving CI's province is checked first, so a 6 is returned before the
                // indirect CI is read at all.
                objIlistServer = objTBLSERVER_LISTModule.GetByQueryString("FROM TBLSERVER_LIST WHERE PROVINCE_ID = '" + objTBLCI_LIST.PROVINCE_ID + "'");
                if (objIlistServer.Count == 0)
                    return 6;

                TBLCI_LIST objTBLCI_LIST_RIndirect = objTBLCI_LISTModule.GetById(i_strR_Indirect_ID);

                objIlistServer = objTBLSERVER_LISTModule.GetByQueryString("FROM TBLSERVER_LIST WHERE PROVINCE_ID = '" + objTBLCI_LIST_RIndirect.PROVINCE_ID + "'");
                // A receiving indirect CI whose province has servers returns 0 no matter what
                // class or type the CIs have.
                if (objIlistServer.Count != 0)
                    return 0;
                
                int intSONGBIENPATH = 0; 

                // Type "H" with class "S" starts from 0; class "R" of any type starts from 3.
                if (objTBLCI_LIST.CI_TYPE == "H" && objTBLCI_LIST.CI_CLASS == "S")
                    intSONGBIENPATH = 0;
                else if (objTBLCI_LIST.CI_CLASS == "R")
                    intSONGBIENPATH = 3;
                else
                    return 1;
                
                // An originating CI whose type is not "H" overrides the base with 2, whatever the
                // service code is. An "H" origin gives 5 unless the code is exactly "HF"; with
                // "HF" the base 0 or 3 is kept.
                objTBLCI_LIST = objTBLCI_LISTModule.GetById(i_strOCI_ID);
                if (objTBLCI_LIST.CI_TYPE != "H")
                    intSONGBIENPATH = 2;
                else if (i_strServCode != "HF")
                    intSONGBIENPATH = 5;

                return intSONGBIENPATH;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnCheckSongBien", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Returns true when at least one TBLTRANSACTIONMSG_ORG row has this relation number on the
        /// given date for the CI held in Application["gstrCI_ID"]. A null date is treated as an
        /// empty string.
        /// </summary>
        public bool fcnIsExistRelationNo(string i_strRelationNo, string i_strCiDate)
        {
            try
            {
                bool flag = false;
                string strInSql = "";
                strInSql = strInSql + " FROM TBLTRANSACTIONMSG_ORG ";
                strInSql = strInSql + " WHERE RELATION_NO = '" + clsCommon.fcnFomatString(i_strRelationNo) + "'";
                // Single quotes in the date are doubled so that they stay inside the quoted
                // literal.
                strInSql = strInSql + "     AND TRX_DATE = '" + (i_strCiDate ?? "").Replace("'", "''") + "'";
                strInSql = strInSql + "     AND O_CI_ID = '" + Application["gstrCI_ID"] + "'";
                IList<TBLTRANSACTIONMSG_ORG> objIList = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strInSql);
                flag = objIList.Count > 0;
                return flag;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnIsExistRelationNo", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Used when editing an existing record. The record under i_strMsgkey is loaded first. When
        /// its stored RELATION_NO equals the value entered, the method returns false without
        /// querying, so a record never counts as a duplicate of itself. Any change to the number
        /// runs the same date-and-CI query as the two-argument overload.
        /// </summary>
        public bool fcnIsExistRelationNo(string i_strRelationNo, string i_strCiDate, string i_strMsgkey)
        {
            try
            {
                bool flag = false;
                TBLTRANSACTIONMSG_ORGModule objMdlORG = new TBLTRANSACTIONMSG_ORGModule();
                TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = objMdlORG.GetById(i_strMsgkey, true);
                if (objTBLTRANSACTIONMSG_ORG.RELATION_NO != i_strRelationNo)
                {
                    string strInSql = "";
                    strInSql = strInSql + " FROM TBLTRANSACTIONMSG_ORG ";
                    strInSql = strInSql + " WHERE RELATION_NO = '" + clsCommon.fcnFomatString(i_strRelationNo) + "'";
                    strInSql = strInSql + "     AND TRX_DATE = '" + (i_strCiDate ?? "").Replace("'", "''") + "'";
                    strInSql = strInSql + "     AND O_CI_ID = '" + Application["gstrCI_ID"] + "'";
                    IList<TBLTRANSACTIONMSG_ORG> objIList = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strInSql);
                    flag = objIList.Count > 0;
                }
                return flag;
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnIsExistRelationNo", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Trims the entered relation number and returns at once when the result is empty.
        /// Otherwise it searches the current CI's records for the date in
        /// Application["gstrCI_Date"]. When a record matches, the first row found is shown. When
        /// nothing matches, a page that was showing a loaded record (non-empty hidMsg_Key) is
        /// switched back to input mode.
        /// </summary>
        private void subGetTrxByRELATION_NO(string i_strRELATION_NO)
        {
            try
            {
                i_strRELATION_NO = i_strRELATION_NO.Trim();
                if (i_strRELATION_NO.Equals(""))
                    return;

                TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();

                string strInSql = " FROM TBLTRANSACTIONMSG_ORG ";
                strInSql = strInSql + " WHERE TRX_DATE = '" + Application["gstrCI_Date"] + "' ";
                // O_CI_ID is appended without quotes here, unlike the quoted form used by
                // fcnIsExistRelationNo.
                strInSql = strInSql + "   AND O_CI_ID = " + Application["gstrCI_ID"];
                strInSql = strInSql + "   AND RELATION_NO = '" + i_strRELATION_NO.Replace("'", "''") + "' ";

                IList<TBLTRANSACTIONMSG_ORG> objIList = objTBLTRANSACTIONMSG_ORGModule.GetByQueryString(strInSql);
                if (objIList.Count > 0)
                {
                    subShowRecord(objIList[0]);
                }
                else
                {
                    if (hidMsg_Key.Value.Length != 0)
                        subUpdateUI(CitadDBAction.INPUT);
                    // The trimmed number is written back after the possible reset, so the box
                    // shows it on the no-match path whichever branch ran.
                    txtRelation_No.Text = i_strRELATION_NO;
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.subGetTrxByRELATION_NO", ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Kiểm tra tham gia mã dịch vụ
        /// </summary>
        /// <param name="i_strTRX_TYPE"></param>
        /// <returns>True nếu hợp lệ</returns>
        private bool fcnIsSERVICE_CODE(string i_strTRX_TYPE)
        {
            try
            {
                // The permission check is a plain substring test on the string returned for this
                // login and menu. For example, a returned string "HF,HT" gives true for "HF".
                string strLoginID = (string)Session["gstrLoginID"];
                string strTRX_ALLOW = clsCommon.fcnGetTRX_TYPE_Access(strLoginID, (int)CitadMenuID.TaoLenhChuyenTien);
                return strTRX_ALLOW.Contains(i_strTRX_TYPE);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnIsSERVICE_CODE", ex.Message);
                throw ex;
            }
        }

        private void subNext()
        {
            try
            {
                // Moves to the key after the current one in the session list.
                string strMsgkey_Next = objCITADSession.NextItem(hidMsg_Key.Value.Trim());

                // An empty result while the list still has items wraps around to the first key.
                // With an empty list nothing is shown and the page stays as it is.
                if (strMsgkey_Next.Length == 0 && objCITADSession.Count > 0)
                    strMsgkey_Next = objCITADSession.Item(0);

                if (strMsgkey_Next.Length > 0)
                    subShowRecord(strMsgkey_Next);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.subNext", ex.Message);
                // The exception is rethrown as a new Exception that carries only the message, so
                // callers log the text but not the original exception type.
                throw new Exception(ex.Message);
            }
        }

        private void subPrev()
        {
            try
            {
                // Mirrors subNext in the other direction. When no previous key exists, it also
                // falls back to item 0, the first key in the list.
                string strMsgkey_Prev = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim());

                if (strMsgkey_Prev.Length == 0 && objCITADSession.Count > 0)
                    strMsgkey_Prev = objCITADSession.Item(0);

                if (strMsgkey_Prev.Length > 0)
                    subShowRecord(strMsgkey_Prev);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.subPrev", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adds one blank row to the dgvMLNS grid, up to five rows in all. First the text typed
        /// into each current grid row is copied into the matching row of the ViewState table, so
        /// input survives the rebind. Then a new row is appended, the table is stored back and the
        /// grid is rebound. Finally SetPreviousData puts the text back into the rebuilt textboxes.
        /// Example: with 2 rows, passes i=1 and i=2 save rows 0 and 1, and a third empty row is
        /// added.
        /// </summary>
        private void AddNewRowToGrid()
        {
            int rowIndex = 0;
            if (ViewState["CurrentTable"] != null)
            {
                DataTable dtCurrentTable = (DataTable)ViewState["CurrentTable"];
                DataRow drCurrentRow = null;
                // At five rows the method returns before saving the typed text or calling
                // SetPreviousData.
                if (dtCurrentTable.Rows.Count >= 5)
                    return;
                if (dtCurrentTable.Rows.Count > 0)
                {
                    for (int i = 1; i <= dtCurrentTable.Rows.Count; i++)
                    {
                        // Grid row rowIndex and table row i-1 always hold the same index, because
                        // both start at zero and move by one per pass.
                        TextBox txtSoThongBao = (TextBox)dgvMLNS.Rows[rowIndex].Cells[0].FindControl("txtSoThongBao");
                        TextBox txtNgayThongBao = (TextBox)dgvMLNS.Rows[rowIndex].Cells[1].FindControl("txtNgayThongBao");
                        TextBox txtNoiDungVST = (TextBox)dgvMLNS.Rows[rowIndex].Cells[2].FindControl("txtNoiDungVST");
                        TextBox txtSTN = (TextBox)dgvMLNS.Rows[rowIndex].Cells[3].FindControl("txtSTN");
                        TextBox txtNDKCode = (TextBox)dgvMLNS.Rows[rowIndex].Cells[4].FindControl("txtNDKCode");
                        TextBox txtMCHCode = (TextBox)dgvMLNS.Rows[rowIndex].Cells[5].FindControl("txtMCHCode");
                        // NewRow runs on every pass, but only the instance from the last pass is
                        // added, so each call adds exactly one row.
                        drCurrentRow = dtCurrentTable.NewRow();
                        dtCurrentTable.Rows[i - 1]["txtSoThongBao"] = txtSoThongBao.Text;
                        dtCurrentTable.Rows[i - 1]["txtNgayThongBao"] = txtNgayThongBao.Text;
                        dtCurrentTable.Rows[i - 1]["txtNoiDungVST"] = txtNoiDungVST.Text;
                        dtCurrentTable.Rows[i - 1]["txtSTN"] = txtSTN.Text;
                        dtCurrentTable.Rows[i - 1]["txtNDKCode"] = txtNDKCode.Text;
                        dtCurrentTable.Rows[i - 1]["txtMCHCode"] = txtMCHCode.Text;
                        rowIndex++;
                    }
                    dtCurrentTable.Rows.Add(drCurrentRow);
                    ViewState["CurrentTable"] = dtCurrentTable;
                    dgvMLNS.DataSource = dtCurrentTable;
                    dgvMLNS.DataBind();
                }
            }
            SetPreviousData();
        }

        /// <summary>
        /// Copies each ViewState table row into the textboxes of the same grid row. This relies on
        /// the grid having just been bound to that table, so the row counts match. All six boxes in
        /// row i get TabIndex 80+i, so row 0 uses 80 and the fifth row uses 84. Focus then moves to
        /// the first box of the last row, and loadInfoTaxType_02 runs. With no ViewState table, or
        /// an empty one, the method does nothing.
        /// </summary>
        private void SetPreviousData()
        {
            int rowIndex = 0;
            if (ViewState["CurrentTable"] != null)
            {
                DataTable dt = (DataTable)ViewState["CurrentTable"];
                if (dt.Rows.Count > 0)
                {
                    int tabIndex = 80;
                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        TextBox txtSoThongBao = (TextBox)dgvMLNS.Rows[rowIndex].Cells[0].FindControl("txtSoThongBao");
                        TextBox txtNgayThongBao = (TextBox)dgvMLNS.Rows[rowIndex].Cells[1].FindControl("txtNgayThongBao");
                        TextBox txtNoiDungVST = (TextBox)dgvMLNS.Rows[rowIndex].Cells[2].FindControl("txtNoiDungVST");
                        TextBox txtSTN = (TextBox)dgvMLNS.Rows[rowIndex].Cells[3].FindControl("txtSTN");
                        TextBox txtNDKCode = (TextBox)dgvMLNS.Rows[rowIndex].Cells[4].FindControl("txtNDKCode");
                        TextBox txtMCHCode = (TextBox)dgvMLNS.Rows[rowIndex].Cells[5].FindControl("txtMCHCode");
                        txtSoThongBao.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                        txtNgayThongBao.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                        txtNoiDungVST.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                        txtSTN.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                        txtNDKCode.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                        txtMCHCode.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                        txtSoThongBao.Text = dt.Rows[i]["txtSoThongBao"].ToString();
                        txtNgayThongBao.Text = dt.Rows[i]["txtNgayThongBao"].ToString();
                        txtNoiDungVST.Text = dt.Rows[i]["txtNoiDungVST"].ToString();
                        txtSTN.Text = dt.Rows[i]["txtSTN"].ToString();
                        txtNDKCode.Text = dt.Rows[i]["txtNDKCode"].ToString();
                        txtMCHCode.Text = dt.Rows[i]["txtMCHCode"].ToString();
                        rowIndex++;
                    }
                    TextBox lastTxtSoThongBao = ((TextBox)dgvMLNS.Rows[dt.Rows.Count - 1].Cells[0].FindControl("txtSoThongBao"));
                    if (lastTxtSoThongBao != null)
                    {
                    ((ScriptManager)ScriptManager1).SetFocus(lastTxtSoThongBao);
                    }
                    // The ClientID of the focused box is also stored in hidFocusControlName, so
                    // later requests can find which control had focus.
                    hidFocusControlName.Value = lastTxtSoThongBao.ClientID;
                    loadInfoTaxType_02();
                }
            }
        }

        /// <summary>
        /// Starts the grid with one blank row. The six column names are the same strings used as
        /// textbox IDs and row keys in AddNewRowToGrid, SetPreviousData and GetXmlStringContentEx,
        /// so a renamed column must be renamed in all of them. The single row gets TabIndex 80.
        /// Unlike SetPreviousData, this method neither sets focus nor calls loadInfoTaxType_02.
        /// </summary>
        private void SetInitialRowToGrid()
        {
            DataTable dt = new DataTable();
            dt.Columns.Add("txtSoThongBao");
            dt.Columns.Add("txtNgayThongBao");
            dt.Columns.Add("txtNoiDungVST");
            dt.Columns.Add("txtSTN");
            dt.Columns.Add("txtNDKCode");
            dt.Columns.Add("txtMCHCode");
            dt.Rows.Add(new object[] { "", "", "", "", "", "" });
            ViewState["CurrentTable"] = dt;
            dgvMLNS.DataSource = dt;
            dgvMLNS.DataBind();
            int rowIndex = 0;
            if (dt.Rows.Count > 0)
            {
                int tabIndex = 80;
                for (int i = 0; i < dt.Rows.Count; i++)
                {
                    TextBox txtSoThongBao = (TextBox)dgvMLNS.Rows[rowIndex].Cells[0].FindControl("txtSoThongBao");
                    TextBox txtNgayThongBao = (TextBox)dgvMLNS.Rows[rowIndex].Cells[1].FindControl("txtNgayThongBao");
                    TextBox txtNoiDungVST = (TextBox)dgvMLNS.Rows[rowIndex].Cells[2].FindControl("txtNoiDungVST");
                    TextBox txtSTN = (TextBox)dgvMLNS.Rows[rowIndex].Cells[3].FindControl("txtSTN");
                    TextBox txtNDKCode = (TextBox)dgvMLNS.Rows[rowIndex].Cells[4].FindControl("txtNDKCode");
                    TextBox txtMCHCode = (TextBox)dgvMLNS.Rows[rowIndex].Cells[5].FindControl("txtMCHCode");
                    txtSoThongBao.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                    txtNgayThongBao.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                    txtNoiDungVST.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                    txtSTN.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                    txtNDKCode.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                    txtMCHCode.Attributes.Add("TabIndex", (tabIndex + i).ToString());
                    rowIndex++;
                }
            }
        }
        /// <summary>
        /// Builds a VST object from the header fields and adds one VSTD item per grid row. The
        /// object is serialized with fcnCreateXMLString, and the text is then cleaned into a
        /// single-line string.
        /// </summary>
        private string GetXmlStringContentEx()
        {
            VST pVST = new VST();
            pVST.STC = txtSoThamCHieu.Text.Trim();//lay số tham chiếu.
            pVST.SCT = txtSoCT.Text.Trim();//số chứng từ
            pVST.KCT = txtKyHieuCT.Text.Trim();//kỳ hiệu chứng từ
            pVST.TNT = txtTNT.Text.Trim();//tên người nộp
            pVST.DNT = txtDNT.Text.Trim();//địa chỉ người nộp thuế
            pVST.MST = txtSD_TaxCode.Text.Trim();//Mã số thuế
            pVST.MDB = txtMaDBHC.Text.Trim();//Mã Địa bàn hành chính
            pVST.CQT = txtCQT.Text.Trim();//cơ quan thu . Cái này được fill bởi mã NH
            pVST.TCQ = txtTenCQT.Text.Trim();//tên cơ quan thu
            pVST.LTH = cboLTH.SelectedValue.ToString().Trim();//Chỉ thị nếu có/ Loại thuế, chỉ thị ở diễn giải.  Nếu loại tham chiếu là 01 hay 02 => loại thuế nội địa, ; 03 hay  04 => loại thuế hải quan
            pVST.NNT = clsCommon.subDateToString(txtNNT.Text);//Ngày nộp thuế
            // These three checks are independent ifs, so when more than one radio reads as
            // checked, the last one wins. When none is checked, MDT is left unset.
            if (rboNopNSNN.Checked == true)
            {
                pVST.MDT = "01";//Mục đích thanh toán: Value 01 - Nộp NSNN
            }
            if (rboTKTamThu.Checked == true)
            {
                pVST.MDT = PHI_LEPHI_BO_NGANH; //Mục đích thanh toán: Value 02 - Phí, Lệ phí; Thu khác cho BN
            }
            if (rboTKThuHoi.Checked == true)
            {
                pVST.MDT = "03";//Mục đích thanh toán: Value 03 - Các khoản thu khác cho NSNN
            }
            // This is an else-if chain, so the first checked box in this order decides KLN. When
            // no box is checked, KLN is set to an empty string.
            if (chkKiemToanNN.Checked == true)
            {
                pVST.KLN = "01";
            }
            else if (chkThanhTraTC.Checked == true)
            {
                pVST.KLN = PHI_LEPHI_BO_NGANH; //thanh tra tài chính map vao phi le phi
            }
            else if (chkThanhTraCP.Checked == true)
            {
                pVST.KLN = "03";
            }
            else if (chkCQKhac.Checked == true)
            {
                pVST.KLN = KHOAN_THU_HAI_QUAN;
            }
            else
            {
                pVST.KLN = "";
            }
            List<VSTD> pVSTDs = new List<VSTD>();
            VSTD pvd;
            foreach (GridViewRow row in dgvMLNS.Rows)
            {
                pvd = new VSTD();
                TextBox txtSoThongBao = (TextBox)row.FindControl("txtSoThongBao");
                TextBox txtNgayThongBao = (TextBox)row.FindControl("txtNgayThongBao");
                TextBox txtNoiDungVST = (TextBox)row.FindControl("txtNoiDungVST");
                TextBox txtSTN = (TextBox)row.FindControl("txtSTN");
                TextBox txtNDKCode = (TextBox)row.FindControl("txtNDKCode");
                TextBox txtMCHCode = (TextBox)row.FindControl("txtMCHCode");
                pvd.STK = txtSoThongBao.Text.Trim(); //Số thông báo
                pvd.NTK = txtNgayThongBao.Text.Trim();//Ngày thông báo
                pvd.NDN = txtNoiDungVST.Text.Trim();//Nội dung vst
                pvd.MND = txtNDKCode.Text.Trim();//mã nội dung kinh tế
                pvd.MCH = txtMCHCode.Text.Trim();
                // The amount is sent as bare digits. Commas, dots and underscores are removed, so
                // "1,250,000" and "1.250.000_" both become "1250000".
                string pSTN = txtSTN.Text.Trim().Replace(",", "").Replace(".", "").Replace("_", "");
                pvd.STN = pSTN;//số tiền nộp
                pVSTDs.Add(pvd);
            }
            pVST.VSTDs = pVSTDs;
            string xml = fcnCreateXMLString(pVST);
            // Removes the literal encoding="utf-16" text wherever it appears. CR and LF characters
            // are then stripped, so the returned XML is on one line.
            xml = xml.Replace("encoding=\"utf-16\"", "");
            xml = xml.Replace("\n", "").Replace("\r", ""); //Loại bỏ xuống dòng.
            return xml;
        }
        /// <summary>
        /// The code "0000000" passes without any query. Any other code must exist as MA_CQTHU in
        /// TBLVST_CQT. When orgName is non-empty it must also match NAME_V, written as an N''
        /// Unicode literal. Example: code "1234567" with an empty name checks the code alone.
        /// </summary>
        private bool CheckOrganizationIsExist(string orgCode, string orgName)
        {
            if (orgCode != "0000000")
            {
                clsDAL dal = new clsDAL();
                String sql = " SELECT MA_CQTHU,NAME_V,NAME_E,CQT_ID FROM TBLVST_CQT ";
                sql += " WHERE MA_CQTHU = '" + (orgCode ?? "").Replace("'", "''") + "'";
                if (!String.IsNullOrEmpty(orgName))
                {
                    sql += " AND NAME_V = N'" + orgName.Replace("'", "''") + "'";
                }
                DataSet ds = dal.fcnExecQuery(sql);
                DataTable recordset = ds.Tables[0];
                if (recordset.Rows != null && recordset.Rows.Count != 0)
                {
                    return true;
                }
                return false;
            }
            return true;
        }
        /// <summary>
        /// Returns true when the account exists as ACCNT_ID in TBLVST_ACCNT. A null argument is
        /// searched as an empty string.
        /// </summary>
        private bool CheckTaiKhoanKBNN(string sRV_ACC)
        {
            bool flg = false;
            clsDAL dal = new clsDAL();
            String sql = " SELECT ACCNT_ID from TBLVST_ACCNT WHERE ACCNT_ID='" + (sRV_ACC ?? "").Replace("'", "''") + "'";
            DataSet ds = dal.fcnExecQuery(sql);
            DataTable recordset = ds.Tables[0];
            flg =  ((recordset.Rows == null || recordset.Rows.Count == 0) ? false : true) ;
            return flg;
        }
        /// <summary>
        /// Returns true when any row of tblvst_xnk has ma_lh equal to the given value. A null
        /// argument is searched as an empty string.
        /// </summary>
        private bool CheckTonTaiDBHC(string sMaDBHC)
        {
            bool flg = false;
            clsDAL dal = new clsDAL();
            String sql = " SELECT * from tblvst_xnk WHERE ma_lh='" + (sMaDBHC ?? "").Replace("'", "''") + "'";
            DataSet ds = dal.fcnExecQuery(sql);
            DataTable recordset = ds.Tables[0];
            flg =((recordset.Rows == null || recordset.Rows.Count == 0) ? false : true);
            return flg;
        }

        #region "Event Controls"

        protected void Page_Load(object sender, System.EventArgs e)
        {
            try
            {
                // The session list is rebuilt on every request, postbacks included, so the
                // navigation methods always work from the entry stored under C_arrID.
                objCITADSession = new CITADSession(C_arrID);

                // MessageBox Dialog tùy biến return về.
                MessageBox1.ScriptManager1 = this.ScriptManager1;
                MessageBox1.OnOKScript = "onMBoxOK_Click()";

                // Kiểm tra bước đối chiếu
                if (clsCommon.fcnGetSTEP(Application["gstrCI_Date"].ToString()).Equals("2"))
                    pPersonAs = PersonAs.Admin;
                // First-request setup only. Postbacks keep the control state and skip it.
                if (!this.Page.IsPostBack)
                {
                    hidCIDate.Value = Application["gstrCI_Date"].ToString();
                    hidVersionDate.Value = clsCommon.fcnGetVER_DATE();
                    subLoadCboFee_Flag();
                    SubLoadCboTax();
                    fcnInitClientEvent();

                    subUpdateUI(CitadDBAction.INPUT);
                    fcnInitFirstRecord();

                    Check_CQT();
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.Page_Load", ex.Message);
                // Errors are logged and shown as MSG001 but not rethrown, so a failed load still
                // renders the page.
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);

            }
        }

        /// <summary>
        /// Chooses which receiving-organization validators are active. The system id is taken as
        /// three characters starting at index 2 of the CI code, so "AB12345" gives "123". When
        /// tblvst_pht has a row with used='U' for that id, the code label and the rfvValidCQT and
        /// rfvRV_Name validators are on and the name validator is off; otherwise the reverse holds.
        /// A CI code shorter than five characters, or a missing one, makes Substring throw. That
        /// error is rethrown here and shown by Page_Load as MSG001.
        /// </summary>
        private void Check_CQT()
        {
            try
            {
                String strci_code="";
                 if (Application["gstrCI_Code"] != null)
                 {
                     strci_code = Application["gstrCI_Code"].ToString();
                 }

                clsDAL dal = new clsDAL();
                string sqlPHT = "select * from tblvst_pht t where t.used='U' and t.ci_system_id='" + strci_code.Substring(2,3) + "'";
                DataSet dsPHT = dal.fcnExecQuery(sqlPHT);
                 if(dsPHT.Tables.Count>0 && dsPHT.Tables[0].Rows.Count>0)
                 {
                     this.lblValidCQT.Visible = true;
                     this.rfvValidCQT.Enabled = true;
                     this.rfvRV_Name.Enabled = true;

                     this.lblValidTenCQT.Visible = false;
                     this.rfvValidTenCQT.Enabled = false;
                 }
                 else
                 {
                     this.lblValidCQT.Visible = false;
                     this.rfvValidCQT.Enabled = false;
                     this.rfvRV_Name.Enabled = false;

                     this.lblValidTenCQT.Visible = true;
                     this.rfvValidTenCQT.Enabled = true;
                 }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.Check_CQT", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Kiểm tra quyền.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                int i_intModul = 26;

                // The access list is wrapped in commas so that only a whole entry matches. For
                // example, ",126,26," contains ",26," but ",126," does not.
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strMenuAccess.Contains("," + i_intModul + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any failure during the check also sends the user to Default.aspx, so an error
                // never grants access.
                Response.Redirect("~/Default.aspx");
            }
        }
       
        /// <summary>
        /// Shows the interbank fieldset and locks txtReference and txtOPRT2 while the box is
        /// checked, and does the opposite when it is not. In both cases txtOPRT2 and lblDisplay_OP2
        /// are restored from the F_Old_ hidden fields.
        /// </summary>
        protected void hideshowInterbankMarket()
        {
            if (chkInterbankMarket.Checked)
            {
                fdsInterbankMarket.Visible = true;
                lblMaKH.Enabled = true;
                txtReference.Enabled = false;
                txtOPRT2.Enabled = false;
            }
            else
            {
                fdsInterbankMarket.Visible = false;
                lblMaKH.Enabled = false;
                txtReference.Enabled = true;
                txtOPRT2.Enabled = true;
            }
            txtOPRT2.Text = F_Old_txtOPRT2.Value;
            lblDisplay_OP2.Text = F_Old_lblOPRT2.Value;
        }
        protected void chkInterbankMarket_CheckedChanged(object sender, EventArgs e)
        {
            hideshowInterbankMarket();
            ((ScriptManager)ScriptManager1).SetFocus(txtRelation_No);

            // This branch runs after hideshowInterbankMarket, so its txtReference.Enabled = true
            // overrides the disable set there. The reference box ends up cleared but editable, and
            // the KBNN option is unchecked and hidden.
            if (chkInterbankMarket.Checked)
            {
                txtReference.Text = "";
                chkKBNN.Checked = false;
                fdsKBNN.Visible = false;
                lblReference.Visible = true;
                txtReference.Visible = true;
                txtReference.Enabled = true;
                lblTax_Code.Visible = true;
                txtTax_Code.Visible = true;

                txtRV_Name.CssClass = "citad-txt";
                txtRV_Name.ReadOnly = false;
            }
            else
            {
                // Unchecking the box restores the reference text saved in hdf_txtReference.
                txtReference.Text = hdf_txtReference.Value;
            }
        }
        /// <summary>
        /// Copies the same eight control values that setValueLNHtoEmpty clears into their hdf_
        /// hidden fields.
        /// </summary>
        protected void setValueLNHtoHiddenfield()
        {
            hdf_txtLaiSuat.Value = txtLaiSuat.Text;
            hdf_txtCurrency2.Value = txtCurrency2.Text;
            hdf_txtTrxType.Value = txtTrxType.Text;
            hdf_lblCurrency.Value = lblCurrency.Text;
            hdf_lblTrxType.Value = lblTrxType.Text;
            hdf_txtKyHan.Value = txtKyHan.Text;
            hdf_txtValuablePapers.Value =txtValuablePapers.Text;
            hdf_lblValuablePapers.Value = lblValuablePapers.Text;
        }
        protected void setValueLNHtoEmpty()
        {
            hdf_txtLaiSuat.Value = "";
            hdf_txtCurrency2.Value = "";
            hdf_txtTrxType.Value = "";
            hdf_lblCurrency.Value = "";
            hdf_lblTrxType.Value = "";
            hdf_txtKyHan.Value = "";
            hdf_txtValuablePapers.Value = "";
            hdf_lblValuablePapers.Value = "";
        }
        /// <summary>
        /// Nếu chưa tồn tại tra cứu mời khởi tạo một lệnh mới.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void btnNew_Click(object sender, System.EventArgs e)
        {
            try
            {
                subUpdateUI(CitadDBAction.INPUT);
            }
            catch(Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.btnNew_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        /// <summary>
        /// Lưu thông tin vào database.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void btnSave_Click(object sender, System.EventArgs e)
        {
            try
            {
                ArrayList arrayErrors = new ArrayList();
                // Validation must pass before anything is written. On failure, every collected
                // error is shown in one message box.
                if (fcnValidForm(out arrayErrors))
                {
                    // An empty hidMsg_Key means the form holds a new record, so it is inserted.
                    // Otherwise the record with that key is updated.
                    if (hidMsg_Key.Value.Trim().Length == 0)
                        fcnSave();
                    else
                         fcnUpdate(hidMsg_Key.Value.Trim());

                    // After saving, hidButtonName is compared with the ClientIDs of four buttons
                    // to choose the next step. Any other value does nothing more.
                    if (hidButtonName.Value == btnNew.ClientID)
                        subUpdateUI(CitadDBAction.INPUT);
                    else if (hidButtonName.Value == btnNext.ClientID)
                        subNext();
                    else if (hidButtonName.Value == btnPrevios.ClientID)
                        subPrev();
                    else if (hidButtonName.Value == btnClose.ClientID)
                    {
                        Session.Remove(C_arrID);
                        // Passing false avoids ending the response with a thread abort, so the
                        // redirect does not land in the catch block below.
                        Response.Redirect("frmOrg.aspx", false);
                    }
                }
                else
                {
                    MessageBox1.Show(arrayErrors);
                }
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.btnSave_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        protected void btnDelete_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Deleting needs a loaded record. Without a key, message MORG112 is shown instead.
                if (hidMsg_Key.Value.Trim().Length > 0) fcnDelete(hidMsg_Key.Value.Trim());
                else MessageBox1.Show("MORG112: " + clsCommon.fcnGetMessage("MORG112"), MessageBoxType.Error);
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.btnDelete_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        protected void btnClose_Click(object sender, System.EventArgs e)
        {
            // Drops the browsing list kept under C_arrID before going back to frmOrg.aspx.
            Session.Remove(C_arrID);
            Response.Redirect("frmOrg.aspx", false);
        }

        protected void btnPrevios_Click(object sender, EventArgs e)
        {
            try
            {
                subPrev();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.btnPrevios_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }

        protected void btnNext_Click(object sender, EventArgs e)
        {
            try
            {
                subNext();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.btnNext_Click", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
            }
        }
        protected void dgvMLNS_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // Only the page index is updated here; the grid is not rebound in this handler.
            dgvMLNS.PageIndex = e.NewPageIndex;
        }
        /// <summary>
        /// Thêm dòng thông tin nộp tiền vào nsnn
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void btnAddRow_Click(object sender, System.EventArgs e)
        {
            // AddNewRowToGrid is called without a try/catch here, so any exception it throws is
            // not logged by this handler.
            AddNewRowToGrid();
        }
        #endregion
    }
}
