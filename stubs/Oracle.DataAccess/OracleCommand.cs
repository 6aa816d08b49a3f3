// Stands in for Oracle.DataAccess.Client.OracleCommand (ODP.NET): each execution runs the Oracle SQL
// text, with ":name" bind variables, as a MySqlConnector command on the connection's MariaDB session.
using System.Data;
using System.Data.Common;
using MySqlConnector;
using OracleStandIn;

namespace Oracle.DataAccess.Client
{
    public sealed class OracleCommand : CommandBase
    {
        private OracleConnection _connection;
        private OracleTransaction _transaction;
        private readonly OracleParameterCollection _parameters = new OracleParameterCollection();

        public OracleCommand()
        {
        }

        /// <summary>NHibernate sets it; parameters are always matched by name here.</summary>
        public bool BindByName { get; set; }

        protected override DbConnection DbConnection
        {
            get { return _connection; }
            set { _connection = (OracleConnection)value; }
        }

        protected override DbTransaction DbTransaction
        {
            get { return _transaction; }
            set { _transaction = (OracleTransaction)value; }
        }

        protected override DbParameterCollection DbParameterCollection { get { return _parameters; } }

        protected override DbParameter CreateDbParameter()
        {
            return new OracleParameter();
        }

        internal override MySqlConnection InnerConnection { get { return _connection == null ? null : _connection.Inner; } }
        internal override MySqlTransaction InnerTransaction { get { return _transaction == null ? null : _transaction.Inner; } }

        internal override StandInDataReader Reader(MySqlDataReader inner)
        {
            return new OracleDataReader(inner, CommandText);
        }
    }
}
