using System; 
using System.ComponentModel; 
using System.Drawing; 
using CrystalDecisions.Shared;
using CrystalDecisions.ReportSource;
using CrystalDecisions.CrystalReports.Engine;
namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    /// <summary>
    /// This is a Cached Report Source class for the Crystal Reports report "rptThongKeKhongSuDungChuongTrinh.rpt".
    /// </summary>
    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptThongKeKhongSuDungChuongTrinh : Component, ICachedReport
    {
        /// <summary>
        /// This is the cached report source for rptThongKeKhongSuDungChuongTrinh; the viewer calls
        /// it to create report instances when it needs one.
        /// </summary>
        public CachedrptThongKeKhongSuDungChuongTrinh()
        {
        }
        /// <summary>
        /// Indicates if the report should be cached.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool IsCacheable
        {
            // Always cacheable; the setter discards assignments.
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
            // Subreports never share the main report's database logon; each needs its own logon.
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
            // Always the library's default timeout. The setter discards any custom value.
            get { return CachedReportConstants.DEFAULT_TIMEOUT; }
            set { }
        }
        /// <summary>
        /// Creates an instance of the Report Document and returns it.
        /// </summary>
        public virtual ReportDocument CreateReport()
        {
            // open the report.
            rptThongKeKhongSuDungChuongTrinh rpt = new rptThongKeKhongSuDungChuongTrinh();
            // Gives the new report the same container site as this source.
            rpt.Site = this.Site;
            return rpt;
        }
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // Returning null lets the default cache key be used.
            string key = null;
            // Null keeps the library's default cache key.
            return key;
        }
    }
}
