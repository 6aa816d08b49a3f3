/*
 * Strongly typed Crystal Reports wrapper around the embedded report resource
 * rptBCDoiChieuSoLieu.rpt. Its properties expose the report's sections and parameter fields by
 * fixed position, so callers can set parameters by name rather than index. A second class
 * implements ICachedReport so a report cache can build new instances of the report on demand.
 * Every index used here must match the order of sections and parameters inside the .rpt file.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.ReportSource;
using CrystalDecisions.Shared;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
	public class rptBCDoiChieuSoLieu : ReportClass
	{
        public rptBCDoiChieuSoLieu()
        {
        }
        /// <summary>
        /// The name the base class uses to load the embedded report definition; values assigned to
        /// it are ignored.
        /// </summary>
        public override string ResourceName
        {
            get
            {
                return "rptBCDoiChieuSoLieu.rpt";
            }
            set
            {
            }
        }
        /// <summary>
        /// Section1 to Section5 map to Sections[0] to [4] in the report's layout order; an index
        /// past the report's section count throws when read.
        /// </summary>
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section1
        {
            get
            {
                return base.ReportDefinition.Sections[0];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section2
        {
            get
            {
                return base.ReportDefinition.Sections[1];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section3
        {
            get
            {
                return base.ReportDefinition.Sections[2];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section4
        {
            get
            {
                return base.ReportDefinition.Sections[3];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section5
        {
            get
            {
                return base.ReportDefinition.Sections[4];
            }
        }
        /// <summary>
        /// Parameter properties map to ParameterFields[0] to [12] by position only; if the .rpt's
        /// parameter order changes, each property silently returns a different parameter.
        /// </summary>
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_TieuDe
        {
            get
            {
                return base.DataDefinition.ParameterFields[0];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_NgayGiaoDich
        {
            get
            {
                return base.DataDefinition.ParameterFields[1];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_MaNganHang
        {
            get
            {
                return base.DataDefinition.ParameterFields[2];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_DichVu
        {
            get
            {
                return base.DataDefinition.ParameterFields[3];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_lblNganHang
        {
            get
            {
                return base.DataDefinition.ParameterFields[4];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_lblDichVu
        {
            get
            {
                return base.DataDefinition.ParameterFields[5];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_lblNHGui
        {
            get
            {
                return base.DataDefinition.ParameterFields[6];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_lblSoHieu
        {
            get
            {
                return base.DataDefinition.ParameterFields[7];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_lblChuThich
        {
            get
            {
                return base.DataDefinition.ParameterFields[8];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_lblNgayGiaoDich
        {
            get
            {
                return base.DataDefinition.ParameterFields[9];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_lblSoTT
        {
            get
            {
                return base.DataDefinition.ParameterFields[10];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_CI_CODE
        {
            get
            {
                return base.DataDefinition.ParameterFields[11];
            }
        }
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_CI_VERSION
        {
            get
            {
                return base.DataDefinition.ParameterFields[12];
            }
        }
    }
	
	/// <summary>
	/// Lets a report cache create and hold rptBCDoiChieuSoLieu instances; its settings are fixed,
	/// because every setter ignores its value.
	/// </summary>
	[ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
	public class CachedrptBCDoiChieuSoLieu : System.ComponentModel.Component, ICachedReport
	{
        public CachedrptBCDoiChieuSoLieu()
        {
        }
        /// <summary>
        /// Always reports the report as cacheable.
        /// </summary>
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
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
        /// Always false: the cache does not share database logon information.
        /// </summary>
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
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
        /// Uses the library's default timeout constant.
        /// </summary>
        [System.ComponentModel.Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual System.TimeSpan CacheTimeOut
        {
            get
            {
                return CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set
            {
            }
        }
        /// <summary>
        /// Each call builds a fresh report object and gives it this component's Site, so the
        /// created report sits in the same component container.
        /// </summary>
        public virtual ReportDocument CreateReport()
        {
            rptBCDoiChieuSoLieu objectToClone = new rptBCDoiChieuSoLieu();
            objectToClone.Site = base.Site;
            return objectToClone;
        }
        /// <summary>
        /// Always returns null, so no request-specific cache key is supplied.
        /// </summary>
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            string key = null;
            return key;
        }
	}
}
