using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using NHibernate.Context;
using NHibernate.Criterion;
using CITAD.Data;
using CITAD.Common;
using CITAD.Core.Domain;

using AjaxControlToolkit ;

namespace CITAD.Web.Modules.TraCuuDuLieu
{
    /// <summary>
    /// Tra thông tin chứng thư
    /// </summary>
    public partial class  frmCertInfo: System.Web.UI.Page
    {
        #region frmCertInfo        
        /// <summary>
        /// Lấy về DataTable chứa thông tin ở database
        /// </summary>
        /// <param name="i_intPageIndex"></param>
        private void subLoadCertInfo(int i_intPageIndex)
        {
            #region Kiểm tra hợp lệ hóa đầu vào
            if (!subValidForm())
            {
                MessageBox1.Show("Vmsg20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Info);
                return;
            }
            #endregion           
            String strSQLCondition = subDieuKienLoc();
            // Câu query thực thi
            string strSQL = " SELECT CI_CODE, APPROVER_ID, SERIAL_NUMBER, CERT_STATUS, TIME_EXPIRY " +
                            " FROM TBLCERT_INFO cert ";
            strSQL += strSQLCondition;

            clsDAL ObjectDAL = new clsDAL();
            DataSet ds = ObjectDAL.fcnExecQuery(strSQL);
            if (ds != null)
            {
                grvCertInfo.DataSource = ds.Tables[0];
                grvCertInfo.PageIndex = i_intPageIndex;
                grvCertInfo.DataBind();
            }
        }

        /// <summary>
        /// Nhân đôi dấu nháy đơn trong giá trị đưa vào câu lệnh SQL
        /// </summary>
        private String fcnEscape(String i_strValue)
        {
            return i_strValue.Replace("'", "''");
        }

        /// <summary>
        /// Tạo điều kiện lọc dữ liệu trên lưới
        /// </summary>
        private String subDieuKienLoc()
        {
            String strSQLCondition = "";
            // Mã trạm phát hành gốc
            if (this.txtCI_CODE.Text.Trim() != "")
            {
                if (strSQLCondition.Trim() != "") { strSQLCondition = strSQLCondition + " AND cert.CI_CODE like '%" + fcnEscape(this.txtCI_CODE.Text.Trim()) + "%'"; }
                else { strSQLCondition = strSQLCondition + "cert.CI_CODE like '%" + fcnEscape(this.txtCI_CODE.Text.Trim()) + "%'"; }
            }
            // Người khởi tạo yêu cầu cấp chứng thư
            if (this.txtAPPROVER_ID.Text.Trim() != "")
            {
                if (strSQLCondition.Trim() != "") { strSQLCondition = strSQLCondition + " AND  cert.APPROVER_ID like '%" + fcnEscape(this.txtAPPROVER_ID.Text.Trim()) + "%'"; }
                else { strSQLCondition = strSQLCondition + " cert.APPROVER_ID like '%" + fcnEscape(this.txtAPPROVER_ID.Text.Trim()) + "%'"; }
            }
            // Số SERIAL
            if (this.txtSERIAL_NUMBER.Text.Trim() != "")
            {
                if (strSQLCondition.Trim() != "") { strSQLCondition = strSQLCondition + " AND  cert.SERIAL_NUMBER like '%" + fcnEscape(this.txtSERIAL_NUMBER.Text.Trim()) + "%'"; }
                else { strSQLCondition = strSQLCondition + " cert.SERIAL_NUMBER like '%" + fcnEscape(this.txtSERIAL_NUMBER.Text.Trim()) + "%'"; }
            }
            // tình trạng sử dụng chứng thư
            if (this.txtCERT_STATUS.Text.Trim() != "")
            {
                if (strSQLCondition.Trim() != "") { strSQLCondition = strSQLCondition + " AND  cert.CERT_STATUS like '%" + fcnEscape(this.txtCERT_STATUS.Text.Trim()) + "%'"; }
                else { strSQLCondition = strSQLCondition + " cert.CERT_STATUS like '%" + fcnEscape(this.txtCERT_STATUS.Text.Trim()) + "%'"; }
            }
            // Thời gian hết hạn chứng thư
            if (this.txtTIME_EXPIRY.Text.Trim() != "" && clsCommon.fcnValidDate(this.txtTIME_EXPIRY.Text.Trim()))
            {
                if (strSQLCondition.Trim() != "") { strSQLCondition = strSQLCondition + " AND  cert.TIME_EXPIRY like '" + clsCommon.subDateToString(this.txtTIME_EXPIRY.Text.Trim()) + "%'"; }
                else { strSQLCondition = strSQLCondition + " cert.TIME_EXPIRY like '" + clsCommon.subDateToString(this.txtTIME_EXPIRY.Text.Trim()) + "%'"; }
            }
            if (strSQLCondition.Trim() != "") { strSQLCondition += " AND  cert.CI_CODE != 'SUBCA000' "; }
            else { strSQLCondition = " cert.CI_CODE != 'SUBCA000' "; }
            strSQLCondition = " WHERE " + strSQLCondition;
            return strSQLCondition;
        }
        
        /// <summary>
        /// Kiểm tra hợp lệ hóa đầu vào
        /// </summary>
        /// <returns></returns>
        private bool subValidForm()
        {
            if ((this.txtTIME_EXPIRY.Text.Trim() != "" ) && (!clsCommon.fcnValidDate(this.txtTIME_EXPIRY.Text.Trim()))) { return false; }
            return true;
        }
        #endregion

        #region khoi tao

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                grvCertInfo.PageSize = clsCommon.fcnGetGRID_SIZE();
                // Lấy luôn dữ liệu ra khi mở màn hình
                this.subLoadCertInfo(0);
            }
        }
        #endregion

        #region Xu ly danh muc trang

        #region Gan gia tri vao lưới

        protected void grvCertInfo_PageIndexChanging(object sender, GridViewPageEventArgs e)
        {
            subLoadCertInfo(e.NewPageIndex);
        }

        protected void grvCertInfo_RowDataBound(object sender, GridViewRowEventArgs e)
        {
            long i = 0;
            TBLCI_LIST cils = new TBLCI_LIST();
            TBLCI_LISTModule ciList = new TBLCI_LISTModule();
            TBLUSER user = new TBLUSER();
            TBLUSERModule userModule = new TBLUSERModule();
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // Kiểm tra tồn tại serial number 
                if (DataBinder.Eval(e.Row.DataItem, "SERIAL_NUMBER").ToString() != "")
                {
                    i = e.Row.RowIndex + 1;
                    long ii = grvCertInfo.PageSize * grvCertInfo.PageIndex + i;
                    e.Row.Cells[0].Text = ii.ToString();
                    // Kiểm tra thời gian hết hạn

                    string strExCert = DataBinder.Eval(e.Row.DataItem, "TIME_EXPIRY").ToString().Substring(0, 8);
                    e.Row.Cells[5].Text = clsCommon.subStringToDate(strExCert);
                    // Kiểm tra trạng thái
                    if (DataBinder.Eval(e.Row.DataItem, "CERT_STATUS").ToString() == "00")
                    {
                        e.Row.Cells[4].Text = "Còn hiệu lực";
                    }
                    else { e.Row.Cells[4].Text = "Không còn hiệu lực"; }

                }
            }
        }

        #endregion

        #region Sự kiện của Menu chức năng
        /// <summary>
        /// hàm xử lý sự kiện khi click vào menu.
        /// Menu này là menu tĩnh, được General bằng tay và gán giá trị mặc định cho các menu con.
        /// </summary>
        protected void Menu1_MenuItemClick(object sender, MenuEventArgs e)
        {
            switch (Menu1.SelectedValue)
            {
                case "mniQuery":
                    subLoadCertInfo(0);
                    break;

                case "mniClose":
                    Response.Redirect("~/Default.aspx");
                    break;
            }
        }

        #endregion

        #endregion 
    }
}
