/*
 * Owns the single NHibernate session factory for the process and hands out one session and one
 * transaction per context: per HTTP request when HttpContext.Current exists, otherwise per logical
 * call through CallContext. The factory is built once, on first access to Instance, from
 * appSettings values merged into an in-memory hibernate-configuration document that maps the
 * CITAD.Core assembly. GetSession lazily opens and stores the context's session, and
 * BeginTransaction starts one transaction on it and stores that too. Commit clears only the
 * transaction slot, so the session stays open for more work. Rollback clears both slots and closes
 * the session, so the next GetSession opens a fresh one, and CloseSession flushes and closes
 * whatever session the context holds.
 */
#region

using System;
using System.Configuration;
using System.Runtime.Remoting.Messaging;
using System.Security;
using System.Web;
using System.Xml;
using CITAD.CommonLog;
using NHibernate;
using NHibernate.Cfg;

#endregion

namespace CITAD.Data
{
    ///<summary>
    ///Description: Session management in nhibernate

    ///DateTime: 20/12/2007
    ///</summary>
    public sealed class NHibernateSessionManager
    {
        #region Thread-safe, lazy Singleton

        /// <summary>
        /// This is a thread-safe, lazy singleton.
        /// </summary>
        public static NHibernateSessionManager Instance
        {
            // Reading Nested's field runs its static constructor on first use, so the runtime's
            // type-initialization lock builds the manager lazily and only once per AppDomain.
            get { return Nested.NHibernateSessionManager; }
        }

        /// <summary>
        /// Private so that Nested is the only creator; because the factory is built here, a bad
        /// configuration makes the first access to Instance fail.
        /// </summary>
        private NHibernateSessionManager()
        {
            m_objSessionFactory = null;
            InitSessionFactory();
        }

        /// <summary>
        /// This is a private class that is instantiated the first time it is accessed.  
        /// </summary>
        private class Nested
        {
            //It is also thread-safe
            internal static readonly NHibernateSessionManager NHibernateSessionManager;

            // Explicit static constructor to tell C# compiler
            // not to mark type as beforefieldinit
            static Nested()
            {
                // If this throws, the runtime keeps the failure and every later access to Instance
                // throws TypeInitializationException, so a configuration error lasts until the
                // process restarts.
                NHibernateSessionManager = new NHibernateSessionManager();
            }
        }

        #endregion

        //Session Manager
        private const string TRANSACTION_KEY = "CONTEXT_TRANSACTION";
        /// <summary>
        /// These keys store the current session and transaction in HttpContext.Items or
        /// CallContext; the two slot accessors below use the same pair.
        /// </summary>
        private const string SESSION_KEY = "CONTEXT_SESSION";
        /// <summary>
        /// Built once in InitSessionFactory and shared by all contexts and threads; only the
        /// sessions opened from it are per context.
        /// </summary>
        private ISessionFactory m_objSessionFactory;
        private ISession m_objSession;
        private ITransaction m_objTrans;

        //Database type
        private eDataBaseType m_eDbType;

        /// <summary>
        /// Reads dialect, server, initial_catalog, user_id, password, isolation and default_schema
        /// from appSettings and chooses dialect and driver names from them. It then builds the
        /// factory from an XML string instead of a config file section.
        /// </summary>
        private void InitSessionFactory()
        {
            try
            {
                //Init cac gia tri de tao session factory
                string dialect = "NHibernate.Dialect.MsSql2000Dialect";
                string connection_provider = "NHibernate.Connection.DriverConnectionProvider";
                string connection_driver_class = "NHibernate.Driver.SqlClientDriver";
                string connection_string = "";

                //Nap thong tin tu file config
                AppSettingsReader reader = new AppSettingsReader();
                // The match below ignores case, so 'oracle' or 'MsSql2000' are accepted. Any other
                // value keeps the MsSql2000 defaults but leaves the connection string empty.
                string dbtype = reader.GetValue("dialect", typeof(String)).ToString();
                //
                string dbserver = reader.GetValue("server", typeof(String)).ToString();
                string dbi_catalog = reader.GetValue("initial_catalog", typeof(String)).ToString();
                string user_id = reader.GetValue("user_id", typeof(String)).ToString();
                string pass = reader.GetValue("password", typeof(String)).ToString();
                // The stored value is trimmed and passed through MaHoa.clsMaHoa.Decrypt, so
                // appSettings must hold it in the form that routine reads.
                pass = MaHoa.clsMaHoa.Decrypt(pass.Trim().ToString(), true);

                if (dbtype.ToUpper() == "MSSQL2000")
                {
                    dialect = "NHibernate.Dialect.MsSql2000Dialect";
                    connection_provider = "NHibernate.Connection.DriverConnectionProvider";
                    connection_driver_class = "NHibernate.Driver.SqlClientDriver";
                    // Example: server S, catalog C and user U give Server=S;Initial Catalog=C;User
                    // ID=U;Password=...; with the decrypted password last.
                    connection_string = "Server=" + dbserver + ";Initial Catalog=" + dbi_catalog +
                                              ";User ID=" + user_id + ";Password=" + pass + ";";
                    m_eDbType = eDataBaseType.MSSQL;
                }
                if (dbtype.ToUpper() == "ORACLE")
                {
                    dialect = "NHibernate.Dialect.Oracle10gDialect";
                    connection_provider = "NHibernate.Connection.DriverConnectionProvider";
                    connection_driver_class = "NHibernate.Driver.OracleDataClientDriver";
                    // Oracle uses initial_catalog as the Data Source and ignores server, so for
                    // Oracle that key holds the data source name.
                    connection_string = "Data Source=" + dbi_catalog + ";User Id=" + user_id + ";Password=" +
                                               pass + ";";
                    m_eDbType = eDataBaseType.ORACLE;
                }
                // These two keys are read after the dialect branch but are still required: a
                // missing key makes GetValue throw, and the catch below logs it and rethrows.
                string isolation = reader.GetValue("isolation", typeof(String)).ToString();
                string defaultSchema = reader.GetValue("default_schema", typeof(String)).ToString();
                reader = null;

                //Xay dung co file config
                string strConFig = @"<?xml version='1.0'?>
                <configuration>
                  <configSections>
                    <section name='hibernate-configuration' type='NHibernate.Cfg.ConfigurationSectionHandler, NHibernate'/>
                  </configSections>
                  <hibernate-configuration xmlns='urn:nhibernate-configuration-2.2' >
                    <session-factory>
                      <property name='dialect'><PROPERTY_NAME_DIALECT></property>
                      <property name='connection.provider'><PROPERTY_NAME_CONNECTION_PROVIDER></property>
                      <property name='connection.driver_class'><PROPERTY_NAME_CONNECTION_DRIVER_CLASS></property>
                      <property name='connection.connection_string'><PROPERTY_NAME_CONNECTION_CONNECTION_STRING></property>
                      <property name='connection.isolation'><PROPERTY_NAME_CONNECTION_ISOLATION></property>
                      <property name='default_schema'><PROPERTY_NAME_DEFAULT_SCHEMA></property>
                      <property name='command_timeout'>444</property>
                      <property name='show_sql'>false</property>
                      <mapping assembly='CITAD.Core'/>
                    </session-factory>
                  </hibernate-configuration>
                </configuration>";
                // Configured values are XML-escaped before insertion, so characters such as < or &
                // are kept as text.
                strConFig = strConFig.Replace("<PROPERTY_NAME_DIALECT>", dialect).Replace(
                    "<PROPERTY_NAME_CONNECTION_PROVIDER>", connection_provider).Replace(
                    "<PROPERTY_NAME_CONNECTION_DRIVER_CLASS>", connection_driver_class).Replace(
                    "<PROPERTY_NAME_CONNECTION_CONNECTION_STRING>", SecurityElement.Escape(connection_string)).Replace(
                    "<PROPERTY_NAME_CONNECTION_ISOLATION>", SecurityElement.Escape(isolation)).Replace("<PROPERTY_NAME_DEFAULT_SCHEMA>",
                                                                               SecurityElement.Escape(defaultSchema));
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                // LoadXml throws on malformed text before NHibernate sees it, and that failure
                // goes to the catch below.
                doc.LoadXml(strConFig);

                // NHibernate's Configure takes an XmlReader, so the same string is parsed again
                // here, with DTD processing prohibited on this reader.
                XmlTextReader xmlReader = new XmlTextReader(strConFig, XmlNodeType.Document, null);
                xmlReader.DtdProcessing = DtdProcessing.Prohibit;


                // The mapping assembly entry makes NHibernate load the mappings embedded in
                // CITAD.Core, so each entity type used with BusinessObject must be mapped there.
                m_objSessionFactory = new NHibernate.Cfg.Configuration().Configure(xmlReader).BuildSessionFactory();
            }
            catch (Exception ex)
            {
                // Only the message is logged. The exception then leaves the constructor and
                // reaches Nested's type initializer.
                clsCommonLog.fcnWriteLogFile("CITAD.Core.NHibernateSessionManager.InitSessionFactory", ex.Message);
                throw ex;
            }
        }

        #region NHibernate Session Management

        public ISession GetSession()
        {
            // The public path never passes an interceptor, so sessions are opened with plain
            // OpenSession().
            return GetSession(null);
        }

        private ISession GetSession(IInterceptor i_objInterceptor)
        {
            // Reuses the session already stored for this request or logical call. A new one is
            // opened only when the slot is empty, which includes after CloseSession or Rollback
            // has cleared it.
            ISession session = CurrentSession;
            if (session == null)
            {
                if (i_objInterceptor != null)
                {
                    session = m_objSessionFactory.OpenSession(i_objInterceptor);
                }
                else
                {
                    session = m_objSessionFactory.OpenSession();
                }

                // Once stored, every later GetSession in the same context returns this session, so
                // BusinessObject and clsDAL calls share its first-level cache and connection.
                CurrentSession = session;
            }

            ProjectBase.Utils.Check.Ensure(session != null, "session was null");
            return session;
        }

        private ISession CurrentSession
        {
            get
            {
                if (IsInWebContext())
                {
                    // HttpContext.Items lasts for one request, so web code gets one session per
                    // request.
                    return (ISession) HttpContext.Current.Items[SESSION_KEY];
                }
                else
                {
                    // Outside a web request the slot is CallContext logical data, which belongs to
                    // the current logical call context.
                    return (ISession) CallContext.GetData(SESSION_KEY);
                }
            }
            set
            {
                if (IsInWebContext())
                {
                    HttpContext.Current.Items[SESSION_KEY] = value;
                }
                else
                {
                    CallContext.SetData(SESSION_KEY, value);
                }
            }
        }

        /// <summary>
        /// The storage choice is made again on each call, so code running inside a request and code
        /// running outside one see different sessions.
        /// </summary>
        private bool IsInWebContext()
        {
            return HttpContext.Current != null;
        }

        /// <summary>
        /// Pending changes are flushed before the close, so unsaved entity edits reach the database
        /// even without Commit. The slot is cleared even when the session was already closed.
        /// </summary>
        public void CloseSession()
        {
            ISession session = CurrentSession;
            if (session != null && session.IsOpen)
            {
                session.Flush();
                session.Close();
            }
            CurrentSession = null;
        }

        #endregion

        #region NHibernate Transaction Management

        /// <summary>
        /// Starts at most one transaction per context. A stored transaction is returned as it is;
        /// otherwise one is begun on the context's session and stored.
        /// </summary>
        public ITransaction BeginTransaction()
        {
            try
            {
                ITransaction currentTransaction = CurrentTransaction;
                if (currentTransaction == null)
                {
                    currentTransaction = GetSession().BeginTransaction();

                    CurrentTransaction = currentTransaction;
                }
                if (currentTransaction == null)
                    clsCommonLog.fcnWriteLogFile("CITAD.Core.NHibernateSessionManager.BeginTransaction",
                                                 "Khoi tao không thanh cong transaction connect toi db");
                return currentTransaction;
            }
            catch (Exception ex)
            {
                clsCommonLog.fcnWriteLogFile("CITAD.Core.NHibernateSessionManager.BeginTransaction",
                                             "Lỗi khởi tạo transaction connect tới db " + ex.Message);
                // Failures are logged and returned as null rather than thrown, so callers must
                // check the result to know whether a transaction exists.
                return null;
            }
        }

        /// <summary>
        /// Commits only when HasOpenTransaction is true and otherwise does nothing. On success the
        /// slot is cleared, but the session stays open for reuse.
        /// </summary>
        public void Commit()
        {
            ITransaction currentTransaction = CurrentTransaction;

            try
            {
                if (HasOpenTransaction())
                {
                    // If Commit throws, the slot is not cleared and the exception reaches the
                    // caller.
                    currentTransaction.Commit();
                    CurrentTransaction = null;
                }
            }
            catch (HibernateException ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Rolls back an open transaction, then clears the transaction slot and closes and drops
        /// the session, even if the rollback throws. Entities loaded earlier become detached, and
        /// the next GetSession opens a fresh session.
        /// </summary>
        public void Rollback()
        {
            ITransaction currentTransaction = CurrentTransaction;

            try
            {
                if (HasOpenTransaction())
                {
                    currentTransaction.Rollback();
                }
                CurrentTransaction = null;
            }
            finally
            {
                // Close the session no matter what goes wrong
                if (CurrentSession != null)
                {
                    if (CurrentSession.IsOpen)
                    {
                        CurrentSession.Close();
                    }
                }
                CurrentSession = null;
            }
        }

        /// <summary>
        /// Là biến một biến xem có transaction nào đang mở hay không
        /// </summary>
        /// <returns></returns>
        public bool HasOpenTransaction()
        {
            ITransaction tx = CurrentTransaction;
            // Example: a stored transaction with WasCommitted false and WasRolledBack false gives
            // true. An empty slot, or one holding a transaction finished directly through
            // ITransaction, gives false.
            return (tx != null) && !tx.WasCommitted && !tx.WasRolledBack;
        }

        /// <summary>
        /// Returns the raw slot, which can hold a transaction already finished through
        /// ITransaction; HasOpenTransaction tells whether it is still active.
        /// </summary>
        public ITransaction Transaction
        {
            get { return CurrentTransaction; }
        }

        /// <summary>
        /// Uses the same per-request or per-call storage as CurrentSession, under TRANSACTION_KEY,
        /// so the session and transaction come from the same context.
        /// </summary>
        private ITransaction CurrentTransaction
        {
            get
            {
                if (IsInWebContext())
                {
                    return (ITransaction) HttpContext.Current.Items[TRANSACTION_KEY];
                }
                else
                {
                    return (ITransaction) CallContext.GetData(TRANSACTION_KEY);
                }
            }
            set
            {
                if (IsInWebContext())
                {
                    HttpContext.Current.Items[TRANSACTION_KEY] = value;
                }
                else
                {
                    CallContext.SetData(TRANSACTION_KEY, value);
                }
            }
        }

        #endregion
    }
}
