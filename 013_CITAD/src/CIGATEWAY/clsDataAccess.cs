using System;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using NHibernate.Util;

namespace CIGATEWAY
{
    /// <summary>
    /// Plain SQL on the gateway database: the one that the web.config keys server_gtw,
    /// initial_catalog_gtw, user_id_gtw and password_gtw (encrypted) name, of the same kind as the
    /// main database (key dialect). Each call opens its own connection and closes it; errors are
    /// thrown to the caller.
    /// </summary>
    public class clsDataAccess
    {
        private readonly bool m_blnOracle;
        private readonly string m_strConnectionString;

        public clsDataAccess()
        {
            string strServer = ConfigurationManager.AppSettings["server_gtw"];
            string strCatalog = ConfigurationManager.AppSettings["initial_catalog_gtw"];
            string strUser = ConfigurationManager.AppSettings["user_id_gtw"];
            string strPassword = CITAD.MaHoa.clsMaHoa.Decrypt((ConfigurationManager.AppSettings["password_gtw"] + "").Trim(), true);
            m_blnOracle = (ConfigurationManager.AppSettings["dialect"] + "").ToUpper() == "ORACLE";
            // The same connection strings as the Config page tests the gateway database with.
            if (m_blnOracle)
                m_strConnectionString = "Data Source =" + strCatalog + ";Password=" + strPassword + ";Persist Security Info=True;User ID=" + strUser;
            else
                m_strConnectionString = "Data Source=" + strServer + ";Initial Catalog=" + strCatalog + ";User ID=" + strUser + "; pwd = " + strPassword;
        }

        public DataSet ExecuteDataSet(string i_strSQL)
        {
            DataSet dstResult = new DataSet();
            using (IDbConnection objConn = fcnOpen())
            {
                IDbDataAdapter objAdapter = m_blnOracle
                    ? (IDbDataAdapter)Activator.CreateInstance(ReflectHelper.TypeFromAssembly("Oracle.DataAccess.Client.OracleDataAdapter", "Oracle.DataAccess", true))
                    : new SqlDataAdapter();
                objAdapter.SelectCommand = fcnCommand(objConn, i_strSQL);
                objAdapter.Fill(dstResult);
            }
            return dstResult;
        }

        public int ExcuteNonQuery(string i_strSQL)
        {
            using (IDbConnection objConn = fcnOpen())
            {
                return fcnCommand(objConn, i_strSQL).ExecuteNonQuery();
            }
        }

        private IDbConnection fcnOpen()
        {
            // Oracle's client is loaded by name, as 009 loads it, so it is needed only in Oracle mode.
            IDbConnection objConn = m_blnOracle
                ? (IDbConnection)Activator.CreateInstance(ReflectHelper.TypeFromAssembly("Oracle.DataAccess.Client.OracleConnection", "Oracle.DataAccess", true))
                : new SqlConnection();
            objConn.ConnectionString = m_strConnectionString;
            objConn.Open();
            return objConn;
        }

        private static IDbCommand fcnCommand(IDbConnection i_objConn, string i_strSQL)
        {
            IDbCommand objCmd = i_objConn.CreateCommand();
            objCmd.CommandText = i_strSQL;
            return objCmd;
        }
    }
}
