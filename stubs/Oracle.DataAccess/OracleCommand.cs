// Stands in for Oracle.DataAccess.Client.OracleCommand (ODP.NET): each execution runs the Oracle SQL
// text, with ":name" bind variables, as a MySqlConnector command on the connection's MariaDB session.
using System.Data;
using System.Data.Common;
using MySqlConnector;
using OracleStandIn;

namespace Oracle.DataAccess.Client
{
    public sealed class OracleCommand : DbCommand
    {
        private OracleConnection _connection;
        private OracleTransaction _transaction;
        private readonly OracleParameterCollection _parameters = new OracleParameterCollection();
        private int _commandTimeout = 30;
        private CommandType _commandType = CommandType.Text;

        public OracleCommand()
        {
        }

        /// <summary>NHibernate sets it; parameters are always matched by name here.</summary>
        public bool BindByName { get; set; }

        public override string CommandText { get; set; }

        public override int CommandTimeout
        {
            get { return _commandTimeout; }
            set { _commandTimeout = value; }
        }

        public override CommandType CommandType
        {
            get { return _commandType; }
            set { _commandType = value; }
        }

        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }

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

        public override void Cancel()
        {
        }

        public override void Prepare()
        {
        }

        private MySqlCommand Build()
        {
            MySqlCommand command = new MySqlCommand(OracleToMySql.Sql(CommandText), _connection == null ? null : _connection.Inner);
            command.Transaction = _transaction == null ? null : _transaction.Inner;
            command.CommandTimeout = _commandTimeout;
            command.CommandType = _commandType;
            foreach (OracleParameter parameter in _parameters)
                command.Parameters.Add(parameter.ToMySql());
            return command;
        }

        public override int ExecuteNonQuery()
        {
            using (MySqlCommand command = Build())
            {
                try
                {
                    return command.ExecuteNonQuery();
                }
                catch (MySqlException ex)
                {
                    throw OracleToMySql.Error(ex);
                }
            }
        }

        public override object ExecuteScalar()
        {
            using (MySqlCommand command = Build())
            {
                try
                {
                    return command.ExecuteScalar();
                }
                catch (MySqlException ex)
                {
                    throw OracleToMySql.Error(ex);
                }
            }
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
        {
            try
            {
                return Build().ExecuteReader(behavior);
            }
            catch (MySqlException ex)
            {
                throw OracleToMySql.Error(ex);
            }
        }
    }
}
