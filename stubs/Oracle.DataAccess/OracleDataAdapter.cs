// Stands in for Oracle.DataAccess.Client.OracleDataAdapter and OracleDataReader (ODP.NET). The
// adapter fills through its select command (an OracleCommand); readers come from MySqlConnector.
using System.Data.Common;

namespace Oracle.DataAccess.Client
{
    public sealed class OracleDataAdapter : DbDataAdapter
    {
        public OracleDataAdapter()
        {
        }
    }

    /// <summary>NHibernate's Oracle driver looks this type and its property up when it starts.</summary>
    public abstract class OracleDataReader : DbDataReader
    {
        public bool SuppressGetDecimalInvalidCastException { get; set; }
    }
}
