/*
 * Exposes the report class test to Crystal Reports' cached-report mechanism. CreateReport builds a
 * new test each time and gives it this component's Site. The caching properties return fixed
 * values and ignore assignments.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using CrystalDecisions.Shared;
using CrystalDecisions.ReportSource;
using CrystalDecisions.CrystalReports.Engine;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{

    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class Cachedtest : Component, ICachedReport
    {

        public Cachedtest()
        {
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool IsCacheable
        {
            get
            {
                return true;
            }
            // The setter discards its value, so IsCacheable always reads true.
            set
            {
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool ShareDBLogonInfo
        {
            get
            {
                return false;
            }
            // Assignments are ignored; ShareDBLogonInfo always reads false.
            set
            {
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual TimeSpan CacheTimeOut
        {
            get
            {
                // The library's default timeout is returned whatever value was assigned.
                return CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set
            {
            }
        }

        public virtual ReportDocument CreateReport()
        {
            test rpt = new test();
            // Copying Site places the new report in the same container as this component.
            rpt.Site = this.Site;
            return rpt;
        }

        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // No custom key is supplied; null is always returned.
            string key = null;
            return key;
        }
    }
}
