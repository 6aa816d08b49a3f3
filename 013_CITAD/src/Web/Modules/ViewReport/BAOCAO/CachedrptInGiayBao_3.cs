/*
 * Factory that creates rptInGiayBao_3 report documents for a report-caching host through
 * ICachedReport. Caching is always reported as allowed, with the default timeout, no custom cache
 * key and no shared database logon. Every property setter ignores the value it is given.
 */
namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.ReportSource;
    using CrystalDecisions.Shared;
    using System;
    using System.ComponentModel;
    using System.Drawing;

    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptInGiayBao_3 : Component, ICachedReport
    {
        public CachedrptInGiayBao_3()
        {
        }

        public virtual ReportDocument CreateReport()
        {
            rptInGiayBao_3 _3 = new rptInGiayBao_3();
            ((Component)_3).Site = base.Site;
            return _3;
        }

        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // Returning null adds no request-specific part to the cache key.
            string customizedCacheKey = null;
            return customizedCacheKey;
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool IsCacheable
        {
            get
            {
                // Always true; the setter below discards assignments.
                return true;
            }
            set
            {
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool ShareDBLogonInfo
        {
            get
            {
                // Always false, so database logon info is not shared.
                return false;
            }
            set
            {
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual TimeSpan CacheTimeOut
        {
            get
            {
                // The timeout is fixed at the library default, and assignments are ignored.
                return CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set
            {
            }
        }
    }
}
