/*
 * Strongly typed wrapper for rptUserLog.rpt. CachedrptUserLog.CreateReport creates it and copies
 * its Site onto it. ReportClass loads the layout named by ResourceName, and the properties expose
 * five sections and ten parameter fields by position. The accessors keep no state and read the
 * base report's definitions on every call, so correctness rests on the .rpt keeping the order
 * assumed here.
 */
using System.ComponentModel; 
using CrystalDecisions.Shared;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
	/// <summary>
    /// Summary description for rptUserLog.
	/// </summary>
    public class rptUserLog: CrystalDecisions.CrystalReports.Engine.ReportClass
	{
		public rptUserLog()
		{
		}

		/// <summary>
		/// Resource name that ReportClass uses to locate this layout. It is constant for every
		/// instance.
		/// </summary>
		public override string ResourceName
		{
			get
			{
                return "rptUserLog.rpt";
			}
            // The setter ignores its value, so the getter's string always wins.
            set
            {
                // do nothing
            }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section1
		{
			// Sections are resolved by index, 0 to 4. A layout with fewer sections makes the
			// higher accessors throw when read.
			get { return this.ReportDefinition.Sections[0]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section2
		{
			get { return this.ReportDefinition.Sections[1]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section3
		{
			get { return this.ReportDefinition.Sections[2]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section4
		{
			get { return this.ReportDefinition.Sections[3]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section5
		{
			get { return this.ReportDefinition.Sections[4]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_TieuDe
		{
			// Parameter_pr_TieuDe is the field at position 0, whatever its name in the .rpt. Every
			// parameter property below follows the same index-only lookup.
			get { return this.DataDefinition.ParameterFields[0]; }
		}

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_ThanhToanDienTuLienNganHang
        {
            // Position 1 is the next field in the layout's parameter list. Renaming it in the .rpt
            // does not affect this property, but moving it does.
            get { return this.DataDefinition.ParameterFields[1]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_STT
        {
            get { return this.DataDefinition.ParameterFields[2]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_HoVaTen
        {
            get { return this.DataDefinition.ParameterFields[3]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_TenDangNhap
        {
            get { return this.DataDefinition.ParameterFields[4]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_QuyenSuDung
        {
            get { return this.DataDefinition.ParameterFields[5]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_ThoiGian
        {
            // Parameter_pr_ThoiGian at index 6 and Parameter_pr_TuNgayDenNgay at index 9 are
            // distinct fields, each bound only by its slot.
            get { return this.DataDefinition.ParameterFields[6]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_MaySuDung
        {
            get { return this.DataDefinition.ParameterFields[7]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_ChucNangSuDung
        {
            get { return this.DataDefinition.ParameterFields[8]; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pr_TuNgayDenNgay
        {
            // This is the final index, 9, so the layout must declare at least ten parameter
            // fields, numbered 0 through 9 with no gaps.
            get { return this.DataDefinition.ParameterFields[9]; }
        }
		
	}
}
