// Stands in for Oracle.DataAccess.Client.OracleTransaction (ODP.NET): a MySqlConnector transaction
// whose Connection is the Oracle connection that began it (see TransactionBase).
using MySqlConnector;
using OracleStandIn;

namespace Oracle.DataAccess.Client
{
    public sealed class OracleTransaction : TransactionBase
    {
        internal OracleTransaction(OracleConnection connection, MySqlTransaction inner) : base(connection, inner)
        {
        }
    }
}
