// Stands in for System.Data.OracleClient.OracleCommand, OracleDataAdapter, OracleParameter,
// OracleParameterCollection and OracleType: each execution runs the Oracle SQL text, with ":name"
// bind variables, as a MySqlConnector command on the connection's MariaDB session.
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using MySqlConnector;
using OracleStandIn;

namespace System.Data.OracleClient
{
    public sealed class OracleCommand : CommandBase
    {
        private OracleConnection _connection;
        private OracleTransaction _transaction;
        private readonly OracleParameterCollection _parameters = new OracleParameterCollection();

        public OracleCommand()
        {
        }

        public OracleCommand(string commandText, OracleConnection connection)
        {
            CommandText = commandText;
            _connection = connection;
        }

        public new OracleConnection Connection
        {
            get { return _connection; }
            set { _connection = value; }
        }

        /// <summary>
        /// No check against the connection's pending transaction is made; System.Data.OracleClient
        /// throws when they differ, while here the command runs in the connection's transaction
        /// either way.
        /// </summary>
        public new OracleTransaction Transaction
        {
            get { return _transaction; }
            set { _transaction = value; }
        }

        public new OracleParameterCollection Parameters { get { return _parameters; } }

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
    }

    public sealed class OracleDataAdapter : DbDataAdapter
    {
        public OracleDataAdapter()
        {
        }

        public OracleDataAdapter(OracleCommand selectCommand)
        {
            SelectCommand = selectCommand;
        }

        public OracleDataAdapter(string selectCommandText, OracleConnection selectConnection)
        {
            SelectCommand = new OracleCommand(selectCommandText, selectConnection);
        }
    }

    /// <summary>The Oracle column kind a parameter is declared with (DBTools passes its number); the
    /// value alone is handed on.</summary>
    public enum OracleType
    {
    }

    public sealed class OracleParameter : DbParameter, IStandInParameter
    {
        private DbType? _dbType;

        public OracleParameter()
        {
        }

        public OracleParameter(string name, object value)
        {
            ParameterName = name;
            Value = value;
        }

        /// <summary>
        /// OracleType and Size are only stored, and ToMySql sends neither, while
        /// System.Data.OracleClient binds by them.
        /// </summary>
        public OracleParameter(string name, OracleType oracleType, int size)
        {
            ParameterName = name;
            OracleType = oracleType;
            Size = size;
        }

        public OracleType OracleType { get; set; }

        public override DbType DbType
        {
            get { return _dbType ?? DbType.String; }
            set { _dbType = value; }
        }

        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
        public override bool IsNullable { get; set; }
        public override string ParameterName { get; set; }
        public override int Size { get; set; }
        public override string SourceColumn { get; set; }
        public override bool SourceColumnNullMapping { get; set; }
        public override object Value { get; set; }

        public override void ResetDbType()
        {
            _dbType = null;
        }

        MySqlParameter IStandInParameter.ToMySql()
        {
            // An output or return value stays in this new MySqlParameter and never reaches Value,
            // while System.Data.OracleClient fills Value after execution.
            MySqlParameter parameter = new MySqlParameter(OracleToMySql.ParameterName(ParameterName), Value ?? DBNull.Value);
            if (_dbType.HasValue) parameter.DbType = _dbType.Value;
            parameter.Direction = Direction;
            return parameter;
        }
    }

    public sealed class OracleParameterCollection : ParameterCollection<OracleParameter>
    {
        public OracleParameter Add(OracleParameter value)
        {
            Add((object)value);
            return value;
        }
    }
}
