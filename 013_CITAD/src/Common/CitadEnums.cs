namespace CITAD.Common
{
    /// <summary>Tabs of the letter monitoring page (CIGATEWAY_Monitoring/frmLetterGWMonitoring), in page order.</summary>
    public enum TAB_INDEX
    {
        Outgoing_File = 0,
        Incoming_File = 1,
        OutgoingProcess_ByLetterDB = 2,
        IncomingProcess_ByLetterDB = 3
    }

    /// <summary>
    /// Results of clsCommon.fcnIsApprove_ESIGN, kept in Session["ESIGN_IS_APPROVE"]; the pages
    /// show MSG275, MSG276, MSG277, MSG272, MSG273 for -1 to -5.
    /// </summary>
    public enum ValidCertificate
    {
        VALID = 1,
        EXPIRED = -1,
        FIRED = -2,
        LOCK = -3,
        NONE = -4,
        NOTVALID = -5
    }

    /// <summary>Menu rights checked by pages that have no entry of their own in CitadMenuID.</summary>
    public enum UserFunction
    {
        /// <summary>Letter monitoring belongs to the gateway monitoring menu.</summary>
        Monitoring_letter = CitadMenuID.TheoDoiGiaoDichXuLyQuaCIGATEWAY
    }

    /// <summary>Screen (menu) IDs passed to the access checks of clsCommon.</summary>
    public enum OperationCode
    {
        INCOME = CitadMenuID.KiemSoatLenhChuyenDen
    }

    /// <summary>Session["intErrorPageParent"]: the page that frmErrorList returns to.</summary>
    public enum ErrorLevels
    {
        ErrorPage_Module = 2
    }
}

namespace CITAD.Common
{
    /// <summary>One position of a TRX_STATUS flag string.</summary>
    public enum eFlag
    {
        OFF = 0,
        ON = 1
    }

    /// <summary>Screen (menu) IDs passed to the access checks of clsCommon.</summary>
    public enum eScreenID
    {
        LenhHoanChuyenTien = CitadMenuID.TaoLenhHoanChuyen,
        TaoTraLoiLenhChuyenNoKhongXacNhan = CitadMenuID.TaoTraLoiLenhChuyenNoDen
    }

    /// <summary>Screen (menu) IDs passed to the access checks of clsCommon.</summary>
    public enum UserRight
    {
        ViewIncoming = CitadMenuID.KiemSoatLenhChuyenDen
    }

    /// <summary>
    /// PROCESS of a new outgoing order: 2 when a maker makes it, 3 when a checker does, as
    /// frmDetailOrg's other create path sets them.
    /// </summary>
    public enum PROCESS
    {
        NOT_YET_APPROVE = 2,
        NOT_YET_SEND = 3
    }
}
