/*
 * Strongly typed wrapper for the Crystal Reports layout rptInGiayBao_1.rpt. ReportClass finds the
 * layout through the name returned by ResourceName, and the properties below expose its five
 * sections and twenty-five parameter fields by fixed position rather than by name. Each accessor
 * reads the live ReportDefinition or DataDefinition on every call, and the class keeps no state of
 * its own. The class therefore works only while the order of sections and parameters in the .rpt
 * matches the indexes written here.
 */
using System.ComponentModel; 
using CrystalDecisions.Shared;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
	/// <summary>
    /// Summary description for rptInGiayBao_1.
	/// </summary>
    public class rptInGiayBao_1 : CrystalDecisions.CrystalReports.Engine.ReportClass
	{
		/// <summary>
		/// All setup is left to ReportClass, which locates the layout through the ResourceName
		/// override below.
		/// </summary>
		public rptInGiayBao_1()
		{
		}

		/// <summary>
		/// Fixed name of the .rpt resource this class binds to. If the report file is renamed or
		/// moved and this string is not changed, the class points at a name that no longer matches.
		/// </summary>
		public override string ResourceName
		{
			get
			{
                return "rptInGiayBao_1.rpt";
			}
            // Assignments are ignored, so a caller cannot redirect this wrapper to another layout.
            // Reading the property after a set still yields the string above.
            set
            {
                // do nothing
            }
		}
		
		/// <summary>
		/// Hidden from the property grid and from designer code generation, so the designer neither
		/// shows nor writes these computed, read-only members.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section1
		{
			// Section accessors index ReportDefinition.Sections by position, 0 to 4. Adding,
			// removing or reordering sections in the .rpt changes which section each property
			// returns, and an index past the end throws.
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
		
		/// <summary>
		/// Parameter accessors index DataDefinition.ParameterFields by position, not by name, so
		/// Parameter_paraBanSao is whatever field sits at index 0. If a parameter is inserted ahead
		/// of it in the .rpt, every property from here down returns its neighbour's field and
		/// raises no error.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_paraBanSao
		{
			// Returns the field object itself, not its current value.
			get { return this.DataDefinition.ParameterFields[0]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prThanhToanDienTuLienNganHang
		{
			get { return this.DataDefinition.ParameterFields[1]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prMaKS
		{
			get { return this.DataDefinition.ParameterFields[2]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prLoaiGiaoDich
		{
			get { return this.DataDefinition.ParameterFields[3]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prSoButToan
		{
			get { return this.DataDefinition.ParameterFields[4]; }
		}
		
		/// <summary>
		/// Index 5 is a different field from Parameter_prNgayGioLapValue at index 23. The two are
		/// separate parameters, and each receives its own value.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prNgayGioLap
		{
			get { return this.DataDefinition.ParameterFields[5]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prMaNH
		{
			get { return this.DataDefinition.ParameterFields[6]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prNguoiPhatLenh
		{
			get { return this.DataDefinition.ParameterFields[7]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prNguoiNhanLenh
		{
			get { return this.DataDefinition.ParameterFields[8]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prCMND
		{
			get { return this.DataDefinition.ParameterFields[9]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prTaiKhoan
		{
			get { return this.DataDefinition.ParameterFields[10]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prNganHang
		{
			get { return this.DataDefinition.ParameterFields[11]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prNoiDung
		{
			get { return this.DataDefinition.ParameterFields[12]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prSoTienBangSo
		{
			get { return this.DataDefinition.ParameterFields[13]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prSoTienBangChu
		{
			get { return this.DataDefinition.ParameterFields[14]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prKeToan
		{
			get { return this.DataDefinition.ParameterFields[15]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prKiemSoat
		{
			get { return this.DataDefinition.ParameterFields[16]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prChuTaiKhoan
		{
			get { return this.DataDefinition.ParameterFields[17]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prDiaChi
		{
			get { return this.DataDefinition.ParameterFields[18]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prBiPhongToa
		{
			get { return this.DataDefinition.ParameterFields[19]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prSoHieuGiaoDich
		{
			get { return this.DataDefinition.ParameterFields[20]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prNganHangGui
		{
			get { return this.DataDefinition.ParameterFields[21]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prNganHangNhan
		{
			get { return this.DataDefinition.ParameterFields[22]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prNgayGioLapValue
		{
			// This index sits between prNganHangNhan at 22 and prThoiDiemTrungTamXL at 24, so this
			// property moves with any change in the order of those neighbouring parameters.
			get { return this.DataDefinition.ParameterFields[23]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_prThoiDiemTrungTamXL
		{
			// This is the last accessor, at index 24. The layout must define at least twenty-five
			// parameter fields for every property here to resolve, and the sequence 0 through 24
			// has no gaps.
			get { return this.DataDefinition.ParameterFields[24]; }
		}
		
	}
}
