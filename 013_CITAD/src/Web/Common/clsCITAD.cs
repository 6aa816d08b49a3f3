/*
 * Holds only compile-time string constants, so nothing here runs, keeps state or needs a call
 * order, and callers read them by name. Because they are const, their values are copied into each
 * assembly that uses them, so changing a value means rebuilding those assemblies.
 */
namespace CITAD.Web.Common
{
    /// <summary>
    /// Names the dashboard (Default.aspx) counts by: the message tables and, per message family,
    /// the service codes (first two letters of MSG_KEY) as a comma list.
    /// </summary>
    public static class clsCITAD
    {
        /// <summary>
        /// Has the same one-letter value that the login page tests CHANGE_PASSWORD_AT_NEXT_LOGIN
        /// for.
        /// </summary>
        public const string T = "T";

        public const string TBLTRANSACTIONMSG_ORG = "TBLTRANSACTIONMSG_ORG";
        public const string TBLPRE_AUTH_DEBITX = "TBLPRE_AUTH_DEBITX";
        public const string TBLCANCEL_TRX = "TBLCANCEL_TRX";
        public const string TBLLETTER_MSG = "TBLLETTER_MSG";
        public const string TBLLETTER_MSGX = "TBLLETTER_MSGX";
        public const string TBLFUND_RETURN = "TBLFUND_RETURN";
        public const string TBLFUND_RETURNX = "TBLFUND_RETURNX";
        public const string TBLINQ_TRX = "TBLINQ_TRX";
        public const string TBLINQ_BALANCE = "TBLINQ_BALANCE";
        public const string TBLINQ_OVERALL_LIMIT = "TBLINQ_OVERALL_LIMIT";
        public const string TBLWARNING_BALANCE = "TBLWARNING_BALANCE";
        public const string TBLWARNING_OVERALL_LIMIT = "TBLWARNING_OVERALL_LIMIT";
        public const string TBLMESSAGE_QUEUE = "TBLMESSAGE_QUEUE";

        /// <summary>
        /// Codes are joined by commas with no spaces, so splitting on commas gives exact codes:
        /// LF_HF_HN gives LF, HF and HN.
        /// </summary>
        public const string LF_HF_HN = "LF,HF,HN";
        public const string PA_HP_PN = "PA,HP,PN";
        public const string LA_LU_HA_HU = "LA,LU,HA,HU";
        public const string LC_HC = "LC,HC";
        public const string LM_HM = "LM,HM";
        public const string LS_HS = "LS,HS";
        public const string LR_HR = "LR,HR";
        public const string LE_HE_LT_HT = "LE,HE,LT,HT";
        public const string LI_HI = "LI,HI";
        /// <summary>
        /// A family with a single code has no comma.
        /// </summary>
        public const string BI = "BI";
        public const string OI = "OI";
        public const string WN = "WN";
    }

    /// <summary>Keys of TBLENV_CONTROL read through clsCommon.fcnGetENVControl.</summary>
    public static class clsSysParam
    {
        public const string strORG_READONLY = "ORG_READONLY";
    }
}
