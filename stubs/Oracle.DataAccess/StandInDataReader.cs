// Part of the stand-ins for the Oracle client libraries (Oracle.DataAccess and
// System.Data.OracleClient; both compile this file): the reader of a MySqlConnector command, giving
// its columns as Oracle's clients do. Oracle stores an unquoted name in upper case ("0 AS No" is
// read as NO), a quoted one as written; every number is a NUMBER, read as Decimal.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using MySqlConnector;

namespace OracleStandIn
{
    public class StandInDataReader : DbDataReader
    {
        private readonly MySqlDataReader _inner;
        private readonly HashSet<string> _quoted = new HashSet<string>(StringComparer.Ordinal);

        internal StandInDataReader(MySqlDataReader inner, string sql)
        {
            _inner = inner;
            string text = sql ?? "";
            for (int i = 0; i < text.Length; i++)
            {
                char c = text[i];
                if (c != '\'' && c != '"') continue;
                int end = text.IndexOf(c, i + 1);
                if (end < 0) break;
                if (c == '"') _quoted.Add(text.Substring(i + 1, end - i - 1));
                i = end;
            }
        }

        /// <summary>Oracle's NUMBER, which its clients read as Decimal.</summary>
        internal static bool IsNumber(Type type)
        {
            switch (Type.GetTypeCode(type))
            {
                case TypeCode.SByte: case TypeCode.Byte: case TypeCode.Int16: case TypeCode.UInt16:
                case TypeCode.Int32: case TypeCode.UInt32: case TypeCode.Int64: case TypeCode.UInt64:
                case TypeCode.Single: case TypeCode.Double: case TypeCode.Decimal:
                    return true;
            }
            return false;
        }

        /// <summary>A value as Oracle's clients give it: a number as Decimal.</summary>
        internal static object Value(object value)
        {
            return value != null && !(value is DBNull) && IsNumber(value.GetType()) ? Convert.ToDecimal(value) : value;
        }

        public override string GetName(int ordinal)
        {
            string name = _inner.GetName(ordinal);
            // Case comes only from this command's text: a column created with a quoted mixed-case
            // name but selected unquoted comes back upper-cased here, while Oracle keeps its
            // stored case.
            return _quoted.Contains(name) ? name : name.ToUpperInvariant();
        }

        public override Type GetFieldType(int ordinal)
        {
            Type type = _inner.GetFieldType(ordinal);
            // Every MariaDB number type, doubles included, reads as decimal, while ODP.NET gives
            // double and float for BINARY_DOUBLE and BINARY_FLOAT.
            return IsNumber(type) ? typeof(decimal) : type;
        }

        public override object GetValue(int ordinal)
        {
            return Value(_inner.GetValue(ordinal));
        }

        public override int GetValues(object[] values)
        {
            int count = Math.Min(values.Length, FieldCount);
            for (int i = 0; i < count; i++) values[i] = GetValue(i);
            return count;
        }

        public override int GetOrdinal(string name)
        {
            for (int i = 0; i < FieldCount; i++)
                if (GetName(i) == name) return i;
            for (int i = 0; i < FieldCount; i++)
                if (string.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase)) return i;
            throw new IndexOutOfRangeException(name);
        }

        /// <summary>DataTable.Load and a fill with keys read the names and types from here.</summary>
        public override DataTable GetSchemaTable()
        {
            DataTable schema = _inner.GetSchemaTable();
            if (schema == null) return null;
            for (int i = 0; i < schema.Rows.Count; i++)
            {
                // Only ColumnName and DataType are rewritten; other schema columns, such as
                // ProviderType and NumericPrecision, stay as MySqlConnector reports them rather
                // than ODP.NET's Oracle values.
                schema.Rows[i]["ColumnName"] = GetName(i);
                schema.Rows[i]["DataType"] = GetFieldType(i);
            }
            return schema;
        }

        public override object this[int ordinal] { get { return GetValue(ordinal); } }
        public override object this[string name] { get { return GetValue(GetOrdinal(name)); } }
        public override int Depth { get { return _inner.Depth; } }
        public override int FieldCount { get { return _inner.FieldCount; } }
        public override bool HasRows { get { return _inner.HasRows; } }
        public override bool IsClosed { get { return _inner.IsClosed; } }
        public override int RecordsAffected { get { return _inner.RecordsAffected; } }

        public override bool Read() { return _inner.Read(); }
        public override bool NextResult() { return _inner.NextResult(); }
        public override void Close() { _inner.Close(); }
        public override System.Collections.IEnumerator GetEnumerator() { return new DbEnumerator(this); }
        public override string GetDataTypeName(int ordinal) { return _inner.GetDataTypeName(ordinal); }
        public override bool IsDBNull(int ordinal) { return _inner.IsDBNull(ordinal); }
        public override bool GetBoolean(int ordinal) { return Convert.ToBoolean(GetValue(ordinal)); }
        public override byte GetByte(int ordinal) { return Convert.ToByte(GetValue(ordinal)); }
        public override short GetInt16(int ordinal) { return Convert.ToInt16(GetValue(ordinal)); }
        public override int GetInt32(int ordinal) { return Convert.ToInt32(GetValue(ordinal)); }
        public override long GetInt64(int ordinal) { return Convert.ToInt64(GetValue(ordinal)); }
        public override float GetFloat(int ordinal) { return Convert.ToSingle(GetValue(ordinal)); }
        public override double GetDouble(int ordinal) { return Convert.ToDouble(GetValue(ordinal)); }
        public override decimal GetDecimal(int ordinal) { return Convert.ToDecimal(GetValue(ordinal)); }
        public override char GetChar(int ordinal) { return _inner.GetChar(ordinal); }
        public override DateTime GetDateTime(int ordinal) { return _inner.GetDateTime(ordinal); }
        public override Guid GetGuid(int ordinal) { return _inner.GetGuid(ordinal); }
        public override string GetString(int ordinal) { return _inner.GetString(ordinal); }

        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
        {
            return _inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length);
        }

        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
        {
            return _inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _inner.Dispose();
            base.Dispose(disposing);
        }
    }
}
