/*
 * Shows a list box of TBLVST_MCH rows whose USED column is 'U', filtered by a MA_CHUONG prefix and
 * a NAME_V substring typed into two text boxes. Page_Load, both TextChanged handlers and
 * btnSearch_Click all call subGetMCHList. That method builds the SQL text, runs it through clsDAL,
 * maps the rows with GetListTBLNDKTfromDataTable, fills lsbCI and writes the row count to
 * lblCount. Query-string values read on the first load decide whether the search area is hidden or
 * the code box is prefilled. InitializeCulture sets the thread culture from the session before the
 * load events run.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CITAD.Common;
using CITAD.Data;

namespace CITAD.Web.Modules.DanhSachMaChuong {

    public class ChaperList : System.Web.UI.Page {

        protected System.Web.UI.HtmlControls.HtmlHead Head1;
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected AjaxControlToolkit.ToolkitScriptManager ScriptManager1;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected System.Web.UI.HtmlControls.HtmlTable tblSearch;
        protected System.Web.UI.WebControls.Label lblTieuChiLoc;
        protected System.Web.UI.WebControls.TextBox txtTieuChiLoc;
        protected System.Web.UI.WebControls.Label lblTenChuong;
        protected System.Web.UI.WebControls.TextBox txtTenChuong;
        protected System.Web.UI.WebControls.Button btnSearch;
        protected System.Web.UI.WebControls.Label lblTotal;
        protected System.Web.UI.WebControls.Label lblCount;
        protected System.Web.UI.WebControls.Label lblCode;
        protected System.Web.UI.WebControls.Label lblName;
        protected System.Web.UI.WebControls.ListBox lsbCI;
        protected System.Web.UI.WebControls.Button btnChon;
        protected System.Web.UI.WebControls.Button btnDong;

        #region Private Method

        /// <summary>
        /// Lay danh sach Chuong
        /// </summary>
        private void subGetMCHList() {
            // The list is cleared before the query runs, so if a step fails the box stays empty.
            // The error is logged here with this method's name and thrown again, and each caller
            // on this page then catches and logs it a second time.
            try {
                //Get danh sach Chuong
                lsbCI.Items.Clear();

                //Khởi tạo tham số đầu vào để gọi store
                string p_MA_CHUONG = txtTieuChiLoc.Text.Trim().Replace("'", "");
                // Single quotes are removed from both filters before they go into the SQL text, so
                // typing O'Neil searches for ONeil.
                string p_NAME_V = txtTenChuong.Text.Trim().Replace("'", "");
                // Khoi tao bien DataBase
                const string sql = "SELECT * FROM TBLVST_MCH WHERE USED ='U' ";

                // Khoi tao cac doi tuong
                var dal = new clsDAL();
                // The base query always keeps the USED = 'U' condition, and each non-empty filter
                // adds one AND clause. With both boxes empty, every used row is returned.
                string strSql = sql;
                //Ma chuong
                if (p_MA_CHUONG.Length != 0) {
                    // This is a prefix match: entering 01 matches codes such as 010 or 0123 but
                    // not 101.
                    strSql += " AND MA_CHUONG LIKE '" + p_MA_CHUONG + "%'";
                }
                // Ten chuong
                if (!string.IsNullOrEmpty(p_NAME_V)) {
                    // Both NAME_V and the input are uppercased, so the substring match ignores
                    // case. The input's ToUpper uses the thread culture set in InitializeCulture.
                    strSql += " AND UPPER(NAME_V) LIKE '%" + p_NAME_V.ToUpper() + "%'";
                }
                // The sort by code also fixes which rows get which alternating style below.
                strSql += " ORDER BY MA_CHUONG ";
                // Thuc thi cau truy van
                DataSet DS1 = dal.fcnExecQuery(strSql);
                // Only the first result table is read.
                DataTable dt = DS1.Tables[0];
                if (dt == null)
                    return;

                List<TBLMCH> lstMCHTemp = GetListTBLNDKTfromDataTable(dt);

                for (int i = 0; i < lstMCHTemp.Count; i++) {
                    var item = new System.Web.UI.WebControls.ListItem();
                    // The code is passed to clsCommon.fcnPadLeft with a width of 12 and two
                    // decoded non-breaking spaces as filler, then joined to the trimmed name with
                    // " - ".
                    item.Text =
                        clsCommon.fcnPadLeft(lstMCHTemp[i].MA_CHUONG, 12, Server.HtmlDecode("&nbsp;&nbsp;")) +
                        " - " + lstMCHTemp[i].NAME_V.Trim();
                    // Odd indexes get grid-row and even ones get grid-alternating, so the first
                    // item (i = 0) is grid-alternating.
                    if (i % 2 == 1) {
                        item.Attributes.Add("class", "grid-row");
                    } else {
                        item.Attributes.Add("class", "grid-alternating");
                    }
                    lsbCI.Items.Add(item);
                }


                // This count equals the number of items just added to lsbCI.
                lblCount.Text = lstMCHTemp.Count.ToString();
            } catch (Exception ex) {
                clsCommon.fcnWriteLogFile("DanhSachMaChuong.ChaperList.subGetMCHList", ex.Message);
                throw ex;
            }
        }

        #endregion

        #region Event

        /// <summary>
        /// Load danh sach Chuong
        /// </summary>
        protected void Page_Load(object sender, EventArgs e) {
            try {
                // On a first request with mode=init, the return leaves Page_Load entirely, so no
                // handlers are attached and no list is loaded.
                if (!Page.IsPostBack) {
                    if (Request.QueryString["mode"] != null) {
                        if (Request.QueryString["mode"] == "init") {
                            return;
                        }
                    }

                    // Add event vào List
                    lsbCI.Attributes.Add("onkeypress", "fcnOnKeyPress()");
                    lsbCI.Attributes.Add("ondblclick", "fcnGetCI()");
                    txtTieuChiLoc.Focus();
                    // Any value of FeeCIList hides and disables the search controls. CICode is
                    // used to prefill the code filter only when FeeCIList is absent.
                    if (Request.QueryString["FeeCIList"] != null) {
                        txtTieuChiLoc.Enabled = false;
                        btnSearch.Enabled = false;
                        tblSearch.Visible = false;

                    } else {
                        if (Request.QueryString["CICode"] != null) {
                            txtTieuChiLoc.Text = Request.QueryString["CICode"].Trim();
                        }
                    }




                }
                // This runs on every request, including postbacks, so a search click loads the
                // list here and again in btnSearch_Click.
                subGetMCHList(); // refesh data
            } catch (Exception ex) {
                clsCommon.fcnWriteLogFile("DanhSachMaChuong.ChaperList.Page_Load", ex.Message);
            }
        }

        /// <summary>
        /// Sự kiện thay đổi text
        /// </summary>
        protected void txtTieuChiLoc_TextChanged(object sender, EventArgs e) {
            try {
                subGetMCHList();

            } catch (Exception ex) {
                clsCommon.fcnWriteLogFile("DanhSachMaChuong.ChaperList.txtTieuChiLoc_TextChanged", ex.Message);
            }
        }

        /// <summary>
        /// Sự kiện thay đổi text
        /// </summary>
        protected void txtTenChuong_TextChanged(object sender, EventArgs e) {
            try {
                subGetMCHList();
            } catch (Exception ex) {
                clsCommon.fcnWriteLogFile("DanhSachMaChuong.ChaperList.txtTenCQT_TextChanged", ex.Message);
            }
        }

        /// <summary>
        /// Tìm kiếm
        /// </summary>
        protected void btnSearch_Click(object sender, EventArgs e) {
            try {
                subGetMCHList();
            } catch (Exception ex) {
                clsCommon.fcnWriteLogFile("DanhSachMaChuong.ChaperList.btnSearch_Click", ex.Message);
            }
        }
        # endregion

        /// <summary>
        /// Hàm chuyển du liệu datatable về danh sách TBLMCH
        /// </summary>
        private List<TBLMCH> GetListTBLNDKTfromDataTable(DataTable dt) {
            List<TBLMCH> lReturns = new List<TBLMCH>();
            // Each row becomes one TBLMCH. A DBNull field gives an empty string through ToString,
            // so a null NAME_V shows as an empty name.
            foreach (DataRow r in dt.Rows) {
                TBLMCH key = new TBLMCH();
                key.MA_CHUONG = r["MA_CHUONG"].ToString();
                key.NAME_V = r["NAME_V"].ToString();
                lReturns.Add(key);
            }
            return lReturns;
        }

        protected override void InitializeCulture() {
            try {
                // The session value must be a valid culture name. If it is not, the CultureInfo
                // constructor throws, and the catch below throws a new Exception that carries only
                // the message.
                if (Session["gstrLanguage"] != null) {
                    string language = (string)Session["gstrLanguage"];
                    System.Globalization.CultureInfo _Culture = new System.Globalization.CultureInfo(language);
                    System.Threading.Thread.CurrentThread.CurrentCulture = _Culture;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = _Culture;
                }
                base.InitializeCulture();
            } catch (Exception ex) {
                throw new Exception(ex.Message);
            }
        }

    }
}
