// Part of the stand-ins for the Oracle client libraries (Oracle.DataAccess and
// System.Data.OracleClient; both compile this file): turns the Oracle connection strings, SQL text,
// parameter names and error messages the programs use into what MySqlConnector and MariaDB (run in
// sql_mode=ORACLE by scripts/db.sh) take and give.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
using System.Text.RegularExpressions;
using MySqlConnector;

namespace OracleStandIn
{
    internal static class OracleToMySql
    {
        /// <summary>
        /// "Data Source=host:port/schema;User Id=u;Password=p" (any key order, blanks round '=',
        /// the other Oracle keys ignored). The data source may be "//host:port/schema",
        /// "host:port/schema", "host/schema" or a bare schema name on 127.0.0.1.
        /// </summary>
        public static string ConnectionString(string oracle)
        {
            MySqlConnectionStringBuilder b = new MySqlConnectionStringBuilder();
            b.Server = "127.0.0.1";
            foreach (string part in (oracle ?? "").Split(';'))
            {
                int eq = part.IndexOf('=');
                if (eq < 0) continue;
                string key = part.Substring(0, eq).Trim().ToLowerInvariant();
                string value = part.Substring(eq + 1).Trim();
                switch (key)
                {
                    case "data source":
                        string ds = value.TrimStart('/');
                        int slash = ds.IndexOf('/');
                        if (slash >= 0)
                        {
                            string host = ds.Substring(0, slash);
                            int colon = host.IndexOf(':');
                            if (colon >= 0)
                            {
                                b.Port = uint.Parse(host.Substring(colon + 1));
                                host = host.Substring(0, colon);
                            }
                            b.Server = host;
                            ds = ds.Substring(slash + 1);
                        }
                        b.Database = ds;
                        break;
                    case "user id":
                        b.UserID = value;
                        break;
                    case "password":
                        b.Password = value;
                        break;
                }
            }
            b.SslMode = MySqlSslMode.None;
            b.CharacterSet = "utf8mb4";
            // An Oracle command runs in the connection's transaction whether or not it carries it.
            b.IgnoreCommandTransaction = true;
            b.ConvertZeroDateTime = true;
            return b.ConnectionString;
        }

        private static readonly Regex ToChar = new Regex(@"\bTO_CHAR\s*\(\s*$", RegexOptions.IgnoreCase);

        /// <summary>Names that Oracle lets a column have and that MariaDB reserves.</summary>
        private static readonly HashSet<string> Reserved = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "CONDITION" };

        /// <summary>
        /// Oracle bind variables ":name" become "@name" (outside quoted text); TO_CHAR with one
        /// argument, which MariaDB refuses for numbers, becomes the stored function ORA_TO_CHAR;
        /// a column name that MariaDB reserves is quoted.
        /// </summary>
        public static string Sql(string sql)
        {
            if (sql == null) return null;
            StringBuilder sb = new StringBuilder(sql.Length);
            for (int i = 0; i < sql.Length; i++)
            {
                char c = sql[i];
                if (c == '\'' || c == '"')
                {
                    int end = sql.IndexOf(c, i + 1);
                    while (end >= 0 && end + 1 < sql.Length && sql[end + 1] == c) end = sql.IndexOf(c, end + 2);
                    if (end < 0) end = sql.Length - 1;
                    sb.Append(sql, i, end - i + 1);
                    i = end;
                }
                else if (c == ':' && i + 1 < sql.Length && (char.IsLetterOrDigit(sql[i + 1]) || sql[i + 1] == '_')
                         && (i == 0 || sql[i - 1] != ':'))
                {
                    sb.Append('@');
                }
                else if (char.IsLetter(c) && (i == 0 || !(char.IsLetterOrDigit(sql[i - 1]) || sql[i - 1] == '_' || sql[i - 1] == ':' || sql[i - 1] == '@')))
                {
                    int end = i;
                    while (end < sql.Length && (char.IsLetterOrDigit(sql[end]) || sql[end] == '_')) end++;
                    string word = sql.Substring(i, end - i);
                    sb.Append(Reserved.Contains(word) ? "\"" + word + "\"" : word);
                    i = end - 1;
                }
                else
                {
                    sb.Append(c);
                    if (c == '(' && ToChar.IsMatch(sb.ToString()) && !HasTopLevelComma(sql, i + 1))
                    {
                        Match m = ToChar.Match(sb.ToString());
                        sb.Insert(m.Index, "ORA_");
                    }
                }
            }
            return sb.ToString();
        }

        private static bool HasTopLevelComma(string sql, int from)
        {
            int depth = 0;
            for (int i = from; i < sql.Length; i++)
            {
                char c = sql[i];
                if (c == '\'' || c == '"')
                {
                    int end = sql.IndexOf(c, i + 1);
                    if (end < 0) return false;
                    i = end;
                }
                else if (c == '(') depth++;
                else if (c == ')') { if (depth-- == 0) return false; }
                else if (c == ',' && depth == 0) return true;
            }
            return false;
        }

        /// <summary>A parameter name without the Oracle ':' (or '@') in front.</summary>
        public static string ParameterName(string name)
        {
            return string.IsNullOrEmpty(name) ? name : name.TrimStart(':', '@');
        }

        /// <summary>
        /// The Oracle error code for a MariaDB error the programs test for by its "ORA-" code in
        /// the message (missing table or sequence); other errors keep MariaDB's message.
        /// </summary>
        public static Exception Error(MySqlException ex)
        {
            string ora = null;
            switch (ex.Number)
            {
                case 1146: ora = "ORA-00942"; break;
                case 4091: ora = "ORA-02289"; break;
            }
            return ora == null ? (Exception)ex : new InvalidOperationException(ora + ": " + ex.Message, ex);
        }
    }

    /// <summary>The parameter list of both client stand-ins: names match with or without their ":" / "@".</summary>
    public abstract class ParameterCollection<T> : DbParameterCollection where T : DbParameter
    {
        private readonly List<T> _items = new List<T>();

        public override int Count { get { return _items.Count; } }
        public override object SyncRoot { get { return ((ICollection)_items).SyncRoot; } }

        public override int Add(object value)
        {
            _items.Add((T)value);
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
            return _items.Contains((T)value);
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
            return _items.IndexOf((T)value);
        }

        public override int IndexOf(string parameterName)
        {
            string name = OracleToMySql.ParameterName(parameterName);
            return _items.FindIndex(p => string.Equals(OracleToMySql.ParameterName(p.ParameterName), name, StringComparison.OrdinalIgnoreCase));
        }

        public override void Insert(int index, object value)
        {
            _items.Insert(index, (T)value);
        }

        public override void Remove(object value)
        {
            _items.Remove((T)value);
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
            _items[index] = (T)value;
        }

        protected override void SetParameter(string parameterName, DbParameter value)
        {
            _items[IndexOf(parameterName)] = (T)value;
        }
    }

    /// <summary>A parameter of either stand-in, as MySqlConnector takes it.</summary>
    internal interface IStandInParameter
    {
        MySqlParameter ToMySql();
    }

    /// <summary>The command of both client stand-ins: each execution runs the Oracle SQL text, with
    /// ":name" bind variables, as a MySqlConnector command on the connection's MariaDB session.</summary>
    public abstract class CommandBase : DbCommand
    {
        private int _commandTimeout = 30;
        private CommandType _commandType = CommandType.Text;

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

        internal abstract MySqlConnection InnerConnection { get; }
        internal abstract MySqlTransaction InnerTransaction { get; }

        public override void Cancel()
        {
        }

        public override void Prepare()
        {
        }

        /// <summary>The reader that gives the command's columns as Oracle's clients do.</summary>
        internal virtual StandInDataReader Reader(MySqlDataReader inner)
        {
            return new StandInDataReader(inner, CommandText);
        }

        private MySqlCommand Build()
        {
            MySqlCommand command = new MySqlCommand(OracleToMySql.Sql(CommandText), InnerConnection);
            command.Transaction = InnerTransaction;
            command.CommandTimeout = _commandTimeout;
            command.CommandType = _commandType;
            foreach (IStandInParameter parameter in DbParameterCollection)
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
                    return StandInDataReader.Value(command.ExecuteScalar());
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
                return Reader(Build().ExecuteReader(behavior));
            }
            catch (MySqlException ex)
            {
                throw OracleToMySql.Error(ex);
            }
        }
    }
}
