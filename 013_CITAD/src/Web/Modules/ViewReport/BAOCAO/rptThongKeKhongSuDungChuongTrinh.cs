/*
 * Strongly typed wrapper for rptThongKeKhongSuDungChuongTrinh.rpt.
 * CachedrptThongKeKhongSuDungChuongTrinh.CreateReport instantiates this class and copies its own
 * Site onto it. The accessors map five sections and ten parameter fields by position, read the
 * base report's definitions on each call and hold no state of their own.
 */
using System.ComponentModel; 
using CrystalDecisions.Shared;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
	/// <summary>
    /// Summary description for rptThongKeKhongSuDungChuongTrinh.
	/// </summary>
    public class rptThongKeKhongSuDungChuongTrinh : CrystalDecisions.CrystalReports.Engine.ReportClass
	{
		public rptThongKeKhongSuDungChuongTrinh()
		{
		}

		/// <summary>
		/// Constant resource name. The matching cached source's comment names the same .rpt file.
		/// </summary>
		public override string ResourceName
		{
			get
			{
                return "rptThongKeKhongSuDungChuongTrinh.rpt";
			}
            // Writes are discarded, so the bound layout cannot be changed at run time.
            set
            {
                // do nothing
            }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section1
		{
			// Sections are taken by index 0 to 4, so this class depends on the .rpt keeping
			// exactly that section order.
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
		/// Each parameter property returns ParameterFields at a hard-coded index, from
		/// Parameter_photen at 0 to Parameter_pSTT at 9. Reordering parameters in the designer
		/// remaps these properties silently.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_photen
		{
			get { return this.DataDefinition.ParameterFields[0]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pTieuDe
		{
			get { return this.DataDefinition.ParameterFields[1]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_ptendangnhap
		{
			get { return this.DataDefinition.ParameterFields[2]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pquyensudung
		{
			get { return this.DataDefinition.ParameterFields[3]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pngayhethan
		{
			get { return this.DataDefinition.ParameterFields[4]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_ptungay
		{
			get { return this.DataDefinition.ParameterFields[5]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pdenngay
		{
			get { return this.DataDefinition.ParameterFields[6]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_vtungay
		{
			// Parameter_vtungay at index 7 and Parameter_ptungay at index 5 are separate fields,
			// and so are Parameter_vdenngay at 8 and Parameter_pdenngay at 6. Each is addressed
			// only by its position.
			get { return this.DataDefinition.ParameterFields[7]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_vdenngay
		{
			get { return this.DataDefinition.ParameterFields[8]; }
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_pSTT
		{
			// This is the last index, 9, so the layout needs at least ten parameter fields.
			get { return this.DataDefinition.ParameterFields[9]; }
		}
		
	}
}
