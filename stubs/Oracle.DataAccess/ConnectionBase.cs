// The connection and transaction of both Oracle client stand-ins (Oracle.DataAccess and
// System.Data.OracleClient): a MySqlConnector connection opened from the Oracle connection string
// (see OracleToMySql.ConnectionString), and its transaction.
using System.Data;
using System.Data.Common;
using MySqlConnector;

namespace OracleStandIn
{
    public abstract class ConnectionBase : DbConnection
    {
        internal readonly MySqlConnection Inner = new MySqlConnection();
        private string _connectionString = "";

        public override string ConnectionString
        {
            get { return _connectionString; }
            set
            {
                _connectionString = value ?? "";
                Inner.ConnectionString = OracleToMySql.ConnectionString(_connectionString);
            }
        }

        public override string Database { get { return Inner.Database; } }
        public override string DataSource { get { return Inner.DataSource; } }
        public override string ServerVersion { get { return Inner.ServerVersion; } }
        public override ConnectionState State { get { return Inner.State; } }

        public override void ChangeDatabase(string databaseName)
        {
            Inner.ChangeDatabase(databaseName);
        }

        public override void Open()
        {
            try
            {
                Inner.Open();
            }
            catch (MySqlException ex)
            {
                // Only the MariaDB errors that OracleToMySql.Error maps come back with an ORA-
                // code, inside an InvalidOperationException; the rest stay MySqlException, where
                // ODP.NET throws OracleException.
                throw OracleToMySql.Error(ex);
            }
        }

        public override void Close()
        {
            Inner.Close();
        }

        /// <summary>NHibernate reads "ReservedWords" and "DataTypes" when it builds its factory.</summary>
        public override DataTable GetSchema(string collectionName)
        {
            // The collections come from MariaDB through MySqlConnector, so ReservedWords and
            // DataTypes list MariaDB's words and types, unlike ODP.NET, which gives Oracle's.
            return Inner.GetSchema(collectionName);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }

    public abstract class TransactionBase : DbTransaction
    {
        internal readonly MySqlTransaction Inner;
        private readonly DbConnection _connection;

        internal TransactionBase(DbConnection connection, MySqlTransaction inner)
        {
            _connection = connection;
            Inner = inner;
        }

        protected override DbConnection DbConnection { get { return _connection; } }
        public override IsolationLevel IsolationLevel { get { return Inner.IsolationLevel; } }

        public override void Commit()
        {
            Inner.Commit();
        }

        public override void Rollback()
        {
            Inner.Rollback();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }
}
