/*
 * Gives typed access to a Crystal Reports report loaded from the embedded file
 * rptBangKQGiaoDich.rpt, and supplies a component that hands it to the Crystal web caching layer.
 * rptBangKQGiaoDich exposes the report's sections and parameter fields through properties that
 * each read a fixed position in ReportDefinition or DataDefinition. CachedrptBangKQGiaoDich
 * implements ICachedReport: the cache calls CreateReport for new instances and reads its fixed
 * caching settings. Code that fills the report therefore uses rptBangKQGiaoDich directly or goes
 * through the cached component.
 */
using System;
using System.Runtime.Serialization;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.ReportSource;
using CrystalDecisions.Shared;
using System.ComponentModel;
using CrystalDecisions.Web;
using Section = CrystalDecisions.CrystalReports.Engine.Section;
using System.Drawing;
using System.Drawing.Design;
namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    /// <summary>
    /// Every property below is a positional lookup, so each name is correct only while the .rpt
    /// keeps the same order: 7 sections (indices 0 to 6) and 32 parameter fields (0 to 31).
    /// </summary>
    public class rptBangKQGiaoDich : CrystalDecisions.CrystalReports.Engine.ReportClass
	{
		/// <summary>
		/// Nothing is loaded here; the base ReportClass takes the report definition from
		/// ResourceName.
		/// </summary>
		public rptBangKQGiaoDich()
		{
		}
	    /// <summary>
	    /// The name of the embedded report file that the base class loads; assignments are ignored,
	    /// so the file cannot be swapped at run time.
	    /// </summary>
	    public override string ResourceName
		{
			get { return "rptBangKQGiaoDich.rpt"; }
			set { /* do nothing - this report is statically bound to the ReportSource property */ }
		}
		

		
			/// <summary>
			/// The attributes hide each accessor from the designer's property grid and from
			/// designer serialization, so the designer never persists section objects.
			/// </summary>
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		    [Browsable(false)]
			public Section Section1
			{
				get { return this.ReportDefinition.Sections[0]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public Section Section2
			{
				get { return this.ReportDefinition.Sections[1]; }
			}
		
			/// <summary>
			/// The names do not follow the index order: PageHeaderSection2 is section 2 and
			/// PageHeaderSection1 is section 3.
			/// </summary>
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public Section PageHeaderSection2
			{
				get { return this.ReportDefinition.Sections[2]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public Section PageHeaderSection1
			{
				get { return this.ReportDefinition.Sections[3]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public Section Section3
			{
				// Sections 4 to 6 follow the two page headers in the report's own order.
				get { return this.ReportDefinition.Sections[4]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public Section Section4
			{
				get { return this.ReportDefinition.Sections[5]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public Section Section5
			{
				get { return this.ReportDefinition.Sections[6]; }
			}
		
			/// <summary>
			/// Parameter accessors start here; the index of each is fixed by the order in which the
			/// parameters are defined in the .rpt.
			/// </summary>
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_TieuDe
			{
				// Parameter 0, TieuDe.
				get { return this.DataDefinition.ParameterFields[0]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_LoaiGiaoDich
			{
				get { return this.DataDefinition.ParameterFields[1]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_NganHang
			{
				get { return this.DataDefinition.ParameterFields[2]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_ThanhToanDienTuLienNganHang
			{
				get { return this.DataDefinition.ParameterFields[3]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_lblNgayGiaoDich
			{
				// Parameters 4 to 6 are the lbl-named fields; the non-lbl fields for the same
				// topics are at other positions (for example, NgayGiaoDich at 22).
				get { return this.DataDefinition.ParameterFields[4]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_lblDichVu
			{
				get { return this.DataDefinition.ParameterFields[5]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_lblNganHang
			{
				get { return this.DataDefinition.ParameterFields[6]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_SoTT
			{
				get { return this.DataDefinition.ParameterFields[7]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_MaNganHang
			{
				get { return this.DataDefinition.ParameterFields[8]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_TenNH
			{
				get { return this.DataDefinition.ParameterFields[9]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_DoanhSo
			{
				// Parameters 10 to 13 (DoanhSo, ChenhLech, No, Co) sit next to each other in
				// definition order.
				get { return this.DataDefinition.ParameterFields[10]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_ChenhLech
			{
				get { return this.DataDefinition.ParameterFields[11]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_No
			{
				get { return this.DataDefinition.ParameterFields[12]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_Co
			{
				get { return this.DataDefinition.ParameterFields[13]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_SM
			{
				get { return this.DataDefinition.ParameterFields[14]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_TongCong
			{
				// Parameter 15; the related TongSoMon and TongDoanhSo fields are separate entries
				// at 24 to 27.
				get { return this.DataDefinition.ParameterFields[15]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_lblChenhLechPhaiTra
			{
				get { return this.DataDefinition.ParameterFields[16]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_lblSoTienBangChu
			{
				get { return this.DataDefinition.ParameterFields[17]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_SoTienBangChu
			{
				// Parameters 17 and 18 are the lbl and plain SoTienBangChu fields; 16 and 19 are
				// the matching ChenhLechPhaiTra pair.
				get { return this.DataDefinition.ParameterFields[18]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_ChenhLechPhaiTra
			{
				get { return this.DataDefinition.ParameterFields[19]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_LapBang
			{
				get { return this.DataDefinition.ParameterFields[20]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_KiemSoat
			{
				get { return this.DataDefinition.ParameterFields[21]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_NgayGiaoDich
			{
				get { return this.DataDefinition.ParameterFields[22]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_BieuMau
			{
				get { return this.DataDefinition.ParameterFields[23]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_TongSoMonNo
			{
				// Parameters 24 to 29 run in the order count then sum, No before Co, then the two
				// ChenhLech totals.
				get { return this.DataDefinition.ParameterFields[24]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_TongDoanhSoNo
			{
				get { return this.DataDefinition.ParameterFields[25]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_TongSoMonCo
			{
				get { return this.DataDefinition.ParameterFields[26]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_TongDoanhSoCo
			{
				get { return this.DataDefinition.ParameterFields[27]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_TongChenhLechNo
			{
				get { return this.DataDefinition.ParameterFields[28]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_TongChenhLechCo
			{
				get { return this.DataDefinition.ParameterFields[29]; }
			}
		
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[Browsable(false)]
			public IParameterField Parameter_CI_CODE
			{
				get { return this.DataDefinition.ParameterFields[30]; }
			}
		
			[Browsable(false)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public IParameterField Parameter_CI_VERSION
			{
				// Index 31 is the last parameter; a report with fewer fields makes this getter
				// fail on out-of-range access.
				get { return this.DataDefinition.ParameterFields[31]; }
			}
	}

	
    /// <summary>
    /// The toolbox icon is the report.bmp resource taken from the assembly that holds
    /// ExportOptions.
    /// </summary>
    [ToolboxBitmap(typeof(CrystalDecisions.Shared.ExportOptions), "report.bmp")]
    public class CachedrptBangKQGiaoDich : Component, ICachedReport
    {
        /// <summary>
        /// Holds no state; each report comes from CreateReport.
        /// </summary>
        public CachedrptBangKQGiaoDich()
        {
        }

		    /// <summary>
		    /// Always reports the report as cacheable; the setter ignores any value.
		    /// </summary>
		    [Browsable(false)]
		    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
            public virtual bool IsCacheable
		{ 
			get { return true; } 
			set { /* do nothing - this report is always cached */	}
		}

		/// <summary>
		/// Always false, so the report keeps its own database logon settings; the setter ignores
		/// any value.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool ShareDBLogonInfo
		{ 
			get { return false; } 
			set { /* do nothing - this report always uses the database information defined at design-time */ }
		}

		/// <summary>
		/// Always returns the library's default timeout constant; the setter ignores any value.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual TimeSpan CacheTimeOut
		{ 
			get { return CachedReportConstants.DEFAULT_TIMEOUT; } 
			set { /* do nothing - the default cache timeout is always used */ }
		}

		/// <summary>
		/// Builds a new report instance on each call and passes on this component's Site, so an
		/// instance created inside a designer container stays sited there.
		/// </summary>
		public virtual ReportDocument CreateReport()
		{
			rptBangKQGiaoDich rpt = new rptBangKQGiaoDich();
            rpt.Site = this.Site;
			return rpt;
		}

		/// <summary>
		/// Returns null, so this class provides no customised cache key for any request.
		/// </summary>
		public virtual string GetCustomizedCacheKey(RequestContext request)
		{
            string key = null;
            return key;
		}
	}
}
