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

    public sealed class OracleParameter : DbParameter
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

        internal MySqlParameter ToMySql()
        {
            MySqlParameter parameter = new MySqlParameter(OracleToMySql.ParameterName(ParameterName), Value ?? DBNull.Value);
            if (_dbType.HasValue) parameter.DbType = _dbType.Value;
            parameter.Direction = Direction;
            return parameter;
        }
    }

    public sealed class OracleParameterCollection : DbParameterCollection
    {
        private readonly List<OracleParameter> _items = new List<OracleParameter>();

        public override int Count { get { return _items.Count; } }
        public override object SyncRoot { get { return ((ICollection)_items).SyncRoot; } }

        public override int Add(object value)
        {
            _items.Add((OracleParameter)value);
            return _items.Count - 1;
        }

        public override void AddRange(Array values)
        {
            foreach (object value in values) Add(value);
        }

        public override void Clear()
        {
            _items.Clear();
        }

        public override bool Contains(object value)
        {
            return _items.Contains((OracleParameter)value);
        }

        public override bool Contains(string value)
        {
            return IndexOf(value) >= 0;
        }

        public override void CopyTo(Array array, int index)
        {
            ((ICollection)_items).CopyTo(array, index);
        }

        public override IEnumerator GetEnumerator()
        {
            return _items.GetEnumerator();
        }

        public override int IndexOf(object value)
        {
            return _items.IndexOf((OracleParameter)value);
        }

        public override int IndexOf(string parameterName)
        {
            string name = OracleToMySql.ParameterName(parameterName);
            return _items.FindIndex(p => string.Equals(OracleToMySql.ParameterName(p.ParameterName), name, StringComparison.OrdinalIgnoreCase));
        }

        public override void Insert(int index, object value)
        {
            _items.Insert(index, (OracleParameter)value);
        }

        public override void Remove(object value)
        {
            _items.Remove((OracleParameter)value);
        }

        public override void RemoveAt(int index)
        {
            _items.RemoveAt(index);
        }

        public override void RemoveAt(string parameterName)
        {
            RemoveAt(IndexOf(parameterName));
        }

        protected override DbParameter GetParameter(int index)
        {
            return _items[index];
        }

        protected override DbParameter GetParameter(string parameterName)
        {
            return _items[IndexOf(parameterName)];
        }

        protected override void SetParameter(int index, DbParameter value)
        {
            _items[index] = (OracleParameter)value;
        }

        protected override void SetParameter(string parameterName, DbParameter value)
        {
            _items[IndexOf(parameterName)] = (OracleParameter)value;
        }
    }
}
