// Stands in for CrystalDecisions.Web.CrystalReportViewer of the outside report renderer (not served by
// any registry): the report viewer control of 013's XemBaoCao and ViewReports pages. It shows its
// ReportSource (a report document, or a cached report source that makes one) as the renderer's HTML
// rendering. It draws no toolbar, so it never raises ViewZoom; PrintMode is kept only.
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.ReportSource;

namespace CrystalDecisions.Web
{
    public enum PrintMode
    {
        ActiveX
    }

    public class ZoomEventArgs : EventArgs
    {
    }

    public delegate void ZoomEventHandler(object source, ZoomEventArgs e);

    public class CrystalReportViewer : WebControl
    {
        public CrystalReportViewer() : base(HtmlTextWriterTag.Div)
        {
        }

        public object ReportSource { get; set; }

        public PrintMode PrintMode { get; set; }

        public event ZoomEventHandler ViewZoom;

        protected override void RenderContents(HtmlTextWriter writer)
        {
            ReportDocument report = ReportSource as ReportDocument;
            if (report == null && ReportSource is ICachedReport) report = ((ICachedReport)ReportSource).CreateReport();
            if (report != null) report.WriteHtml(writer);
        }
    }
}
