/*
 * Strongly typed access to the report resource "test.rpt". ResourceName names the resource that
 * ReportClass loads, and the properties return report sections and parameter fields by fixed
 * position: five sections at indexes 0 to 4 and fifteen parameters at 0 to 14. Because every
 * lookup is positional, each index has to match the order stored in the .rpt file. Inserting,
 * removing or reordering a section or parameter there shifts which object each property returns.
 * An index past the end fails at run time rather than at compile time.
 */
using System.ComponentModel;
using CrystalDecisions.Shared;
using CrystalDecisions.ReportSource;
using CrystalDecisions.CrystalReports.Engine;

namespace CITAD.Web.Modules.ViewReport.BAOCAO {
    /// <summary>
    ///Represents the strongly typed report class.
    ///</summary>
    public class test : ReportClass 
    {	
        public test() 
        {
        }
		
        /// <summary>
        /// ReportClass uses this name to find the embedded report definition to load.
        /// </summary>
        public override string ResourceName 
        {
            get 
            {
                return "test.rpt";
            }
            // Assignments are ignored, so the resource name cannot be redirected at run time.
            set 
            {
                // do nothing
            }
        }
		
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section1 
        {
            get 
            {
                // Section1 is the first entry of ReportDefinition.Sections; the numbering of these
                // properties starts at 1 while the index starts at 0.
                return this.ReportDefinition.Sections[0];
            }
        }
		
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section2 
        {
            get 
            {
                return this.ReportDefinition.Sections[1];
            }
        }
		
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section3 
        {
            get 
            {
                return this.ReportDefinition.Sections[2];
            }
        }
		
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section4 
        {
            get 
            {
                return this.ReportDefinition.Sections[3];
            }
        }
		
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section5 
        {
            get 
            {
                // Section5 reads index 4, the last section these properties expose.
                return this.ReportDefinition.Sections[4];
            }
        }

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_photen
		{
			get
			{
				// Parameter_photen is the first parameter field, at index 0.
				return this.DataDefinition.ParameterFields[0];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_pTieuDe
		{
			get
			{
				// Index 1. Each parameter property is one index higher than the one before it.
				return this.DataDefinition.ParameterFields[1];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_pstt
		{
			get
			{
				return this.DataDefinition.ParameterFields[2];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_ptendangnhap
		{
			get
			{
				// Index 3, for Parameter_ptendangnhap.
				return this.DataDefinition.ParameterFields[3];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_pquyensudung
		{
			get
			{
				return this.DataDefinition.ParameterFields[4];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_pngayhethan
		{
			get
			{
				return this.DataDefinition.ParameterFields[5];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_ptungay
		{
			get
			{
				// Index 6; Parameter_ptungay and Parameter_pdenngay at index 7 are two separate
				// fields.
				return this.DataDefinition.ParameterFields[6];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_pdenngay
		{
			get
			{
				return this.DataDefinition.ParameterFields[7];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_prtungay
		{
			get
			{
				// Index 8, the first of the pr-prefixed pair.
				return this.DataDefinition.ParameterFields[8];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_prdenngay
		{
			get
			{
				return this.DataDefinition.ParameterFields[9];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_tendangnhap
		{
			get
			{
				// Index 10. From here on the names have no p prefix, yet they read different
				// positions from the p-prefixed fields, so Parameter_tendangnhap and
				// Parameter_ptendangnhap are two distinct parameters.
				return this.DataDefinition.ParameterFields[10];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_quyensudung
		{
			get
			{
				return this.DataDefinition.ParameterFields[11];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_hoten
		{
			get
			{
				// Index 12, a separate field from Parameter_photen at index 0.
				return this.DataDefinition.ParameterFields[12];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_stt
		{
			get
			{
				return this.DataDefinition.ParameterFields[13];
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IParameterField Parameter_ngayhethan
		{
			get
			{
				// Index 14, the last of the fifteen parameter fields these properties expose.
				return this.DataDefinition.ParameterFields[14];
			}
		}
    }
}
