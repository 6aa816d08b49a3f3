/*
 * Runs hand-written SQL on the ADO.NET connection behind the current context's NHibernate session
 * and returns query results as a DataSet or an affected-row count; it also tests database
 * connectivity. The database kind is worked out once, at construction, from the session factory's
 * dialect, and it selects either SqlDataAdapter or an Oracle adapter loaded by reflection. Each
 * execute method joins the session's transaction, beginning one on the session if it reports none,
 * and never commits, so the caller finishes the work elsewhere. Errors are logged and swallowed:
 * queries return an empty DataSet and ExecuteNonQuery returns -1.
 */
#region

using System;
using System.Data;
using System.Data.SqlClient;
using CITAD.CommonLog;
using NHibernate.Util;

#endregion

namespace CITAD.Data
{
    public class clsDAL
    {
        //Variables
        private eDataBaseType _DBType;

        /// <summary>
        /// Constructor
        /// Lấy thông tin database
        /// </summary>
        public clsDAL()
        {
            // Detection calls GetSession, so constructing clsDAL opens the context's session and,
            // on first use, builds the session factory.
            _DBType = fcnGetDatabaseType();
        }

        /// <summary>
        /// Lấy thông tin database đang connect đến
        /// </summary>
        /// <returns></returns>
        private eDataBaseType fcnGetDatabaseType()
        {
            // Kept when the dialect name matches none of the cases below.
            eDataBaseType _eType = eDataBaseType.MSSQL;
            // Example: NHibernate.Dialect.Oracle10gDialect, which InitSessionFactory sets for
            // ORACLE, maps to ORACLE. A name outside the four cases keeps MSSQL.
            string _strDB = ((NHibernate.Engine.ISessionFactoryImplementor)NHibernateSession.SessionFactory).Dialect.ToString();
            switch (_strDB)
            {
                case "NHibernate.Dialect.MsSql2000Dialect":
                    _eType = eDataBaseType.MSSQL;
                    break;
                case "NHibernate.Dialect.MsSql2005Dialect":
                    _eType = eDataBaseType.MSSQL;
                    break;
                case "NHibernate.Dialect.Oracle10gDialect":
                    _eType = eDataBaseType.ORACLE;
                    break;
                case "NHibernate.Dialect.Oracle9Dialect":
                    _eType = eDataBaseType.ORACLE;
                    break;
            }
            return _eType;
        }

        public eDataBaseType DataBaseType
        {
            set { _DBType = fcnGetDatabaseType(); }
            get { return _DBType; }
        }

        private NHibernate.ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }

        #region Public Methods

        /// <summary>
        /// Fills a DataSet from a query using the type detected at construction. On any error the
        /// DataSet comes back with no tables, and fcnCheckConnection reads that as failure.
        /// </summary>
        public DataSet fcnExecQuery(string i_strSQL)
        {
            DataSet m_Data = new DataSet();
            try
            {
                NHibernate.ITransaction objTrans;
                eDataBaseType dbtype = DataBaseType;
                // A transaction begun here is started on the session directly and is not stored in
                // NHibernateSessionManager's slot, so HasOpenTransaction there does not report it.
                if (NHibernateSession.Transaction == null)
                {
                    objTrans = NHibernateSession.BeginTransaction();
                }
                else
                {
                    objTrans = NHibernateSession.Transaction;
                }
                IDbCommand cmd = NHibernateSession.Connection.CreateCommand();
                cmd.Connection = NHibernateSession.Connection;

                // SqlClient requires a command on a connection with a pending transaction to carry
                // that transaction, so Enlist attaches the NHibernate transaction's ADO.NET
                // transaction to this command.
                objTrans.Enlist((System.Data.Common.DbCommand)cmd);
                cmd.CommandText = i_strSQL;
                switch (dbtype)
                {
                    case eDataBaseType.MSSQL:
                        SqlDataAdapter da = new SqlDataAdapter();
                        da.SelectCommand = cmd as SqlCommand;
                        // On SQL Server the rows go into a table named SQL_TABLE, while the Oracle
                        // branch uses the adapter's default table name, so Tables[0] reads either.
                        da.Fill(m_Data, "SQL_TABLE");
                        break;
                    case eDataBaseType.ORACLE:
                        // The Oracle adapter type is loaded by name from Oracle.DataAccess at run
                        // time, so the code needs no compile-time reference to that assembly.
                        Type type = ReflectHelper.TypeFromAssembly(
                            "Oracle.DataAccess.Client.OracleDataAdapter", "Oracle.DataAccess", false);
                        IDbDataAdapter odr = (IDbDataAdapter) Activator.CreateInstance(type);
                        odr.SelectCommand = cmd;
                        odr.Fill(m_Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                // Only the message is logged and the exception is swallowed, so callers see an
                // empty DataSet.
                clsCommonLog.fcnWriteLogFile("CITAD.Core.DataAccess.fcnExecQuery",
                                             ex.Message);
            }

            return m_Data;
        }

        /// <summary>
        /// Works like the overload above but uses the caller's database type instead of the
        /// detected one, so a mismatched type picks the other adapter.
        /// </summary>
        public DataSet fcnExecQuery(string i_strSQL, eDataBaseType i_eDBType)
        {
            DataSet m_Data = new DataSet();
            try
            {
                NHibernate.ITransaction objTrans;
                if (NHibernateSession.Transaction == null)
                {
                    objTrans = NHibernateSession.BeginTransaction();
                }
                else
                {
                    objTrans = NHibernateSession.Transaction;
                }
                IDbCommand cmd = NHibernateSession.Connection.CreateCommand();
                cmd.Connection = NHibernateSession.Connection;

                objTrans.Enlist((System.Data.Common.DbCommand)cmd);
                cmd.CommandText = i_strSQL;
                switch (i_eDBType)
                {
                    case eDataBaseType.MSSQL:
                        SqlDataAdapter da = new SqlDataAdapter();
                        da.SelectCommand = cmd as SqlCommand;
                        da.Fill(m_Data, "SQL_TABLE");
                        break;
                    case eDataBaseType.ORACLE:
                        Type type = ReflectHelper.TypeFromAssembly(
                            "Oracle.DataAccess.Client.OracleDataAdapter", "Oracle.DataAccess", false);
                        IDbDataAdapter odr = (IDbDataAdapter) Activator.CreateInstance(type);
                        odr.SelectCommand = cmd;
                        odr.Fill(m_Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                clsCommonLog.fcnWriteLogFile("CITAD.Core.DataAccess.fcnExecQuery",
                                             ex.Message);
            }

            return m_Data;
        }

        /// <summary>
        /// - 01/04/2014
        /// - Hàm thực thi một câu  INSERT, UPDATE hoặc DELETE. Trả về số lượng bản ghi bị ảnh hướng (số bản ghi đã thêm, đã xóa hoặc đã update)
        /// </summary>
        /// <param name="i_strSQL"></param>
        /// <returns></returns>
        public int ExecuteNonQuery(string i_strSQL)
        {
            // Stays -1 when anything fails. ADO.NET also returns -1 for statements that report no
            // row count, so -1 alone does not separate the two.
            int recordsAffected = -1;
            try
            {
                NHibernate.ITransaction objTrans;
                if (NHibernateSession.Transaction == null)
                {
                    objTrans = NHibernateSession.BeginTransaction();
                }
                else
                {
                    objTrans = NHibernateSession.Transaction;
                }
                IDbCommand cmd = NHibernateSession.Connection.CreateCommand();

                cmd.Connection = NHibernateSession.Connection;

                objTrans.Enlist((System.Data.Common.DbCommand)cmd);
                cmd.CommandText = i_strSQL;
                // Runs inside the session's transaction and is not committed here; the change
                // stays pending until that transaction commits.
                recordsAffected = cmd.ExecuteNonQuery();


            }
            catch (Exception ex)
            {
                clsCommonLog.fcnWriteLogFile("CITAD.Core.DataAccess.ExecuteNonQuery",
                                             ex.Message);
            }

            return recordsAffected;
        }

        /// <summary>
        /// - 04/06/2014 
        /// - Hàm check kết nối đến CSDL
        /// </summary>
        /// <param name="i_strConnectionString"></param>
        /// <param name="dbType"></param>
        /// <returns></returns>
        public bool CheckConnection(string i_strConnectionString, eDataBaseType dbType)
        {
            // Opens a separate connection with the given string, outside NHibernate, and reports
            // only whether Open succeeded; the finally block closes the connection in every case.
            bool isConnected = false;
            switch (dbType)
            {
                case eDataBaseType.MSSQL:
                    SqlConnection sqlConn = new SqlConnection(i_strConnectionString);
                    try
                    {
                        sqlConn.Open();
                        isConnected = true;
                    }
                    catch (Exception ex)
                    {
                        isConnected = false;
                    }
                    finally
                    {
                        sqlConn.Close();
                    }
                    break;
                case eDataBaseType.ORACLE:
                    Type type = ReflectHelper.TypeFromAssembly("Oracle.DataAccess.Client.OracleConnection",
                                                               "Oracle.DataAccess", false);
                    IDbConnection oracleConn = (IDbConnection) Activator.CreateInstance(type);

                    try
                    {
                        oracleConn.ConnectionString = i_strConnectionString;
                        oracleConn.Open();
                        isConnected = true;
                    }
                    catch (Exception ex)
                    {
                        isConnected = false;
                    }
                    finally
                    {
                        oracleConn.Close();
                    }
                    break;

                // Any other type leaves the result false.
                default:
                    break;
            }

            return isConnected;
        }

        /// <summary>
        /// Probes the session's own connection by selecting the server date. Because fcnExecQuery
        /// swallows errors, a failure shows up as a DataSet with no tables rather than as an
        /// exception.
        /// </summary>
        public bool fcnCheckConnection()
        {
            try
            {
                bool bRet = false;
                DataSet dtTemp = new DataSet();
                // Compares the enum's name, so the Oracle query runs only when the detected type
                // is ORACLE; every other type uses the SQL Server form.
                if (DataBaseType.ToString() == "ORACLE")
                    dtTemp = fcnExecQuery("SELECT SYSDATE FROM dual");
                else
                    dtTemp = fcnExecQuery("select GETDATE()");
                if (dtTemp.Tables.Count > 0)
                    bRet = true;
                else
                    bRet = false;
                return bRet;
            }
            catch (Exception ex)
            {
                clsCommonLog.fcnWriteLogFile("DataAccess.fcnCheckConnection", ex.Message);
                return false;
            }
        }

        #endregion
    }
}
