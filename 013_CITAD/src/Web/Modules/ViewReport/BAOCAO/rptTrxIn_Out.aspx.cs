/*
 * Typed Crystal Reports wrapper for the embedded resource rptTrxIn_Out.rpt, plus a cache-aware
 * factory for it. rptTrxIn_Out exposes five sections and eight parameter fields as properties that
 * index into ReportDefinition.Sections and DataDefinition.ParameterFields by position, so their
 * order must match the .rpt layout. CachedrptTrxIn_Out implements ICachedReport: it reports itself
 * as cacheable with the default timeout and no shared logon info, ignores every setter, and builds
 * a fresh report on each CreateReport call.
 */
using System;
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.ReportSource;
using CrystalDecisions.Shared;
using System.Data.SqlClient;
using CITAD.Common;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    /// <summary>
    /// ReportClass loads the report definition through the name returned by ResourceName.
    /// </summary>
    public class rptTrxIn_Out : CrystalDecisions.CrystalReports.Engine.ReportClass
    {
        public rptTrxIn_Out()
        {
        }
        
        /// <summary>
        /// The setter is ignored, so the resource name cannot be changed at runtime.
        /// </summary>
        public override string ResourceName
        {
            get
            {
                return "rptTrxIn_Out.rpt";
            }
            set
            {
                // do nothing
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section1
        {
            get
            {
                // Sections are fetched by index; if the .rpt gains or loses sections, Section1 to
                // Section5 shift with it, and an index past the end throws.
                return ((CrystalDecisions.CrystalReports.Engine.Section)(this.ReportDefinition.Sections[0]));
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section2
        {
            get
            {
                return ((CrystalDecisions.CrystalReports.Engine.Section)(this.ReportDefinition.Sections[1]));
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section3
        {
            get
            {
                return ((CrystalDecisions.CrystalReports.Engine.Section)(this.ReportDefinition.Sections[2]));
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section4
        {
            get
            {
                return ((CrystalDecisions.CrystalReports.Engine.Section)(this.ReportDefinition.Sections[3]));
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section5
        {
            get
            {
                return ((CrystalDecisions.CrystalReports.Engine.Section)(this.ReportDefinition.Sections[4]));
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_strNgayGiaoDich
        {
            get
            {
                // Parameters are positional: Parameter_strNgayGiaoDich through Parameter_strPara4
                // map to ParameterFields 0 to 7, so reordering parameters in the .rpt changes
                // which field each property returns.
                return this.DataDefinition.ParameterFields[0];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_strLoaiDichVu
        {
            get
            {
                return this.DataDefinition.ParameterFields[1];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_strNganHang
        {
            get
            {
                return this.DataDefinition.ParameterFields[2];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_strHeader
        {
            get
            {
                return this.DataDefinition.ParameterFields[3];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_strPara1
        {
            get
            {
                // strPara1 to strPara4 occupy indexes 4 to 7, after the four named parameters.
                return this.DataDefinition.ParameterFields[4];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_strPara2
        {
            get
            {
                return this.DataDefinition.ParameterFields[5];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_strPara3
        {
            get
            {
                return this.DataDefinition.ParameterFields[6];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_strPara4
        {
            get
            {
                return this.DataDefinition.ParameterFields[7];
            }
        }
    }



    /// <summary>
    /// Factory the Crystal caching layer calls to obtain report instances.
    /// </summary>
    [System.Drawing.ToolboxBitmap(typeof(CrystalDecisions.Shared.ExportOptions), "report.bmp")]
    public class CachedrptTrxIn_Out : Component, CrystalDecisions.ReportSource.ICachedReport
    {
        
        public CachedrptTrxIn_Out()
        {
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool IsCacheable
        {
            get
            {
                // Always cacheable; assignments are discarded.
                return true;
                
            }
            set
            {
                // do nothing
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool ShareDBLogonInfo
        {
            get
            {
                // Database logon info is not shared between cached instances, and the setter
                // cannot change that.
                return false;
                
            }
            set
            {
                // do nothing
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual TimeSpan CacheTimeOut
        {
            get
            {
                // Uses the library's default cache timeout; the setter has no effect.
                return CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set
            {
                // do nothing
            }
        }
        
        /// <summary>
        /// Each call builds a new report and gives it this component's Site, so a factory hosted in
        /// a designer passes its container on to the report.
        /// </summary>
        public virtual ReportDocument CreateReport()
        {
            rptTrxIn_Out rpt = new rptTrxIn_Out();
            rpt.Site = base.Site;
            return rpt;
        }
        
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // Stays null for every request type, so no custom cache key is supplied.
            string key = null;
            // The key is controlled by request context
            // Request Types: 
            //        OpenReportRequestContext
            //        RenderReportRequestContext
            //        ExportReportRequestContext
            //        DrillDownRequestContext
            //        SearchRequestContext
            //        RefreshParameterRequestContext
            return key;
        }
    }
}
