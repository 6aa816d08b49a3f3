// Part of the stand-ins for the Oracle client libraries (Oracle.DataAccess and
// System.Data.OracleClient; both compile this file): turns the Oracle connection strings, SQL text,
// parameter names and error messages the programs use into what MySqlConnector and MariaDB (run in
// sql_mode=ORACLE by scripts/db.sh) take and give.
using System;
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

        /// <summary>
        /// Oracle bind variables ":name" become "@name" (outside quoted text); TO_CHAR with one
        /// argument, which MariaDB refuses for numbers, becomes the stored function ORA_TO_CHAR.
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
}
