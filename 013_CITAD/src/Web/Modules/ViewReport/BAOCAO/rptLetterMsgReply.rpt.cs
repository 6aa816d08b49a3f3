/*
 * Exposes a Crystal Reports layout as a typed ReportClass, with seven sections and twenty-six
 * parameter fields reached through properties that index the loaded definition by position. A
 * companion ICachedReport component lets a report source create instances and read fixed caching
 * settings. Callers set parameter values through these properties before rendering, and neither
 * class stores anything itself. CreateReport is the only place where a report object is built for
 * the cache, and it passes the component's Site on. The numeric indices are bound to the order
 * saved in the .rpt file, so that file and this code must change together.
 */
using System;
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.ReportSource;
using System.ComponentModel;
using System.Drawing;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    /// <summary>
    /// The class has no fields of its own. Each property below reads the base class's
    /// ReportDefinition or DataDefinition when it is called.
    /// </summary>
    public class rptLetterMsgReply : ReportClass
    {
        public rptLetterMsgReply()
        {
        }
        
        public override string ResourceName
        {
            get
            {
                // This must equal the name of the embedded .rpt resource compiled with this class,
                // because the base class locates the layout by it.
                return "rptLetterMsgReply.rpt";
            }
            // The setter ignores its value, which keeps the name constant.
            set
            {
                // do nothing
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section1
        {
            get
            {
                // This is index 0. The seven section accessors cover indices 0 to 6 in layout
                // order, so a layout with fewer sections makes the higher accessors fail at run
                // time.
                return ReportDefinition.Sections[0];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section2
        {
            get
            {
                return ReportDefinition.Sections[1];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section PageHeaderSection1
        {
            get
            {
                // PageHeaderSection1 and PageHeaderSection2 sit at indices 2 and 3, after Section1
                // and Section2, so the name prefixes say nothing about position.
                return ReportDefinition.Sections[2];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section PageHeaderSection2
        {
            get
            {
                return ReportDefinition.Sections[3];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section3
        {
            get
            {
                // Section3 resumes the plain Section names at index 4, continuing past the two
                // page header entries.
                return ReportDefinition.Sections[4];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section4
        {
            get
            {
                return ReportDefinition.Sections[5];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section5
        {
            get
            {
                // Index 6 is the last section this class knows about. Sections added after it in
                // the layout have no accessor.
                return ReportDefinition.Sections[6];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblTieuDe
        {
            get
            {
                // Parameters are fetched by position too, from 0 to 25 here, following the
                // parameter order stored in the report rather than any naming rule.
                return DataDefinition.ParameterFields[0];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblLoaiBaoCao
        {
            get
            {
                return DataDefinition.ParameterFields[1];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblSoDienTraLoi
        {
            get
            {
                // This is index 2. The field with the same suffix and the txt prefix is at 20, not
                // next to it, unlike most lbl and txt pairs in this class.
                return DataDefinition.ParameterFields[2];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblNgayLap
        {
            get
            {
                // This is index 3, matched by suffix with Parameter_txtNgayLap at 21.
                // Parameter_lblGioLap at 4 likewise matches Parameter_txtGioLap at 22.
                return DataDefinition.ParameterFields[3];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblGioLap
        {
            get
            {
                return DataDefinition.ParameterFields[4];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblNganHangGuiLenh
        {
            get
            {
                // Indices 5 and 6 form the first adjacent lbl and txt pair. From here up to index
                // 19, each lbl field is followed directly by its txt field, with one exception at
                // index 7.
                return DataDefinition.ParameterFields[5];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtNganHangGuiLenh
        {
            get
            {
                return DataDefinition.ParameterFields[6];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblThongTinGiaoDichGoc
        {
            get
            {
                // Index 7 has no txt counterpart. Because of this, every later adjacent pair
                // starts on an even index: 8, 10, 12, 14, 16 and 18.
                return DataDefinition.ParameterFields[7];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblSoHieuGiaoDichGoc
        {
            get
            {
                return DataDefinition.ParameterFields[8];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtSoHieuGiaoDichGoc
        {
            get
            {
                return DataDefinition.ParameterFields[9];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblNgayLapGoc
        {
            get
            {
                return DataDefinition.ParameterFields[10];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtNgayLapGoc
        {
            get
            {
                // Index 11 is the txt half of the pair that starts at 10. Its lbl partner sits
                // immediately before it.
                return DataDefinition.ParameterFields[11];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblNganHangGui
        {
            get
            {
                return DataDefinition.ParameterFields[12];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtNganHangGui
        {
            get
            {
                return DataDefinition.ParameterFields[13];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblNganHangNhan
        {
            get
            {
                return DataDefinition.ParameterFields[14];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtNganHangNhan
        {
            get
            {
                return DataDefinition.ParameterFields[15];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblNoiDungYeuCauTraSoat
        {
            get
            {
                return DataDefinition.ParameterFields[16];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtNoiDungYeuCauTraSoat
        {
            get
            {
                // Index 17 is the txt half of the pair that starts at 16. The pattern continues
                // with indices 18 and 19.
                return DataDefinition.ParameterFields[17];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblNoiDungTraLoi
        {
            get
            {
                return DataDefinition.ParameterFields[18];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtNoiDungTraLoi
        {
            get
            {
                return DataDefinition.ParameterFields[19];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtSoDienTraLoi
        {
            get
            {
                // Indices 20 to 22 hold the txt fields for the lbl fields at 2 to 4, in the same
                // order.
                return DataDefinition.ParameterFields[20];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtNgayLap
        {
            get
            {
                return DataDefinition.ParameterFields[21];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_txtGioLap
        {
            get
            {
                return DataDefinition.ParameterFields[22];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblKeToan
        {
            get
            {
                // Indices 23 to 25 are lbl fields with no txt counterpart anywhere in this class.
                return DataDefinition.ParameterFields[23];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblKiemSoat
        {
            get
            {
                return DataDefinition.ParameterFields[24];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_lblChuTaiKhoan
        {
            get
            {
                // Index 25 is the last, so the report must define at least twenty-six parameter
                // fields.
                return DataDefinition.ParameterFields[25];
            }
        }
    }
    /// <summary>
    /// The bitmap attribute only affects the designer toolbox icon, not run-time behaviour.
    /// </summary>
    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptLetterMsgReply : Component, ICachedReport
    {
        
        public CachedrptLetterMsgReply()
        {
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual bool IsCacheable
        {
            get
            {
                // This is fixed at true, and the empty setter means callers cannot turn caching
                // off on this component.
                return true;
            }
            set
            {
                ;
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool ShareDBLogonInfo
        {
            get
            {
                // This is fixed at false, and assignments are discarded.
                return false;
            }
            set
            {
                ;
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual System.TimeSpan CacheTimeOut
        {
            get
            {
                // This uses the library's default timeout constant. The setter does nothing.
                return CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set
            {
                ;
            }
        }
        
        public virtual ReportDocument CreateReport()
        {
            // Each call builds a fresh report, so instances handed to the report source are never
            // shared by this method.
            rptLetterMsgReply rptObj = new rptLetterMsgReply();
            // Copying Site keeps the report in the same container as this component. A null Site
            // is carried over unchanged.
            rptObj.Site = this.Site;
            return rptObj;
        }
        
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // This returns null regardless of the request, so this component contributes no custom
            // cache key.
            String key = null;
            return key;
        }
    }
}
