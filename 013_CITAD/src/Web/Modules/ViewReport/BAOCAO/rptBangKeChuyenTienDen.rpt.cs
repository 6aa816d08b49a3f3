/*
 * Wraps a compiled Crystal Reports layout as a typed ReportClass. Nine report sections and thirty
 * parameter fields are exposed as properties, and each one indexes the loaded definition by
 * position. A companion Component implements ICachedReport so that a report source can create
 * fresh instances through CreateReport and read fixed caching settings. Neither class stores state
 * of its own. Every getter reads ReportDefinition or DataDefinition at the moment it is called, so
 * the numeric indices must stay in step with the section and parameter order saved in the .rpt
 * file.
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
    /// Callers fill the report by setting values on the parameter properties below. Each property
    /// returns the object held by the base class's definition at the time of access, and nothing is
    /// cached in this class.
    /// </summary>
    public class rptBangKeChuyenTienDiDen : ReportClass
    {
        /// <summary>
        /// The constructor is empty because loading the layout is left to the base ReportClass,
        /// which finds it through ResourceName.
        /// </summary>
        public rptBangKeChuyenTienDiDen()
        {
        }
        
        /// <summary>
        /// This name must match the embedded .rpt resource built alongside this class. If one is
        /// renamed without the other, the base class cannot locate the layout.
        /// </summary>
        public override string ResourceName
        {
            get
            {
                return "rptBangKeChuyenTienDiDen.rpt";
            }
            // Assignments are discarded, so the resource name is the same for every instance.
            set
            {
                // do nothing
            }
        }
        
        /// <summary>
        /// Both attributes keep these accessors out of the designer property grid and out of
        /// designer-serialized code. They are read-only views into the report, not settings.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section1
        {
            get
            {
                // This is a positional lookup, and index 0 is the first section in the layout's
                // stored order. If sections are added, removed or reordered in the .rpt, later
                // indices point at different sections, and an index past the end fails at run
                // time.
                return ReportDefinition.Sections[0];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section PageHeaderSection1
        {
            get
            {
                // Index 1 is the first of three accessors named as page header sections, covering
                // positions 1 to 3.
                return ReportDefinition.Sections[1];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section PageHeaderSection3
        {
            get
            {
                // PageHeaderSection3 sits at index 2 and PageHeaderSection2 at index 3, so the
                // name suffixes do not follow position. Go by the index, not the name.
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
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section GroupHeaderSection1
        {
            get
            {
                // GroupHeaderSection1 is at index 4, and GroupFooterSection1 is at index 6, with
                // Section3 at index 5 between them.
                return ReportDefinition.Sections[4];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section Section3
        {
            get
            {
                return ReportDefinition.Sections[5];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.CrystalReports.Engine.Section GroupFooterSection1
        {
            get
            {
                return ReportDefinition.Sections[6];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section4
        {
            get
            {
                // Section4 and Section5 take indices 7 and 8 even though Section2 does not appear
                // anywhere. Section numbers in names therefore say nothing about position either.
                return ReportDefinition.Sections[7];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.CrystalReports.Engine.Section Section5
        {
            get
            {
                // Index 8 is the highest section index used, so the layout must hold at least nine
                // sections for every section accessor to work.
                return ReportDefinition.Sections[8];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_TieuDe
        {
            get
            {
                // Parameter fields are also fetched by position, from 0 to 29 in this class. The
                // order comes from the report's parameter list, not from the property names, so
                // editing that list in the .rpt means renumbering these getters.
                return DataDefinition.ParameterFields[0];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_ViTriDatDuLieu
        {
            get
            {
                // Names with and without the GT prefix are separate fields at separate indices.
                // This one is 1, and Parameter_GTViTriDatDuLieu is 19.
                return DataDefinition.ParameterFields[1];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_LoaiDichVu
        {
            get
            {
                return DataDefinition.ParameterFields[2];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_NganHang
        {
            get
            {
                return DataDefinition.ParameterFields[3];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_ThanhToanDienTuLienNganHang
        {
            get
            {
                return DataDefinition.ParameterFields[4];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_NgayGiaoDich
        {
            get
            {
                // Index 5 is paired by name with Parameter_GTNgayGiaoDich at 18.
                // Parameter_LoaiDichVu at 2 likewise pairs with Parameter_GTLoaiDichVu at 20.
                return DataDefinition.ParameterFields[5];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_SoTT
        {
            get
            {
                return DataDefinition.ParameterFields[6];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_SoLenh
        {
            get
            {
                return DataDefinition.ParameterFields[7];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_DichVu
        {
            get
            {
                return DataDefinition.ParameterFields[8];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_DoanhSoPhatSinh
        {
            get
            {
                return DataDefinition.ParameterFields[9];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_No
        {
            get
            {
                // Parameter_No at 10 comes before Parameter_Co at 11. Keep that order in mind when
                // comparing it with the totals at 28 and 29, which run the other way.
                return DataDefinition.ParameterFields[10];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_Co
        {
            get
            {
                return DataDefinition.ParameterFields[11];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_TongSoGiaoDich
        {
            get
            {
                return DataDefinition.ParameterFields[12];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_LuyKeDauThang
        {
            get
            {
                // Index 13 is followed by Parameter_LuyKeDauNam at 14. The GT-prefixed variants of
                // these two are split by No and Co across indices 22 to 25.
                return DataDefinition.ParameterFields[13];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_LuyKeDauNam
        {
            get
            {
                return DataDefinition.ParameterFields[14];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_LapBang
        {
            get
            {
                return DataDefinition.ParameterFields[15];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_KiemSoat
        {
            get
            {
                return DataDefinition.ParameterFields[16];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_BieuMau
        {
            get
            {
                return DataDefinition.ParameterFields[17];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_GTNgayGiaoDich
        {
            get
            {
                // Indices 18 to 25 hold the GT-prefixed fields, in the order NgayGiaoDich,
                // ViTriDatDuLieu, LoaiDichVu, MaTenNHChuyen, then No and Co for the month and for
                // the year.
                return DataDefinition.ParameterFields[18];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_GTViTriDatDuLieu
        {
            get
            {
                return DataDefinition.ParameterFields[19];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_GTLoaiDichVu
        {
            get
            {
                return DataDefinition.ParameterFields[20];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_GTMaTenNHChuyen
        {
            get
            {
                return DataDefinition.ParameterFields[21];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_GTLKeDThangNo
        {
            get
            {
                // Index 22 is the month No value and 23 is the month Co value. Indices 24 and 25
                // repeat the pattern for the year.
                return DataDefinition.ParameterFields[22];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_GTLKeDThangCo
        {
            get
            {
                return DataDefinition.ParameterFields[23];
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public CrystalDecisions.Shared.IParameterField Parameter_GTLKeDNamNo
        {
            get
            {
                return DataDefinition.ParameterFields[24];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_GTLKeDNamCo
        {
            get
            {
                return DataDefinition.ParameterFields[25];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_CI_CODE
        {
            get
            {
                // Parameter_CI_CODE and Parameter_CI_VERSION take indices 26 and 27, after every
                // GT field.
                return DataDefinition.ParameterFields[26];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_CI_VERSION
        {
            get
            {
                return DataDefinition.ParameterFields[27];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_TongSoCo
        {
            get
            {
                // Parameter_TongSoCo is at 28, ahead of Parameter_TongSoNo at 29, which is the
                // reverse of the No-then-Co order used at 10 to 11 and 22 to 25.
                return DataDefinition.ParameterFields[28];
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CrystalDecisions.Shared.IParameterField Parameter_TongSoNo
        {
            get
            {
                // Index 29 is the last parameter, so the report must define at least thirty
                // parameter fields or this getter fails.
                return DataDefinition.ParameterFields[29];
            }
        }
    }
    /// <summary>
    /// ToolboxBitmap only selects the designer toolbox icon from a resource beside ExportOptions.
    /// It has no effect at run time.
    /// </summary>
    [ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
    public class CachedrptBangKeChuyenTienDiDen : Component, ICachedReport
    {
        
        public CachedrptBangKeChuyenTienDiDen()
        {
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual bool IsCacheable
        {
            get
            {
                // This is always true, so a report source may cache the instances produced by
                // CreateReport. The empty setter ignores any attempt to turn caching off.
                return true;
            }
            set
            {
                ;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual bool ShareDBLogonInfo
        {
            get
            {
                // This is fixed at false, and the setter discards assignments.
                return false;
            }
            set
            {
                ;
            }
        }
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual System.TimeSpan CacheTimeOut
        {
            get
            {
                // The timeout comes from the library's default constant. Assignments have no
                // effect.
                return CachedReportConstants.DEFAULT_TIMEOUT;
            }
            set
            {
                ;
            }
        }
        
        public virtual ReportDocument CreateReport()
        {
            // A new report object is built on every call, so no two callers receive the same
            // instance from this method.
            rptBangKeChuyenTienDiDen rptObj = new rptBangKeChuyenTienDiDen();
            // Copying Site places the report in the same component container as this factory. A
            // null Site is carried over as null.
            rptObj.Site = this.Site;
            return rptObj;
        }
        
        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            // This returns null for every request, so this component supplies no request-specific
            // cache key.
            String key = null;
            return key;
        }
    }
}
