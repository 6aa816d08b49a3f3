/*
 * Typed wrapper for the Crystal Reports layout rptInGiayBao_2.rpt. It gives code named access to
 * the report's sections and parameter fields by fixed position. Callers create it, load data and
 * set parameters such as amounts, account holders and the sending and receiving banks through
 * these properties, then hand it to a viewer or an export.
 */
using System.ComponentModel;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace CITAD.Web.Modules.ViewReport.BAOCAO
{
    /// <summary>
    /// Inherits loading, data binding and export from ReportClass. Only the resource name and the
    /// named accessors are added here.
    /// </summary>
    public class rptInGiayBao_2 : ReportClass
    {
        /// <summary>
        /// Nothing is loaded in the constructor. ReportClass loads the layout named by ResourceName
        /// when the report is first used.
        /// </summary>
        public rptInGiayBao_2()
        {
        }

        /// <summary>
        /// The layout is located by this file name. The setter ignores assigned values, so the name
        /// cannot be changed at run time.
        /// </summary>
        public override string ResourceName
        {
            get { return "rptInGiayBao_2.rpt"; }
            set { }
        }

        /// <summary>
        /// These attributes hide each accessor from the designer property grid and keep the
        /// designer from writing it into generated code.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section1
        {
            // Sections are read by position. If sections in the .rpt are inserted or reordered,
            // these names point at different sections.
            get { return this.ReportDefinition.Sections[0]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section PageHeaderSection2
        {
            // Index 1 is treated as a page header only by its name. The property returns whatever
            // section is second in the layout.
            get { return this.ReportDefinition.Sections[1]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section3
        {
            get { return this.ReportDefinition.Sections[2]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section4
        {
            get { return this.ReportDefinition.Sections[3]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Section Section5
        {
            // Index 4 is the last section these accessors reach. Any further sections in the
            // layout are reachable only through ReportDefinition.Sections.
            get { return this.ReportDefinition.Sections[4]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_paraBanSao
        {
            // Parameters are also read by position: index 0 here up to index 21 in the last
            // accessor. Each accessor depends on the order of parameters in the .rpt file.
            get { return this.DataDefinition.ParameterFields[0]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prThanhToanDienTuLienNganHang
        {
            get { return this.DataDefinition.ParameterFields[1]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prMaKS
        {
            get { return this.DataDefinition.ParameterFields[2]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prLoaiGiaoDich
        {
            get { return this.DataDefinition.ParameterFields[3]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prSoButToan
        {
            // Index 4. Setting a value through this accessor changes the parameter field that
            // holds that position in the layout.
            get { return this.DataDefinition.ParameterFields[4]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prThoiDiemTrungTamXL
        {
            get { return this.DataDefinition.ParameterFields[5]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prMaNH
        {
            get { return this.DataDefinition.ParameterFields[6]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prNguoiPhatLenh
        {
            get { return this.DataDefinition.ParameterFields[7]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prNguoiNhanLenh
        {
            get { return this.DataDefinition.ParameterFields[8]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prCMND
        {
            // Index 9. The property name does not check which parameter the layout actually stores
            // at that position.
            get { return this.DataDefinition.ParameterFields[9]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prTaiKhoan
        {
            get { return this.DataDefinition.ParameterFields[10]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prNganHang
        {
            get { return this.DataDefinition.ParameterFields[11]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prNoiDung
        {
            get { return this.DataDefinition.ParameterFields[12]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prSoTienBangSo
        {
            // Index 13. Read together with index 14, which follows, for the same amount.
            get { return this.DataDefinition.ParameterFields[13]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prSoTienBangChu
        {
            // Index 14. Both amount parameters must be set separately, because neither accessor
            // derives one from the other.
            get { return this.DataDefinition.ParameterFields[14]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prKeToan
        {
            get { return this.DataDefinition.ParameterFields[15]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prKiemSoat
        {
            get { return this.DataDefinition.ParameterFields[16]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prChuTaiKhoan
        {
            get { return this.DataDefinition.ParameterFields[17]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prDiaChi
        {
            get { return this.DataDefinition.ParameterFields[18]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prSoHieuGiaoDich
        {
            get { return this.DataDefinition.ParameterFields[19]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prNganHangGui
        {
            get { return this.DataDefinition.ParameterFields[20]; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IParameterField Parameter_prNganHangNhan
        {
            // Index 21 is the highest position exposed. Adding a parameter to the layout needs a
            // new accessor, or it is reachable only through DataDefinition.ParameterFields.
            get { return this.DataDefinition.ParameterFields[21]; }
        }
    }
}
