/*
 * Gives typed access to a Crystal Reports layout embedded as the resource
 * rptBangKeBaoCaoDoiChieu.rpt, plus a cacheable report source for it. rptBangKeBaoCaoDoiChieu maps
 * ten named section properties onto ReportDefinition.Sections positions 0 to 9, and forty-four
 * named parameter properties onto DataDefinition.ParameterFields positions 0 to 43. This lets
 * callers set parameters by name instead of by index. CachedrptBangKeBaoCaoDoiChieu implements
 * ICachedReport: the report engine calls CreateReport for a fresh rptBangKeBaoCaoDoiChieu and
 * reads cache settings from its fixed-value properties. Every mapping is positional, so the names
 * are only correct while the order inside the .rpt file matches them.
 */
using System;
using System.ComponentModel;

using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
	/// <summary>
	/// Summary description for rptBangKeBaoCaoDoiChieu.
	/// </summary>
	public class rptBangKeBaoCaoDoiChieu : CrystalDecisions.CrystalReports.Engine.ReportClass
	{
		/// <summary>
		/// Takes no arguments and does no work. Which layout the instance uses comes only from
		/// ResourceName.
		/// </summary>
		public rptBangKeBaoCaoDoiChieu()
		{
		}

		/// <summary>
		/// This is the name under which the layout is looked up among the assembly's embedded
		/// resources, so the string must match that resource's name exactly.
		/// </summary>
		public override string ResourceName
		{
			get
			{
				return "rptBangKeBaoCaoDoiChieu.rpt";
			}
			// The setter discards any value, so the name cannot change at run time and every
			// instance refers to this one layout.
			set
			{
				// do nothing
			}
		}

		/// <summary>
		/// Browsable(false) hides this property from the designer's property grid, and the Hidden
		/// serialization setting stops the designer from writing it into generated code. Every
		/// accessor in both classes carries the same pair of attributes.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section Section1
		{
			get
			{
				// Sections are taken by position, not by name. This returns whatever section comes
				// first in the layout, and each later section property takes the next index in
				// turn.
				return this.ReportDefinition.Sections[0];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section PageHeaderSection1
		{
			get
			{
				// This is index 1. PageHeaderSection1, PageHeaderSection3 and PageHeaderSection2
				// sit at indexes 1, 2 and 3, so the digits in these names do not follow their
				// order.
				return this.ReportDefinition.Sections[1];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section PageHeaderSection3
		{
			get
			{
				return this.ReportDefinition.Sections[2];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section PageHeaderSection2
		{
			get
			{
				return this.ReportDefinition.Sections[3];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section GroupHeaderSection1
		{
			get
			{
				// This is index 4. Section3 at index 5 lies between it and GroupFooterSection1 at
				// index 6.
				return this.ReportDefinition.Sections[4];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section Section3
		{
			get
			{
				return this.ReportDefinition.Sections[5];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section GroupFooterSection1
		{
			get
			{
				return this.ReportDefinition.Sections[6];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section Section4
		{
			get
			{
				return this.ReportDefinition.Sections[7];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section ReportFooterSection2
		{
			get
			{
				// Index 8 and Section5 at index 9 are the last two positions mapped. Reordering or
				// inserting sections in the layout changes which section each of these names
				// returns.
				return this.ReportDefinition.Sections[8];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.CrystalReports.Engine.Section Section5
		{
			get
			{
				return this.ReportDefinition.Sections[9];
			}
		}

		/// <summary>
		/// Parameters are positional too: this returns the first parameter field of the data
		/// definition whatever its name in the layout. So setting a value through Parameter_TieuDe
		/// fills whichever parameter holds index 0.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TieuDe
		{
			get
			{
				return this.DataDefinition.ParameterFields[0];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_NganHang
		{
			get
			{
				// This is index 1. The following accessors continue one index per property, with
				// no gaps, up to 43.
				return this.DataDefinition.ParameterFields[1];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_ThanhToanDienTuLienNganHang
		{
			get
			{
				return this.DataDefinition.ParameterFields[2];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_NgayGiaoDich
		{
			get
			{
				return this.DataDefinition.ParameterFields[3];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SoTT
		{
			get
			{
				// This is index 4, the fifth parameter field. Inserting a parameter anywhere
				// before it in the layout would make this property, and every later one, return a
				// different field than its name suggests.
				return this.DataDefinition.ParameterFields[4];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SoLenh
		{
			get
			{
				return this.DataDefinition.ParameterFields[5];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_DichVu
		{
			get
			{
				return this.DataDefinition.ParameterFields[6];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_DoanhSoPhatSinh
		{
			get
			{
				// This is index 7. Parameter_No and Parameter_Co follow at indexes 8 and 9.
				return this.DataDefinition.ParameterFields[7];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_No
		{
			get
			{
				return this.DataDefinition.ParameterFields[8];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_Co
		{
			get
			{
				return this.DataDefinition.ParameterFields[9];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TongSoGiaoDich
		{
			get
			{
				// This is index 10. Parameter_LuyKeDauThang and Parameter_LuyKeDauNam follow at 11
				// and 12.
				return this.DataDefinition.ParameterFields[10];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_LuyKeDauThang
		{
			get
			{
				return this.DataDefinition.ParameterFields[11];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_LuyKeDauNam
		{
			get
			{
				return this.DataDefinition.ParameterFields[12];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_LapBang
		{
			get
			{
				// This is index 13. Parameter_KiemSoat and Parameter_BieuMau follow at 14 and 15.
				return this.DataDefinition.ParameterFields[13];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_KiemSoat
		{
			get
			{
				return this.DataDefinition.ParameterFields[14];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_BieuMau
		{
			get
			{
				return this.DataDefinition.ParameterFields[15];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_GTNgayGiaoDich
		{
			get
			{
				// Index 16 starts a run of six accessors, indexes 16 to 21, whose names begin with
				// GT.
				return this.DataDefinition.ParameterFields[16];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_GTMaTenNHChuyen
		{
			get
			{
				return this.DataDefinition.ParameterFields[17];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_GTLKeDThangNo
		{
			get
			{
				return this.DataDefinition.ParameterFields[18];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_GTLKeDThangCo
		{
			get
			{
				return this.DataDefinition.ParameterFields[19];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_GTLKeDNamNo
		{
			get
			{
				return this.DataDefinition.ParameterFields[20];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_GTLKeDNamCo
		{
			get
			{
				return this.DataDefinition.ParameterFields[21];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_Phan1
		{
			get
			{
				// This is index 22. Parameter_Phan2 follows at 23 and Parameter_NoiDungDoiChieu at
				// 24.
				return this.DataDefinition.ParameterFields[22];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_Phan2
		{
			get
			{
				return this.DataDefinition.ParameterFields[23];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_NoiDungDoiChieu
		{
			get
			{
				return this.DataDefinition.ParameterFields[24];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_LenhChuyenNo
		{
			get
			{
				// Parameter_LenhChuyenNo and this accessor, Parameter_LenhChuyenCo, occupy indexes
				// 25 and 26. Parameter_SoMon follows at 27.
				return this.DataDefinition.ParameterFields[25];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_LenhChuyenCo
		{
			get
			{
				return this.DataDefinition.ParameterFields[26];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SoMon
		{
			get
			{
				return this.DataDefinition.ParameterFields[27];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TongTien
		{
			get
			{
				// This is index 28, and Parameter_ChenhLech follows at 29.
				return this.DataDefinition.ParameterFields[28];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_ChenhLech
		{
			get
			{
				return this.DataDefinition.ParameterFields[29];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SLieuBCChuyenTienCuaDV
		{
			get
			{
				// Indexes 30 and 31 form a pair. Indexes 32 to 39 follow as eight accessors whose
				// names start with SM_ or TongTien_ and end in _DonVi or _TrungTam.
				return this.DataDefinition.ParameterFields[30];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SLieuBCTrungTamXL
		{
			get
			{
				return this.DataDefinition.ParameterFields[31];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SM_ChNo_DonVi
		{
			get
			{
				return this.DataDefinition.ParameterFields[32];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SM_ChNo_TrungTam
		{
			get
			{
				return this.DataDefinition.ParameterFields[33];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TongTien_ChNo_DonVi
		{
			get
			{
				// This is index 34, inside the run of eight from 32 to 39. The debit-side names
				// (ChNo) take 32 to 35 and the credit-side names (ChCo) take 36 to 39.
				return this.DataDefinition.ParameterFields[34];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TongTien_ChNo_TrungTam
		{
			get
			{
				return this.DataDefinition.ParameterFields[35];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SM_ChCo_DonVi
		{
			get
			{
				return this.DataDefinition.ParameterFields[36];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_SM_ChCo_TrungTam
		{
			get
			{
				return this.DataDefinition.ParameterFields[37];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TongTien_ChCo_DonVi
		{
			get
			{
				return this.DataDefinition.ParameterFields[38];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TongTien_ChCo_TrungTam
		{
			get
			{
				return this.DataDefinition.ParameterFields[39];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_CI_CODE
		{
			get
			{
				// This is index 40. Parameter_CI_VERSION follows at 41, then Parameter_TONG_NO and
				// Parameter_TONG_CO at 42 and 43.
				return this.DataDefinition.ParameterFields[40];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_CI_VERSION
		{
			get
			{
				return this.DataDefinition.ParameterFields[41];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TONG_NO
		{
			get
			{
				return this.DataDefinition.ParameterFields[42];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public CrystalDecisions.Shared.IParameterField Parameter_TONG_CO
		{
			get
			{
				// Index 43 is the last position mapped. Any parameter the layout holds past it has
				// no named accessor and can only be reached through DataDefinition.ParameterFields
				// directly.
				return this.DataDefinition.ParameterFields[43];
			}
		}
	}


	/// <summary>
	/// Lets designer toolboxes show this component with the report.bmp image resource found next to
	/// the ExportOptions type.
	/// </summary>
	[global::System.Drawing.ToolboxBitmapAttribute(typeof(ExportOptions), "report.bmp")]
	public class CachedrptBangKeBaoCaoDoiChieu : global::System.ComponentModel.Component, CrystalDecisions.ReportSource.ICachedReport
	{
		/// <summary>
		/// Holds no state. Every setting below returns a constant.
		/// </summary>
		public CachedrptBangKeBaoCaoDoiChieu()
		{
		}

		#region ICachedReport Members

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public virtual bool IsCacheable
		{
			// Always true, so the report engine may keep generated reports in its cache. The empty
			// setter ignores any assigned value.
			get { return true; }
			set { }
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public virtual bool ShareDBLogonInfo
		{
			// Always false, so database logon details are not shared between cached report
			// instances. Assignments are ignored.
			get { return false; }
			set { }
		}

		[Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public virtual TimeSpan CacheTimeOut
		{
			// Uses the library's default cache lifetime. Like the other two settings, it cannot be
			// changed through its setter.
			get { return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT; }
			set { }
		}

		public virtual ReportDocument CreateReport()
		{
			// A new report object is built on every call, so separate callers of this method never
			// receive the same instance.
			rptBangKeBaoCaoDoiChieu rpt = new rptBangKeBaoCaoDoiChieu();
			// Copying Site hands the new report the same container context this component is sited
			// in.
			rpt.Site = this.Site;
			return rpt;
		}

		public virtual string GetCustomizedCacheKey(CrystalDecisions.Shared.RequestContext request)
		{
			// No custom key is built: the result is null for every request, so nothing from the
			// RequestContext affects the key here.
			string key = null;

			return key;
		}

		#endregion
	}
}
