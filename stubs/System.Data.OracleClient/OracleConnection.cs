// Stands in for System.Data.OracleClient.OracleConnection and OracleTransaction: a MySqlConnector
// connection opened from the Oracle connection string, and its transaction (see ConnectionBase).
using System.Data;
using System.Data.Common;
using MySqlConnector;
using OracleStandIn;

namespace System.Data.OracleClient
{
    public sealed class OracleConnection : ConnectionBase
    {
        public OracleConnection()
        {
        }

        public OracleConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public new OracleTransaction BeginTransaction()
        {
            return (OracleTransaction)BeginDbTransaction(IsolationLevel.ReadCommitted);
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            return new OracleTransaction(this, Inner.BeginTransaction(isolationLevel));
        }

        protected override DbCommand CreateDbCommand()
        {
            return new OracleCommand(null, this);
        }
    }

    public sealed class OracleTransaction : TransactionBase
    {
        internal OracleTransaction(OracleConnection connection, MySqlTransaction inner) : base(connection, inner)
        {
        }
    }
}
