/*
 * Exposes the rptZENTAREL.rpt layout through typed properties. Each Section property returns the
 * section at a fixed zero-based position, and the two parameter properties return
 * ParameterFields[0] and [1]. subPrint stores the names NgayThanhToan and MaNH in that same order,
 * so the property names, indexes and Session arrays have to stay aligned when the layout changes.
 * Every property except ResourceName carries attributes that hide it from the designer's property
 * grid and from designer serialization.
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
using System.ComponentModel;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    /// <summary>
    /// Typed wrapper for the embedded rptZENTAREL.rpt. The page that prints sent messages fills it.
    /// </summary>
    public class rptZENTAREL : ReportClass
    {
        public rptZENTAREL()
        {
        }
        /// <summary>
        /// The getter always returns the embedded file name and the setter does nothing, so the
        /// report can't be pointed at another resource.
        /// </summary>
        public override string ResourceName
        {
            get
            {
                return "rptZENTAREL.rpt";
            }
            set
            {
                // do nothing
            }
        }
        
        /// <summary>
        /// Returns Sections[0]; with Sections[1] to Sections[4] below, this assumes the layout
        /// defines at least five sections.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section1
        {
            get
            {
                return this.ReportDefinition.Sections[0];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section2
        {
            get
            {
                return this.ReportDefinition.Sections[1];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section3
        {
            get
            {
                return this.ReportDefinition.Sections[2];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section4
        {
            get
            {
                return this.ReportDefinition.Sections[3];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section5
        {
            get
            {
                return this.ReportDefinition.Sections[4];
            }
        }
        /// <summary>
        /// Parameter index 0 receives the date text the user entered on the print page.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_NgayThanhToan
        {
            get
            {
                return this.DataDefinition.ParameterFields[0];
            }
        }
        /// <summary>
        /// Parameter index 1 receives the institution code and name joined by " - ".
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_MaNH
        {
            get
            {
                return this.DataDefinition.ParameterFields[1];
            }
        }
    }
}
