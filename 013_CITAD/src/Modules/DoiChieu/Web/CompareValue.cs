namespace CITAD.Modules.DoiChieu.Web
{
    /// <summary>Totals of one reconciliation of the bank's (CI) transactions with the central server's (RPC).</summary>
    public class CompareValue
    {
        public int TotalRPC;
        public int TotalCI;
        public decimal DebitRPC;
        public decimal DebitCI;
        public decimal CreditRPC;
        public decimal CreditCI;
        public int RPCNotCI;
        public int CINotRPC;
        public int NotCompare;
    }
}
