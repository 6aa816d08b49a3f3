using System; 
using System.ComponentModel; 
using System.Drawing; 
using CrystalDecisions.Shared;
using CrystalDecisions.ReportSource;
using CrystalDecisions.CrystalReports.Engine;
namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    /// <summary>
    /// This is a Cached Report Source class for the Crystal Reports report "rptInGiayBao_2.rpt".
    /// </summary>
    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptInGiayBao_2 : Component, ICachedReport
    {
        /// <summary>
        /// This is the cached report source for rptInGiayBao_2; the viewer calls it to get a report
        /// instance on demand.
        /// </summary>
        public CachedrptInGiayBao_2()
        {
        }
        /// <summary>
        /// Indicates if the report should be cached.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool IsCacheable
        {
            // Always cacheable. The setter ignores writes, so the designer or callers cannot turn
            // caching off.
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
            // Subreports never share the main report's database logon; each must get its own logon
            // information. Writes are ignored.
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
            // Always the library's default timeout. The empty setter means a custom timeout cannot
            // be set through this property.
            get { return CachedReportConstants.DEFAULT_TIMEOUT; }
            set { }
        }
        /// <summary>
        /// Creates an instance of the Report Document and returns it.
        /// </summary>
        public virtual ReportDocument CreateReport()
        {
            // open the report.
            rptInGiayBao_2 rpt = new rptInGiayBao_2();
            // Passes on the component site so the new report sits in the same container as this
            // cache source.
            rpt.Site = this.Site;
            return rpt;
        }
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // Returning null lets the default cache key be used.
            string key = null;
            // Null keeps the library's default cache key, so requests that share that key share
            // the cached report.
            return key;
        }
    }
}
