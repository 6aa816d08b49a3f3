using System;

namespace CITAD.Common
{
    /// <summary>
    /// Menu ID in CITAD
    /// </summary>
    public enum CitadMenuID
    {
		/// <summary>
		/// 1
		/// </summary>
        QuanTriHeThong = 1,
		/// <summary>
		/// 2
		/// </summary>
        XuLyDauNgay = 2,
		/// <summary>
		/// 3
		/// </summary>
        Logoff = 3,
		/// <summary>
		/// 4
		/// </summary>
        KetThucChuongTrinh = 4,
		/// <summary>
		/// 5
		/// </summary>
        BangMaNganHang = 5,
		/// <summary>
		/// 6
		/// </summary>
        ThongTinHeThongNganHang = 6,
		/// <summary>
		/// 8
		/// </summary>
        LoaiNghiepVu1 = 8,
		/// <summary>
		/// 9
		/// </summary>
        LoaiNghiepVu2 = 9,
		/// <summary>
		/// 10
		/// </summary>
        TinhTrangDichVuVaThongBaoLoi = 10,
		/// <summary>
		/// 11
		/// </summary>
        XacPelroroYeuToKiemTra = 11,
		/// <summary>
		/// 12
		/// </summary>
        NhapLuyKe = 12,
		/// <summary>
		/// 13
		/// </summary>
        QuanLyNguoiSuDung = 13,
		/// <summary>
		/// 14
		/// </summary>
        QuanLyNhomNguoiSuDung = 14,
		/// <summary>
		/// 16
		/// </summary>
        MayThamGiaHeThong = 16,
        /// <summary>
        /// 18
        /// </summary>
        PhucHoiDuLieuTaiCI = 18,
        /// <summary>
        /// 19
        /// </summary>
        SaoLuuTaiCI = 19,
        /// <summary>
        /// 20
        /// </summary>
        MoKhoaTruyCapUngDung = 20,
        /// <summary>
        /// 21
        /// </summary>
        ThongKeTruyCapUngDung = 21,
        /// <summary>
        /// 22
        /// </summary>
        ThongKeHetHanMatKhau = 22,
        /// <summary>
        /// 23
        /// </summary>
        ThongKeKhongSuDungChuongTrinh = 23,        
        /// <summary>
        /// 24
        /// </summary>
        ThongKeThongTinSuDungChuongTrinh = 24,
        /// <summary>
        /// 25
        /// </summary>
        GiaoDichDi = 25,
        /// <summary>
        /// 26
        /// </summary>
        TaoLenhChuyenTien = 26,
        /// <summary>
        /// 27
        /// </summary>
        KiemTraLenhChuyenTien = 27,
        /// <summary>
        /// 28
        /// </summary>
        KiemSoatLenhChuyenTien = 28,
        /// <summary>
        /// 29
        /// </summary>
        TheoDoiGiaoDichXuLyQuaCIGATEWAY = 29,
        /// <summary>
        /// 30
        /// </summary>
        LenhChuyenTienDiChoXuLy = 30,
        /// <summary>
        /// 31
        /// </summary>
        TaoYeuCauHuyGiaoDich = 31,
        /// <summary>
        /// 32
        /// </summary>
        KiemSoatYeuCauHuyGiaoDich = 32,
        /// <summary>
        /// 33
        /// </summary>
        TaoLenhHoanChuyen = 33,
        /// <summary>
        /// 34
        /// </summary>
        KiemSoatLenhHoanChuyen = 34,
        /// <summary>
        /// 35
        /// </summary>
        TaoLenhTraSoat = 35,
        /// <summary>
        /// 36
        /// </summary>
        KiemSoatLenhTraSoat = 36,
        /// <summary>
        /// 37
        /// </summary>
        TaoDangKyCanhBao = 37,
        /// <summary>
        /// 38
        /// </summary>
        KiemSoatDangKyCanhBao = 38,
        /// <summary>
        /// 39
        /// </summary>
        VanTinHanMucTongThe = 39,
        /// <summary>
        /// 40
        /// </summary>
        VanTinLenhChuyenTienDi = 40,
        /// <summary>
        /// 41
        /// </summary>
        VanTinKhaNangThanhToan = 41,
        /// <summary>
        /// 42
        /// </summary>
        GiaoDichDen = 42,
        /// <summary>
        /// 43
        /// </summary>
        KiemSoatLenhChuyenDen = 43,
        /// <summary>
        /// 44
        /// </summary>
        TaoTraLoiLenhChuyenNoDen = 44,
        /// <summary>
        /// 45
        /// </summary>
        DuyetTraLoiLenhChuyenNoDen = 45,
        /// <summary>
        /// 46
        /// </summary>
        TaoTraLoiTraSoatDen = 46,
        /// <summary>
        /// 47
        /// </summary>
        DuyetTraLoiTraSoatDen = 47,
        /// <summary>
        /// 48
        /// </summary>
        TaoTraLoiYeuCauHoanChuyenDen = 48,
        /// <summary>
        /// 49
        /// </summary>
        DuyetTraLoiYeuCauHoanChuyenDen = 49,
        /// <summary>
        /// 50
        /// </summary>
        BaoCaoDoiChieu = 50,
        /// <summary>
        /// 51
        /// </summary>
        DoiChieu = 51,
        /// <summary>
        /// 52
        /// </summary>
        BangKeGiaoDichTrongNgay = 52,
        /// <summary>
        /// 53
        /// </summary>
        BangKetQuaGiaoDichCuoiNgay = 53,
        /// <summary>
        /// 54
        /// </summary>
        InGiayBao = 54,
        /// <summary>
        /// 84
        /// </summary>
        InYeuCauTraSoat = 84,
        /// <summary>
        /// 55
        /// </summary>
        TraCuu = 55,
        /// <summary>
        /// 56
        /// </summary>
        CongViecKhac = 56,
        /// <summary>
        /// 59
        /// </summary>
        CIGATEWAY = 59,
        /// <summary>
        /// 60
        /// </summary>
        HuongDanSuDung = 60,
        /// <summary>
        /// 61
        /// </summary>
        GioiThieu = 61,
        /// <summary>
        /// 62
        /// </summary>
        BangDanhSachMaTinDienTraLoiVeTuRPC = 62,
        /// <summary>
        /// 63
        /// </summary>
        BangDanhSachTrangThaiTinDien = 63,
        /// <summary>
        /// 64
        /// </summary>
        BangDanhSachMaDichVu = 64,
        /// <summary>
        /// 65
        /// </summary>
        BangDanhSachCacFileGiaoDich = 65,
        /// <summary>
        /// 66
        /// </summary>
        Language = 66,
        /// <summary>
        /// 67
        /// </summary>
        Vietnamese = 67,
        /// <summary>
        /// 68
        /// </summary>
        English = 68,
        /// <summary>
        /// 69
        /// </summary>
        CanhBaoHanMucTongThe = 69,
        /// <summary>
        /// 70
        /// </summary>
        CanhBaoSoDuTaiKhoanQuyetToan = 70,
        /// <summary>
        /// 71
        /// </summary>
        TaoYeuCauPhucHoiTuRPC = 71,
        /// <summary>
        /// 72
        /// </summary>
        KiemSoatYeuCauPhucHoiTuRPC = 72,
        /// <summary>
        /// 73
        /// </summary>
        GuiLaiLenhChuyenDi = 73,
        /// <summary>
        /// 74
        /// </summary>
        ThayDoiMatKhau = 74,
        /// <summary>
        /// 75
        /// </summary>
        QuanLyDanhMucBangMa = 75,
        /// <summary>
        /// 76
        /// </summary>
        ThietLapThamSoMoiTruong = 76,
        /// <summary>
        /// 77
        /// </summary>
        QuanLyNguoiDung = 77,
        /// <summary>
        /// 78
        /// </summary>
        GiamSatTruyCapUngDung = 78,
        /// <summary>
        /// 79
        /// </summary>
        SaoLuuVaPhucHoiDuLieu = 79,
        /// <summary>
        /// 81
        /// </summary>
        LogIn = 81,
    }

    /// <summary>
    /// DebirCr in CITAD
    /// </summary>
    public struct CitadPublicConst
    {
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwOriginal = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caOriginal = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwConfirm = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caConfirm = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwReject = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caReject = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwApprove = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caApprove = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwApproveRCI = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caApproveRCI = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwRightWrong = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caRightWrong = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwSend = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caSend = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwMFile = "0";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwCancel = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caCancel = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwCountPrint11 = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caCountPrint11 = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwCountPrint12 = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caCountPrint12 = "1";
		/// <summary>
		/// Priority = 0
		/// </summary>
        public const string cUrGent = "0";
		/// <summary>
		/// Priority = 1
		/// </summary>
        public const string cNormal = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwLock = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caLock = "1";
		/// <summary>
		/// DC = 0
		/// </summary>
        public const string cwStandby = "0";
		/// <summary>
		/// DC = 1
		/// </summary>
        public const string caStandby = "1";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_TransactionMsg_Org = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Fund_Return = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Letter_Msg = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Fund_ReturnX = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Letter_MsgX = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Pre_Auth_Debit = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Cancel_Trx = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Reg_Warning_Balance = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Warning_Balance = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Warning_Overal_Limit = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Inq_Balance = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Inq_Trx = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Inq_Overal_Limit = "0200";
		/// <summary>
		/// "0200"
		/// </summary>
        public const String Msg_Type_Recovery = "0200";
		/// <summary>
		/// "IBPS123456"
		/// </summary>
		public const String ESIGN_CONTENT_EXAMPLE = "IBPS123456";

        /// <summary>
        /// "ADMINISTRATORS"
        /// </summary>
        public const String ADMIN_GROUP_NAME = "ADMINISTRATORS"; 

        /// <summary>
        /// "COMMUNICATIONS"
        /// </summary>
        public const String COMMUNICATION_GROUP_NAME = "COMMUNICATIONS"; 
    }

    /// <summary>
    /// Path in CITAD
    /// </summary>
    public struct CitadPath
    {
        /// <summary>
        /// "Bin\SortList"
        /// </summary>
        public const string SortList = "Bin\\SortList";
    }


    /// <summary>
    /// FORM_LOADED in CITAD
    /// </summary>
    public struct FORM_LOADED
    {
		/// <summary>
		///FORM_LOADED_REPORT
		/// </summary>
        public const string REPORT = @"FORM_LOADED_REPORT";
		/// <summary>
		///FORM_LOADED_CILIST
		/// </summary>
        public const string CILIST = @"FORM_LOADED_CILIST";
		/// <summary>
		///FORM_LOADED_OPLIST
		/// </summary>
        public const string OPLIST = @"FORM_LOADED_OPLIST";
    }

	///<summary>
	///Nguyen tac sap xep trong cac danh sach.
	///</summary>
	public struct CitadSortList
	{
		/// <summary>
		/// Two-digit codes compared as strings, so the leading zero is part of the value: "1" does
		/// not equal "01".
		/// </summary>
		public const string AUTO_APPROVE			= "01";
		public const string PRINT_TRANSACTION	= "02";
	}

	/// <summary>
	/// CIGateway/FileCatalogue in CITAD
	/// </summary>
	public struct CitadConstServCat
	{
		/// <summary>
		/// 1
		/// </summary>
		public const string LowValue = "1";
		/// <summary>
		/// 2
		/// </summary>
		public const string HighValue = "2";
	}

    /// <summary>
    /// Values are explicit, so reordering members does not change them but editing a number does.
    /// INPUT is declared first yet is 3. An unset field of this type equals APPROVE, because
    /// default is 0.
    /// </summary>
    public enum CitadDBAction
    {
        INPUT = 3,
        APPROVE = 0,
        REJECT = 1,
        READONLY = 2
    }

    /// <summary>
    /// CitadPersonAction in CITAD
    /// </summary>
    public enum PersonAs
    {
        /// <summary>
        /// Original 
        /// </summary>
        Orign,
        /// <summary>
        /// Confirm
        /// </summary>
        Conf,
        /// <summary>
        /// Approve
        /// </summary>
        App,
        /// <summary>
        /// Admin
        /// </summary>
        Admin
    }

    /// <summary>
    /// No explicit values, so Lock is 0 and Unlock is 1, and an unset field reads as Lock. Adding a
    /// member in between would shift Unlock's value.
    /// </summary>
    public enum CitadLock : byte
    {
        Lock,
        Unlock
    }

    /// <summary>
    /// Culture names in the form CultureInfo accepts; the Vietnamese one is "vi-VN", not "vn".
    /// </summary>
    public struct CitadLanguage
    {
        public const string en = "en-US";
        public const string vn = "vi-VN";
    }

    /// <summary>
    /// InvalidChars is the single character "#".
    /// </summary>
    public struct CitadFilterChar
    {
        public const string InvalidChars = "#";
        /// <summary>
        /// AN plus space, dot, comma and parentheses. Only ASCII letters appear, so Vietnamese
        /// letters with diacritics are in none of these sets.
        /// </summary>
        public const string ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()";
        /// <summary>
        /// Letters, digits, hyphen and underscore, with no space.
        /// </summary>
        public const string AN = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ-_";
        public const string N = "0123456789";
    }

    /// <summary>
    /// Storage formats are fixed-width digits, 14 for date-time and 8 for date. Sorting them as
    /// text therefore also sorts them by time. HH is 24-hour.
    /// </summary>
    public struct CitadDateTimeFormat
    {
        public const string DateTimeFormat = "yyyyMMddHHmmss";
        /// <summary>
        /// In .NET custom formats "/" and ":" stand for the culture's date and time separators, so
        /// output follows the formatting culture unless an invariant one is used.
        /// </summary>
        public const string DateTimeToString = "dd/MM/yyyy HH:mm:ss";
        public const string ShortDateFormat = "yyyyMMdd";
        public const string ShortDateToString = "dd/MM/yyyy";
    }
    /// <summary>
    /// CitadActionList in CITAD
    /// </summary>
    public struct CitadActionList
    {
		/// <summary>
		/// INPUT
		/// </summary>
        public const string INPUT = "1";
		/// <summary>
		/// MODIFY
		/// </summary>
        public const string MODIFY = "2";
		/// <summary>
		/// CONFIRM
		/// </summary>
        public const string CONFIRM = "3";
		/// <summary>
		/// APPROVE
		/// </summary>
        public const string APPROVE = "4";
		/// <summary>
		/// DELETE
		/// </summary>
        public const string DELETE = "5";
		/// <summary>
		/// RETURN
		/// </summary>
        public const string RETURN = "6";
		/// <summary>
		/// CANCEL
		/// </summary>
        public const string CANCEL = "8";
		/// <summary>
		/// REJECT
		/// </summary>
        public const string REJECT = "7";
		/// <summary>
		/// INQUIRY
		/// </summary>
        public const string INQUIRY = "9";
		/// <summary>
		/// CHECKESIGN
		/// </summary>
        public const string CHECKESIGN = "10";
		/// <summary>
		/// CONVERT
		/// </summary>
        public const string CONVERT = "11";
    }

    /// <summary>
    /// CitadAction in CITAD
    /// </summary>
    public struct CitadACTION
    {
        /// <summary>
        /// ACTION_NEW
        /// </summary>
        public const string NEW = "NEW";
        /// <summary>
        /// ACTION_VIEW
        /// </summary>
        public const string VIEW = "VIEW";
        /// <summary>
        /// ACTION_EDIT
        /// </summary>
        public const string EDIT = "EDIT";
        /// <summary>
        /// ACTION_SAVE
        /// </summary>
        public const string SAVE = "SAVE";
        /// <summary>
        /// ACTION_DELETE
        /// </summary>
        public const string DELETE = "DELETE";
        /// <summary>
        /// ACTION_CLOSE
        /// </summary>
        public const string CLOSE = "CLOSE";
        /// <summary>
        /// ACTION_QUERY
        /// </summary>
        public const string QUERY = "QUERY";
        /// <summary>
        /// ACTION_PRINT
        /// </summary>
        public const string PRINT = "PRINT";
        /// <summary>
        /// ACTION_BACKUP
        /// </summary>
        public const string BACKUP = "BACKUP";
        /// <summary>
        /// ACTION_RESTORE
        /// </summary>
        public const string RESTORE = "RESTORE";
        /// <summary>
        /// ACTION_IMPORT
        /// </summary>
        public const string IMPORT = "IMPORT";
        /// <summary>
        /// ACTION_EXPORT
        /// </summary>
        public const string EXPORT = "EXPORT";
        /// <summary>
        /// ACTION_COMPARE
        /// </summary>
        public const string COMPARE = "COMPARE";
        /// <summary>
        /// ACTION_LOCK
        /// </summary>
        public const string LOCK = "LOCK";
        /// <summary>
        /// ACTION_UNCLOCK
        /// </summary>
        public const string UNCLOCK = "UNCLOCK";
        /// <summary>
        /// ACTION_DATECHANGE
        /// </summary>
        public const string DATECHANGE = "DATECHANGE";
    }

    /// <summary>
    /// Black is 0 and the default for an unset value.
    /// </summary>
    public enum MessageColor
    {
        Black,
        Blue,
        Green
    }

    /// <summary>
    /// Numbering starts at 1, so an unset value is 0, which matches no named member.
    /// </summary>
    public enum MessageBoxType
    {
        Info = 1,        
        Warning = 2,
        Error = 3,
        Tip = 4,
        Question = 5
    }

    /// <summary>
    /// A struct with public mutable fields. Both strings are null until assigned, and a copy taken
    /// before assignment keeps them null.
    /// </summary>
    public struct Service_List
    {
        public String SERV_CODE;
        public String TRX_TYPE;
    }   
}
