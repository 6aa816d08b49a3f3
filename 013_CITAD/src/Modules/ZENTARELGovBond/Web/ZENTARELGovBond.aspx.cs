/*
 * Prints a report of the current institution's transactions whose reference starts with
 * 'VSDGOVBOND' for a date the user picks. The rdbdi choice runs subPrint, which lists rows the
 * institution sent (o_ci_id). The other choice runs subPrintSGD, which lists rows it received
 * (r_ci_id) and adds the sending institution. Each method builds dialect-specific SQL, runs it
 * through objDAL and, if rows come back, hands the DataSet, report parameters, report file name
 * and return URL to XemBaoCao.aspx through the Session keys Data, TenPara, GiaTriPara, TenBaoCao
 * and BACKURL. Page_PreLoad checks menu access and InitializeCulture applies the session language.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using CITAD.Data;
using CITAD.Common;
using CITAD.Controls;
using System.Data;

namespace CITAD.Modules.ZENTARELGovBond.Web
{
    public partial class ZENTARELGovBond : System.Web.UI.Page
    {
        private TBLCI_LISTModule moduleCIList = new TBLCI_LISTModule();
        private TBLSERVICE_LISTModule mdService = new TBLSERVICE_LISTModule();
        /// <summary>
        /// Both print methods use this object: its DataBaseType picks the SQL dialect and
        /// fcnExecQuery runs the built query.
        /// </summary>
        private clsDAL objDAL = new clsDAL();
        private DataSet ds = new DataSet();

        #region - CONSTANTS -

        /// <summary>
        /// Session key removed on first load and again when the page is closed.
        /// </summary>
        private const string C_DS_RESULT = "DS_ZENTARELGovBond";

        #endregion - CONSTANTS -

        #region - SUBs -

        //In Sao kê     
        private void subPrint()
        {
            // Builds the "sent" report: a row number (STT) is added by rank() over serial_no, and
            // rows are filtered to the chosen date and to the current institution as originator.
            try
            {
                String sql = "";
                // The report reads parameters by position: index 0 is NgayThanhToan and index 1 is
                // MaNH, matching rptZENTAREL.ParameterFields[0] and [1].
                string[] paraName = new string[2];
                string[] paraValue = new string[2];
                // The report parameter gets the date text exactly as typed (dd/MM/yyyy when
                // Page_Load filled it), while the SQL filter uses the converted form from
                // subDateToString.
                String NgayThanhToan = txtNgayGiaoDich.Text;
                paraName[0] = "NgayThanhToan";
                paraValue[0] = NgayThanhToan;

                // The code and the name both come from the institution ID held in Application
                // state, so MaNH reads "code - name", for example "A - B" for code A and name B.
                string macn = clsCommon.fcnGetCICode_ByCI_ID(Application["gstrCI_ID"].ToString());
                string tencn = clsCommon.fcnGetCIName_ByCI_ID(Application["gstrCI_ID"].ToString());
                paraName[1] = "MaNH";
                paraValue[1] = macn + " - " + tencn;

                // rank() gives equal numbers to equal serial_no values, so STT only counts one per
                // row while serial numbers are distinct.
                sql = "select rank() OVER(ORDER BY t.serial_no) STT,";
                sql += " t.serial_no, ";
                // Oracle and SQL Server need different concatenation (|| against +), numeric
                // conversion and substring function names, so the column list is built per
                // database type.
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    sql += "  c.ci_code || '-' || c.ci_name as rci, ";
                    sql += " to_number(t.amount) as amount, ";
                    // Positions 1–10 hold the 10-character prefix 'VSDGOVBOND' that the WHERE
                    // clause requires, so substr(reference, 11, 10) returns the 10 characters that
                    // follow it.
                    sql += " substr(t.reference, 11, 10) as reference, ";
                    // Status 9 is shown as "RESPONSE_CODE:DESCRIPTION_V" from the response-code
                    // table; every other PROCESS value is shown by its NAME_V from TBLSTATUS_LIST.
                    sql += " (CASE WHEN t.PROCESS <> 9 THEN (SELECT NAME_V FROM TBLSTATUS_LIST WHERE ID = t.PROCESS) ELSE (SELECT RESPONSE_CODE || ':' || DESCRIPTION_V FROM tbllistresponsecode WHERE RESPONSE_CODE = t.RESPONSE_CODE) END) STATUS ";
                }
                else if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    sql += "  c.ci_code + '-' + c.ci_name as rci, ";
                    sql += " convert(decimal, t.amount) as amount, ";
                    sql += " substring(t.reference, 11, 10) as reference, ";
                    sql += " (CASE WHEN t.PROCESS <> 9 THEN (SELECT NAME_V FROM TBLSTATUS_LIST WHERE ID = t.PROCESS) ELSE (SELECT RESPONSE_CODE + ':' + DESCRIPTION_V FROM tbllistresponsecode WHERE RESPONSE_CODE = t.RESPONSE_CODE) END) STATUS ";
                }
                sql += " from tbltransactionmsg_org t ";
                sql += " inner join tblci_list c on t.r_ci_id = c.ci_id ";
                sql += " where t.reference like 'VSDGOVBOND%' ";
                // trx_date is compared as text against the string from subDateToString, and any
                // single quote is doubled before it is placed in the literal.
                sql += " and t.trx_date = '" + Convert.ToString(clsCommon.subDateToString(txtNgayGiaoDich.Text)).Replace("'", "''") + "' ";
                // Filtering on o_ci_id keeps only transactions this institution originated.
                sql += " and t.o_ci_id = '" + Application["gstrCI_ID"].ToString().Replace("'", "''") + "' ";
                sql += " order by t.serial_no ";
                DataSet ds = objDAL.fcnExecQuery(sql);
                // When there are no rows the method returns with no message and no redirect, so
                // the user stays on the page.
                if (ds.Tables[0].Rows.Count <= 0)
                    return;
                // The viewer page reads these Session keys, so the names and the parallel
                // parameter arrays must stay in step with it.
                Session["Data"] = ds;
                Session["TenPara"] = paraName;
                Session["GiaTriPara"] = paraValue;
                //---Ten bao cao to print
                Session["TenBaoCao"] = "rptZENTAREL.rpt";
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");

            }
            catch (Exception ex)
            {
                // Any failure is logged under the method name and the user gets the MSG001
                // warning.
                clsCommon.fcnWriteLogFile("ZENTARELGovBond.subPrint", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }
        }
        /// <summary>
        /// Builds the "received" report: it filters on r_ci_id and adds relation_no, rv_accnt and
        /// the sending institution (oci) through a second join on tblci_list. It passes only the
        /// date parameter, matching rptVSDSGD's single parameter field.
        /// </summary>
        private void subPrintSGD()
        {
            try
            {
                String sql = "";
                string[] paraName = new string[1];
                string[] paraValue = new string[1];
                String NgayThanhToan = txtNgayGiaoDich.Text;
                paraName[0] = "NgayThanhToan";
                paraValue[0] = NgayThanhToan;

                // Numbering and ORDER BY both use o_ci_id first, so rows come grouped by sender
                // and STT follows that grouping.
                sql = "select rank() OVER(ORDER BY t.o_ci_id, t.serial_no) STT,";
                sql += " t.serial_no, t.relation_no, t.rv_accnt, ";
                if (objDAL.DataBaseType == eDataBaseType.ORACLE)
                {
                    sql += "  c.ci_code || '-' || c.ci_name as rci, ";
                    sql += "  c1.ci_code || '-' || c1.ci_name as oci, ";
                    sql += " to_number(t.amount) as amount, ";
                    sql += " substr(t.reference, 11, 10) as reference, ";
                    sql += " (CASE WHEN t.PROCESS <> 9 THEN (SELECT NAME_V FROM TBLSTATUS_LIST WHERE ID = t.PROCESS) ELSE (SELECT RESPONSE_CODE || ':' || DESCRIPTION_V FROM tbllistresponsecode WHERE RESPONSE_CODE = t.RESPONSE_CODE) END) STATUS ";
                }
                else if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                {
                    sql += "  c.ci_code + '-' + c.ci_name as rci, ";
                    sql += "  c1.ci_code + '-' + c1.ci_name as oci, ";
                    sql += " convert(decimal, t.amount) as amount, ";
                    sql += " substring(t.reference, 11, 10) as reference, ";
                    sql += " (CASE WHEN t.PROCESS <> 9 THEN (SELECT NAME_V FROM TBLSTATUS_LIST WHERE ID = t.PROCESS) ELSE (SELECT RESPONSE_CODE + ':' + DESCRIPTION_V FROM tbllistresponsecode WHERE RESPONSE_CODE = t.RESPONSE_CODE) END) STATUS ";
                }
                sql += " from tbltransactionmsg_org t ";
                sql += " inner join tblci_list c on t.r_ci_id = c.ci_id ";
                // The second alias c1 resolves the originating institution, while c still resolves
                // the receiver.
                sql += " inner join tblci_list c1 on t.o_ci_id = c1.ci_id ";
                sql += " where t.reference like 'VSDGOVBOND%' ";
                sql += " and t.trx_date = '" + Convert.ToString(clsCommon.subDateToString(txtNgayGiaoDich.Text)).Replace("'", "''") + "' ";
                // Filtering on r_ci_id keeps only transactions this institution received.
                sql += " and t.r_ci_id = '" + Application["gstrCI_ID"].ToString().Replace("'", "''") + "' ";
                sql += " order by t.o_ci_id, t.serial_no ";
                
                DataSet ds = objDAL.fcnExecQuery(sql);
                if (ds.Tables[0].Rows.Count <= 0)
                    return;
                
                Session["Data"] = ds;
                Session["TenPara"] = paraName;
                Session["GiaTriPara"] = paraValue;
                //---Ten bao cao to print
                Session["TenBaoCao"] = "rptVSDSGD.rpt";
                Session["BACKURL"] = Request.Url.AbsoluteUri;
                Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");

            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("ZENTARELGovBond.subPrintSGD", ex.Message);
                MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Warning);
            }
        }
        #endregion - SUBs -

        #region - Events -
        /// <summary>
        /// On every request the message box is bound to the script manager; only on the first load
        /// is the date box filled and focused.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                MessageBox1.ScriptManager1 = ScriptManager1;
                //---Nếu không phải tải lại trang thì load dữ liệu
                if (!IsPostBack)
                {
                    //Xoa bo nho dem
                    Session.Remove(C_DS_RESULT);
                    // The default date is the application-wide business date gstrCI_Date,
                    // reformatted to dd/MM/yyyy to match what subDateToString reads back.
                    String date = Application["gstrCI_Date"].ToString();
                    txtNgayGiaoDich.Text = clsCommon.fcnShortDateExact(date).ToString("dd/MM/yyyy");
                    txtNgayGiaoDich.Focus();
                }
            }
            catch
            {
            }
        }
        private void Page_PreLoad(object sender, EventArgs e)
        {
            try
            {
                // Menu function 88 must appear in the user's access list, or the user is sent to
                // Default.aspx.
                Int32 intChucNangID = 88;
                // Commas are wrapped around the list so that only whole IDs match: for access
                // "12,188" the text ",12,188," does not contain ",88,".
                string QUYEN_CHUCNANG = "," + clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";
                if (QUYEN_CHUCNANG.Contains(("," + intChucNangID + ",")) == false)
                {
                    Response.Redirect("~/Default.aspx");
                }
            }
            catch (Exception)
            {
                // Any exception during the check also sends the user to Default.aspx.
                Response.Redirect("~/Default.aspx");
            }
        }
        protected void btnIn_Click(object sender, EventArgs e)
        {
            // rdbdi selects the sent-transactions report; any other state, including rdbDen,
            // selects the received one.
            if (rdbdi.Checked)
            {
                subPrint();
            }
            else
            {
                subPrintSGD();
            }
        }
        protected void btnClose_Click(object sender, EventArgs e)
        {
            // Clears the cached result keys before leaving; the redirect passes false, so the rest
            // of the request still runs.
            Session.Remove("ds");
            Session.Remove(C_DS_RESULT);
            Response.Redirect("../../", false);
        }
        protected void rdbdi_CheckedChanged(object sender, EventArgs e)
        {

        }

        protected void rdbDen_CheckedChanged(object sender, EventArgs e)
        {

        }
        #endregion - EVENTs -

        /// <summary>
        /// Applies the culture name in Session["gstrLanguage"] to both formatting and UI resources
        /// before the page is processed. When no language is set, the thread's current culture is
        /// kept. Any failure, such as an unknown culture name, is rethrown as a plain Exception
        /// that carries only the message.
        /// </summary>
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    String strLanguage = (String)Session["gstrLanguage"];
                    System.Globalization.CultureInfo cul = new System.Globalization.CultureInfo(strLanguage);
                    System.Threading.Thread.CurrentThread.CurrentCulture = cul;
                    System.Threading.Thread.CurrentThread.CurrentUICulture = cul;
                }
                base.InitializeCulture();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
