/*
 * Lists the active rows of TBLVST_NDK, those with USED = 'U', in the lsbCI list box as padded code
 * and name pairs. The list can be filtered by a code prefix and by a name fragment. Page_Load
 * rebuilds the list on every request, and the text-change and search handlers rebuild it again. A
 * query string can hide the search controls or prefill the code filter. Each rebuild runs the SQL
 * through clsDAL, maps the rows to TBLNDKT objects, then fills the list box and lblCount. Errors
 * are written to the log file.
 */
#region NameSpace
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using CITAD.Common;
using CITAD.Data;
using System.Collections.Generic;
#endregion
namespace CITAD.Web.Modules.DanhSachNoiDungKinhTe
{
  public partial class NDKTList : System.Web.UI.Page
  {
    #region Private Sub
    /// <summary>
    /// Gán dữ liệu cho list 
    /// </summary>
    private void subGetNDKTList()
    {
      try
      {
        // On a postback the list is filled once in Page_Load and again by an event handler, so
        // clearing it first prevents duplicate items.
        lsbCI.Items.Clear();
        // Single quotes are removed because both values are placed inside quoted SQL literals.
        string strTemp = txtTieuChiLoc.Text.Trim().Replace("'", "");
        string strNDKT = txtNDKT.Text.Trim().Replace("'", "");
        string strQuery = "SELECT * FROM TBLVST_NDK WHERE USED ='U' ";
        // The code filter is a prefix match, so "01" becomes LIKE '01%'. The name filter is a
        // case-insensitive contains match, made by comparing UPPER(NAME_V) with the upper-cased
        // input.
        if (strTemp.Length != 0)
        {
          strQuery += " AND MA_NDKT LIKE '" + strTemp + "%'";
        }
        if (!String.IsNullOrEmpty(strNDKT))
        {
          strQuery += " AND UPPER(NAME_V) LIKE '%" + strNDKT.ToUpper() + "%'";
        }
        strQuery += " ORDER BY MA_NDKT ";
        clsDAL objDAL = new clsDAL();
        DataSet ds = objDAL.fcnExecQuery(strQuery);
        DataTable dt = ds.Tables[0];
        // Only the first result table is used. If it is null, the method returns with the list
        // empty and lblCount unchanged.
        if (dt == null) return;
        List<TBLNDKT> lst = GetListTBLNDKTfromDataTable(dt);

        for (int i = 0; i < lst.Count; i++)
        {
          ListItem li = new ListItem();
          li.Text = clsCommon.fcnPadLeft(lst[i].MA_NDKT, 12, Server.HtmlDecode("&nbsp;&nbsp;")) + " - " + lst[i].NAME_V.Trim();
          // Row 0 gets grid-alternating, row 1 gets grid-row, and the two classes alternate from
          // there.
          if (i % 2 == 1) li.Attributes.Add("class", "grid-row");
          else li.Attributes.Add("class", "grid-alternating");
          lsbCI.Items.Add(li);
        }
        lblCount.Text = lst.Count.ToString();
      }
      catch (Exception ex)
      {
        clsCommon.fcnWriteLogFile("DanhSachNoiDungKinhTe.NDKTList.subGetOrgsList", ex.Message);
        // Because the exception is rethrown, each calling handler logs it a second time under its
        // own name.
        throw ex;
      }
    }
    #endregion

    protected void Page_Load(object sender, EventArgs e)
    {
      try
      {
        if (!this.Page.IsPostBack)
        {
          // With mode=init the method returns before subGetNDKTList runs, so the first render has
          // an empty list.
          if (Request.QueryString["mode"] != null && Request.QueryString["mode"].ToString() == "init") return;
          lsbCI.Attributes.Add("onkeypress", "fcnOnKeyPress()");
          lsbCI.Attributes.Add("ondblclick", "fcnGetCI()");
          txtTieuChiLoc.Focus();

          // FeeCIList takes precedence over CICode. A CICode value only prefills the code filter,
          // which subGetNDKTList applies straight away.
          if (Request.QueryString["FeeCIList"] != null)
          {
            txtTieuChiLoc.Enabled = false;
            btnSearch.Enabled = false;
            tblSearch.Visible = false;
          }
          else if (Request.QueryString["CICode"] != null)
          {
            txtTieuChiLoc.Text = Request.QueryString["CICode"].Trim();
          }
        }
        // This runs on every request, so the list is already rebuilt before any click or
        // text-change handler executes.
        subGetNDKTList();
      }
      catch (Exception ex)
      {
        clsCommon.fcnWriteLogFile("DanhSachNoiDungKinhTe.NDKTList.Page_Load", ex.Message);
      }
    }

    /// <summary>
    /// These handlers only reload the list, and they log and swallow errors so the page still
    /// renders.
    /// </summary>
    protected void txtTieuChiLoc_TextChanged(object sender, EventArgs e)
    {
      try
      {
        subGetNDKTList();
      }
      catch (Exception ex)
      {
        clsCommon.fcnWriteLogFile("DanhSachNoiDungKinhTe.NDKTList.txtTieuChiLoc_TextChanged", ex.Message);
      }
    }
    protected void txtNDKT_TextChanged(object sender, EventArgs e)
    {
      try
      {
        subGetNDKTList();
      }
      catch (Exception ex)
      {
        clsCommon.fcnWriteLogFile("DanhSachNoiDungKinhTe.NDKTList.txtTenCQT_TextChanged", ex.Message);
      }
    }
    protected void btnSearch_Click(object sender, EventArgs e)
    {
      try
      {
        subGetNDKTList();
      }
      catch (Exception ex)
      {
        clsCommon.fcnWriteLogFile("DanhSachNoiDungKinhTe.NDKTList.btnSearch_Click", ex.Message);
      }
    }

    /*--------------------------------------------------------------*/
    /*----Hàm					: GetListTBLNDKT					  ---*/
    /*----Mục đích			: Chuyển từ DataTable - > List		  ---*/
    /*--------------------------------------------------------------*/
    // ReSharper disable once FunctionComplexityOverflow
    private List<TBLNDKT> GetListTBLNDKTfromDataTable(DataTable dt)
    {
      // Only MA_NDKT and NAME_V are copied. A DBNull value becomes an empty string through
      // ToString.
      List<TBLNDKT> lst = new List<TBLNDKT>();
      TBLNDKT temp;
      foreach (DataRow dr in dt.Rows)
      {
        temp = new TBLNDKT();
        temp.MA_NDKT = dr["MA_NDKT"].ToString();
        temp.NAME_V = dr["NAME_V"].ToString();
        lst.Add(temp);
      }
      return lst;
    }

    #region Thiet lap ngon ngu khi load form
    /// <summary>
    /// Thiet lap ngon ngu
    /// </summary>
    protected override void InitializeCulture()
    {
      try
      {
        // No default language is set here, so without a session value the thread culture is left
        // as it is.
        if (Session["gstrLanguage"] != null)
        {
          String selectedLanguage = (String)Session["gstrLanguage"];
          System.Globalization.CultureInfo ci =
              new System.Globalization.CultureInfo(selectedLanguage);
          System.Threading.Thread.CurrentThread.CurrentCulture = ci;
          System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
        }
        base.InitializeCulture();
      }
      catch (Exception ex)
      {
        // The new exception keeps only the message of the original one.
        throw new Exception(ex.Message);
      }
    }
    #endregion
  }
}
