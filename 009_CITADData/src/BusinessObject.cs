#region

using System;
using System.Collections;
using System.Collections.Generic;
using NHibernate;
using NHibernate.Criterion;

#endregion

namespace CITAD.Data
{
    /// <summary>
    /// BusinessObject<TPersistent type>: tham số đầu vào là kiểu Domain Object hoặc kiểu dữ liệu của đối tượng cần làm việc
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public abstract class BusinessObject<T, IdT> //generic
    {
        #region initiate object

        //** variables **//
        private readonly Type persitentType = typeof (T);

        #endregion

        #region POS for Hibernate

        /// <summary>
        /// Resolved on every use rather than cached, so all modules in the same request (or call
        /// context) share one session, its first-level cache and its transaction.
        /// </summary>
        private ISession NHibernateSession
        {
            get { return NHibernateSessionManager.Instance.GetSession(); }
        }

        /// <summary>
        /// Get the object of type T by ID
        /// </summary>
        /// <param name="id"></param>
        /// <param name="shouldLock"></param>
        /// <returns></returns>
        public virtual T GetById(IdT id, bool shouldLock)
        {
            T objResult;
            // UpgradeNoWait takes an update lock on the row and fails at once instead of waiting
            // if another transaction holds it, where the dialect supports NOWAIT.
            if (shouldLock)
            {
                objResult = NHibernateSession.Get<T>(id, LockMode.UpgradeNoWait);
            }
            else
            {
                // Get returns null (default(T)) when no row has this id.
                objResult = NHibernateSession.Get<T>(id, LockMode.None);
            }

            return objResult;
        }

        public virtual T GetById(IdT id, LockMode lockmode)
        {
            return NHibernateSession.Get<T>(id, lockmode);
        }

        /// <summary>
        /// Unlike GetById, Load may hand back an uninitialised proxy; a missing row then surfaces
        /// as an exception on first use, not as null.
        /// </summary>
        public virtual T LoadById(IdT id, bool shouldLock)
        {
            T objResult;
            if (shouldLock)
            {
                objResult = NHibernateSession.Load<T>(id, LockMode.UpgradeNoWait);
            }
            else
            {
                objResult = NHibernateSession.Load<T>(id, LockMode.None);
            }

            return objResult;
        }

        public virtual T GetById(IdT id)
        {
            return NHibernateSession.Get<T>(id);
        }

        public virtual T LoadById(IdT id)
        {
            return NHibernateSession.Load<T>(id);
        }

        /// <summary>
        /// Get all records
        /// </summary>
        public List<T> GetAll()
        {
            // No criteria means every row of T, unfiltered and unpaged.
            return GetByCriteria();
        }

        /// <param name="criterion"></param>
        /// <returns></returns>
        public List<T> GetByCriteria(params ICriterion[] criterion)
        {
            ICriteria criteria = NHibernateSession.CreateCriteria(persitentType);
            foreach (ICriterion c in criterion)
            {
                criteria.Add(c);
            }
            return criteria.List<T>() as List<T>;
        }

        public List<T> GetByCriteria(List<ICriterion> criterion)
        {
            ICriteria criteria = NHibernateSession.CreateCriteria(persitentType);
            foreach (ICriterion c in criterion)
            {
                criteria.Add(c);
            }
            return criteria.List<T>() as List<T>;
        }

        /// <summary>
        /// Get object by unique field
        /// <example>
        /// TBLACCOUNT_INFOModule module = new TBLACCOUNT_INFOModule();
        /// TBLACCOUNT_INFO acc = module.GetByUniqueField("FIELD1", "Test");
        /// </example>
        /// </summary>
        /// <param name="i_strColumnName"></param>
        /// <param name="i_strValue"></param>
        /// <returns></returns>
        public virtual T GetByUniqueField(string i_strColumnName, object i_strValue)
        {
            // i_strColumnName is a mapped property name of T, not a database column name.
            ICriteria crit = NHibernateSession.CreateCriteria(persitentType);
            crit.Add(Expression.Eq(i_strColumnName, i_strValue));
            // No ordering is applied, so if several rows match, which one is returned is not
            // defined; no match gives default(T).
            return (crit.List().Count > 0) ? (T) crit.List()[0] : default(T);
        }

        /// <summary>
        /// Get object from query string: Hibernate Query Language
        /// </summary>
        /// <param name="i_strSQL"></param>
        /// <returns></returns>
        public List<T> GetByQueryString(string i_strSQL)
        {
            string strSQL = string.Format(i_strSQL);

            // The text is HQL over mapped entity and property names, not table SQL.
            IQuery q = NHibernateSession.CreateQuery(strSQL);
            return q.List<T>() as List<T>;
        }

        /// <summary>
        /// Get object from sql query
        /// </summary>
        /// <param name="strSQL"></param>
        /// <returns></returns>
        public IList GetBySQLQuery(string strSQL)
        {
            string strQuery = string.Format(strSQL);

            // Without an entity mapping, each element is an object[] for multi-column results or a
            // scalar for a single column.
            return NHibernateSession.CreateSQLQuery(strQuery).List();
        }

        /// <summary>
        /// Save objects
        /// </summary>
        /// <param name="entity"></param>
        public T Save(T entity)
        {
            // The INSERT may be deferred until Flush or commit, depending on the id generator.
            NHibernateSession.Save(entity);

            return entity;
        }

        public T SaveOrUpdate(T entity)
        {
            // Insert versus update is chosen from the identifier and its unsaved-value mapping.
            NHibernateSession.SaveOrUpdate(entity);

            return entity;
        }

        public T Update(T entity)
        {
            // Throws if the session already holds a different instance with the same id.
            NHibernateSession.Update(entity);

            return entity;
        }

        /// <summary>
        /// Delete objects
        /// </summary>
        /// <param name="entity"></param>
        public void Delete(T entity)
        {
            NHibernateSession.Delete(entity);
        }

        public void Delete(IdT objID)
        {
            // Deleting by id costs a select first; an id with no row is ignored.
            object objDelete = GetById(objID);

            if (objDelete == null)
            {
                return;
            }

            NHibernateSession.Delete(objDelete);
        }

        /// <summary>
        /// Kiểm tra có trùng bản ghi hay không
        /// </summary>
        /// <param name="i_strColumnName"></param>
        /// <param name="i_strValue"></param>
        /// <returns></returns>
        public bool KiemTraTrungBanGhi(string i_strColumnName, object i_strValue)
        {
            // True when at least one row has this property value.
            return NHibernateSession.CreateCriteria(persitentType).Add(Expression.Eq(i_strColumnName, i_strValue)).
                List().Count
                   > 0;
        }

        /// <summary>
        /// Sollen alle Änderungen direkt in der Datenbank reingeschrieben werden
        /// </summary>
        public void Flush()
        {
            // Writes pending changes but does not commit them; inside an open transaction they
            // stay uncommitted.
            NHibernateSession.Flush();
        }

        public void Clear()
        {
            // Detaches every entity in the shared session and drops changes not yet flushed.
            NHibernateSession.Clear();
        }

        public void SetLock(T entity)
        {
            NHibernateSession.Lock(entity, LockMode.UpgradeNoWait);
        }

        public bool IsLocked(T entity)
        {
            bool blnResult = false;

            LockMode lockmode = NHibernateSession.GetCurrentLockMode(entity);
            // Read is the mode entities normally get when loaded in a transaction, so only
            // Upgrade-level or Write locks count as locked.
            if (lockmode == LockMode.None || lockmode == LockMode.Read)
            {
                blnResult = false;
            }
            else
            {
                blnResult = true;
            }

            return blnResult;
        }

        #endregion

        #region POS for Transactionaion

        //Sử dụng object manager control transaction
        public void BeginTransaction()
        {
            try
            {
                // The transaction lives in the session manager's context slot, so one begun here
                // is shared by every module in the same request.
                NHibernateSessionManager.Instance.BeginTransaction();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public void Commit()
        {
            // Without an open transaction, Commit only flushes, and a flush error is logged
            // and rethrown.
            if (NHibernateSessionManager.Instance.HasOpenTransaction())
                NHibernateSessionManager.Instance.Commit();
            else
            {
                try
                {
                    NHibernateSessionManager.Instance.GetSession().Flush();
                }
                catch (Exception ex)
                {
                    CommonLog.clsCommonLog.fcnWriteLogFile("BusinessObject.Commit", ex.Message);
                    throw;
                }
            }
        }

        public void Rollback()
        {
            // Rollback also closes and drops the shared session, so entities loaded earlier become
            // detached for every module.
            NHibernateSessionManager.Instance.Rollback();
        }

        public void UseTransOfObject()
        {
        }

        public bool HaveTransaction()
        {
            return NHibernateSessionManager.Instance.HasOpenTransaction();
        }

        #endregion
    }
}
