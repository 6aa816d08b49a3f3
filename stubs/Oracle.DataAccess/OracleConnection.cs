// Stands in for Oracle.DataAccess.Client.OracleConnection (ODP.NET): a MySqlConnector connection
// opened from the Oracle connection string (see ConnectionBase).
using System.Data;
using System.Data.Common;
using OracleStandIn;

namespace Oracle.DataAccess.Client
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

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            // Any isolation level goes on to MariaDB, while ODP.NET accepts only ReadCommitted and
            // Serializable.
            return new OracleTransaction(this, Inner.BeginTransaction(isolationLevel));
        }

        protected override DbCommand CreateDbCommand()
        {
            OracleCommand command = new OracleCommand();
            command.Connection = this;
            return command;
        }
    }
}
