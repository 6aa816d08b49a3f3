/*
 * Code-behind for a search page that turns its filter controls into a SQL query string, runs it
 * through clsDAL and shows the matching transactions in grvDanhSachGD with a row count and an
 * amount total. Three switches steer everything: the DI/DEN direction radios, the CI/RPC data
 * radios and chkHoiSo, which forces the RPC path and enables a branch list. Whenever one of them
 * changes, subUploadService refills cboDichVu from the user's service access and subUploadStatus
 * refills cboTinhTrang, and fcnCreateSQL later matches the item values of both lists. fcnCreateSQL
 * picks one of several table-specific SELECTs, appends the matching WHERE fragments and the sort
 * order kept in ViewState; subQuery feeds it from the controls and LoadGrvDanhSachGD binds the
 * result. The detail actions put the chosen rows' keys into objCITADSession and redirect to a view
 * page, while printing builds its own report query and passes the dataset and parameter arrays to
 * a report page through Session.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Globalization;
using System.Web.Services;
using CITAD.Controls;

using CITAD.Common;
using NumberToChar;
using CITAD.Data;
using System.Threading;
using System.Data.SqlClient;
using CITAD.Core.Domain;

namespace CITAD.Modules.TraCuuDuLieu.Web
{
    public partial class frmFilter : System.Web.UI.Page
    {
        /// <summary>
        /// Created anew in Page_Load on every request under the name pstrTrxList. Each detail
        /// handler clears it and then adds one key per chosen row just before redirecting, so it
        /// has to exist before any postback event handler runs; the key format differs by data
        /// source and is described in subViewDetails_LenhChuyenTien.
        /// </summary>
        private CITAD.Common.CITADSession objCITADSession;
        private CITAD.Core.Domain.TBLTRANSACTIONMSG_ORG v_tblTRANSACTIONMSG_ORG = new CITAD.Core.Domain.TBLTRANSACTIONMSG_ORG();
        private CITAD.Data.TBLTRANSACTIONMSG_ORGModule v_mdlTRANSACTIONMSG_ORG_MODULE = new CITAD.Data.TBLTRANSACTIONMSG_ORGModule();
        private clsDAL v_objDAL = new clsDAL();
        #region "Procedures and Functions"
        /// <summary>
        /// Tao su kien onClick hien danh sach CI
        /// </summary>
        private void fcnInitClientEvent()
        {
            // Any failure is written to the log file under a method tag and rethrown. On first
            // load the rethrown exception reaches the catch in Page_Load, which logs it again and
            // shows the generic MSG001 message.
            try
            {
                // Passing ClientID lets the client script find this exact textbox even though
                // ASP.NET prefixes control ids inside naming containers. subInitFormLoad attaches
                // the same handler to the same box.
                txtR_CI_CODE.Attributes.Add("onkeydown", "javascript:fcnShowR_CI_List('" + txtR_CI_CODE.ClientID + "');");
            }
            catch (Exception ex) { CITAD.Common.clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnInitClientEvent", ex.Message); throw ex; }
        }

        private bool fcnValidDate(string v_sDate)
        {
            bool blnResult = false;

            if (v_sDate != "")
            {
                try
                {
                    if (v_sDate.Trim().Length == 10 & v_sDate.Substring(2, 1) == "/" & v_sDate.Substring(5, 1) == "/")
                    {
                        blnResult = true;
                    }
                    else
                    {
                        blnResult = false;
                    }

                    blnResult = true;
                }
                catch (Exception)
                {
                    MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("vmsg20"), MessageBoxType.Warning);
                    blnResult = false;
                }
            }
            else
            {
                blnResult = true;
            }
            return blnResult;
        }

        /// <summary>
        /// Nhan doi dau nhay don trong gia tri dua vao cau lenh SQL
        /// </summary>
        private string fcnSqlText(string v_sValue)
        {
            // Null comes back unchanged. Any other value has each single quote doubled so that it
            // can sit inside a quoted SQL literal: ab'c becomes ab''c. fcnCreateSQL and
            // subPrintReport pass user text through this before concatenating it into the query.
            if (v_sValue == null)
            {
                return v_sValue;
            }
            return v_sValue.Replace("'", "''");
        }

        /// <summary>
        /// Khoi tao gia tri
        /// </summary>
        private void subInitFormLoad()
        {
            clsDAL objData = new clsDAL();
            eDataBaseType sType = objData.DataBaseType;
            // Both CI code boxes call a client lookup script on keydown. The ClientID argument
            // tells the script which box to fill, so the receiver box and the sender box each get
            // their own list.
            txtR_CI_CODE.Attributes.Add("onkeydown", "javascript:fcnShowR_CI_List('" + txtR_CI_CODE.ClientID + "');");
            txtO_CI_CODE.Attributes.Add("onkeydown", "javascript:fcnShowO_CI_List('" + txtO_CI_CODE.ClientID + "');");
            // Reads the application-wide id of the logged-in institution. If the key is missing,
            // ToString throws a NullReferenceException, which Page_Load catches and reports as
            // MSG001.
            string strCI_ID = Application["gstrCI_ID"].ToString();
            // In the default DI view this institution is the sending side, so its code is preset
            // here, and the box is locked at the end of the method so the user cannot change it.
            txtO_CI_CODE.Text = CITAD.Common.clsCommon.fcnGetCICode_ByCI_ID(strCI_ID);
            // The chkHoiSo path starts disabled. rdbDuLieuRPC_CheckedChanged is the only code that
            // can enable the checkbox, and chkHoiSo_CheckedChanged is the only code that enables
            // the branch list.
            chkHoiSo.Enabled = false;
            cboBranchList.Enabled = false;

            // gstrCI_Date holds the business date as yyyyMMdd, and ParseExact throws on any other
            // shape. It is reformatted to dd/MM/yyyy because that is the format subQuery,
            // fcnCreateSQL and the Inquiry and Print checks parse from the date boxes.
            DateTime ngay = DateTime.ParseExact(Application["gstrCI_Date"].ToString(), "yyyyMMdd", new DateTimeFormatInfo());
            string ngayTmp = ngay.ToString("dd/MM/yyyy");
            // txtTrx_Date is the lower bound and txtTrx_FromDate the upper bound of the search, as
            // subQuery passes them, so both start on the single business day.
            txtTrx_Date.Text = ngayTmp;
            txtTrx_FromDate.Text = ngayTmp;
            string v_strTrxDateFrom = string.Empty;
            string v_strTrxDateTo = string.Empty;
            if (cbFromDate.Checked)
            {
                v_strTrxDateFrom = txtTrx_Date.Text;
            }
            if (cbToDate.Checked)
            {
                v_strTrxDateTo = txtTrx_FromDate.Text;
            }



            // With both checkboxes on, subQuery passes both boxes and fcnCreateSQL builds a closed
            // range. fcnCreateSQL also enables menu item 3 only when both checkboxes are on and
            // both bounds equal the business date.
            cbFromDate.Checked = true;
            cbToDate.Checked = true;

            txtTrx_Date.Enabled = true;
            txtTrx_FromDate.Enabled = true;
            imgCalendar.Enabled = true;
            imgCalendar1.Enabled = true;

            // Default view: CI data in the outgoing DI direction. These flags decide which list
            // branch runs below and which query variant fcnCreateSQL picks later.
            rdbDuLieuCI.Checked = true;
            rdbDuLieuRPC.Checked = false;

            rdbDen.Checked = false;
            rdbDi.Checked = true;

            // The grid starts enabled and visible; subQuery re-enables it after each search
            // outside chkHoiSo mode.
            grvDanhSachGD.Enabled = true;
            grvDanhSachGD.Visible = true;
            txtO_CI_CODE.Enabled = false;

            // The service list is filled first and the status list second. The status list is
            // always seeded with the LF set here, whatever service ends up selected;
            // cboDichVu_SelectedIndexChanged refills it once the user picks another service.
            if (chkHoiSo.Checked == false)
            {
                if (rdbDuLieuCI.Checked)
                {//Khi tra cuu tren du lieu CI
                    if (rdbDi.Checked)
                    {//Khi chon tra cuu di
                        subUploadService(false, "CI", "DI");
                        subUploadStatus("CI", "LF", "DI");
                    }
                    else
                    {//Khi chon tra cuu den
                        subUploadService(false, "CI", "DEN");

                        subUploadStatus("CI", "LF", "DEN");
                    }
                }
                else
                {//Khi tra cuu tren du lieu RPC
                    if (rdbDi.Checked)
                    {//Khi chon tra cuu di
                        subUploadService(false, "RPC", "DI");
                        subUploadStatus("RPC", "LF", "DI");
                    }
                    else
                    {//Khi chon tra cuu den
                        subUploadService(false, "RPC", "DEN");
                        subUploadStatus("RPC", "LF", "DEN");
                    }
                }
            }
            else
            {
                // With chkHoiSo checked the RPC lists are loaded whatever the CI/RPC radio says,
                // matching subQuery, which forces the RPC data center in that mode.
                if (rdbDi.Checked)
                {//Khi chon tra cuu di
                    subUploadService(true, "RPC", "DI");
                    subUploadStatus("RPC", "LF", "DI");
                }
                else
                {//Khi chon tra cuu den
                    subUploadService(true, "RPC", "DEN");
                    subUploadStatus("RPC", "LF", "DEN");
                }
            }
        }
        /// <summary>
        /// Clear form
        /// </summary>
        private void fcnClearForm()
        {
            txtO_CI_CODE.Text = "";
            txtR_CI_CODE.Text = "";
            txtAmount.Text = "";
            txtSoHieuGD.Text = "";
        }
        /// <summary>
        /// Định dạng ngày tháng: ddmmyyyy=>yyyymmdd
        /// </summary>
        /// <param name="v_sDate"></param>
        /// <returns></returns>
        private string fcnFormatDate(string v_sDate)
        {
            // Expects exactly ddMMyyyy, eight characters, and reorders it to yyyyMMdd: for
            // 01020304 the pieces are 0304, 02 and 01, giving 03040201. Empty input stays empty; a
            // shorter non-empty string makes Substring throw ArgumentOutOfRangeException.
            string strResult = "";

            if (v_sDate == "")
            {
                strResult = "";
            }
            else
            {
                // Callers strip the slashes from grid cell 9, which grvDanhSachGD_RowDataBound
                // filled as dd/MM/yyyy from a yyyyMMdd TRX_DATE, so this reordering recovers the
                // TRX_DATE text the row was bound from.
                strResult = v_sDate.Substring(4, 4) + v_sDate.Substring(2, 2) + v_sDate.Substring(0, 2);
            }

            return strResult;
        }
        private void subShowMessage_Select(string strMessage)
        {
            lblMessage.Text = strMessage;
            ModalPopupExtender1.Show();
        }
        /// <summary>
        /// Chi tiet lenh chuyen tien
        /// </summary>
        private void subViewDetails_LenhChuyenTien()
        {
            // count tallies every checked row; it alone decides between redirecting and the
            // MORG114 warning, including for checked rows that add no key because their service
            // matches no branch.
            int count = 0;
            //Khoi tao bien Session
            objCITADSession.Clear();
            // grvDanhSachGD.Rows holds only the rows of the current page, so checked rows on other
            // pages are not collected. chkOne is looked up by id in each row and the cast assumes
            // every data row contains it.
            foreach (GridViewRow row in grvDanhSachGD.Rows)
            {
                HtmlInputCheckBox checkbox = (HtmlInputCheckBox)row.FindControl("chkOne");
                if (checkbox.Checked == true)
                {
                    count = count + 1;
                    String sId = "";
                    String serialNo = "";
                    String trxDate = "";
                    // In chkHoiSo mode the key is composite: CI id / serial number / yyyyMMdd date
                    // / table name. The CI id comes from the own-side code box (sender for DI,
                    // receiver for DEN), so every row of one selection gets the same id.
                    if (chkHoiSo.Checked)
                    {

                        // HF, HP and LNH rows come from TBLHHV_COMPARE and LF and PA rows from
                        // TBLHLV_COMPARE in fcnCreateSQL's chkHoiSo branch, so the table name in
                        // the key matches the query the row came from; the combined service names
                        // both tables joined by a plus sign.
                        if (cboDichVu.SelectedValue == "HF" || cboDichVu.SelectedValue == "HP" || cboDichVu.SelectedValue == "LNH")
                        {
                            if (rdbDi.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                            }
                            else if (rdbDen.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtR_CI_CODE.Text));
                            }
                            // The chkHoiSo path reads the serial number from the text of cell 2
                            // and the date from cell 9, which grvDanhSachGD_RowDataBound wrote as
                            // dd/MM/yyyy; removing the slashes and calling fcnFormatDate turns it
                            // back into yyyyMMdd.
                            serialNo = row.Cells[2].Text;
                            trxDate = fcnFormatDate(row.Cells[9].Text.Replace("/", "").ToString());
                            objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHHV_COMPARE");
                        }
                        else if (cboDichVu.SelectedValue == "LF" || cboDichVu.SelectedValue == "PA")
                        {
                            if (rdbDi.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                            }
                            else if (rdbDen.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtR_CI_CODE.Text));
                            }
                            serialNo = row.Cells[2].Text;
                            trxDate = fcnFormatDate(row.Cells[9].Text.Replace("/", "").ToString());
                            objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHLV_COMPARE");
                        }
                        else if (cboDichVu.SelectedValue == "LF,PA,HF,HP")
                        {
                            if (rdbDi.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                            }
                            else if (rdbDen.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtR_CI_CODE.Text));
                            }
                            serialNo = row.Cells[2].Text;
                            trxDate = fcnFormatDate(row.Cells[9].Text.Replace("/", "").ToString());
                            objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHHV_COMPARE+TBLHLV_COMPARE");
                        }

                    }
                    // Outside chkHoiSo, CI rows are identified by the DataKey ID alone, which the
                    // CI query fills with O.MSG_KEY.
                    if (chkHoiSo.Checked == false)
                    {
                        if (rdbDuLieuCI.Checked)
                        {
                            objCITADSession.Add(grvDanhSachGD.DataKeys[row.RowIndex]["ID"].ToString());
                        }
                        else if (rdbDuLieuRPC.Checked)
                        {
                            // RPC rows use the same four-part key, but the table names are
                            // TBLHV_COMPARE and TBLLV_COMPARE, the tables of fcnCreateSQL's RPC
                            // branch, and the serial number is read from the lbtSerialNo link in
                            // the row rather than from a plain cell.
                            if (cboDichVu.SelectedValue == "HF" || cboDichVu.SelectedValue == "HP" || cboDichVu.SelectedValue == "LNH")
                            {
                                if (rdbDi.Checked)
                                {
                                    sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                                }
                                else if (rdbDen.Checked)
                                {
                                    // For DEN on the RPC path the CI id part is taken directly
                                    // from the text of cell 4 of the row instead of the own-side
                                    // box.
                                    sId = row.Cells[4].Text;
                                }
                                serialNo = ((LinkButton)row.FindControl("lbtSerialNo")).Text.Trim();
                                trxDate = fcnFormatDate(row.Cells[9].Text.Replace("/", "").ToString());
                                objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHV_COMPARE");
                            }
                            else if (cboDichVu.SelectedValue == "LF" || cboDichVu.SelectedValue == "PA")
                            {
                                if (rdbDi.Checked)
                                {
                                    sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                                }
                                else if (rdbDen.Checked)
                                {
                                    sId = row.Cells[4].Text;
                                }
                                serialNo = ((LinkButton)row.FindControl("lbtSerialNo")).Text.Trim();
                                trxDate = fcnFormatDate(row.Cells[9].Text.Replace("/", "").ToString());
                                objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLLV_COMPARE");
                            }
                            else if (cboDichVu.SelectedValue == "LF,PA,HF,HP")
                            {
                                if (rdbDi.Checked)
                                {
                                    sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                                }
                                else if (rdbDen.Checked)
                                {
                                    sId = row.Cells[4].Text;
                                }
                                serialNo = ((LinkButton)row.FindControl("lbtSerialNo")).Text.Trim();
                                trxDate = fcnFormatDate(row.Cells[9].Text.Replace("/", "").ToString());
                                objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHV_COMPARE+TBLLV_COMPARE");
                            }


                        }

                    }

                }

            }
            // gstrMasterForm is stored in Session before leaving. Response.Redirect with one
            // argument ends the response, so nothing after it in the request runs.
            if (count > 0)
            {
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUp_Trx.aspx";
                Response.Redirect("../HienThiNoiDungLenhChuyenTien/frmTrx_View.aspx");
            }
            else
            {
                // No checked row on the current page: the warning is shown and the session helper
                // stays cleared.
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);

            }

        }

        /// <summary>
        /// Chi tiet tra soat
        /// </summary>
        private void subViewDetails_TraSoat()
        {
            // Letter messages need only the DataKey ID of each checked row, which for the letter
            // query is TBLLETTER_MSG.MSG_KEY.
            int count = 0;
            //Khoi tao bien Session
            objCITADSession.Clear();
            foreach (GridViewRow row in grvDanhSachGD.Rows)
            {
                HtmlInputCheckBox checkbox = (HtmlInputCheckBox)row.FindControl("chkOne");
                if (checkbox.Checked == true)
                {
                    count = count + 1;
                    objCITADSession.Add(grvDanhSachGD.DataKeys[row.RowIndex]["ID"].ToString());
                }
            }
            if (count > 0)
            {
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUp_Trx.aspx";
                Response.Redirect("../HienThiNoiDungYeuCauTraSoat/frmLetterMsg_View.aspx");
            }
            else
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);

            }
        }

        /// <summary>
        /// Chi tiet hoan chuyen di
        /// </summary>
        private void subViewDetails_HoanChuyen()
        {
            // Used for LR,HR in the DI direction. A key is added only for CI data with rdbDi
            // checked, while count still rises for every checked row, so the redirect decision
            // does not depend on whether a key was added.
            int count = 0;
            //Khoi tao bien Session
            objCITADSession.Clear();

            foreach (GridViewRow row in grvDanhSachGD.Rows)
            {
                HtmlInputCheckBox checkbox = (HtmlInputCheckBox)row.FindControl("chkOne");
                if (checkbox.Checked == true)
                {
                    count = count + 1;
                    // For LR,HR the DataKey ID is TBLFUND_RETURN.MSG_KEY from the fund-return
                    // query.
                    if (rdbDuLieuCI.Checked)
                    {
                        if (rdbDi.Checked)
                        {
                            objCITADSession.Add(grvDanhSachGD.DataKeys[row.RowIndex]["ID"].ToString());
                        }
                    }
                }

            }
            if (count > 0)
            {
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUp_Trx.aspx";

                Response.Redirect("../HienThiNoiDungYeuCauHoanChuyen/frmFundReturn_View.aspx");
            }
            else
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);

            }

        }
        /// <summary>
        /// Chi tiet hoan chuyen den
        /// </summary>
        private void subViewDetails_HoanChuyen_Reply()
        {
            // Counterpart of subViewDetails_HoanChuyen for the DEN direction: keys are added only
            // for CI data with rdbDen checked, and the target is the reply view page.
            int count = 0;
            //Khoi tao bien Session
            objCITADSession.Clear();
            foreach (GridViewRow row in grvDanhSachGD.Rows)
            {
                HtmlInputCheckBox checkbox = (HtmlInputCheckBox)row.FindControl("chkOne");
                if (checkbox.Checked == true)
                {
                    count = count + 1;
                    if (rdbDuLieuCI.Checked)
                    {
                        if (rdbDen.Checked)
                        {
                            objCITADSession.Add(grvDanhSachGD.DataKeys[row.RowIndex]["ID"].ToString());
                        }
                    }
                }

            }
            if (count > 0)
            {
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUp_Trx.aspx";
                Response.Redirect("../HienThiNoiDungTraLoiHoanChuyenDen/frmFundReturnReply_View.aspx");
            }
            else
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);

            }
        }

        private bool fcnInvalid_Date_Format(String sDate)
        {
            Boolean blnResult = false;
            try
            {
                sDate = sDate.Trim();
                if (sDate == "")
                {
                    blnResult = true;
                }
                else if (sDate.Length != 10)
                {                    
                    blnResult = false;
                }
                else if ((sDate.Substring(2, 1) != "/") && (sDate.Substring(5, 1) != "/"))
                {
                    blnResult = false;                   
                }
                else 
                {
                    blnResult = true;
                }               
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return blnResult;
        }

        /// <summary>
        /// Appends service items to cboDichVu for each code found in the access string. The search
        /// is by substring, so a code counts wherever it occurs in the string. Item values such as
        /// LF,PA,HF,HP or LR,HR are the exact keys that fcnCreateSQL, subUploadStatus and the
        /// detail handlers compare against, so a value cannot be changed here alone.
        /// </summary>
        private void subLoadTrx_Type(string strArrAcc, bool isHO)
        {
            //LF	CNTT Phí dịch vụ chuyển nhanh (chuyển trong nước)
            if (strArrAcc.IndexOf("LF") > -1)
            {
                ListItem li = new ListItem(clsCommon.fcnGetMessage("SVMSG4"), "LF");
                cboDichVu.Items.Add(li);
            }
            //PA	CNTT Phí dịch vụ điện - nước
            if (strArrAcc.IndexOf("PA") > -1)
            {
                ListItem li = new ListItem(clsCommon.fcnGetMessage("SVMSG6"), "PA");
                cboDichVu.Items.Add(li);
            }
            //HF	CNTT	Phí dịch vụ chuyển khẩn (chuyển trong hệ thống)
            if (strArrAcc.IndexOf("HF") > -1)
            {
                // HF access also adds an LNH item, which fcnCreateSQL treats as HF-type messages
                // further narrowed by OPERT2.
                ListItem li = new ListItem(clsCommon.fcnGetMessage("SVMSG5"), "HF");
                cboDichVu.Items.Add(li);
                li = new ListItem(clsCommon.fcnGetMessage("SVMSG30"), "LNH");
                cboDichVu.Items.Add(li);
            }
            //HP	CNTT	Phí dịch vụ điện - nước
            if (strArrAcc.IndexOf("HP") > -1)
            {
                ListItem li = new ListItem(clsCommon.fcnGetMessage("SVMSG7"), "HP");
                cboDichVu.Items.Add(li);
            }
            //LF,HF,PA,HP tất cả
            if (strArrAcc.IndexOf("LF") > -1 && strArrAcc.IndexOf("PA") > -1 && strArrAcc.IndexOf("HF") > -1 && strArrAcc.IndexOf("HP") > -1)
            {
                // The combined item appears only when all four of LF, PA, HF and HP are present,
                // and it is placed after the single items.
                ListItem li = new ListItem(clsCommon.fcnGetMessage("SVMSG3"), "LF,PA,HF,HP");
                cboDichVu.Items.Add(li);
            }

            // LR/HR and LM/HM each collapse into one item; either code of a pair is enough to show
            // it.
            if (strArrAcc.Contains("LR") || strArrAcc.Contains("HR"))
            {
                ListItem li = new ListItem(clsCommon.fcnGetMessage("SVMSG9"), "LR,HR");
                cboDichVu.Items.Add(li);
            }
            if (strArrAcc.Contains("LM") || strArrAcc.Contains("HM"))
            {
                ListItem li = new ListItem(clsCommon.fcnGetMessage("SVMSG34"), "LM,HM");
                cboDichVu.Items.Add(li);
            }
        }

        /// <summary>
        /// Load danh sách các dịch vụ lên combobox cboDichVu dựa vào quyền truy xuất của account đăng nhập hệ thống và d/v DI hay DEN đang được chọn
        /// </summary>
        private void subUploadService(bool v_isHoiSo, string v_sDataCenter, string v_strServiceFlags)
        {
            // Clearing first means a repeated call never keeps items from a previous direction or
            // data source.
            cboDichVu.Items.Clear();

            // The access string lists the service codes this login may use under the TraCuu menu
            // id. Session gstrLoginID must be set, otherwise ToString throws.
            string strArrAcc = clsCommon.fcnGetSERV_CODE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.TraCuu);
            // No access at all: the list stays empty with nothing selected, so later reads of
            // cboDichVu.SelectedItem get null.
            if (strArrAcc == "")
                return;
            // RPC data is treated like chkHoiSo here; the combined flag is passed only to
            // subLoadTrx_Type.
            v_isHoiSo = v_isHoiSo || v_sDataCenter == "RPC";
            subLoadTrx_Type(strArrAcc, v_isHoiSo);
            //--------------------------------------
            //Cho tất cả các TH >= DI (tra cứu di)
            if (v_sDataCenter == "CI" && v_strServiceFlags == "DI")
            {
                // The LC,HC item is offered only for CI data in the DI direction and comes after
                // all items from subLoadTrx_Type.
                if (strArrAcc.Contains("LC") || strArrAcc.Contains("HC"))
                {
                    ListItem li = new ListItem(clsCommon.fcnGetMessage("SVMSG10"), "LC,HC");
                    cboDichVu.Items.Add(li);
                }

            }
            // Selecting the first item keeps SelectedItem non-null for subQuery and for the row,
            // menu and detail handlers.
            if (cboDichVu.Items.Count > 0)
            { cboDichVu.Items[0].Selected = true; }
        }

        /// <summary>
        /// Load danh sách các Status lên combobox cboTinhTrang dựa vào d/v DI hay DEN, d/v đang được chọn trên combobox cboDichVu 
        /// </summary>
        /// <param name="v_sDataCenter"></param>
        /// <param name="v_strServiceCode"></param>
        /// <param name="v_strServiceFlags"></param>
        private void subUploadStatus(string v_sDataCenter, string v_strServiceCode, string v_strServiceFlags)
        {
            // Each branch clears cboTinhTrang only when its service code matches; for a
            // combination no branch covers, such as LNH with CI and DI or LM,HM with DEN, the
            // previous items stay. Item values take the form STMSGn_Value, the tokens fcnCreateSQL
            // and subPrintReport test; STMSG15_Value matches none of their tests, so choosing it
            // adds no status condition.
            if (v_sDataCenter == "CI")
            {
                if (v_strServiceFlags == "DI")
                {
                    #region "DI"
                    // Single payment services on the CI side in the DI direction get ten statuses,
                    // including STMSG23, which fcnCreateSQL maps to PROCESS 14.
                    if (v_strServiceCode == "LF" || v_strServiceCode == "PA" || v_strServiceCode == "HF" || v_strServiceCode == "HP")
                    {

                        cboTinhTrang.Items.Clear();

                        ListItem listItem = new ListItem(clsCommon.fcnGetMessage("STMSG1"), "STMSG1_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG2"), "STMSG2_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG3"), "STMSG3_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG4"), "STMSG4_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG5"), "STMSG5_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG7"), "STMSG7_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG8"), "STMSG8_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG9"), "STMSG9_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG23"), "STMSG23_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG15"), "STMSG15_Value");
                        cboTinhTrang.Items.Add(listItem);

                        // Selecting the first item keeps cboTinhTrang.SelectedItem non-null for
                        // subQuery.
                        cboTinhTrang.Items[0].Selected = true;
                    }
                    #endregion
                    #region "CI_ALL"
                    // The combined service gets the same list without STMSG23.
                    if (v_strServiceCode == "LF,PA,HF,HP")
                    {
                        cboTinhTrang.Items.Clear();

                        ListItem listItem = new ListItem(clsCommon.fcnGetMessage("STMSG1"), "STMSG1_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG2"), "STMSG2_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG3"), "STMSG3_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG4"), "STMSG4_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG5"), "STMSG5_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG7"), "STMSG7_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG8"), "STMSG8_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG9"), "STMSG9_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG15"), "STMSG15_Value");
                        cboTinhTrang.Items.Add(listItem);

                        cboTinhTrang.Items[0].Selected = true;
                    }
                    #endregion
                    #region "D/V hoàn chuyển, D/V yêu cầu tra soát, D/V giao dịch hủy."
                    //    "D/V hoàn chuyển, D/V yêu cầu tra soát, D/V giao dịch hủy."
                    if (v_strServiceCode == "LR,HR" || v_strServiceCode == "LC,HC" || v_strServiceCode == "LM,HM")
                    {
                        cboTinhTrang.Items.Clear();

                        ListItem listItem = new ListItem(clsCommon.fcnGetMessage("STMSG2"), "STMSG2_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG4"), "STMSG4_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG5"), "STMSG5_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG7"), "STMSG7_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG8"), "STMSG8_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG9"), "STMSG9_Value");
                        cboTinhTrang.Items.Add(listItem);

                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG15"), "STMSG15_Value");
                        cboTinhTrang.Items.Add(listItem);
                        cboTinhTrang.Items[0].Selected = true;
                    }
                    #endregion
                }
                //==============================================================
                else if (v_strServiceFlags == "DEN")
                {
                    #region "DEN"
                    // In the DEN direction every covered service gets the same three statuses;
                    // STMSG11 and STMSG12 select PROCESS values in fcnCreateSQL's CI branch.
                    if (v_strServiceCode == "LF" || v_strServiceCode == "PA" || v_strServiceCode == "LF,PA,HF,HP")
                    {
                        cboTinhTrang.Items.Clear();

                        ListItem listItem = new ListItem(clsCommon.fcnGetMessage("STMSG11"), "STMSG11_Value");
                        cboTinhTrang.Items.Add(listItem);
                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG12"), "STMSG12_Value");
                        cboTinhTrang.Items.Add(listItem);
                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG15"), "STMSG15_Value");
                        cboTinhTrang.Items.Add(listItem);
                        cboTinhTrang.Items[0].Selected = true;
                    }
                    #endregion
                    #region "D/V hoàn chuyển + D/V yêu cầu tra soát > =De"
                    // "D/V hoàn chuyển + D/V yêu cầu tra soát > =De"
                    if (v_strServiceCode == "HF" || v_strServiceCode == "HP" || v_strServiceCode == "LR,HR")
                    {
                        cboTinhTrang.Items.Clear();

                        ListItem listItem = new ListItem(clsCommon.fcnGetMessage("STMSG11"), "STMSG11_Value");
                        cboTinhTrang.Items.Add(listItem);
                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG12"), "STMSG12_Value");
                        cboTinhTrang.Items.Add(listItem);
                        listItem = new ListItem(clsCommon.fcnGetMessage("STMSG15"), "STMSG15_Value");
                        cboTinhTrang.Items.Add(listItem);
                        cboTinhTrang.Items[0].Selected = true;
                        return;
                    }
                    #endregion
                }
            }
            else
            {//=== TH RPC === tra trong he thong          
                // The RPC branch ignores both the service code and the direction, so callers may
                // pass any flag. STMSG8 and STMSG9 are the only statuses fcnCreateSQL turns into
                // response-code conditions for the compare tables.
                cboTinhTrang.Items.Clear();

                ListItem listItem = new ListItem(clsCommon.fcnGetMessage("STMSG8"), "STMSG8_Value");
                cboTinhTrang.Items.Add(listItem);

                listItem = new ListItem(clsCommon.fcnGetMessage("STMSG9"), "STMSG9_Value");
                cboTinhTrang.Items.Add(listItem);
                listItem = new ListItem(clsCommon.fcnGetMessage("STMSG15"), "STMSG15_Value");
                cboTinhTrang.Items.Add(listItem);
                cboTinhTrang.Items[0].Selected = true;

            }
        }
        /// <summary>
        /// Load list branch...for HO
        /// </summary>
        private void subUploadBranchList()
        {
            // Fills cboBranchList with every CI that shares CI_SYSTEM_ID with the logged-in CI,
            // that CI included, but only when the logged-in CI has CI_TYPE H; for any other CI the
            // subquery finds nothing, the list comes back empty, and chkHoiSo_CheckedChanged's
            // Items[0] then throws.
            String strCI_ID;
            strCI_ID = Application["gstrCI_ID"].ToString();
            String strSQL = "";
            strSQL = strSQL + " SELECT CI_ID, CI_CODE ";
            strSQL = strSQL + " FROM TBLCI_LIST ";
            strSQL = strSQL + " WHERE CI_SYSTEM_ID IN ";
            strSQL = strSQL + "   (SELECT CI_SYSTEM_ID ";
            strSQL = strSQL + "   FROM TBLCI_LIST ";
            strSQL = strSQL + "   WHERE (CI_TYPE = 'H') AND (CI_ID = '" + strCI_ID + "')) ";

            clsDAL objData = new clsDAL();
            DataSet ds_CI_Rows = objData.fcnExecQuery(strSQL);
            // Text shows CI_CODE and the value holds CI_ID. The handlers copy the selected text
            // into the CI code boxes, and fcnCreateSQL turns codes back into ids.
            cboBranchList.DataSource = ds_CI_Rows;
            cboBranchList.DataTextField = "CI_CODE";
            cboBranchList.DataValueField = "CI_ID";
            cboBranchList.DataBind();
        }
        /// <summary>
        /// Tao chuoi lenh truy van
        /// </summary>
        /// <param name="i_eDBType"></param>
        /// <param name="i_blIsHO"></param>
        /// <param name="i_DataCenter"></param>
        /// <param name="i_WayOfTransaction"></param>
        /// <param name="i_service"></param>
        /// <param name="i_status"></param>
        /// <param name="i_date"></param>
        /// <param name="i_fromdate"></param>
        /// <param name="i_SerialNo"></param>
        /// <param name="i_Amount"></param>
        /// <param name="i_O_CI_CODE"></param>
        /// <param name="i_R_CI_CODE"></param>
        /// <param name="i_cboAmount"></param>
        /// <param name="i_RELATION_NO"></param>
        /// <returns></returns>
        private string fcnCreateSQL(eDataBaseType i_eDBType, Boolean i_blIsHO, string i_DataCenter, string i_WayOfTransaction,
            string i_service, string i_status, string i_date, string i_fromdate, string i_SerialNo,
            string i_Amount, string i_O_CI_CODE, string i_R_CI_CODE, string i_cboAmount,
            string i_RELATION_NO)
        {
            // Builds the query in three stages: one SELECT per source table, one condition string
            // per table filled from the filters, then a choice by chkHoiSo, data center and
            // service, plus ORDER BY. The substring function name is SUBSTR for the ORACLE
            // database type and SUBSTRING otherwise; every status and message-key test below is
            // written through it.
            string v_strsql_columnName = "SUBSTRING";
            clsDAL objData = new clsDAL();
            if (objData.DataBaseType == eDataBaseType.ORACLE)
            {
                v_strsql_columnName = "SUBSTR";
            }
            // Side effect on the menu: item 3 is enabled only when both date checkboxes are on and
            // both bounds equal the business date. Later the LR,HR, LM,HM and LC,HC branches
            // disable it again. The Count test keeps index 3 in range after Page_Load may have
            // removed an item.
            if (mnuItem.Items.Count > 3)
            {
                if (cbFromDate.Checked && cbToDate.Checked)
                {
                    // ParseExact throws FormatException unless the box holds dd/MM/yyyy. The
                    // converted text is compared as a string with gstrCI_Date.
                    string dtFrom = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(i_fromdate, "dd/MM/yyyy", new DateTimeFormatInfo()));
                    string dtTo = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(i_date, "dd/MM/yyyy", new DateTimeFormatInfo()));
                    if (dtFrom == (string)Application["gstrCI_Date"] && dtTo == (string)Application["gstrCI_Date"])
                    {
                        mnuItem.Items[3].Enabled = true;
                    }
                    else
                    {
                        mnuItem.Items[3].Enabled = false;
                    }
                }
                else
                {
                    mnuItem.Items[3].Enabled = false;
                }
            }

            String strSQLColumnNameCI = "";
            #region for DB CI
            // Every SELECT below exposes the same aliases (ID, SERIAL_NO, RELATION_NO, O_CI_ID,
            // R_CI_ID, TRX_DATE, CI_CODE, CI_NAME, AMOUNT, TRX_STATUS), because the grid,
            // grvDanhSachGD_RowDataBound and the amount total in LoadGrvDanhSachGD read these
            // names.
            strSQLColumnNameCI = "SELECT O.MSG_KEY AS ID,";
            strSQLColumnNameCI = strSQLColumnNameCI + "O.SERIAL_NO,";
            strSQLColumnNameCI = strSQLColumnNameCI + "O.RELATION_NO,";
            strSQLColumnNameCI = strSQLColumnNameCI + "O.O_CI_ID AS O_CI_ID,";
            strSQLColumnNameCI = strSQLColumnNameCI + "O.R_CI_ID AS R_CI_ID,";
            strSQLColumnNameCI = strSQLColumnNameCI + "O.TRX_DATE AS TRX_DATE,";
            strSQLColumnNameCI = strSQLColumnNameCI + "TBLCI_LIST.CI_CODE,";
            strSQLColumnNameCI = strSQLColumnNameCI + "TBLCI_LIST.CI_NAME,";
            strSQLColumnNameCI = strSQLColumnNameCI + "O.AMOUNT,";
            strSQLColumnNameCI = strSQLColumnNameCI + "O.TRX_STATUS ";
            // TBLCI_LIST is joined on the other party: the receiver for DI and the sender for DEN,
            // so CI_CODE and CI_NAME describe that side. The ON clause is added only for DI or
            // DEN, the only values subQuery passes.
            strSQLColumnNameCI = strSQLColumnNameCI + "FROM TBLTRANSACTIONMSG_ORG O INNER JOIN TBLCI_LIST ";
            if (i_WayOfTransaction == "DI")
            {
                strSQLColumnNameCI = strSQLColumnNameCI + "ON O.R_CI_ID = TBLCI_LIST.CI_ID";
            }
            if (i_WayOfTransaction == "DEN")
            {
                strSQLColumnNameCI = strSQLColumnNameCI + "ON O.O_CI_ID = TBLCI_LIST.CI_ID";
            }

            String strSQLColumnNameCI_HC = "";
            // Fund-return rows: ID and SERIAL_NO come from TBLFUND_RETURN, RELATION_NO from the
            // original transaction O, and AMOUNT from AMOUNT_ORG.
            strSQLColumnNameCI_HC = "SELECT TBLFUND_RETURN.MSG_KEY AS ID,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "TBLFUND_RETURN.SERIAL_NO AS SERIAL_NO,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "O.RELATION_NO AS RELATION_NO,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "TBLFUND_RETURN.O_CI_ID AS O_CI_ID,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "TBLFUND_RETURN.R_CI_ID AS R_CI_ID,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "TBLFUND_RETURN.TRX_DATE AS TRX_DATE,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "TBLCI_LIST.CI_CODE AS CI_CODE,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "TBLCI_LIST.CI_NAME AS CI_NAME,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "TBLFUND_RETURN.AMOUNT_ORG AS AMOUNT,";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "TBLFUND_RETURN.TRX_STATUS AS TRX_STATUS ";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "FROM TBLFUND_RETURN INNER JOIN TBLCI_LIST ";
            // The original transaction is matched on serial number, type and date, plus its
            // receiver for DI or its sender for DEN, each compared with the _ORG columns of the
            // fund return.
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "ON TBLFUND_RETURN.O_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLTRANSACTIONMSG_ORG O ";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "ON TBLFUND_RETURN.SERIAL_NO_ORG = O.SERIAL_NO ";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "AND TBLFUND_RETURN.TRX_TYPE_ORG = O.TRX_TYPE ";
            strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "AND TBLFUND_RETURN.TRX_DATE_ORG = O.TRX_DATE ";
            if (i_WayOfTransaction == "DI")
            {
                strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "AND TBLFUND_RETURN.R_CI_ID_ORG = O.R_CI_ID";
            }
            if (i_WayOfTransaction == "DEN")
            {
                strSQLColumnNameCI_HC = strSQLColumnNameCI_HC + "AND TBLFUND_RETURN.O_CI_ID_ORG = O.O_CI_ID";
            }
            //--

            String strSQLColumnNameCI_LM = "";
            // Letter rows also return RESPONSE_CODE, which grvDanhSachGD_RowDataBound reads for
            // LM,HM in the DEN direction; no other variant has this column.
            strSQLColumnNameCI_LM = "SELECT TBLLETTER_MSG.MSG_KEY AS ID,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "TBLLETTER_MSG.SERIAL_NO AS SERIAL_NO,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "TBLLETTER_MSG.RESPONSE_CODE,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "O.RELATION_NO AS RELATION_NO,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "TBLLETTER_MSG.O_CI_ID AS O_CI_ID,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "TBLLETTER_MSG.R_CI_ID AS R_CI_ID,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "TBLLETTER_MSG.TRX_DATE AS TRX_DATE,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "TBLCI_LIST.CI_CODE AS CI_CODE,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "TBLCI_LIST.CI_NAME AS CI_NAME,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "O.AMOUNT AS AMOUNT,";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "TBLLETTER_MSG.TRX_STATUS AS TRX_STATUS ";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "FROM TBLLETTER_MSG INNER JOIN TBLCI_LIST ";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "ON TBLLETTER_MSG.O_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLTRANSACTIONMSG_ORG O ";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "ON TBLLETTER_MSG.SERIAL_NO_ORG = O.SERIAL_NO ";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "AND TBLLETTER_MSG.TRX_TYPE_ORG = O.TRX_TYPE ";
            strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "AND TBLLETTER_MSG.TRX_DATE_ORG = O.TRX_DATE ";
            if (i_WayOfTransaction == "DI")
            {
                // For DI a letter matches when its receiver equals either the receiver or the
                // sender of the original transaction.
                strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "AND (TBLLETTER_MSG.R_CI_ID = O.R_CI_ID or TBLLETTER_MSG.R_CI_ID = O.O_CI_ID)";
            }
            if (i_WayOfTransaction == "DEN")
            {
                strSQLColumnNameCI_LM = strSQLColumnNameCI_LM + "AND TBLLETTER_MSG.O_CI_ID_ORG = O.O_CI_ID";
            }
            //-----------

            String strSQLColumnNameCI_LC = "";
            // Cancel rows join the original transaction on serial number and date only; CI ids and
            // AMOUNT come from the original, and TBLCI_LIST is joined to it as in the plain CI
            // query.
            strSQLColumnNameCI_LC = "SELECT TBLCANCEL_TRX.MSG_KEY AS ID,";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "TBLCANCEL_TRX.SERIAL_NO AS SERIAL_NO , ";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "O.RELATION_NO AS RELATION_NO,";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "O.O_CI_ID AS O_CI_ID,";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "O.R_CI_ID AS R_CI_ID,";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "TBLCANCEL_TRX.TRX_DATE AS TRX_DATE , ";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "TBLCI_LIST.CI_NAME AS CI_NAME, ";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "TBLCI_LIST.CI_CODE AS CI_CODE, ";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "O.AMOUNT AS AMOUNT, ";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "TBLCANCEL_TRX.TRX_STATUS AS TRX_STATUS ";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "FROM TBLCANCEL_TRX INNER JOIN TBLTRANSACTIONMSG_ORG O ";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "ON TBLCANCEL_TRX.SERIAL_NO = O.SERIAL_NO ";
            strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "AND TBLCANCEL_TRX.TRX_DATE = O.TRX_DATE INNER JOIN TBLCI_LIST ";
            if (i_WayOfTransaction == "DI")
            {
                strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "ON O.R_CI_ID = TBLCI_LIST.CI_ID";
            }
            if (i_WayOfTransaction == "DEN")
            {
                strSQLColumnNameCI_LC = strSQLColumnNameCI_LC + "ON O.O_CI_ID = TBLCI_LIST.CI_ID";
            }
            #endregion

            #region for DB RPC
            // Compare-table rows expose RELATION_NO as ID, so that value becomes the grid DataKey
            // for RPC and chkHoiSo results. AMOUNT is converted to a number in SQL here;
            // grvDanhSachGD_Sorting asks for numeric sorting only for CI data.
            String strSQLColumnNameRPC = "SELECT TBLLV_COMPARE.SERIAL_NO AS SERIAL_NO, ";
            strSQLColumnNameRPC = strSQLColumnNameRPC + "TBLLV_COMPARE.RELATION_NO AS ID, ";
            strSQLColumnNameRPC = strSQLColumnNameRPC + "TBLLV_COMPARE.RELATION_NO AS RELATION_NO, ";
            strSQLColumnNameRPC = strSQLColumnNameRPC + "TBLLV_COMPARE.O_CI_ID AS O_CI_ID, ";
            strSQLColumnNameRPC = strSQLColumnNameRPC + "TBLLV_COMPARE.R_CI_ID AS R_CI_ID, ";
            strSQLColumnNameRPC = strSQLColumnNameRPC + "TBLLV_COMPARE.TRX_DATE AS TRX_DATE, ";
            strSQLColumnNameRPC = strSQLColumnNameRPC + "TBLCI_LIST.CI_NAME AS CI_NAME, ";
            strSQLColumnNameRPC = strSQLColumnNameRPC + "TBLCI_LIST.CI_CODE AS CI_CODE, ";
            if (objData.DataBaseType == eDataBaseType.ORACLE)
            {
                strSQLColumnNameRPC = strSQLColumnNameRPC + " TO_NUMBER(TBLLV_COMPARE.AMOUNT) AS AMOUNT, ";
            }
            else
            {
                strSQLColumnNameRPC = strSQLColumnNameRPC + " CONVERT(float, TBLLV_COMPARE.AMOUNT) AS AMOUNT, ";
            }
            // TRX_STATUS is the response code taken from TBLLISTRESPONSECODE. Because this is an
            // inner join, rows whose response code is absent from that table are not returned.
            strSQLColumnNameRPC = strSQLColumnNameRPC + "TBLLISTRESPONSECODE.RESPONSE_CODE AS TRX_STATUS ";
            strSQLColumnNameRPC = strSQLColumnNameRPC + "FROM TBLLV_COMPARE INNER JOIN TBLCI_LIST ";
            if (i_WayOfTransaction == "DI")
            {
                strSQLColumnNameRPC = strSQLColumnNameRPC + "ON TBLLV_COMPARE.R_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLLISTRESPONSECODE ";
            }
            if (i_WayOfTransaction == "DEN")
            {
                strSQLColumnNameRPC = strSQLColumnNameRPC + "ON TBLLV_COMPARE.O_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLLISTRESPONSECODE ";
            }
            // The string ends with this ON clause and has no WHERE. Later code either appends a
            // WHERE built from a condition string or, for the combined service, appends AND
            // conditions directly, which then extend this inner join's ON clause and filter the
            // rows in the same way.
            strSQLColumnNameRPC = strSQLColumnNameRPC + "ON TBLLV_COMPARE.RESPONSE_CODE = TBLLISTRESPONSECODE.RESPONSE_CODE";

            // Same shape for TBLHV_COMPARE, the table for HF, HP and LNH on the RPC path without
            // chkHoiSo.
            String strSQLColumnNameRPC_HF = "SELECT TBLHV_COMPARE.SERIAL_NO AS SERIAL_NO, ";
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "TBLHV_COMPARE.RELATION_NO AS ID, ";
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "TBLHV_COMPARE.RELATION_NO AS RELATION_NO, ";
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "TBLHV_COMPARE.O_CI_ID AS O_CI_ID, ";
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "TBLHV_COMPARE.R_CI_ID AS R_CI_ID, ";
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "TBLHV_COMPARE.TRX_DATE AS TRX_DATE, ";
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "TBLCI_LIST.CI_NAME AS CI_NAME, ";
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "TBLCI_LIST.CI_CODE AS CI_CODE, ";
            if (objData.DataBaseType == eDataBaseType.ORACLE)
            {
                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " TO_NUMBER(TBLHV_COMPARE.AMOUNT) AS AMOUNT, ";
            }
            else
            {
                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " CONVERT(float, TBLHV_COMPARE.AMOUNT) AS AMOUNT, ";
            }
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "TBLLISTRESPONSECODE.RESPONSE_CODE AS TRX_STATUS ";
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "FROM TBLHV_COMPARE INNER JOIN TBLCI_LIST ";
            if (i_WayOfTransaction == "DI")
            {
                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "ON TBLHV_COMPARE.R_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLLISTRESPONSECODE ";
            }
            if (i_WayOfTransaction == "DEN")
            {
                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "ON TBLHV_COMPARE.O_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLLISTRESPONSECODE ";
            }
            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + "ON TBLHV_COMPARE.RESPONSE_CODE = TBLLISTRESPONSECODE.RESPONSE_CODE";

            // Same shape for TBLHHV_COMPARE, used for HF, HP and LNH in chkHoiSo mode; the
            // variable holding it is strSQLColumnNameRPC_HP.
            String strSQLColumnNameRPC_HP = "SELECT TBLHHV_COMPARE.SERIAL_NO AS SERIAL_NO, ";
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "TBLHHV_COMPARE.RELATION_NO AS ID, ";
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "TBLHHV_COMPARE.RELATION_NO AS RELATION_NO, ";
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "TBLHHV_COMPARE.O_CI_ID AS O_CI_ID, ";
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "TBLHHV_COMPARE.R_CI_ID AS R_CI_ID, ";
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "TBLHHV_COMPARE.TRX_DATE AS TRX_DATE, ";
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "TBLCI_LIST.CI_NAME AS CI_NAME, ";
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "TBLCI_LIST.CI_CODE AS CI_CODE, ";
            if (objData.DataBaseType == eDataBaseType.ORACLE)
            {
                strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " TO_NUMBER(TBLHHV_COMPARE.AMOUNT) AS AMOUNT, ";
            }
            else
            {
                strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " CONVERT(float, TBLHHV_COMPARE.AMOUNT) AS AMOUNT, ";
            }
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "TBLLISTRESPONSECODE.RESPONSE_CODE AS TRX_STATUS ";
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "FROM TBLHHV_COMPARE INNER JOIN TBLCI_LIST ";
            if (i_WayOfTransaction == "DI")
            {
                strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "ON TBLHHV_COMPARE.R_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLLISTRESPONSECODE ";
            }
            if (i_WayOfTransaction == "DEN")
            {
                strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "ON TBLHHV_COMPARE.O_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLLISTRESPONSECODE ";
            }
            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + "ON TBLHHV_COMPARE.RESPONSE_CODE = TBLLISTRESPONSECODE.RESPONSE_CODE";

            // Same shape for TBLHLV_COMPARE, used for LF and PA in chkHoiSo mode.
            String strSQLColumnNameRPC_LF_PA_HF_HP = "SELECT TBLHLV_COMPARE.SERIAL_NO AS SERIAL_NO, ";
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "TBLHLV_COMPARE.RELATION_NO AS ID, ";
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "TBLHLV_COMPARE.RELATION_NO AS RELATION_NO, ";
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "TBLHLV_COMPARE.O_CI_ID AS O_CI_ID, ";
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "TBLHLV_COMPARE.R_CI_ID AS R_CI_ID, ";
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "TBLHLV_COMPARE.TRX_DATE AS TRX_DATE, ";
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "TBLCI_LIST.CI_NAME AS CI_NAME, ";
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "TBLCI_LIST.CI_CODE AS CI_CODE, ";
            if (objData.DataBaseType == eDataBaseType.ORACLE)
            {
                strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " TO_NUMBER(TBLHLV_COMPARE.AMOUNT) AS AMOUNT, ";
            }
            else
            {
                strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " CONVERT(float, TBLHLV_COMPARE.AMOUNT) AS AMOUNT, ";
            }
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "TBLLISTRESPONSECODE.RESPONSE_CODE AS TRX_STATUS ";
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "FROM TBLHLV_COMPARE INNER JOIN TBLCI_LIST ";
            if (i_WayOfTransaction == "DI")
            {
                strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "ON TBLHLV_COMPARE.R_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLLISTRESPONSECODE ";
            }
            if (i_WayOfTransaction == "DEN")
            {
                strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "ON TBLHLV_COMPARE.O_CI_ID = TBLCI_LIST.CI_ID INNER JOIN TBLLISTRESPONSECODE ";
            }
            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + "ON TBLHLV_COMPARE.RESPONSE_CODE = TBLLISTRESPONSECODE.RESPONSE_CODE";	

            #endregion

            String strCommandSql = "";

            #region strSQL_BetweenTable_LF_PA_HF_HP

            // Filled only for the combined service: one UNION ALL of the two chkHoiSo tables and
            // one of the two RPC tables.
            String strSQL_BetweenTable_LF_PA_HF_HP = "";
            String strSQL_BetweenTable_RPC_LF_PA_HF_HP = "";
            #endregion


            /*****************************Build các biến điều kiện truy vấn *************************/
            #region "ExtraCommandSqlInBothCI_RPC"
            String strExtraCommandSql_CI = "";
            // One condition string per target: CI for O, CI_LR for TBLFUND_RETURN, CI_LM for
            // TBLLETTER_MSG, CI_LC for TBLCANCEL_TRX, BetweenLFPA for TBLLV_COMPARE, BetweenHFPH
            // for TBLHV_COMPARE, BetweenLF_PA_HF_HPPH for TBLHLV_COMPARE and BetweenHHV_COMPARE_HP
            // for TBLHHV_COMPARE. Each begins with either ' AND ' or four spaces, and the WHERE
            // step removes the first four characters.
            String strExtraCommandSql_CI_LR = "";
            String strExtraCommandSql_CI_LM = "";
            String strExtraCommandSql_CI_LC = "";
            String strExtraCommandSql_RPC_BetweenLFPA = "";
            String strExtraCommandSql_RPC_BetweenHFPH = "";
            String strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = "";
            String strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = "";

            // Quotes in the serial and relation inputs are doubled once here, before the pieces
            // below are placed inside LIKE literals.
            i_SerialNo = fcnSqlText(i_SerialNo);
            i_RELATION_NO = fcnSqlText(i_RELATION_NO);

            #region By SerialNo
            if (i_SerialNo != "")
            {
                // The input is split on semicolons and each trimmed piece becomes a contains test:
                // 12;34 yields (SERIAL_NO LIKE '%12%' OR SERIAL_NO LIKE '%34%'). An empty piece,
                // as from a trailing semicolon, yields LIKE '%%', which matches any non-null
                // serial.
                String[] arrSerialNo = i_SerialNo.Split(';');
                String tmpstrSerialNo = "    (SERIAL_NO LIKE '%" + arrSerialNo[0].Trim() + "%'";
                for (int i = 1; i < arrSerialNo.Length; i++)
                {
                    tmpstrSerialNo = tmpstrSerialNo + " OR SERIAL_NO LIKE '%" + arrSerialNo[i].Trim() + "%'";
                }
                tmpstrSerialNo = tmpstrSerialNo + ")";

                // Every condition string is still empty at this point, so each takes the bare
                // fragment; its four leading spaces are what the later Substring(4) removes.
                if (strExtraCommandSql_CI != "")
                {
                    strExtraCommandSql_CI = " AND " + tmpstrSerialNo;
                }
                else
                {
                    strExtraCommandSql_CI = tmpstrSerialNo;
                }
                // Replace qualifies the column with each table's name so it is not ambiguous in
                // the joined queries, where O also has a SERIAL_NO column; the plain CI string
                // keeps the unqualified name.
                if (strExtraCommandSql_RPC_BetweenHFPH != "")
                {
                    strExtraCommandSql_RPC_BetweenHFPH = " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHV_COMPARE.serial_no");
                }
                else
                {
                    strExtraCommandSql_RPC_BetweenHFPH = tmpstrSerialNo.Replace("SERIAL_NO", "TBLHV_COMPARE.serial_no");
                }
                if (strExtraCommandSql_RPC_BetweenLFPA != "")
                {
                    strExtraCommandSql_RPC_BetweenLFPA = " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "TBLLV_COMPARE.SERIAL_NO");
                }
                else
                {
                    strExtraCommandSql_RPC_BetweenLFPA = tmpstrSerialNo.Replace("SERIAL_NO", "TBLLV_COMPARE.SERIAL_NO");
                }

                if (strExtraCommandSql_CI_LR != "")
                {
                    strExtraCommandSql_CI_LR = " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "tblFund_Return.SERIAL_NO");
                }
                else
                {
                    strExtraCommandSql_CI_LR = tmpstrSerialNo.Replace("SERIAL_NO", "tblFund_Return.SERIAL_NO");
                }

                if (strExtraCommandSql_CI_LM != "")
                {
                    strExtraCommandSql_CI_LM = " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "tblLetter_msg.SERIAL_NO");
                }
                else
                {
                    strExtraCommandSql_CI_LM = tmpstrSerialNo.Replace("SERIAL_NO", "tblLetter_msg.SERIAL_NO");
                }

                if (strExtraCommandSql_CI_LC != "")
                {
                    strExtraCommandSql_CI_LC = " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "tblCancel_TRX.SERIAL_NO");
                }
                else
                {
                    strExtraCommandSql_CI_LC = tmpstrSerialNo.Replace("SERIAL_NO", "tblCancel_TRX.SERIAL_NO");
                }

                if (strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH != "")
                {
                    strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHLV_COMPARE.SERIAL_NO");
                }
                else
                {
                    strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = tmpstrSerialNo.Replace("SERIAL_NO", "TBLHLV_COMPARE.SERIAL_NO");
                }

                if (strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP != "")
                {
                    strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHHV_COMPARE.SERIAL_NO");
                }
                else
                {
                    strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = tmpstrSerialNo.Replace("SERIAL_NO", "TBLHHV_COMPARE.SERIAL_NO");
                }
            }
            #endregion

            #region By RelationNo
            if (i_RELATION_NO != "")
            {
                // Relation numbers follow the same split-and-contains pattern. When a serial
                // filter already exists the fragment is joined with AND, so a row must match both.
                String[] arrRealTionalNo = i_RELATION_NO.Split(';');
                String tmpstrRealTionalNo = "    (RELATION_NO LIKE '%" + arrRealTionalNo[0].Trim() + "%'";
                for (int i = 1; i < arrRealTionalNo.Length; i++)
                {
                    tmpstrRealTionalNo = tmpstrRealTionalNo + " or RELATION_NO LIKE '%" + arrRealTionalNo[i].Trim() + "%'";
                }
                tmpstrRealTionalNo = tmpstrRealTionalNo + ")";
                if (strExtraCommandSql_CI != "")
                {
                    strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + tmpstrRealTionalNo;
                }
                else
                {
                    strExtraCommandSql_CI = tmpstrRealTionalNo;
                }
                if (strExtraCommandSql_RPC_BetweenHFPH != "")
                {
                    strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHV_COMPARE.RELATION_NO");
                }
                else
                {
                    strExtraCommandSql_RPC_BetweenHFPH = tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHV_COMPARE.RELATION_NO");
                }
                if (strExtraCommandSql_RPC_BetweenLFPA != "")
                {
                    strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLLV_COMPARE.RELATION_NO");
                }
                else
                {
                    strExtraCommandSql_RPC_BetweenLFPA = tmpstrRealTionalNo.Replace("RELATION_NO", "TBLLV_COMPARE.RELATION_NO");
                }
                if (strExtraCommandSql_CI_LR != "")
                {
                    strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "tblFund_Return.RELATION_NO");
                }
                else
                {
                    strExtraCommandSql_CI_LR = tmpstrRealTionalNo.Replace("RELATION_NO", "tblFund_Return.RELATION_NO");
                }

                if (strExtraCommandSql_CI_LM != "")
                {
                    strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "tblLetter_msg.RELATION_NO");
                }
                else
                {
                    strExtraCommandSql_CI_LM = tmpstrRealTionalNo.Replace("RELATION_NO", "tblLetter_msg.RELATION_NO");
                }

                if (strExtraCommandSql_CI_LC != "")
                {
                    strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "tblCancel_TRX.RELATION_NO");
                }
                else
                {
                    strExtraCommandSql_CI_LC = tmpstrRealTionalNo.Replace("RELATION_NO", "tblCancel_TRX.RELATION_NO");
                }

                if (strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH != "")
                {
                    strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHLV_COMPARE.RELATION_NO");
                }
                else
                {
                    strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHLV_COMPARE.RELATION_NO");
                }

                if (strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP != "")
                {
                    strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHHV_COMPARE.RELATION_NO");
                }
                else
                {
                    strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHHV_COMPARE.RELATION_NO");
                }

            }
            #endregion

            #region By Amount
            // Separators are removed before quoting, so 1.234.567 and 1,234,567 both become
            // 1234567; a decimal separator is removed the same way.
            i_Amount = fcnSqlText(i_Amount.ToString().Replace(".", "").Replace(",", ""));
            if (i_Amount != "")
            {
                // The amount filter is added only when the operator text is exactly =, <= or >=;
                // any other text from cboDieuKien drops it. The number is placed as a quoted
                // literal beside CAST(... AS FLOAT).
                if ((i_cboAmount == "=") || (i_cboAmount == "<=") || (i_cboAmount == ">="))
                {
                    strExtraCommandSql_CI = strExtraCommandSql_CI + " AND CAST(O.AMOUNT AS FLOAT) " + i_cboAmount + " '" + i_Amount + "'";
                    strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND CAST(TBLFUND_RETURN.AMOUNT_ORG AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                    strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND CAST(O.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                    strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND CAST(O.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";

                    strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND CAST(TBLLV_COMPARE.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                    strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND CAST(TBLHV_COMPARE.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                    strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND CAST(TBLHLV_COMPARE.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                    strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND CAST(TBLHHV_COMPARE.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                }
            }
            #endregion

            #region By CI_CODE
            if (i_O_CI_CODE != "")
            {
                // The code is turned into a CI id through fcnGetCI_ID_ByCICode, and that id must
                // equal each table's sender column exactly.
                string str_CiID = clsCommon.fcnGetCI_ID_ByCICode(i_O_CI_CODE).ToString();
                strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.O_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.O_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND TBLLETTER_MSG.O_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND O.O_CI_ID ='" + str_CiID + "'";


                strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND TBLHLV_COMPARE.O_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND TBLHHV_COMPARE.O_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND TBLHV_COMPARE.O_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND TBLLV_COMPARE.O_CI_ID ='" + str_CiID + "'";


            }

            if (i_R_CI_CODE != "")
            {
                // Same rule for the receiver side, on each table's R_CI_ID.
                string str_CiID = clsCommon.fcnGetCI_ID_ByCICode(i_R_CI_CODE).ToString();
                strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.R_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.R_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND TBLLETTER_MSG.R_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND O.R_CI_ID ='" + str_CiID + "'";

                strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND TBLHLV_COMPARE.R_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND TBLHHV_COMPARE.R_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND TBLHV_COMPARE.R_CI_ID ='" + str_CiID + "'";
                strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND TBLLV_COMPARE.R_CI_ID ='" + str_CiID + "'";

            }
            #endregion

            #region By TransactionDate (From and To)
            // i_date is the lower bound and i_fromdate the upper bound. Lower only: from it up to
            // the business date; upper only: up to it; both: an inclusive range; neither: no date
            // condition. Bounds are compared as strings after fcnDateToShortDateString.
            if (!string.IsNullOrEmpty(i_date) && string.IsNullOrEmpty(i_fromdate))
            {
                // The converted values replace the parameters, so the chkHoiSo and RPC combined
                // branches further down reuse them without converting again; this block has to
                // stay ahead of them.
                i_date = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(i_date, "dd/MM/yyyy", new DateTimeFormatInfo()));
                strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.TRX_DATE >= '" + i_date + "' AND O.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.TRX_DATE >= '" + i_date + "' AND TBLFUND_RETURN.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND TBLLETTER_MSG.TRX_DATE >= '" + i_date + "' AND TBLLETTER_MSG.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.TRX_DATE >= '" + i_date + "' AND TBLCANCEL_TRX.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND TBLHHV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHHV_COMPARE.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND TBLHLV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHLV_COMPARE.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND TBLHV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHV_COMPARE.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND TBLLV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLLV_COMPARE.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
            }
            else if (string.IsNullOrEmpty(i_date) && !string.IsNullOrEmpty(i_fromdate))
            {
                i_fromdate = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(i_fromdate, "dd/MM/yyyy", new DateTimeFormatInfo()));
                strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.TRX_DATE <= '" + i_fromdate + "'";
                strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.TRX_DATE <= '" + i_fromdate + "'";
                strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND TBLLETTER_MSG.TRX_DATE <= '" + i_fromdate + "'";
                strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.TRX_DATE <= '" + i_fromdate + "'";
                strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND TBLHHV_COMPARE.TRX_DATE <= '" + i_fromdate + "'";
                strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND TBLHLV_COMPARE.TRX_DATE <= '" + i_fromdate + "'";
                strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND TBLHV_COMPARE.TRX_DATE <= '" + i_fromdate + "'";
                strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND TBLLV_COMPARE.TRX_DATE <= '" + i_fromdate + "'";

            }
            else if (!string.IsNullOrEmpty(i_date) && !string.IsNullOrEmpty(i_fromdate))
            {
                i_date = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(i_date, "dd/MM/yyyy", new DateTimeFormatInfo()));
                i_fromdate = clsCommon.fcnDateToShortDateString(DateTime.ParseExact(i_fromdate, "dd/MM/yyyy", new DateTimeFormatInfo()));

                strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.TRX_DATE >= '" + i_date + "' AND O.TRX_DATE<='" + i_fromdate + "' ";
                strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.TRX_DATE >= '" + i_date + "' AND TBLFUND_RETURN.TRX_DATE <='" + i_fromdate + "' ";
                strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND TBLLETTER_MSG.TRX_DATE >= '" + i_date + "' AND TBLLETTER_MSG.TRX_DATE <='" + i_fromdate + "' ";
                strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.TRX_DATE >= '" + i_date + "' AND TBLCANCEL_TRX.TRX_DATE <='" + i_fromdate + "' ";
                strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND TBLHHV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHHV_COMPARE.TRX_DATE <='" + i_fromdate + "' ";
                strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND TBLHLV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHLV_COMPARE.TRX_DATE <='" + i_fromdate + "' ";
                strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND TBLHV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHV_COMPARE.TRX_DATE <='" + i_fromdate + "' ";
                strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND TBLLV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLLV_COMPARE.TRX_DATE <='" + i_fromdate + "' ";

            }
            #endregion
            #endregion
            //--------------------------------------------------------------------
            #region [2.strSQL_BetweenTable]

            #region "DB CI"
            if (i_blIsHO == true)
            {
                // chkHoiSo mode: LF and PA conditions go to the TBLHLV_COMPARE string and HF, HP
                // and LNH conditions to the TBLHHV_COMPARE string, narrowed by transaction type
                // or, for LNH, by OPERT2. Only STMSG8 and STMSG9 add a status condition on this
                // path.
                if (i_service == "LF" || i_service == "PA")
                {
                    if (i_service == "LF")
                    {
                        strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND TBLHLV_COMPARE.TRX_TYPE='101001'";
                    }
                    if (i_service == "PA")
                    {
                        strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND TBLHLV_COMPARE.TRX_TYPE='105001'";
                    }
                    if (i_status == "STMSG8_Value")
                    {
                        // STMSG8 keeps codes whose characters 2 to 4 are 000, except the code
                        // 0000: 1000 passes, 0000 and 0100 do not. STMSG9 below keeps codes whose
                        // characters 2 to 4 differ from 000.
                        strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND " + v_strsql_columnName + "(TBLHLV_COMPARE.RESPONSE_CODE,2,3)='000' AND TBLHLV_COMPARE.RESPONSE_CODE <> '0000' ";
                    }
                    if (i_status == "STMSG9_Value")
                    {
                        strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH + " AND " + v_strsql_columnName + "(TBLHLV_COMPARE.RESPONSE_CODE,2,3)<>'000' ";
                    }
                }

                if (i_service == "HF" || i_service == "HP" || i_service == "LNH")
                {
                    if (i_service == "HF")
                    {
                        strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND TBLHHV_COMPARE.TRX_TYPE IN('201001','302007')";
                    }
                    if (i_service == "LNH")
                    {
                        strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND TBLHHV_COMPARE.OPERT2 IN('901','902','903')";
                    }
                    if (i_service == "HP")
                    {
                        strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND TBLHHV_COMPARE.TRX_TYPE IN('205001','302009')";
                    }
                    if (i_status == "STMSG8_Value")
                    {
                        strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND " + v_strsql_columnName + "(TBLHHV_COMPARE.RESPONSE_CODE,2,3)='000' AND TBLHHV_COMPARE.RESPONSE_CODE <> '0000' ";
                    }
                    if (i_status == "STMSG9_Value")
                    {
                        strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP + " AND " + v_strsql_columnName + "(TBLHHV_COMPARE.RESPONSE_CODE,2,3)<>'000' ";
                    }
                }

                // The combined service builds two complete queries with their own WHERE clauses,
                // because the two halves of a UNION ALL do not share one condition string; each
                // filter is therefore repeated for both tables.
                if (i_service == "LF,PA,HF,HP")
                {
                    // The WHERE with the transaction-type list goes in first, so every later
                    // condition in this branch can start with AND.
                    strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " WHERE TBLHHV_COMPARE.TRX_TYPE IN ('201001','205001','302007','302009')";
                    strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " WHERE TBLHLV_COMPARE.TRX_TYPE IN ('101001','105001')";
                    if (i_O_CI_CODE != "")
                    {
                        string str_CiID = clsCommon.fcnGetCI_ID_ByCICode(i_O_CI_CODE).ToString();
                        strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND TBLHHV_COMPARE.O_CI_ID ='" + str_CiID + "'";
                        strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND TBLHLV_COMPARE.O_CI_ID ='" + str_CiID + "'";

                    }

                    if (i_R_CI_CODE != "")
                    {
                        string str_CiID = clsCommon.fcnGetCI_ID_ByCICode(i_R_CI_CODE).ToString();
                        strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND TBLHHV_COMPARE.R_CI_ID ='" + str_CiID + "'";
                        strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND TBLHLV_COMPARE.R_CI_ID ='" + str_CiID + "'";
                    }

                    // These bounds were already converted to the stored date form in the shared
                    // date block above.
                    if (!string.IsNullOrEmpty(i_date) && string.IsNullOrEmpty(i_fromdate))
                    {
                        strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND TBLHHV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHHV_COMPARE.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                        strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND TBLHLV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHLV_COMPARE.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                    }
                    else if (string.IsNullOrEmpty(i_date) && !string.IsNullOrEmpty(i_fromdate))
                    {
                        strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND TBLHHV_COMPARE.TRX_DATE  <= '" + i_fromdate + "'";
                        strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND TBLHLV_COMPARE.TRX_DATE  <= '" + i_fromdate + "'";

                    }
                    else if (!string.IsNullOrEmpty(i_date) && !string.IsNullOrEmpty(i_fromdate))
                    {
                        strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND TBLHHV_COMPARE.TRX_DATE  >= '" + i_date + "' AND TBLHHV_COMPARE.TRX_DATE <='" + i_fromdate + "' ";
                        strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND TBLHLV_COMPARE.TRX_DATE  >= '" + i_date + "' AND TBLHLV_COMPARE.TRX_DATE <='" + i_fromdate + "' ";

                    }

                    if (i_Amount != "")
                    {
                        if ((i_cboAmount == "=") || (i_cboAmount == "<=") || (i_cboAmount == ">="))
                        {
                            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND CAST(TBLHHV_COMPARE.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND CAST(TBLHLV_COMPARE.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";

                        }
                    }
                    if (i_status == "STMSG8_Value")
                    {
                        strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND " + v_strsql_columnName + "(TBLHHV_COMPARE.RESPONSE_CODE,2,3)='000' AND TBLHHV_COMPARE.RESPONSE_CODE <> '0000' ";
                        strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND " + v_strsql_columnName + "(TBLHLV_COMPARE.RESPONSE_CODE,2,3)='000' AND TBLHLV_COMPARE.RESPONSE_CODE <> '0000' ";
                    }
                    if (i_status == "STMSG9_Value")
                    {
                        strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND " + v_strsql_columnName + "(TBLHHV_COMPARE.RESPONSE_CODE,2,3)<>'000'";
                        strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND " + v_strsql_columnName + "(TBLHLV_COMPARE.RESPONSE_CODE,2,3)<>'000'";
                    }
                    if (i_SerialNo != "")
                    {
                        String[] arrSerialNo = i_SerialNo.Split(';');
                        // Here serial and relation pieces are prefix tests, so 12 becomes LIKE
                        // '12%', unlike the contains tests in the shared condition strings.
                        String tmpstrSerialNo = "    (SERIAL_NO LIKE '" + arrSerialNo[0].Trim() + "%'";
                        for (int i = 1; i < arrSerialNo.Length; i++)
                        {
                            tmpstrSerialNo = tmpstrSerialNo + " OR SERIAL_NO LIKE '" + arrSerialNo[i].Trim() + "%'";
                        }
                        tmpstrSerialNo = tmpstrSerialNo + ")";
                        // The string holds a full SELECT at this point, so it is never empty and
                        // the AND form is taken.
                        if (strSQLColumnNameRPC_HP != "")
                        {
                            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHHV_COMPARE.SERIAL_NO");
                        }
                        else
                        {
                            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHHV_COMPARE.SERIAL_NO");
                        }
                        if (strSQLColumnNameRPC_LF_PA_HF_HP != "")
                        {
                            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHLV_COMPARE.SERIAL_NO");
                        }
                        else
                        {
                            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHLV_COMPARE.SERIAL_NO");
                        }
                    }

                    if (i_RELATION_NO != "")
                    {
                        String[] arrRealTionalNo = i_RELATION_NO.Split(';');
                        String tmpstrRealTionalNo = "    (RELATION_NO LIKE '" + arrRealTionalNo[0].Trim() + "%'";
                        for (int i = 1; i < arrRealTionalNo.Length; i++)
                        {
                            tmpstrRealTionalNo = tmpstrRealTionalNo + " OR RELATION_NO LIKE '" + arrRealTionalNo[i].Trim() + "%'";
                        }
                        tmpstrRealTionalNo = tmpstrRealTionalNo + ")";
                        if (strSQLColumnNameRPC_HP != "")
                        {
                            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHHV_COMPARE.RELATION_NO");
                        }
                        else
                        {
                            strSQLColumnNameRPC_HP = strSQLColumnNameRPC_HP + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHHV_COMPARE.RELATION_NO");
                        }

                        if (strSQLColumnNameRPC_LF_PA_HF_HP != "")
                        {
                            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHLV_COMPARE.RELATION_NO");
                        }
                        else
                        {
                            strSQLColumnNameRPC_LF_PA_HF_HP = strSQLColumnNameRPC_LF_PA_HF_HP + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHLV_COMPARE.RELATION_NO");
                        }
                    }
                    // Both halves are parenthesised, so an ORDER BY appended at the end applies to
                    // the whole union.
                    strSQL_BetweenTable_LF_PA_HF_HP = "(" + strSQLColumnNameRPC_HP + ") UNION All (" + strSQLColumnNameRPC_LF_PA_HF_HP + ")";

                }
            }


            // Outside chkHoiSo the service and status choices become conditions for the CI tables
            // or for the RPC compare tables, according to i_DataCenter.
            if (i_blIsHO == false)
            {
                if (i_DataCenter == "CI")
                {
                    // CI services filter O by the first two characters of MSG_KEY: LF, PA, HF or
                    // HN, HP or PN; LNH adds an OPERT2 list to the HF/HN prefixes. The combined
                    // service and the LR, LM and LC services add no prefix condition to O.
                    if (i_service == "LF")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2)='LF'";
                    }
                    if (i_service == "PA")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2)='PA'";
                    }
                    if (i_service == "HF")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2) IN ('HF','HN')";
                    }
                    if (i_service == "LNH")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2) IN ('HF','HN') AND O.OPERT2 IN ('901','902','903') ";
                    }
                    if (i_service == "HP")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2) IN ('HP','PN')";
                    }
    
                    // Status values map to PROCESS numbers on O. STMSG7 covers PROCESS 9 and 14,
                    // so it includes the rows of STMSG23. These conditions are added whatever the
                    // service, but strExtraCommandSql_CI is used only for the plain and combined
                    // services.
                    if (i_status == "STMSG1_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS=2";
                    }
                    if (i_status == "STMSG2_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS=3";
                    }
                    if (i_status == "STMSG3_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS=4";
                    }
                    if (i_status == "STMSG4_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS=5";
                    }
                    if (i_status == "STMSG5_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS=6";
                    }
                    if (i_status == "STMSG23_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS=14";
                    }
                    if (i_status == "STMSG7_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS IN (9,14) ";
                    }
                    if (i_status == "STMSG8_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + v_strsql_columnName + "(O.RESPONSE_CODE,2,3)='000' AND O.RESPONSE_CODE <> '0000' ";
                    }
                    if (i_status == "STMSG9_Value")
                    {
                        // STMSG9 adds PROCESS 9 on top of the response-code test.
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + v_strsql_columnName + "(O.RESPONSE_CODE,2,3)<>'000' AND O.PROCESS=9";
                    }
                    if (i_status == "STMSG11_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS=8";
                    }
                    if (i_status == "STMSG12_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND O.PROCESS IN (7,10,11,12) ";
                    }
                    if (i_status == "STMSG18_Value")
                    {
                        strExtraCommandSql_CI = strExtraCommandSql_CI + " AND " + v_strsql_columnName + "(O.TRX_STATUS,10,1)=0";
                    }
                    // Fund returns repeat the status mapping on TBLFUND_RETURN, except that STMSG7
                    // means PROCESS 9 alone and the PROCESS part of STMSG9 is tested on the
                    // original transaction O.
                    if (i_service == "LR,HR")
                    {
                        if (i_status == "STMSG1_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.PROCESS=2";
                        }
                        if (i_status == "STMSG2_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.PROCESS=3";
                        }
                        if (i_status == "STMSG3_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.PROCESS=4";
                        }
                        if (i_status == "STMSG4_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.PROCESS=5";
                        }
                        if (i_status == "STMSG5_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.PROCESS=6";
                        }
                        if (i_status == "STMSG7_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.PROCESS=9";
                        }
                        if (i_status == "STMSG8_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND " + v_strsql_columnName + "(TBLFUND_RETURN.RESPONSE_CODE,2,3)='000' AND TBLFUND_RETURN.RESPONSE_CODE <> '0000' ";
                        }
                        if (i_status == "STMSG9_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND " + v_strsql_columnName + "(TBLFUND_RETURN.RESPONSE_CODE,2,3)<>'000' AND O.PROCESS=9";
                        }
                        if (i_status == "STMSG11_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.PROCESS=8";
                        }
                        if (i_status == "STMSG12_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND TBLFUND_RETURN.PROCESS IN (7,10,11,12) ";
                        }
                        if (i_status == "STMSG18_Value")
                        {
                            strExtraCommandSql_CI_LR = strExtraCommandSql_CI_LR + " AND " + v_strsql_columnName + "(TBLFUND_RETURN.TRX_STATUS,10,1)=0";
                        }
                    }
                    // Letter messages use the same mapping on tblLetter_Msg, again with the
                    // PROCESS part of STMSG9 tested on O.
                    if (i_service == "LM,HM")
                    {
                        if (i_status == "STMSG1_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND tblLetter_Msg.PROCESS=2";
                        }
                        if (i_status == "STMSG2_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND tblLetter_Msg.PROCESS=3";
                        }
                        if (i_status == "STMSG3_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND tblLetter_Msg.PROCESS=4";
                        }
                        if (i_status == "STMSG4_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND tblLetter_Msg.PROCESS=5";
                        }
                        if (i_status == "STMSG5_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND tblLetter_Msg.PROCESS=6";
                        }
                        if (i_status == "STMSG7_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND tblLetter_Msg.PROCESS=9";
                        }
                        if (i_status == "STMSG8_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND " + v_strsql_columnName + "(tblLetter_Msg.RESPONSE_CODE,2,3)='000' AND tblLetter_Msg.RESPONSE_CODE <> '0000' ";
                        }
                        if (i_status == "STMSG9_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND " + v_strsql_columnName + "(tblLetter_Msg.RESPONSE_CODE,2,3)<>'000' AND O.PROCESS=9";
                        }
                        if (i_status == "STMSG11_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND tblLetter_Msg.PROCESS=8";
                        }
                        if (i_status == "STMSG12_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND tblLetter_Msg.PROCESS IN (7,10,11,12) ";
                        }
                        if (i_status == "STMSG18_Value")
                        {
                            strExtraCommandSql_CI_LM = strExtraCommandSql_CI_LM + " AND " + v_strsql_columnName + "(tblLetter_Msg.TRX_STATUS,10,1)=0";
                        }
                    }
                    // Cancel records get their status tests written against TBLCANCEL_TRX.
                    if (i_service == "LC,HC")
                    {
                        if (i_status == "STMSG1_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.PROCESS=2";
                        }
                        if (i_status == "STMSG2_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.PROCESS=3";
                        }
                        if (i_status == "STMSG3_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.PROCESS=4";
                        }
                        if (i_status == "STMSG4_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.PROCESS=5";
                        }
                        if (i_status == "STMSG5_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.PROCESS=6";
                        }
                        if (i_status == "STMSG7_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.PROCESS=9";
                        }
                        if (i_status == "STMSG8_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND " + v_strsql_columnName + "(TBLCANCEL_TRX.RESPONSE_CODE,2,3)='000' AND TBLCANCEL_TRX.RESPONSE_CODE <> '0000' ";
                        }
                        if (i_status == "STMSG9_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND " + v_strsql_columnName + "(TBLCANCEL_TRX.RESPONSE_CODE,2,3)<>'000' AND O.PROCESS=9";
                        }
                        if (i_status == "STMSG11_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.PROCESS=8";
                        }
                        if (i_status == "STMSG12_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " (AND TBLCANCEL_TRX.PROCESS=7 OR TBLCANCEL_TRX.PROCESS=10 OR TBLCANCEL_TRX.PROCESS=11 OR TBLCANCEL_TRX.PROCESS=12) ";
                        }
                        if (i_status == "STMSG18_Value")
                        {
                            strExtraCommandSql_CI_LC = strExtraCommandSql_CI_LC + " AND TBLCANCEL_TRX.PROCESS(TBLCANCEL_TRX.TRX_STATUS,10,1)=0";
                        }
                    }
                }
 
                // RPC path without chkHoiSo: LF and PA conditions go to TBLLV_COMPARE and HF, HP
                // and LNH conditions to TBLHV_COMPARE, with the same transaction-type, OPERT2 and
                // response-code rules as the chkHoiSo path.
                if (i_DataCenter == "RPC")
                {
                    if (i_service == "LF" || i_service == "PA")
                    {
                        if (i_service == "LF")
                        {
                            strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND TBLLV_COMPARE.TRX_TYPE='101001'";
                        }
                        if (i_service == "PA")
                        {
                            strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND TBLLV_COMPARE.TRX_TYPE='105001'";
                        }
                        if (i_status == "STMSG8_Value")
                        {
                            strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND " + v_strsql_columnName + "(TBLLV_COMPARE.RESPONSE_CODE,2,3)='000' AND TBLLV_COMPARE.RESPONSE_CODE <> '0000' ";
                        }
                        if (i_status == "STMSG9_Value")
                        {
                            strExtraCommandSql_RPC_BetweenLFPA = strExtraCommandSql_RPC_BetweenLFPA + " AND " + v_strsql_columnName + "(TBLLV_COMPARE.RESPONSE_CODE,2,3)<>'000'";
                        }
                    }
                    if (i_service == "HF" || i_service == "HP" || i_service == "LNH")
                    {
                        if (i_service == "HF")
                        {
                            strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND TBLHV_COMPARE.TRX_TYPE IN ('201001','302007')";
                        }
                        if (i_service == "LNH")
                        {
                            strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND TBLHV_COMPARE.OPERT2 IN('901','902','903')";
                        }
                        if (i_service == "HP")
                        {
                            strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND TBLHV_COMPARE.TRX_TYPE IN ('205001','302009')";
                        }
                        if (i_status == "STMSG8_Value")
                        {
                            strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND " + v_strsql_columnName + "(TBLHV_COMPARE.RESPONSE_CODE,2,3)='000' AND TBLHV_COMPARE.RESPONSE_CODE <> '0000' ";
                        }
                        if (i_status == "STMSG9_Value")
                        {
                            strExtraCommandSql_RPC_BetweenHFPH = strExtraCommandSql_RPC_BetweenHFPH + " AND " + v_strsql_columnName + "(TBLHV_COMPARE.RESPONSE_CODE,2,3)<>'000'";
                        }
                    }
                    // For the combined RPC service the filters are appended directly to the two
                    // SELECTs, whose text ends with an inner-join ON clause, so they narrow that
                    // join. No transaction-type restriction is added in this branch.
                    if (i_service == "LF,PA,HF,HP")
                    {
                        if (i_O_CI_CODE != "")
                        {
                            string str_CiID = clsCommon.fcnGetCI_ID_ByCICode(i_O_CI_CODE).ToString();
                            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND TBLHV_COMPARE.O_CI_ID ='" + str_CiID + "'";
                            strSQLColumnNameRPC = strSQLColumnNameRPC + " AND TBLLV_COMPARE.O_CI_ID ='" + str_CiID + "'";
                        }

                        if (i_R_CI_CODE != "")
                        {
                            string str_CiID = clsCommon.fcnGetCI_ID_ByCICode(i_R_CI_CODE).ToString();
                            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND TBLHV_COMPARE.R_CI_ID ='" + str_CiID + "'";
                            strSQLColumnNameRPC = strSQLColumnNameRPC + " AND TBLLV_COMPARE.R_CI_ID ='" + str_CiID + "'";

                        }

                        if (!string.IsNullOrEmpty(i_date) && string.IsNullOrEmpty(i_fromdate))
                        {
                            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND TBLHV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLHV_COMPARE.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";
                            strSQLColumnNameRPC = strSQLColumnNameRPC + " AND TBLLV_COMPARE.TRX_DATE >= '" + i_date + "' AND TBLLV_COMPARE.TRX_DATE <='" + (string)Application["gstrCI_Date"] + "' ";

                        }
                        else if (string.IsNullOrEmpty(i_date) && !string.IsNullOrEmpty(i_fromdate))
                        {
                            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND TBLHV_COMPARE.TRX_DATE  <= '" + i_fromdate + "'";
                            strSQLColumnNameRPC = strSQLColumnNameRPC + " AND TBLLV_COMPARE.TRX_DATE  <= '" + i_fromdate + "'";

                        }
                        else if (!string.IsNullOrEmpty(i_date) && !string.IsNullOrEmpty(i_fromdate))
                        {
                            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND TBLHV_COMPARE.TRX_DATE  >= '" + i_date + "' AND TBLHV_COMPARE.TRX_DATE <='" + i_fromdate + "' ";
                            strSQLColumnNameRPC = strSQLColumnNameRPC + " AND TBLLV_COMPARE.TRX_DATE  >= '" + i_date + "' AND TBLLV_COMPARE.TRX_DATE <='" + i_fromdate + "' ";


                        }
                        if (i_Amount != "")
                        {
                            if ((i_cboAmount == "=") || (i_cboAmount == "<=") || (i_cboAmount == ">="))
                            {
                                strSQLColumnNameRPC = strSQLColumnNameRPC + " AND CAST(TBLLV_COMPARE.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND CAST(TBLHV_COMPARE.AMOUNT AS FLOAT)" + i_cboAmount + "'" + i_Amount + "'";
                            }
                        }
                        if (i_status == "STMSG8_Value")
                        {
                            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND " + v_strsql_columnName + "(TBLHV_COMPARE.RESPONSE_CODE,2,3)='000' AND TBLHV_COMPARE.RESPONSE_CODE <> '0000' ";
                            strSQLColumnNameRPC = strSQLColumnNameRPC + " AND " + v_strsql_columnName + "(TBLLV_COMPARE.RESPONSE_CODE,2,3)='000' AND TBLLV_COMPARE.RESPONSE_CODE <> '0000' ";
                        }
                        if (i_status == "STMSG9_Value")
                        {
                            strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND " + v_strsql_columnName + "(TBLHV_COMPARE.RESPONSE_CODE,2,3)<>'000'";
                            strSQLColumnNameRPC = strSQLColumnNameRPC + " AND " + v_strsql_columnName + "(TBLLV_COMPARE.RESPONSE_CODE,2,3)<>'000'";
                        }
                        if (i_SerialNo != "")
                        {
                            String[] arrSerialNo = i_SerialNo.Split(';');
                            // Prefix tests again, as in the chkHoiSo combined branch.
                            String tmpstrSerialNo = "    (SERIAL_NO LIKE '" + arrSerialNo[0].Trim() + "%'";
                            for (int i = 1; i < arrSerialNo.Length; i++)
                            {
                                tmpstrSerialNo = tmpstrSerialNo + " OR SERIAL_NO LIKE '" + arrSerialNo[i].Trim() + "%'";
                            }
                            tmpstrSerialNo = tmpstrSerialNo + ")";
                            if (strSQLColumnNameRPC_HF != "")
                            {
                                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHV_COMPARE.SERIAL_NO");
                            }
                            else
                            {
                                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + tmpstrSerialNo.Replace("SERIAL_NO", "TBLHV_COMPARE.SERIAL_NO");
                            }
                            if (strSQLColumnNameRPC != "")
                            {
                                strSQLColumnNameRPC = strSQLColumnNameRPC + " AND " + tmpstrSerialNo.Replace("SERIAL_NO", "TBLLV_COMPARE.SERIAL_NO");
                            }
                            else
                            {
                                strSQLColumnNameRPC = strSQLColumnNameRPC + tmpstrSerialNo.Replace("SERIAL_NO", "TBLLV_COMPARE.SERIAL_NO");
                            }
                        }

                        if (i_RELATION_NO != "")
                        {
                            String[] arrRealTionalNo = i_RELATION_NO.Split(';');
                            String tmpstrRealTionalNo = "    ( RELATION_NO LIKE '" + arrRealTionalNo[0].Trim() + "%'";
                            for (int i = 1; i < arrRealTionalNo.Length; i++)
                            {
                                tmpstrRealTionalNo = tmpstrRealTionalNo + " OR RELATION_NO LIKE '" + arrRealTionalNo[i].Trim() + "%'";
                            }
                            tmpstrRealTionalNo = tmpstrRealTionalNo + ")";
                            if (strSQLColumnNameRPC_HF != "")
                            {
                                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHV_COMPARE.RELATION_NO");
                            }
                            else
                            {
                                strSQLColumnNameRPC_HF = strSQLColumnNameRPC_HF + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLHV_COMPARE.RELATION_NO");
                            }
                            if (strSQLColumnNameRPC != "")
                            {
                                strSQLColumnNameRPC = strSQLColumnNameRPC + " AND " + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLLV_COMPARE.RELATION_NO");
                            }
                            else
                            {
                                strSQLColumnNameRPC = strSQLColumnNameRPC + tmpstrRealTionalNo.Replace("RELATION_NO", "TBLLV_COMPARE.RELATION_NO");
                            }
                        }
                        // The TBLHV_COMPARE query comes first in this union.
                        strSQL_BetweenTable_RPC_LF_PA_HF_HP = "(" + strSQLColumnNameRPC_HF + ") UNION All (" + strSQLColumnNameRPC + ")";

                    }
                }
            }
            #endregion
            #endregion
            //--------------------------------------------------------------------
            #region "1.strCommandSql"
            if (strExtraCommandSql_CI != "")
            {
                // Removes the first four characters and prefixes WHERE: ' AND X=1 AND Y=2' becomes
                // ' WHERE  X=1 AND Y=2', and '    (SERIAL_NO LIKE ...' becomes ' WHERE (SERIAL_NO
                // LIKE ...'. An empty string stays empty, so that table's query gets no WHERE.
                strExtraCommandSql_CI = " WHERE " + strExtraCommandSql_CI.Substring(4, strExtraCommandSql_CI.Length - 4);
            }
            if (strExtraCommandSql_CI_LR != "")
            {
                strExtraCommandSql_CI_LR = " WHERE " + strExtraCommandSql_CI_LR.Substring(4, strExtraCommandSql_CI_LR.Length - 4);
            }
            if (strExtraCommandSql_CI_LM != "")
            {
                strExtraCommandSql_CI_LM = " WHERE " + strExtraCommandSql_CI_LM.Substring(4, strExtraCommandSql_CI_LM.Length - 4);
            }
            if (strExtraCommandSql_CI_LC != "")
            {
                strExtraCommandSql_CI_LC = " WHERE " + strExtraCommandSql_CI_LC.Substring(4, strExtraCommandSql_CI_LC.Length - 4);
            }
            if (strExtraCommandSql_RPC_BetweenLFPA != "")
            {
                strExtraCommandSql_RPC_BetweenLFPA = " WHERE " + strExtraCommandSql_RPC_BetweenLFPA.Substring(4, strExtraCommandSql_RPC_BetweenLFPA.Length - 4);
            }
            if (strExtraCommandSql_RPC_BetweenHFPH != "")
            {
                strExtraCommandSql_RPC_BetweenHFPH = " WHERE " + strExtraCommandSql_RPC_BetweenHFPH.Substring(4, strExtraCommandSql_RPC_BetweenHFPH.Length - 4);
            }
            if (strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH != "")
            {
                strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH = " WHERE " + strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH.Substring(4, strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH.Length - 4);
            }
            if (strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP != "")
            {
                strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP = " WHERE " + strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP.Substring(4, strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP.Length - 4);
            }

            // chkHoiSo: HF, HP and LNH use strSQLColumnNameRPC_HP, the TBLHHV_COMPARE select, with
            // its WHERE; LF and PA use TBLHLV_COMPARE; the combined service takes the union. Any
            // other service leaves strCommandSql empty.
            if (i_blIsHO == true)
            {
                if (i_service == "HF" || i_service == "HP" || i_service == "LNH")
                {
                    strCommandSql = strSQLColumnNameRPC_HP + strExtraCommandSql_RPC_BetweenHHV_COMPARE_HP;
                }
                if (i_service == "LF" || i_service == "PA")
                {
                    strCommandSql = strSQLColumnNameRPC_LF_PA_HF_HP + strExtraCommandSql_RPC_BetweenLF_PA_HF_HPPH;
                }
                if (i_service == "LF,PA,HF,HP")
                {
                    strCommandSql = strSQL_BetweenTable_LF_PA_HF_HP;
                }
            }
            if (i_blIsHO == false)
            {
                if (i_DataCenter == "CI")//CI
                {
                    // Plain and combined CI services share the O query; the combined one differs
                    // only by having no MSG_KEY prefix condition.
                    if (i_service == "LF" || i_service == "PA" || i_service == "HF" || i_service == "LNH" || i_service == "HP" || i_service == "LF,PA,HF,HP"
                        )
                    {
                        strCommandSql = strSQLColumnNameCI + strExtraCommandSql_CI;
                    }
                    // The fund-return, letter and cancel queries each disable menu item 3,
                    // overriding the date rule at the top of the method.
                    if (i_service == "LR,HR")
                    {
                        strCommandSql = strSQLColumnNameCI_HC + strExtraCommandSql_CI_LR;
                        if (mnuItem.Items.Count > 3)
                            mnuItem.Items[3].Enabled = false;
                    }
                    if (i_service == "LM,HM")
                    {
                        strCommandSql = strSQLColumnNameCI_LM + strExtraCommandSql_CI_LM;
                        if (mnuItem.Items.Count > 3)
                            mnuItem.Items[3].Enabled = false;
                    }
                    if (i_service == "LC,HC")
                    {//LC/HC
                        strCommandSql = strSQLColumnNameCI_LC + strExtraCommandSql_CI_LC;
                        if (mnuItem.Items.Count > 3)
                            mnuItem.Items[3].Enabled = false;
                    }
                }
                // RPC without chkHoiSo: TBLHV_COMPARE for HF, HP and LNH, TBLLV_COMPARE for LF and
                // PA, and the union for the combined service.
                if (i_DataCenter == "RPC")
                {
                    if (i_service == "HF" || i_service == "HP" || i_service == "LNH")
                    {
                        strCommandSql = strSQLColumnNameRPC_HF + strExtraCommandSql_RPC_BetweenHFPH;
                    }
                    if (i_service == "LF" || i_service == "PA")
                    {
                        strCommandSql = strSQLColumnNameRPC + strExtraCommandSql_RPC_BetweenLFPA;
                    }
                    if (i_service == "LF,PA,HF,HP")
                    {
                        strCommandSql = strSQL_BetweenTable_RPC_LF_PA_HF_HP;
                    }
                }
            }
            #endregion

            #region [5.strOrderBySQL]
            // The sort text comes from the sort state that grvDanhSachGD_Sorting stores in
            // ViewState and subUpdateUI_ViewState clears.
            string v_strsql_orderbystringProvider = CitadSortGrid.OrderString(objData.DataBaseType, this.ViewState);
            if (v_strsql_orderbystringProvider != "")
            {
                strCommandSql = strCommandSql + " ORDER BY " + v_strsql_orderbystringProvider;
            }
            #endregion
            return strCommandSql;

        }
        /// <summary>
        /// Hien thi du lieu len Grildview grvDanhSachGD
        /// </summary>
        /// <param name="sSQL"></param>
        /// <param name="iPageNumber"></param>
        private void LoadGrvDanhSachGD(string sSQL, int iPageNumber)
        {
            try
            {
                // Runs the query and binds the first table. The amount total and the row count
                // cover all returned rows, not only the visible page.
                clsDAL objData = new clsDAL();
                DataSet ds2 = objData.fcnExecQuery(sSQL);
                grvDanhSachGD.DataSource = ds2.Tables[0];
                decimal totalMoney = 0;
                foreach (DataRow dtr in ds2.Tables[0].Rows)
                {
                    // Null amounts are skipped. Every query variant exposes an AMOUNT column,
                    // which this loop requires.
                    if (dtr["AMOUNT"] != DBNull.Value)
                    {
                        totalMoney = totalMoney + Convert.ToDecimal(dtr["AMOUNT"]);
                    }
                }
                lblTotalAmount.Text = clsCommon.fcnFomatAmount(totalMoney);
                lblNumTotal.Text = ds2.Tables[0].Rows.Count.ToString();
                // The page index is set before DataBind, so the requested page is the one
                // rendered.
                grvDanhSachGD.PageIndex = iPageNumber;
                grvDanhSachGD.DataBind();
            }
            catch (Exception ex)
            {
                // Errors are rethrown as a new Exception carrying only the original message.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Tra cứu danh sách các lệnh chuyển tiền 
        /// </summary>
        private void subQuery(int i_intPageIndex)
        {
            // Reads the filter controls, builds the query through fcnCreateSQL and binds the
            // requested grid page. Paging and sorting call it again, so every page change reruns
            // the full query with the current control values.
            clsDAL objData = new clsDAL();
            eDataBaseType sType = objData.DataBaseType;

            string eDiOrDen;
            string i_DataCenter;
            // Only DI and DEN reach fcnCreateSQL; its join clauses are written for exactly these
            // two values.
            if (rdbDi.Checked)
            {
                eDiOrDen = "DI";
            }
            else
            {
                eDiOrDen = "DEN";
            }
            if (rdbDuLieuCI.Checked)
            {
                i_DataCenter = "CI";
            }
            else
            {
                i_DataCenter = "RPC";
            }

            String sQuery = "";
            try
            {
                String strTmpCode = "";
                // chkHoiSo overrides the data radio and forces the RPC path, as subInitFormLoad
                // does for the lists.
                if (chkHoiSo.Checked)
                {
                    i_DataCenter = "RPC";
                    strTmpCode = cboBranchList.SelectedItem.Text;
                }
                string v_strTrxDateFrom = string.Empty;
                string v_strTrxDateTo = string.Empty;
                // A date is passed only when its checkbox is on; an empty string means no bound on
                // that side in fcnCreateSQL.
                if (cbFromDate.Checked)
                {
                    v_strTrxDateFrom = txtTrx_Date.Text;
                }
                if (cbToDate.Checked)
                {
                    v_strTrxDateTo = txtTrx_FromDate.Text;
                }
                // Argument order matters: txtTrx_Date goes in as i_date, the lower bound, and
                // txtTrx_FromDate as i_fromdate, the upper bound. The amount operator is the item
                // text of cboDieuKien and must be =, <= or >=. SelectedItem of cboDichVu and
                // cboTinhTrang must not be null.
                sQuery = fcnCreateSQL(sType, chkHoiSo.Checked, i_DataCenter, eDiOrDen, cboDichVu.SelectedItem.Value,
                 cboTinhTrang.SelectedItem.Value,
                 v_strTrxDateFrom, v_strTrxDateTo,
                  txtSoHieuGD.Text, txtAmount.Text.Trim(), 
                  txtO_CI_CODE.Text.Trim(),
                  txtR_CI_CODE.Text.Trim(),
                  cboDieuKien.SelectedItem.Text, txtSoButToan.Text);

                // Exceptions from building or loading are rethrown to the caller;
                // Menu1_MenuItemClick and the paging and sorting handlers do not catch them.
                LoadGrvDanhSachGD(sQuery, i_intPageIndex);

                // The grid is switched on here only outside chkHoiSo; in chkHoiSo mode its Enabled
                // and Visible flags stay as they were.
                if (chkHoiSo.Checked == false)
                {
                    grvDanhSachGD.Enabled = true;
                    grvDanhSachGD.Visible = true;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// In báo cáo giao dịch đi/đến trong ngày theo các lệnh được chọn
        /// </summary>
        private void subPrintReport()
        {
            // Builds a one-day report of O rows for the current direction and filters, stores it
            // with its parameters in Session and redirects to the report viewer. Only checked rows
            // of the current page are used unless chkPrintAll is on.
            clsDAL objData = new clsDAL();

            DataSet ds_BaoCao = new DataSet();
            String[] str_GiaTri_Para = new String[8];
            String[] str_Ten_Para = new String[8];

            String strLst_Serial_No = "";
            String serial_no;
            HtmlInputCheckBox checkbox;
            foreach (GridViewRow row in grvDanhSachGD.Rows)
            {
                checkbox = (HtmlInputCheckBox)row.FindControl("chkOne");
                if (checkbox.Checked == true)
                {
                    // Serials are gathered with a leading comma, e.g. ,'001','002'; Substring(1)
                    // later drops that comma to make the IN list.
                    serial_no = grvDanhSachGD.DataKeys[row.RowIndex]["SERIAL_NO"].ToString();
                    strLst_Serial_No = strLst_Serial_No + ",'" + serial_no + "'";
                }
            }


            // Proceeds when at least one row is checked or chkPrintAll is on; otherwise MORG114 is
            // shown.
            if (strLst_Serial_No != "" || chkPrintAll.Checked == true)
            {
                String v_strsql_columnName = "SUBSTRING";
                if (objData.DataBaseType == eDataBaseType.ORACLE)
                {
                    v_strsql_columnName = "SUBSTR";
                }
                String strExtraCommandSql = "";
                // strTmpCI is this institution's column (sender for DI, receiver for DEN) and
                // strChangeCI the other party, joined to TBLCI_LIST for the code filter below.
                String strTmpCI = "O_CI_ID";
                String strChangeCI = "R_CI_ID";
                if (rdbDen.Checked)
                {
                    strTmpCI = "R_CI_ID";
                    strChangeCI = "O_CI_ID";
                }
                if (rdbDi.Checked)
                {
                    // Column aliases A1 to A8 and C1 are fixed names; DI and DEN put different
                    // fields under the same aliases, so the report receives one column layout for
                    // both directions.
                    strExtraCommandSql = "SELECT O.SERIAL_NO A1, o.relation_no A2, o.sd_name A3, o.rv_name A4, o.rv_accnt A5, ";
                    strExtraCommandSql = strExtraCommandSql + "To_Char(o.r_ci_id) A6, To_number(O.AMOUNT) C1, S.NAME_V  A7, ";
                }
                else
                {
                    strExtraCommandSql = "SELECT O.SERIAL_NO A1, o.relation_no A2, o.rv_name A3, To_Char(o.o_ci_id) A4, o.sd_accnt A5, ";
                    strExtraCommandSql = strExtraCommandSql + "o.sd_name A6, To_number(O.AMOUNT) C1, S.NAME_V  A7, ";
                }
                strExtraCommandSql = strExtraCommandSql + "O.MSG_KEY A8 ";
                strExtraCommandSql = strExtraCommandSql + " FROM TBLTRANSACTIONMSG_ORG O ";
                // Left joins keep a row even when its other-party CI or its TRX_TYPE has no match
                // in the lookup tables.
                strExtraCommandSql = strExtraCommandSql + "   LEFT JOIN TBLCI_LIST C ON O." + strChangeCI + " = C.CI_ID ";
                strExtraCommandSql = strExtraCommandSql + "   LEFT JOIN TBLSERVICE_LIST S ON O.TRX_TYPE = S.TRX_TYPE ";
                // Only the single day in txtTrx_Date is printed, not the range the search used.
                // ParseExact throws unless the box holds dd/MM/yyyy.
                strExtraCommandSql = strExtraCommandSql + " WHERE TRX_DATE ='" + clsCommon.fcnDateToShortDateString(DateTime.ParseExact(txtTrx_Date.Text, "dd/MM/yyyy", new DateTimeFormatInfo())) + "' ";

                if (chkPrintAll.Checked == false)
                {
                    // Substring(1) needs at least one collected serial; with chkPrintAll on this
                    // step is skipped and every row of the day is printed.
                    strLst_Serial_No = strLst_Serial_No.Substring(1);
                    strExtraCommandSql = strExtraCommandSql + " AND O.SERIAL_NO IN (" + strLst_Serial_No + ") ";
                }
                // Restricts the report to rows where this institution is on its own side, compared
                // with the application CI id.
                strExtraCommandSql = strExtraCommandSql + "   AND " + strTmpCI + " = " + Application["gstrCI_ID"].ToString();
                // Service filters repeat the MSG_KEY prefix tests of fcnCreateSQL's CI branch; for
                // LNH the OPERT2 list here has two values.
                if (cboDichVu.SelectedValue == "LF")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2)='LF'";
                }
                if (cboDichVu.SelectedValue == "PA")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2)='PA'";
                }
                if (cboDichVu.SelectedValue == "HF")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2) IN ('HF','HN')";
                }
                if (cboDichVu.SelectedValue == "LNH")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2) IN ('HF','HN') AND O.OPERT2 IN ('901','902') ";
                }
                if (cboDichVu.SelectedValue == "HP")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND " + v_strsql_columnName + "(O.MSG_KEY,1,2) IN ('HP','PN')";
                }

                // Status tests repeat the PROCESS and response-code mapping of fcnCreateSQL's CI
                // branch.
                if (cboTinhTrang.SelectedValue == "STMSG1_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS=2";
                }
                if (cboTinhTrang.SelectedValue == "STMSG2_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS=3";
                }
                if (cboTinhTrang.SelectedValue == "STMSG3_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS=4";
                }
                if (cboTinhTrang.SelectedValue == "STMSG4_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS=5";
                }
                if (cboTinhTrang.SelectedValue == "STMSG5_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS=6";
                }
                if (cboTinhTrang.SelectedValue == "STMSG23_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS=14";
                }
                if (cboTinhTrang.SelectedValue == "STMSG7_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS IN (9,14) ";
                }
                if (cboTinhTrang.SelectedValue == "STMSG8_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND " + v_strsql_columnName + "(O.RESPONSE_CODE,2,3)='000' AND O.RESPONSE_CODE <> '0000' ";
                }
                if (cboTinhTrang.SelectedValue == "STMSG9_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND " + v_strsql_columnName + "(O.RESPONSE_CODE,2,3)<>'000' AND O.PROCESS=9";
                }
                if (cboTinhTrang.SelectedValue == "STMSG11_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS=8";
                }
                if (cboTinhTrang.SelectedValue == "STMSG12_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND O.PROCESS IN (7,10,11,12) ";
                }
                if (cboTinhTrang.SelectedValue == "STMSG18_Value")
                {
                    strExtraCommandSql = strExtraCommandSql + " AND " + v_strsql_columnName + "(O.TRX_STATUS,10,1)=0";
                }

                // The other party is matched by a contains test on its code, not by exact id as in
                // fcnCreateSQL: the receiver box for DI, the sender box for DEN.
                if (rdbDi.Checked)
                {
                    if (!string.IsNullOrEmpty(txtR_CI_CODE.Text))
                    {
                        strExtraCommandSql = strExtraCommandSql + " AND C.CI_CODE LIKE '%" + fcnSqlText(txtR_CI_CODE.Text.Trim()) + "%' ";
                    }

                }
                else
                {
                    if (!string.IsNullOrEmpty(txtO_CI_CODE.Text))
                    {
                        strExtraCommandSql = strExtraCommandSql + " AND C.CI_CODE LIKE '%" + fcnSqlText(txtO_CI_CODE.Text.Trim()) + "%' ";
                    }
                }
                if (!string.IsNullOrEmpty(txtAmount.Text))
                {
                    // cboDieuKien.Text returns the selected value of the list; the amount is
                    // cleaned of separators and quotes as in fcnCreateSQL.
                    strExtraCommandSql = strExtraCommandSql + " AND CAST(O.AMOUNT AS FLOAT) " + cboDieuKien.Text + " '" + fcnSqlText(txtAmount.Text.Trim().Replace(".", "").Replace(",", "")) + "'";
                }

                if (!string.IsNullOrEmpty(txtSoButToan.Text))
                {
                    strExtraCommandSql = strExtraCommandSql + " AND RELATION_NO LIKE '%" + fcnSqlText(txtSoButToan.Text.Trim()) + "%' ";
                }

                if (!string.IsNullOrEmpty(txtSoHieuGD.Text))
                {
                    strExtraCommandSql = strExtraCommandSql + " AND SERIAL_NO LIKE '%" + fcnSqlText(txtSoHieuGD.Text.Trim()) + "%' ";
                }

                // After the query, the CI id in A6 (DI) or A4 (DEN) is replaced by its CI code and
                // the message key in A8 by a status text, using the sender-side or receiver-side
                // status function by direction.
                ds_BaoCao = objData.fcnExecQuery(strExtraCommandSql);

                foreach (DataRow dtr in ds_BaoCao.Tables[0].Rows)
                {//A6 And A8
                    if (rdbDi.Checked)
                    {
                        dtr["A6"] = clsCommon.fcnGetCICode_ByCI_ID(dtr["A6"].ToString());
                        dtr["A8"] = clsCommon.fcnGetStatus_S_Trx(dtr["A8"].ToString(), "TBLTRANSACTIONMSG_ORG");
                    }
                    else
                    {
                        dtr["A4"] = clsCommon.fcnGetCICode_ByCI_ID(dtr["A4"].ToString());
                        dtr["A8"] = clsCommon.fcnGetStatus_R_Trx(dtr["A8"].ToString(), "TBLTRANSACTIONMSG_ORG");
                    }

                }

                // Names and values are parallel arrays: the name at index i is paired with the
                // value at index i, eight of each.
                str_Ten_Para[0] = "strNgayGiaoDich";
                str_Ten_Para[1] = "strLoaiDichVu";
                str_Ten_Para[2] = "strNganHang";
                str_Ten_Para[3] = "strHeader";
                str_Ten_Para[4] = "strPara1";
                str_Ten_Para[5] = "strPara2";
                str_Ten_Para[6] = "strPara3";
                str_Ten_Para[7] = "strPara4";

                str_GiaTri_Para[0] = txtTrx_Date.Text;
                str_GiaTri_Para[1] = cboDichVu.SelectedItem.Text;
                // The bank name comes from the application CI id, so the report header always
                // names the logged-in institution.
                str_GiaTri_Para[2] = clsCommon.fcnGetCIName_ByCI_ID((string)Application["gstrCI_ID"]);
                if (rdbDi.Checked)
                {
                    str_GiaTri_Para[3] = "BÁO CÁO GIAO DỊCH ĐI TRONG NGÀY";
                    str_GiaTri_Para[4] = "Tên khách hàng";
                    str_GiaTri_Para[5] = "Tên ĐVH";
                    str_GiaTri_Para[6] = "Số TK ĐVH";
                    str_GiaTri_Para[7] = "Ngân hàng ĐVH";

                }
                else
                {
                    str_GiaTri_Para[3] = "BÁO CÁO GIAO DỊCH ĐẾN TRONG NGÀY";
                    str_GiaTri_Para[4] = "Người gửi";
                    str_GiaTri_Para[5] = "NH người gửi";
                    str_GiaTri_Para[6] = "TK Người nhận";
                    str_GiaTri_Para[7] = "Người nhận";
                }

                // The viewer page gets everything through Session, with BACKURL holding this
                // page's address. Redirect with false does not end the response, and the method
                // returns right after it.
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Session["Data"] = ds_BaoCao;
                Session["TenPara"] = str_Ten_Para;
                Session["GiaTriPara"] = str_GiaTri_Para;
                Session["TenBaoCao"] = "rptTrxIn_Out.rpt";
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);

            }
            else
            {
                MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning);

            }
        }
        #endregion

        /// <summary>
        /// Recreates the selection helper on every request so postback handlers can clear and fill
        /// it; the rest runs only on the first request.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                this.objCITADSession = new CITAD.Common.CITADSession("pstrTrxList");
                if (!IsPostBack)
                {
                    // The page size is set before subInitFormLoad so later binds use it.
                    grvDanhSachGD.PageSize = clsCommon.fcnGetGRID_SIZE();
                    subInitFormLoad();
                    fcnInitClientEvent();
                    // Without the MAC verification right the menu item at index 3 is removed and
                    // chkPrintAll hidden. Remove throws if the menu has fewer than four items, and
                    // the catch below reports that.
                    bool HasVerifyMACAccess = clsCommon.fcnDV_VerifyMACBankRight(Application["gstrCI_ID"].ToString());
                    if (!HasVerifyMACAccess)
                    {
                        mnuItem.Items.Remove(mnuItem.Items[3]);
                        chkPrintAll.Visible = HasVerifyMACAccess;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under the method tag and the user sees the generic MSG001
                // message instead of an error page.
                clsCommon.fcnWriteLogFile("TraCuuDuLieu.frmFilter.Page_Load", ex.Message);
                MessageBox1.Show(clsCommon.fcnGetMessage("MSG001"));
            }
        }

        private void Page_PreLoad(object sender, System.EventArgs e)
        {
            try
            {
                // The user's menu list is wrapped in commas so the test matches whole ids: for
                // 12,55,7 the text ,12,55,7, contains ,55, while a list holding only 155 would
                // not. Any exception in the check also sends the user to Default.aspx.
                int intMenu = 55;
                string strMenuAccess = "," + clsCommon.fcnGetMenuAccess((string)Session["gstrLoginID"]) + ",";
                if (!strMenuAccess.Contains("," + intMenu + ","))
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (System.Exception)
            {
                Response.Redirect("~/Default.aspx");
            }
        }

        private void subUpdateUI_ViewState()
        {
            // Forgets the sort column, direction and numeric flag that grvDanhSachGD_Sorting
            // stored; the two data-radio handlers call it before reloading their lists.
            this.ViewState["_ConvertToNumber"] = null;
            this.ViewState["_SortDirection"] = null;
            this.ViewState["_SortExpression"] = null;
        }

        private void subUpdateUI()
        {
            // Runs after a direction change: the other party's box becomes editable, both boxes
            // are cleared, the own side is preset from the branch list in chkHoiSo mode or from
            // this CI's code otherwise, and both lists are reloaded.
            string strCI_ID = Application["gstrCI_ID"].ToString();
            string i_datacenter;
            if (rdbDuLieuCI.Checked)
            {
                i_datacenter = "CI";
            }
            else
            {
                i_datacenter = "RPC";
            }
            string eDiOrDen;
            if (rdbDi.Checked)
            {
                eDiOrDen = "DI";
            }
            else
            {
                eDiOrDen = "DEN";
            }
            //==================================
            txtO_CI_CODE.Enabled = !rdbDi.Checked;
            // For DI the receiver is typed in and the sender is fixed; for DEN it is the reverse.
            txtR_CI_CODE.Enabled = rdbDi.Checked;
            txtR_CI_CODE.Text = "";
            txtO_CI_CODE.Text = "";
            if (rdbDi.Checked)
            {
                if (chkHoiSo.Checked)
                {
                    txtO_CI_CODE.Text = cboBranchList.SelectedItem.Text;
                }
                else
                {
                    txtO_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(strCI_ID);
                }
            }
            else
            {
                if (chkHoiSo.Checked)
                {
                    txtR_CI_CODE.Text = cboBranchList.SelectedItem.Text;
                }
                else
                {
                    txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(strCI_ID);
                }
            }
            // The status list is seeded with the LF set, as in subInitFormLoad.
            subUploadService(chkHoiSo.Checked, i_datacenter, eDiOrDen);
            subUploadStatus(i_datacenter, "LF", eDiOrDen);
        }

        protected void rdbDi_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI();
        }

        protected void rdbDen_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI();
        }

        protected void cboDichVu_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Refreshes the status list for the newly chosen service and turns the amount box off
            // for LC,HC.
            string str_svc_key = "";
            String strNC = cboDichVu.SelectedItem.Text;
            str_svc_key = cboDichVu.SelectedItem.Value;
            //========================
            if (cboDichVu.SelectedItem.Value == "LC,HC")
            {
                txtAmount.Enabled = false;
            }
            else
            {
                txtAmount.Enabled = true;
            }
            //----------------
            if (chkHoiSo.Checked)
            {//Hoi so
                // The RPC branch of subUploadStatus ignores the direction flag, so passing DI also
                // works for DEN. When chkHoiSo and the RPC radio are both on, both calls run with
                // the same result.
                subUploadStatus("RPC", str_svc_key, "DI");
            }
            else if (rdbDuLieuCI.Checked)
            {//Du lieu CI
                if (rdbDi.Checked)
                {
                    subUploadStatus("CI", str_svc_key, "DI");
                }
                if (rdbDen.Checked)
                {
                    subUploadStatus("CI", str_svc_key, "DEN");
                }
            }
            if (rdbDuLieuRPC.Checked)
            {
                subUploadStatus("RPC", str_svc_key, "DI");
            }
        }

        protected void cbTinhTrang_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        protected void cboBranchList_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Copies the chosen branch code into the own-side box for the current direction, where
            // fcnCreateSQL and the detail handlers read it.
            if (rdbDi.Checked)
            {
                txtO_CI_CODE.Text = cboBranchList.SelectedItem.Text;
            }
            else
            {
                txtR_CI_CODE.Text = cboBranchList.SelectedItem.Text;
            }
        }

        protected void grvDanhSachGD_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            // Results are not cached: the new page comes from rerunning subQuery with the current
            // control values.
            subQuery(e.NewPageIndex);
        }

        protected void grvDanhSachGD_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            // Fills the display cells of each data row and adds row scripts. The cell indexes 1,
            // 6, 7 and 9 and the ID attribute must match the grid markup and the detail handlers,
            // which read cell 9 back as the date.
            try
            {
                if (e.Row.RowType == DataControlRowType.DataRow)
                {
                    string strAMOUNT = "";
                    string strPelroroDang_Date = "", strStatus = "";
                    // Compare-table rows, in chkHoiSo mode or with RPC data, show the response
                    // code, then ': ' and its description.
                    if (chkHoiSo.Checked)
                    {
                        strStatus = DataBinder.Eval(e.Row.DataItem, "TRX_STATUS").ToString() + ": " + clsCommon.fcnGetReponseDescription(DataBinder.Eval(e.Row.DataItem, "TRX_STATUS").ToString());
                    }
                    if (chkHoiSo.Checked == false)
                    {
                        if (rdbDuLieuRPC.Checked)
                        {
                            strStatus = DataBinder.Eval(e.Row.DataItem, "TRX_STATUS").ToString() + ": " + clsCommon.fcnGetReponseDescription(DataBinder.Eval(e.Row.DataItem, "TRX_STATUS").ToString());
                        }
                        // CI rows look up a status text by message key and source table, with
                        // separate sender-side and receiver-side functions for DI and DEN.
                        if (rdbDuLieuCI.Checked)
                        {//Thay đổi CITAD V2.0
                            if (cboDichVu.SelectedItem.Value == "LF" || cboDichVu.SelectedItem.Value == "PA"
                                || cboDichVu.SelectedItem.Value == "HF" || cboDichVu.SelectedItem.Value == "LNH"
                                || cboDichVu.SelectedItem.Value == "HP"
                                || cboDichVu.SelectedItem.Value == "LF,PA,HF,HP")
                            {
                                if (rdbDi.Checked)
                                {
                                    strStatus = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLTRANSACTIONMSG_ORG");
                                }
                                if (rdbDen.Checked)
                                {
                                    strStatus = clsCommon.fcnGetStatus_R_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLTRANSACTIONMSG_ORG");
                                }
                            }
                            if (cboDichVu.SelectedItem.Value == "LR,HR")
                            {
                                if (rdbDi.Checked)
                                {
                                    strStatus = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLFUND_RETURN");
                                }
                                if (rdbDen.Checked)
                                {
                                    strStatus = clsCommon.fcnGetStatus_R_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLFUND_RETURN");
                                }
                            }
                            if (cboDichVu.SelectedItem.Value == "LM,HM")
                            {
                                if (rdbDi.Checked)
                                {
                                    strStatus = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLLETTER_MSG");
                                }
                                if (rdbDen.Checked)
                                {
                                    // Incoming letter messages show their RESPONSE_CODE, a column
                                    // only the letter query supplies, followed directly by its
                                    // description.
                                    strStatus = DataBinder.Eval(e.Row.DataItem, "RESPONSE_CODE").ToString() + clsCommon.fcnGetReponseDescription(DataBinder.Eval(e.Row.DataItem, "RESPONSE_CODE").ToString());
                                }
                            }
                            if (cboDichVu.SelectedItem.Value == "LC,HC")
                            {
                                if (rdbDi.Checked)
                                {
                                    strStatus = clsCommon.fcnGetStatus_S_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLCANCEL_TRX");
                                }
                                if (rdbDen.Checked)
                                {
                                    strStatus = clsCommon.fcnGetStatus_R_Trx(DataBinder.Eval(e.Row.DataItem, "ID").ToString(), "TBLCANCEL_TRX");
                                }
                            }
                        }
                    }
                    // An empty AMOUNT leaves the cell blank instead of formatting it.
                    if (DataBinder.Eval(e.Row.DataItem, "AMOUNT").ToString() != "")
                    {
                        strAMOUNT = clsCommon.fcnFomatAmount(DataBinder.Eval(e.Row.DataItem, "AMOUNT").ToString());
                    }
                    else
                    {
                        strAMOUNT = "";
                    }
                    if (DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString() != "")
                    {
                        string ngay = DataBinder.Eval(e.Row.DataItem, "TRX_DATE").ToString();
                        // TRX_DATE is yyyyMMdd and is cut into dd/MM/yyyy: 12345678 would become
                        // 78/56/1234. A value shorter than eight characters makes Substring throw,
                        // and the exception is rethrown.
                        strPelroroDang_Date = ngay.Substring(6, 2) + "/" + ngay.Substring(4, 2) + "/" + ngay.Substring(0, 4);
                    }
                    else
                    {
                        strPelroroDang_Date = "";
                    }
                    // RowIndex counts within the current page, so the numbering restarts at 1 on
                    // every page.
                    int intTemp = e.Row.RowIndex + 1;

                    e.Row.Cells[1].Text = intTemp.ToString();
                    e.Row.Cells[7].Text = strStatus;
                    e.Row.Cells[6].Text = strAMOUNT;
                    e.Row.Cells[9].Text = strPelroroDang_Date;
                    e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
                    e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
                    // The ID attribute carries the row's ID value (message key or RELATION_NO)
                    // into the rendered row.
                    e.Row.Attributes.Add("ID", DataBinder.Eval(e.Row.DataItem, "ID").ToString());
                }

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            // Dispatches the menu actions: close, detail view, inquiry and print.
            switch (e.Item.Value.ToString())
            {
                case "mnuClose":
                    Response.Redirect("~/Default.aspx");
                    break;
                case "mnuDetails":
                    // Letter messages, outgoing fund returns and incoming fund returns each have
                    // their own view page; every other service goes to the transfer view.
                    if (cboDichVu.SelectedItem.Value == "LM,HM")
                    {
                        subViewDetails_TraSoat();
                    }
                    else if (cboDichVu.SelectedItem.Value == "LR,HR" && rdbDi.Checked)
                    {
                        subViewDetails_HoanChuyen();
                    }
                    else if (cboDichVu.SelectedItem.Value == "LR,HR" && rdbDen.Checked)
                    {
                        subViewDetails_HoanChuyen_Reply();
                    }
                    else
                    {
                        subViewDetails_LenhChuyenTien();
                    }
                    break;
                case "mnuInquiry":
                    {
                        DateTime dFromDate;
                        // Only txtTrx_Date is checked, and only when it is not empty; break leaves
                        // the switch, so the query is not run after the warning.
                        if (txtTrx_Date.Text.Trim() != "") 
                        {
                            if (!DateTime.TryParseExact(txtTrx_Date.Text.Trim(), "dd/MM/yyyy", null, System.Globalization.DateTimeStyles.None, out dFromDate))
                            { 
                                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                                break; 
                            }
                        }
                        // A new search starts on the first grid page.
                        subQuery(0);
                        
                        
                    }
                    break;
                case "mnuPrint":
                    {
                        DateTime dFromDate;
                        if (txtTrx_Date.Text.Trim() != "")
                        {
                            // Same date check as Inquiry before printing; subPrintReport still
                            // parses txtTrx_Date itself.
                            if (!DateTime.TryParseExact(txtTrx_Date.Text.Trim(), "dd/MM/yyyy", null, System.Globalization.DateTimeStyles.None, out dFromDate))
                            {
                                MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
                                break;
                            }
                        }
                        subPrintReport();
                    }
                    break;
            }
        }
        protected void chkHoiSo_CheckedChanged(object sender, EventArgs e)
        {
            // Switches between chkHoiSo mode and normal mode; menu item 1 is enabled in both
            // states.
            mnuItem.Items[1].Enabled = true;//Cho phep chi tiet giao dich
            string strCI_ID = Application["gstrCI_ID"].ToString();
            if (chkHoiSo.Checked)
            {//Khi chon hoi so
                // When checked, the branch list is loaded and its first entry becomes the own-side
                // code, and the lists are loaded for the RPC path with the chkHoiSo flag whatever
                // the data radio says. Items[0] throws if the branch list is empty.
                subUploadBranchList();
                if (rdbDuLieuCI.Checked)
                {
                    if (rdbDi.Checked)
                    {
                        txtO_CI_CODE.Text = cboBranchList.Items[0].Text;
                        subUploadService(true, "RPC", "DI");
                        subUploadStatus("RPC", "LF", "DI");
                    }
                    else
                    {
                        txtR_CI_CODE.Text = cboBranchList.Items[0].Text;
                        subUploadService(true, "RPC", "DEN");
                        subUploadStatus("RPC", "LF", "DEN");
                    }
                }
                else
                {
                    if (rdbDi.Checked)
                    {
                        txtO_CI_CODE.Text = cboBranchList.Items[0].Text;
                        subUploadService(true, "RPC", "DI");
                        subUploadStatus("RPC", "LF", "DI");
                    }
                    else
                    {
                        txtR_CI_CODE.Text = cboBranchList.Items[0].Text;
                        subUploadService(true, "RPC", "DEN");
                        subUploadStatus("RPC", "LF", "DEN");
                    }
                }
                cboBranchList.Enabled = true;
            }
            else
            {//Trường hợp KHÔNG chọn
                // When unchecked, the own-side box returns to this CI's code and the lists follow
                // the data radio.
                if (rdbDuLieuRPC.Checked)
                {
                    if (rdbDi.Checked)
                    {
                        txtO_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(strCI_ID);
                        subUploadService(false, "RPC", "DI");
                        subUploadStatus("RPC", "LF", "DI");
                    }
                    else
                    {
                        txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(strCI_ID);
                        subUploadService(false, "RPC", "DEN");
                        subUploadStatus("RPC", "LF", "DEN");
                    }
                }
                else
                {
                    if (rdbDi.Checked)
                    {
                        txtO_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(strCI_ID);
                        subUploadService(false, "CI", "DI");
                        subUploadStatus("CI", "LF", "DI");
                    }
                    else
                    {
                        txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(strCI_ID);
                        subUploadService(false, "CI", "DEN");
                        subUploadStatus("CI", "LF", "DEN");
                    }
                }
                cboBranchList.Enabled = false;

            }
        }

        protected void rdbDuLieuCI_CheckedChanged(object sender, EventArgs e)
        {
            // CI data does not use chkHoiSo, so it is unchecked and disabled together with the
            // branch list before the lists are loaded; the sort state is cleared first.
            subUpdateUI_ViewState();
            chkHoiSo.Enabled = false;
            chkHoiSo.Checked = false;
            cboBranchList.Enabled = false;


            // With chkHoiSo unchecked just above, the CI lists for the current direction are
            // loaded.
            if (!chkHoiSo.Checked)
            {
                if (rdbDi.Checked)
                {//Khi chon tra cuu di
                    subUploadService(false, "CI", "DI");
                    subUploadStatus("CI", "LF", "DI");
                }
                else
                {//Khi chon tra cuu den
                    subUploadService(false, "CI", "DEN");
                    subUploadStatus("CI", "LF", "DEN");
                }
            }
            else
            {
                if (rdbDi.Checked)
                {//Khi chon tra cuu di
                    subUploadService(true, "RPC", "DI");
                    subUploadStatus("RPC", "LF", "DI");
                }
                else
                {//Khi chon tra cuu den
                    subUploadService(true, "RPC", "DEN");
                    subUploadStatus("RPC", "LF", "DEN");
                }
            }
        }

        protected void rdbDuLieuRPC_CheckedChanged(object sender, EventArgs e)
        {
            subUpdateUI_ViewState();

            #region "Khoi tao dieu kien khi chon du lieu RPC"
            //=============
            mnuItem.Items[1].Enabled = true;
            // Looks up this CI's CI_TYPE; only type H may use chkHoiSo. Rows[0] throws if the CI
            // id is not found in TBLCI_LIST.
            CITAD.Data.clsDAL clsDAL = new CITAD.Data.clsDAL();

            //Kiểm tra xem tài khoản đăng nhập là thuộc hội sở hay là ngân hàng thành viên
            string strCI_ID = Application["gstrCI_ID"].ToString();

            string strCommand4 = "Select CI_TYPE From TBLCI_LIST Where CI_ID='" + strCI_ID + "'";
            System.Data.DataSet dstemp = clsDAL.fcnExecQuery(strCommand4);
            string strCommand5 = dstemp.Tables[0].Rows[0][0].ToString();
            if (strCommand5 == "H")
            {
                chkHoiSo.Enabled = true;
                chkHoiSo.Checked = false;
                cboBranchList.Enabled = false;
            }
            else
            {//Khi đăng nhập là ngân hàng thành viên
                //không cho check vào chkHoiSo
                chkHoiSo.Enabled = false;
                chkHoiSo.Checked = false;
                cboBranchList.Enabled = false;
            }
            #endregion
            //----------------------

            if (!chkHoiSo.Checked)
            {
                // chkHoiSo was unchecked above in both cases, so the RPC lists without the
                // chkHoiSo flag are loaded.
                if (rdbDi.Checked)
                {//Khi chon tra cuu di
                    
                    subUploadService(false, "RPC", "DI");
                    subUploadStatus("RPC", "LF", "DI");

                }
                else
                {//Khi chon tra cuu den
                    subUploadService(false, "RPC", "DEN");
                    subUploadStatus("RPC", "LF", "DEN");
                }
            }
            else
            {
                if (rdbDi.Checked)
                {//Khi chon tra cuu di
                    subUploadService(true, "RPC", "DI");
                    subUploadStatus("RPC", "LF", "DI");
                }
                else
                {//Khi chon tra cuu den
                    subUploadService(true, "RPC", "DEN");
                    subUploadStatus("RPC", "LF", "DEN");
                }
            }

        }

        protected void grvDanhSachGD_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Single-row form of the detail actions: the selected row's key is put into the
            // session helper and the matching view page is opened.
            GridViewRow grvRows = grvDanhSachGD.SelectedRow;

            //Khoi tao bien session
            objCITADSession.Clear();
            // Letter and fund-return rows are identified by their DataKey ID alone.
            if (cboDichVu.SelectedItem.Value == "LM,HM")
            {
                objCITADSession.Add(grvDanhSachGD.DataKeys[grvRows.RowIndex]["ID"].ToString());
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUp_Trx.aspx";
                Response.Redirect("../HienThiNoiDungYeuCauTraSoat/frmLetterMsg_View.aspx");
            }
            else if (cboDichVu.SelectedItem.Value == "LR,HR" && rdbDi.Checked)
            {
                objCITADSession.Add(grvDanhSachGD.DataKeys[grvRows.RowIndex]["ID"].ToString());
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUp_Trx.aspx";
                Response.Redirect("../HienThiNoiDungYeuCauHoanChuyen/frmFundReturn_View.aspx");
            }
            else if (cboDichVu.SelectedItem.Value == "LR,HR" && rdbDen.Checked)
            {
                objCITADSession.Add(grvDanhSachGD.DataKeys[grvRows.RowIndex]["ID"].ToString());
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUp_Trx.aspx";
                Response.Redirect("../HienThiNoiDungTraLoiHoanChuyenDen/frmFundReturnReply_View.aspx");
            }
            else
            {
                string sId = "";
                string serialNo = "";
                string trxDate = "";
                // Transfers use the same four-part key as subViewDetails_LenhChuyenTien: CI id,
                // serial number, yyyyMMdd date and table name.
                if (chkHoiSo.Checked)
                {

                    if (cboDichVu.SelectedValue == "HF" || cboDichVu.SelectedValue == "LNH"
                        || cboDichVu.SelectedValue == "HP")
                    {
                        if (rdbDi.Checked)
                        {
                            sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                        }
                        else if (rdbDen.Checked)
                        {
                            sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtR_CI_CODE.Text));
                        }
                        serialNo = grvRows.Cells[2].Text;
                        trxDate = fcnFormatDate(grvRows.Cells[9].Text.Replace("/", "").ToString());
                        objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHHV_COMPARE");
                    }
                    else if (cboDichVu.SelectedValue == "LF" || cboDichVu.SelectedValue == "PA")
                    {
                        if (rdbDi.Checked)
                        {
                            sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                        }
                        else if (rdbDen.Checked)
                        {
                            sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtR_CI_CODE.Text));
                        }
                        serialNo = grvRows.Cells[2].Text;
                        trxDate = fcnFormatDate(grvRows.Cells[9].Text.Replace("/", "").ToString());
                        objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHLV_COMPARE");
                    }
                    else if (cboDichVu.SelectedValue == "LF,PA,HF,HP")
                    {
                        if (rdbDi.Checked)
                        {
                            sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                        }
                        else if (rdbDen.Checked)
                        {
                            sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtR_CI_CODE.Text));
                        }
                        serialNo = grvRows.Cells[2].Text;
                        trxDate = fcnFormatDate(grvRows.Cells[9].Text.Replace("/", "").ToString());                        
                        objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHHV_COMPARE" + "+" + "TBLHLV_COMPARE");
                    }

                }
                if (chkHoiSo.Checked == false)
                {
                    if (rdbDuLieuCI.Checked)
                    {
                        // CI rows outside chkHoiSo use the DataKey ID, which is O.MSG_KEY.
                        objCITADSession.Add(grvDanhSachGD.DataKeys[grvRows.RowIndex]["ID"].ToString());
                    }
                    else if (rdbDuLieuRPC.Checked)
                    {
                        if (cboDichVu.SelectedValue == "HF" || cboDichVu.SelectedValue == "LNH" 
                            || cboDichVu.SelectedValue == "HP")
                        {
                            if (rdbDi.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                            }
                            else if (rdbDen.Checked)
                            {
                                // For DEN the text of cell 4 is treated as a CI code and turned
                                // into an id.
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(grvRows.Cells[4].Text));
                            }
                            serialNo = ((LinkButton)grvRows.FindControl("lbtSerialNo")).Text.Trim();
                            trxDate = fcnFormatDate(grvRows.Cells[9].Text.Replace("/", "").ToString());
                            objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHV_COMPARE");
                        }
                        else if (cboDichVu.SelectedValue == "LF" || cboDichVu.SelectedValue == "PA")
                        {
                            if (rdbDi.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                            }
                            else if (rdbDen.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(grvRows.Cells[4].Text));
                            }
                            serialNo = ((LinkButton)grvRows.FindControl("lbtSerialNo")).Text.Trim();
                            trxDate = fcnFormatDate(grvRows.Cells[9].Text.Replace("/", "").ToString());
                            objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLLV_COMPARE");
                        }
                        else if (cboDichVu.SelectedValue == "LF,PA,HF,HP")
                        {
                            if (rdbDi.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text));
                            }
                            else if (rdbDen.Checked)
                            {
                                sId = Convert.ToString(clsCommon.fcnGetCI_ID_ByCICode(grvRows.Cells[4].Text));
                            }
                            serialNo = ((LinkButton)grvRows.FindControl("lbtSerialNo")).Text.Trim();
                            trxDate = fcnFormatDate(grvRows.Cells[9].Text.Replace("/", "").ToString());
                            objCITADSession.Add(sId + "/" + serialNo + "/" + trxDate + "/" + "TBLHV_COMPARE" + "+" + "TBLLV_COMPARE");
                        }
                        
                    }

                }
                // This redirect runs for every remaining service, whether or not a key was added.
                Session["gstrMasterForm"] = "TraCuuDuLieu/frmLookUp_Trx.aspx";
                Response.Redirect("../HienThiNoiDungLenhChuyenTien/frmTrx_View.aspx");

            }
        }

        protected override void InitializeCulture()
        {
            try
            {
                // Applies the language stored in Session to the thread culture and UI culture;
                // InitializeCulture runs early in the page lifecycle, ahead of the page's init
                // events. An unknown culture name makes CultureInfo throw, and the exception is
                // rethrown.
                if (Session["gstrLanguage"] != null)
                {
                    String selectedLanguage = (string)Session["gstrLanguage"];
                    CultureInfo ci = new CultureInfo(selectedLanguage);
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

        protected void grvDanhSachGD_Sorting(object sender, GridViewSortEventArgs e)
        {
            // Clicking the same column again while it is ascending switches to descending;
            // otherwise the grid's own direction is kept. The && stops before the cast when the
            // stored expression differs, so a missing direction is not cast.
            if ((e.SortExpression == (string)this.ViewState["_SortExpression"])
                        && ((SortDirection)this.ViewState["_SortDirection"] == SortDirection.Ascending))
            {
                e.SortDirection = SortDirection.Descending;
            }
            //
            this.ViewState["_ConvertToNumber"] = false;
            // Numeric sorting is requested only for AMOUNT on CI data; the RPC queries already
            // convert AMOUNT to a number in SQL.
            if ((e.SortExpression == "AMOUNT") && (rdbDuLieuCI.Checked))
            {
                this.ViewState["_ConvertToNumber"] = true;
            }
            this.ViewState["_SortDirection"] = e.SortDirection;
            this.ViewState["_SortExpression"] = e.SortExpression;
            // The grid is reloaded on its current page with the new order.
            subQuery(grvDanhSachGD.PageIndex);
        }
        protected void cbFromDate_CheckedChanged(object sender, EventArgs e)
        {
            // Enabling only affects input; subQuery decides whether to use a date from the
            // checkbox state, not from the box.
            if (cbFromDate.Checked == true)
            {
                txtTrx_Date.Enabled = true;
                imgCalendar.Enabled = true;
            }
            else
            {
                txtTrx_Date.Enabled = false;
                imgCalendar.Enabled = false;
            }
        }
        protected void cbToDate_CheckedChanged(object sender, EventArgs e)
        {
            // Same rule for the upper-bound box and its calendar button.
            if (cbToDate.Checked == true)
            {
                txtTrx_FromDate.Enabled = true;
                imgCalendar1.Enabled = true;
            }
            else
            {
                txtTrx_FromDate.Enabled = false;
                imgCalendar1.Enabled = false;
            }
        }

    }
}
