/*
 * Serializable lock record keyed by a long, naming a user, a message key and lock and unlock
 * times, all as unvalidated strings.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLTRX_LOCK : DomainObject<long>
    {
        #region Private Fields
        private string _USER_ID;
        private string _MSG_KEY;
        /// <summary>
        /// The times are text, and the class places no order or presence rule on them: TIME_UNLOCK
        /// need not be set or be later than TIME_LOCK.
        /// </summary>
        private string _TIME_LOCK;
        private string _TIME_UNLOCK;
        #endregion


        #region Class Construction

        public TBLTRX_LOCK() { }

        public TBLTRX_LOCK(long id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        public virtual string USER_ID
        {
            get { return _USER_ID; }
            set { _USER_ID = value; }
        }
        public virtual string MSG_KEY
        {
            get { return _MSG_KEY; }
            set { _MSG_KEY = value; }
        }
        public virtual string TIME_LOCK
        {
            get { return _TIME_LOCK; }
            set { _TIME_LOCK = value; }
        }
        public virtual string TIME_UNLOCK
        {
            get { return _TIME_UNLOCK; }
            set { _TIME_UNLOCK = value; }
        }
        #endregion
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            // The hash uses the long key only; for key 1 the result is 1, however the user or
            // times change.
            return this.ID.GetHashCode();

        }

        #endregion

    }
}
