// Stands in for Oracle.DataAccess.Client.OracleParameter, OracleParameterCollection and OracleDbType
// (ODP.NET): the values a command hands on to MySqlConnector under the name without ':'.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using MySqlConnector;
using OracleStandIn;

namespace Oracle.DataAccess.Client
{
    /// <summary>The members NHibernate's Oracle driver looks up by name when it starts.</summary>
    public enum OracleDbType
    {
        BinaryDouble,
        BinaryFloat,
        Blob,
        NChar,
        NVarchar2,
        RefCursor,
        XmlType
    }

    public sealed class OracleParameter : DbParameter, IStandInParameter
    {
        private DbType? _dbType;

        public OracleParameter()
        {
        }

        public OracleParameter(string parameterName, object value)
        {
            ParameterName = parameterName;
            Value = value;
        }

        /// <summary>NHibernate sets it for a few column kinds; MariaDB needs only DbType.</summary>
        public OracleDbType OracleDbType { get; set; }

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
            MySqlParameter parameter = new MySqlParameter(OracleToMySql.ParameterName(ParameterName), Value ?? DBNull.Value);
            if (_dbType.HasValue) parameter.DbType = _dbType.Value;
            parameter.Direction = Direction;
            return parameter;
        }
    }

    public sealed class OracleParameterCollection : ParameterCollection<OracleParameter>
    {
    }
}
