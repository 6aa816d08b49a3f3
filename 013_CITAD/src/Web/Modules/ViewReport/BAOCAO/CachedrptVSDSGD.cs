/*
 * Lets the Crystal Reports cache create rptVSDSGD instances on demand. It reports itself as always
 * cacheable, never shares database logon information and uses the library's default cache timeout;
 * every setter ignores its value. No customized cache key is supplied.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using System.Drawing.Printing;
using System.Drawing;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using CrystalDecisions.Web;
using System.ComponentModel;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptVSDSGD : Component, CrystalDecisions.ReportSource.ICachedReport 
    {
        public CachedrptVSDSGD()
        {
        }

        /// <summary>
        /// The getter is fixed at true and the setter discards assignments, so the value can't be
        /// changed.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual bool IsCacheable
        {
            get
            {
                return true;
            }
            set
            {}
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool ShareDBLogonInfo
        {
            get
            {
                return false ;
            }
            set
            {}
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual TimeSpan CacheTimeOut
        {
            get
            {
                return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set
            {}
        }

        /// <summary>
        /// Each call builds a new report instance and passes this component's Site to it.
        /// </summary>
        public virtual ReportDocument CreateReport()
        {
            rptVSDSGD rpt = new rptVSDSGD();
            rpt.Site = this.Site;
            return rpt;
        }

        /// <summary>
        /// Returning null supplies no customized key for this request.
        /// </summary>
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            string key = null;
            return key;
        }

    }
}
