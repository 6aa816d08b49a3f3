using System; 
using System.ComponentModel; 
using System.Drawing; 
using CrystalDecisions.Shared;
using CrystalDecisions.ReportSource;
using CrystalDecisions.CrystalReports.Engine;
namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    /// <summary>
    /// This is a Cached Report Source class for the Crystal Reports report "rptUserLog.rpt".
    /// </summary>
    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptUserLog : Component, ICachedReport
    {
        /// <summary>
        /// This is the cached report source for rptUserLog; the viewer calls it to create report
        /// instances.
        /// </summary>
        public CachedrptUserLog()
        {
        }
        /// <summary>
        /// Indicates if the report should be cached.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool IsCacheable
        {
            // Always cacheable; writes are ignored.
            get { return true; } 
            set {}
        }
        /// <summary>
        /// Gets or sets a value that indicates whether subreports 
        /// should share the logon information used by the main report.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool ShareDBLogonInfo
        {
            // Subreports never inherit the main report's database logon; each needs its own.
            // Writes are ignored.
            get { return false; }
            set { }
        }
        /// <summary>
        /// The amount of time from the first retrieval that the cached report 
        /// may be used before it is deleted.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual TimeSpan CacheTimeOut
        {
            // Fixed at the library default timeout. The setter does nothing.
            get { return CachedReportConstants.DEFAULT_TIMEOUT; }
            set { }
        }
        /// <summary>
        /// Creates an instance of the Report Document and returns it.
        /// </summary>
        public virtual ReportDocument CreateReport()
        {
            // open the report.
            rptUserLog rpt = new rptUserLog();
            // Gives the new report this component's site, so it belongs to the same container.
            rpt.Site = this.Site;
            return rpt;
        }
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // Returning null lets the default cache key be used.
            string key = null;
            // Null keeps the default cache key used by the report library.
            return key;
        }
    }
}
