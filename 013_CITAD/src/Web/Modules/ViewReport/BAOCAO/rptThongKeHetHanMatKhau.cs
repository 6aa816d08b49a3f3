/*
 * Typed wrapper classes for the Crystal Reports layout stored in "rptThongKeHetHanMatKhau.rpt".
 * rptThongKeHetHanMatKhau exposes the layout's five sections and ten parameter fields as named
 * properties, each read by fixed position from the loaded definition.
 * CachedrptThongKeHetHanMatKhau lets the report engine create and cache new instances of that
 * report on demand.
 */
namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.Shared;
    using System;
    using System.ComponentModel;
    using System.Drawing;

    /// <summary>
    /// The ReportClass base loads the layout named by ResourceName. The properties below only read
    /// ReportDefinition and DataDefinition from that loaded layout.
    /// </summary>
    public class rptThongKeHetHanMatKhau : ReportClass
    {
        public rptThongKeHetHanMatKhau()
        {
        }

        /// <summary>
        /// Section1 to Section5 map to Sections[0] to Sections[4] by position, so they follow the
        /// section order saved in the .rpt file. A layout with fewer sections makes the higher
        /// properties fail when read.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section1
        {
            get
            {
                return base.ReportDefinition.Sections[0];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section2
        {
            get
            {
                return base.ReportDefinition.Sections[1];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section3
        {
            get
            {
                return base.ReportDefinition.Sections[2];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section4
        {
            get
            {
                return base.ReportDefinition.Sections[3];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section5
        {
            get
            {
                return base.ReportDefinition.Sections[4];
            }
        }

        /// <summary>
        /// Each parameter property returns ParameterFields at a fixed index, from 0 for
        /// Parameter_photen to 9 for Parameter_vdenngay. The names stay correct only while the .rpt
        /// keeps its parameters in this order.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_photen
        {
            get
            {
                return base.DataDefinition.ParameterFields[0];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_pTieuDe
        {
            get
            {
                return base.DataDefinition.ParameterFields[1];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_pstt
        {
            get
            {
                return base.DataDefinition.ParameterFields[2];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_ptendangnhap
        {
            get
            {
                return base.DataDefinition.ParameterFields[3];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_pquyensudung
        {
            get
            {
                return base.DataDefinition.ParameterFields[4];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_pngayhethan
        {
            get
            {
                return base.DataDefinition.ParameterFields[5];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_ptungay
        {
            get
            {
                return base.DataDefinition.ParameterFields[6];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_vtungay
        {
            get
            {
                return base.DataDefinition.ParameterFields[7];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_pdenngay
        {
            get
            {
                return base.DataDefinition.ParameterFields[8];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_vdenngay
        {
            get
            {
                return base.DataDefinition.ParameterFields[9];
            }
        }

        /// <summary>
        /// Always returns the .rpt file name, and the setter discards any assigned value, so the
        /// loaded layout cannot be changed through this property.
        /// </summary>
        public override string ResourceName
        {
            get
            {
                return "rptThongKeHetHanMatKhau.rpt";
            }
            set
            {
            }
        }
    }

    /// <summary>
    /// Factory implementing ICachedReport, through which the report engine builds and caches
    /// rptThongKeHetHanMatKhau instances.
    /// </summary>
    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptThongKeHetHanMatKhau : Component, CrystalDecisions.ReportSource.ICachedReport
    {
        public CachedrptThongKeHetHanMatKhau()
        {
        }

        /// <summary>
        /// Each call builds a new report object and gives it this component's Site, so the report
        /// sits in the same container as the component.
        /// </summary>
        public virtual ReportDocument CreateReport()
        {
            ReportDocument report = new rptThongKeHetHanMatKhau();
            report.Site = base.Site;
            return report;
        }

        /// <summary>
        /// Returns null for every request, so no request-specific cache key is supplied.
        /// </summary>
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            string key = null;

            return key;
        }

        /// <summary>
        /// IsCacheable, ShareDBLogonInfo and CacheTimeOut return fixed values, and their setters
        /// ignore assignments. Caching is on, database logon info is not shared, and the timeout is
        /// the library's default constant.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool IsCacheable
        {
            get
            {
                return true;
            }
            set
            {
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual bool ShareDBLogonInfo
        {
            get
            {
                return false;
            }
            set
            {
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public virtual System.TimeSpan CacheTimeOut
        {
            get
            {
                return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set
            {
            }
        }
    }
}
