/*
 * Code-behind for a page that shows a Crystal report whose name, data and parameters were put in
 * Session by the page that sent the user here. On the first GET it builds the report through
 * clsBaoCao and caches it in Session["ToReportViewer"]. Every request then binds the viewer to
 * that cached report, so viewer postbacks reuse it. Closing clears those Session keys and
 * redirects back, but only to a same-host http or https URL. With mode=init, it shows
 * InitReport.rpt instead and skips the Session path.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using CITAD.Data;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Web;
using CITAD.Common;
using System.Data;
using System.Globalization;
using System.Threading;
namespace CITAD.Web.Modules.ViewReport
{
    public partial class XemBaoCao : System.Web.UI.Page
    {
        /// <summary>
        /// Builds each report from the Session inputs; a new instance is created for every request.
        /// </summary>
        private BAOCAO_20.clsBaoCao objReport = new BAOCAO_20.clsBaoCao();
        /// <summary>
        /// Loaded only in init mode, then closed and disposed in OnUnload.
        /// </summary>
        private ReportDocument rpt = new ReportDocument();
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!Page.IsPostBack)
            {
                // Application state is shared by all users, so this flag is set for every session,
                // not just the current one.
                Application["FORM_LOADED_REPORT"] = "1";
                if (Request.QueryString["mode"] != null && Request.QueryString["mode"].ToString() == "init")
                {
                    // The early return below skips binding from Session and also skips setting
                    // ActiveX print mode.
                    rpt.FileName = Server.MapPath("BAOCAO/InitReport.rpt");
                    crvBaoCao.ReportSource = rpt;
                    return;
                }
                else
                {
                    try
                    {
                        // If the master page has no linkLang, FindControl returns null, and the
                        // NullReferenceException from setting Visible is swallowed below.
                        LinkButton ddlNN = (LinkButton)Master.FindControl("linkLang");
                        ddlNN.Visible = false;
                    }
                    catch (Exception exxx)
                    {
                    }
                    if (Session["BACKURL"] != null)
                    {
                        // The back URL is moved into a hidden field so it survives postbacks, and
                        // it is removed from Session so it is used only once.
                        hidBack_URL.Value = Session["BACKURL"].ToString();
                        Session.Remove("BACKURL");
                    }


                    // With no sub-report name, a single report is built. Data selects the builder:
                    // null goes to the DataSet builder with no data, an ArrayList goes to the
                    // object builder, and anything else is cast to DataSet.
                    if (Session["TenBaoCaoPhu"] == null)
                    {
                        if (Session["Data"] == null)
                        {
                            Session["ToReportViewer"] = objReport.fcnReportFromDataSet(Session["TenBaoCao"].ToString(), null, Session["TenPara"], Session["GiaTriPara"]);
                        }
                        else if (Session["Data"].GetType() == typeof(ArrayList))
                        {
                            Session["ToReportViewer"] = objReport.fcnReportFromObject(Session["TenBaoCao"].ToString(), (ArrayList)Session["Data"], Session["TenPara"], Session["GiaTriPara"]);
                        }
                        else
                        {
                            // A Data value that is neither null, an ArrayList nor a DataSet throws
                            // InvalidCastException here. A missing TenBaoCao throws earlier, at
                            // ToString.
                            Session["ToReportViewer"] = objReport.fcnReportFromDataSet(Session["TenBaoCao"].ToString(), (DataSet)Session["Data"], Session["TenPara"], Session["GiaTriPara"]);
                        }
                    }
                    else
                    {
                        if (Session["Data"] == null)
                        {
                            // In the main/sub path, TenPara must match the data's shape: a DataSet
                            // alongside DataSet or null data, and an ArrayList alongside ArrayList
                            // data. A non-null value of another type fails the cast.
                            Session["ToReportViewer"] = objReport.fcnReport_MainSub_FromDataSet(Session["TenBaoCao"].ToString(), Session["TenBaoCaoPhu"].ToString(), null, (DataSet)Session["TenPara"], Session["GiaTriPara"], null, null, null);
                        }
                        else if (Session["Data"].GetType() == typeof(ArrayList))
                        {
                            Session["ToReportViewer"] = objReport.fcnReport_MainSub_FromObject(Session["TenBaoCao"].ToString(), Session["TenBaoCaoPhu"].ToString(), (ArrayList)Session["Data"], (ArrayList)Session["TenPara"], Session["GiaTriPara"], null, null, null);
                        }
                        else
                        {
                            Session["ToReportViewer"] = objReport.fcnReport_MainSub_FromDataSet(Session["TenBaoCao"].ToString(), Session["TenBaoCaoPhu"].ToString(), (DataSet)Session["Data"], (DataSet)Session["TenPara"], Session["GiaTriPara"], null, null, null);
                        }
                    }
                }
            }
            // This runs on postbacks too, rebinding the viewer from the Session copy built on the
            // first load, so paging or exporting does not rebuild the report.
            crvBaoCao.ReportSource = Session["ToReportViewer"];
            crvBaoCao.PrintMode = PrintMode.ActiveX;
        }
        protected void btnClose_Click(object sender, EventArgs e)
        {
            Session.Remove("TenBaoCaoPhu");
            Session.Remove("Data");
            Session.Remove("ToReportViewer");
            Session.Remove("TenBaoCao");
            Session.Remove("TenPara");
            Session.Remove("GiaTriPara");
            // The hidden field carries the URL captured on the first load. If it is empty or fails
            // IsLocalUrl, the user goes to Default.aspx.
            string backUrl = hidBack_URL.Value.Trim();
            // Passing false to Redirect lets the page finish its lifecycle, so OnUnload still
            // runs.
            if (backUrl.Length > 0 && IsLocalUrl(backUrl))
                Response.Redirect(backUrl, false);
            else
            {
                Response.Redirect("~/Default.aspx", false);
            }

        }

        

        private bool IsLocalUrl(string url)
        {
            Uri target;
            if (!Uri.TryCreate(Request.Url, ResolveUrl(url), out target))
                return false;
            return (target.Scheme == Uri.UriSchemeHttp || target.Scheme == Uri.UriSchemeHttps)
                && string.Equals(target.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase);
        }

        protected override void OnUnload(EventArgs e)
        {
            // This disposes only the page-level document. Reports built through clsBaoCao stay in
            // Session until btnClose clears the key.
            rpt.Close();
            rpt.Dispose();
            base.OnUnload(e);
        }

        #region GetBaseURL
        public string GetBaseURL()
        {
            // Returns whatever clsCommon.GetBaseURL computes from the current request.
            return clsCommon.GetBaseURL(this.Request);
        }
        #endregion
        #region Page base events
        protected override void InitializeCulture()
        {
            try
            {
                if (Session["gstrLanguage"] != null)
                {
                    string lang = (string)Session["gstrLanguage"];
                    // InitializeCulture runs before controls are created, so this culture governs
                    // formatting for the whole request. A session value that is not a valid
                    // culture name makes CultureInfo throw, and the catch rethrows it.
                    CultureInfo ci = new CultureInfo(lang);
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
