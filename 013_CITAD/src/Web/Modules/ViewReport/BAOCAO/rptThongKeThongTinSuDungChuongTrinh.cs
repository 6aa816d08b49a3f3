/*
 * Typed wrapper classes for the Crystal Reports layout stored in
 * "rptThongKeThongTinSuDungChuongTrinh.rpt". rptThongKeThongTinSuDungChuongTrinh exposes the
 * layout's five sections and twelve parameter fields as named properties, each read by fixed
 * position from the loaded definition. CachedrptThongKeThongTinSuDungChuongTrinh lets the report
 * engine create and cache new instances of that report on demand.
 */
namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    using CrystalDecisions.CrystalReports.Engine;
    using CrystalDecisions.Shared;
    using System;
    using System.ComponentModel;
    using System.Drawing;

    /// <summary>
    /// The ReportClass base loads the layout named by ResourceName. Every property here reads from
    /// that loaded layout and holds no state of its own.
    /// </summary>
    public class rptThongKeThongTinSuDungChuongTrinh : ReportClass
    {
        public rptThongKeThongTinSuDungChuongTrinh()
        {
        }

        /// <summary>
        /// Section1 to Section5 return Sections[0] to Sections[4] by position, following the
        /// section order saved in the .rpt file. Reading one beyond the layout's section count
        /// fails.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section1
        {
            get
            {
                return base.ReportDefinition.Sections[0];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public Section Section2
        {
            get
            {
                return base.ReportDefinition.Sections[1];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section3
        {
            get
            {
                return base.ReportDefinition.Sections[2];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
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
        /// Parameter properties return ParameterFields at fixed indexes 0 to 11, from
        /// Parameter_pTieuDe to Parameter_prPageNumber. Reordering, adding or removing parameters
        /// in the .rpt shifts every later index and makes these names point at other fields.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_pTieuDe
        {
            get
            {
                return base.DataDefinition.ParameterFields[0];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_pstt
        {
            get
            {
                return base.DataDefinition.ParameterFields[1];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_ptendangnhap
        {
            get
            {
                return base.DataDefinition.ParameterFields[2];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_pthaotac
        {
            get
            {
                return base.DataDefinition.ParameterFields[3];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_pthoidiem
        {
            get
            {
                return base.DataDefinition.ParameterFields[4];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_psohieugiaodich
        {
            get
            {
                return base.DataDefinition.ParameterFields[5];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_ploaigiaodich
        {
            get
            {
                return base.DataDefinition.ParameterFields[6];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_pnoidunggiaodich
        {
            get
            {
                return base.DataDefinition.ParameterFields[7];
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_pdaxoa
        {
            get
            {
                return base.DataDefinition.ParameterFields[8];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_pngay
        {
            get
            {
                return base.DataDefinition.ParameterFields[9];
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_vngay
        {
            get
            {
                return base.DataDefinition.ParameterFields[10];
            }
        }

        /// <summary>
        /// Last of the twelve parameter properties, at index 11. A layout with fewer parameters
        /// makes it fail when read.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public IParameterField Parameter_prPageNumber
        {
            get
            {
                return base.DataDefinition.ParameterFields[11];
            }
        }

        /// <summary>
        /// Always returns the .rpt file name, and the setter discards any assigned value, so this
        /// class always loads the same layout.
        /// </summary>
        public override string ResourceName
        {
            get
            {
                return "rptThongKeThongTinSuDungChuongTrinh.rpt";
            }
            set
            {
            }
        }
    }

    /// <summary>
    /// Factory implementing ICachedReport, through which the report engine builds and caches
    /// rptThongKeThongTinSuDungChuongTrinh instances.
    /// </summary>
    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptThongKeThongTinSuDungChuongTrinh : Component, CrystalDecisions.ReportSource.ICachedReport
    {
        public CachedrptThongKeThongTinSuDungChuongTrinh()
        {
        }

        /// <summary>
        /// Each call builds a fresh report object and gives it this component's Site, so the report
        /// sits in the same container as the component.
        /// </summary>
        public virtual ReportDocument CreateReport()
        {
            ReportDocument report = new rptThongKeThongTinSuDungChuongTrinh();
            report.Site = base.Site;
            return report;
        }

        /// <summary>
        /// Returns null whatever the request holds, so no request-specific cache key is supplied.
        /// </summary>
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            string key = null;

            return key;
        }

        /// <summary>
        /// Always reports the report as cacheable. The setter ignores assignments, so callers
        /// cannot turn caching off through it.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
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

        /// <summary>
        /// Always false, so database logon info is not shared. Assignments are ignored.
        /// </summary>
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

        /// <summary>
        /// Always returns the library's DEFAULT_TIMEOUT constant. Assignments are ignored, so the
        /// cache timeout cannot be changed here.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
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
