/*
 * Typed Crystal Reports class bound to the embedded resource rptVSDSGD.rpt, the
 * received-transactions report printed by subPrintSGD. ResourceName is fixed and its setter
 * ignores assignments. Section1 to Section5 expose the report's sections by position, and
 * Parameter_NgayThanhToan exposes its first parameter field.
 */
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Drawing.Printing;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using CrystalDecisions.Web;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    public class rptVSDSGD : ReportClass
    {
        public rptVSDSGD()
        {
        }
        /// <summary>
        /// The engine loads the embedded report layout by this name, so it has to match the .rpt
        /// resource.
        /// </summary>
        public override string ResourceName
        {
            get
            {
                return "rptVSDSGD.rpt";
            }
            set
            {
                // do nothing
            }
        }
        
        
        /// <summary>
        /// Sections are read by zero-based index, so Section1 is Sections[0] and Section5 is
        /// Sections[4]; the layout must have at least five sections.
        /// </summary>
        public CrystalDecisions.CrystalReports.Engine.Section Section1
        {
            get
            {
                return this.ReportDefinition.Sections[0];
            }
        }
        
        public CrystalDecisions.CrystalReports.Engine.Section Section2
        {
            get
            {
                return this.ReportDefinition.Sections[1];
            }
        }
        
        public CrystalDecisions.CrystalReports.Engine.Section Section3
        {
            get
            {
                return this.ReportDefinition.Sections[2];
            }
        }
        
        public CrystalDecisions.CrystalReports.Engine.Section Section4
        {
            get
            {
                return this.ReportDefinition.Sections[3];
            }
        }
        
        public CrystalDecisions.CrystalReports.Engine.Section Section5
        {
            get
            {
                return this.ReportDefinition.Sections[4];
            }
        }
        /// <summary>
        /// Index 0 is the only parameter; it receives the date text that subPrintSGD stores as the
        /// single element of TenPara and GiaTriPara.
        /// </summary>
        public CrystalDecisions.Shared.IParameterField Parameter_NgayThanhToan
        {
            get
            {
                return this.DataDefinition.ParameterFields[0];
            }
        }
    }
}
