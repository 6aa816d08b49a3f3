using System;

namespace CITAD.Modules.BangKeGiaoDichTrongNgay.Web
{
    /// <summary>Debit and credit totals and counts of the reconciliation part of report BM18 (kept in Session).</summary>
    [Serializable]
    public class BM18_PART2
    {
        public decimal TONG_NO;
        public decimal TONG_CO;
        public long SO_MON_NO;
        public long SO_MON_CO;
    }
}
