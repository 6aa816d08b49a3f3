// Stands in for Oracle.DataAccess.Client.OracleDataAdapter and OracleDataReader (ODP.NET). The
// adapter fills through its select command (an OracleCommand), whose reader gives the columns as
// ODP.NET does (see StandInDataReader).
using System.Data.Common;
using MySqlConnector;
using OracleStandIn;

namespace Oracle.DataAccess.Client
{
    public sealed class OracleDataAdapter : DbDataAdapter
    {
        public OracleDataAdapter()
        {
        }
    }

    /// <summary>NHibernate's Oracle driver looks this type and its property up when it starts.</summary>
    public sealed class OracleDataReader : StandInDataReader
    {
        internal OracleDataReader(MySqlDataReader inner, string sql) : base(inner, sql)
        {
        }

        public bool SuppressGetDecimalInvalidCastException { get; set; }
    }
}
