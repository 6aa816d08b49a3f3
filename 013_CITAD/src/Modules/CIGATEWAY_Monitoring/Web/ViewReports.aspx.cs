/*
 * Shows a Crystal Reports file from this page's folder in the crvBaoCao viewer, and fills its
 * parameters by position from a string array kept in session under "GiaTriPara". The report object
 * is built only on the first GET and is closed and disposed in OnUnload once the page has
 * rendered. Both close buttons remove the session keys that carried the report request, then
 * redirect to the URL in hidBack_URL or to a default page. InitializeCulture sets the thread
 * culture from session and falls back to vi-VN.
 */
using System;
using System.Web;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using System.Globalization;
namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
  public partial class ViewReports : System.Web.UI.Page
  {
    /// <summary>
    /// Each request gets a new page instance, so this is null on postbacks and OnUnload then has
    /// nothing to release.
    /// </summary>
    private ReportDocument rpt;
    protected void Page_Load(object sender, EventArgs e)
    {
      if (!IsPostBack)
      {
        rpt = new ReportDocument();
        rpt.FileName = Server.MapPath("rptCIGATEWAY_Monitoring.rpt");
        //add parameter  
        int i = 0;
        // Parameters are matched by index only, so array element i goes to report parameter i. For
        // example, {"A", null, ""} sets "A", " " and "".
        if (Session["GiaTriPara"] != null)
        {
          string[] giatri = (string[])Session["GiaTriPara"];
          for (i = 0; i < giatri.Length; i++)
          {
            if (giatri[i] == null)
            {
              rpt.SetParameterValue(i, " ");
            }
            else if (giatri[i] == "")
            {
              rpt.SetParameterValue(i, "");
            }
            else
            {
              string giatri2 = giatri[i];
              rpt.SetParameterValue(i, giatri2);
            }
          }
        }
        crvBaoCao.ReportSource = rpt;
      }
    }
    /// <summary>
    /// The report is released after rendering, and the null reset makes any further pass through
    /// this guard do nothing.
    /// </summary>
    protected override void OnUnload(EventArgs e)
    {
      base.OnUnload(e);
      if (rpt != null)
      {
        rpt.Close();
        rpt.Dispose();
        rpt = null;
      }
    }
    /// <summary>
    /// Removing GiaTriPara and the related keys stops a later visit to the viewer from reusing
    /// these parameters. Passing false to Redirect lets the request finish instead of aborting the
    /// thread.
    /// </summary>
    protected void btnClose_Click(object sender, EventArgs e)
    {
      Session.Remove("TenBaoCaoPhu");
      Session.Remove("Data");
      Session.Remove("ToReportViewer");
      Session.Remove("TenBaoCao");
      Session.Remove("TenPara");
      Session.Remove("GiaTriPara");
      if (hidBack_URL.Value.Trim().Length > 0)
      {
        Response.Redirect(hidBack_URL.Value.Trim(), false);
      }
      else
      {
        Response.Redirect("frmCIGateWayProc.aspx", false);
      }
    }
    /// <summary>
    /// Performs exactly the same steps as btnClose_Click.
    /// </summary>
    protected void btnClose1_Click(object sender, EventArgs e)
    {
      Session.Remove("TenBaoCaoPhu");
      Session.Remove("Data");
      Session.Remove("ToReportViewer");
      Session.Remove("TenBaoCao");
      Session.Remove("TenPara");
      Session.Remove("GiaTriPara");
      if (hidBack_URL.Value.Trim().Length > 0)
      {
        Response.Redirect(hidBack_URL.Value.Trim(), false);
      }
      else
      {
        Response.Redirect("frmCIGateWayProc.aspx", false);
      }
    }
    protected void crvBaoCao_ViewZoom(object source, CrystalDecisions.Web.ZoomEventArgs e)
    {
      // The redirect makes the browser send a fresh GET, so Page_Load rebuilds the report from the
      // session values.
      Response.Redirect("ViewReports.aspx", false);
    }
    #region Thiet lap ngon ngu khi load form
    /// <summary>
    /// Thiet lap ngon ngu
    /// </summary>
    protected override void InitializeCulture()
    {
      try
      {
        // Because of this default, the check that follows always passes.
        if (Session["gstrLanguage"] == null)
        {
          Session["gstrLanguage"] = "vi-VN";
        }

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
        throw ex;
      }
    }
    #endregion
  }
}
