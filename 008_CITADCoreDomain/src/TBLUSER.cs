/*
 * Holds one user row as mutable fields keyed by a string ID: name, description, lock, gender and
 * multi-app flags, a change period with the last change time, date of birth, and three password
 * slots. Flags and dates are strings and pass through unchecked. Hashing uses the ID alone.
 */
using System;
using ProjectBase.Utils;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLUSER : DomainObject<string>
    {
        private string _USER_NAME;
        private string _DESCRIPTION;
        /// <summary>
        /// Stored as a string, so what counts as set depends on the values callers write and
        /// compare.
        /// </summary>
        private string _CHANGE_PASSWORD_AT_NEXT_LOGIN;
        /// <summary>
        /// The period is a nullable number and the last change time a string; nothing here combines
        /// them or works out when a change is due.
        /// </summary>
        private long? _PERIOD_TIME_CHANGE;
        private string _LAST_TIME_CHANGE;
        private string _DATE_OF_BIRTH;
        private string _IS_LOCKED;
        /// <summary>
        /// Three independent slots, stored and returned exactly as assigned; this class neither
        /// transforms nor compares them.
        /// </summary>
        private string _PASSWORDS;
        private string _PASSWORDS1;
        private string _PASSWORDS2;
        private string _MALE;
        private string _MULTI_APP;

        #region " Constructors "

        /// <summary>
        /// Constructor for TBLUSER type.
        /// </summary>
        public TBLUSER() { }

        /// <summary>
        /// Sets the string key; the parameterless constructor leaves the ID to be assigned later.
        /// </summary>
        public TBLUSER(string id)
        {
            base.ID = id;
        }

        #endregion

        /// <summary>
        /// Virtual accessors let a derived type intercept reads and writes without changing
        /// storage.
        /// </summary>
        public virtual string USER_NAME
        {
            get { return _USER_NAME; }
            set { _USER_NAME = value; }
        }

        public virtual string DESCRIPTION
        {
            get { return _DESCRIPTION; }
            set { _DESCRIPTION = value; }
        }

        public virtual string CHANGE_PASSWORD_AT_NEXT_LOGIN
        {
            get { return _CHANGE_PASSWORD_AT_NEXT_LOGIN; }
            set { _CHANGE_PASSWORD_AT_NEXT_LOGIN = value; }
        }

        public virtual long? PERIOD_TIME_CHANGE
        {
            get { return _PERIOD_TIME_CHANGE; }
            set { _PERIOD_TIME_CHANGE = value; }
        }

        public virtual string LAST_TIME_CHANGE
        {
            get { return _LAST_TIME_CHANGE; }
            set { _LAST_TIME_CHANGE = value; }
        }

        public virtual string DATE_OF_BIRTH
        {
            get { return _DATE_OF_BIRTH; }
            set { _DATE_OF_BIRTH = value; }
        }

        public virtual string IS_LOCKED
        {
            get { return _IS_LOCKED; }
            set { _IS_LOCKED = value; }
        }

        public virtual string PASSWORDS
        {
            get { return _PASSWORDS; }
            set { _PASSWORDS = value; }
        }

        public virtual string PASSWORDS1
        {
            get { return _PASSWORDS1; }
            set { _PASSWORDS1 = value; }
        }

        public virtual string PASSWORDS2
        {
            get { return _PASSWORDS2; }
            set { _PASSWORDS2 = value; }
        }

        public virtual string MALE
        {
            get { return _MALE; }
            set { _MALE = value; }
        }

        public virtual string MULTI_APP
        {
            get { return _MULTI_APP; }
            set { _MULTI_APP = value; }
        }


        /// <summary>
        /// Hashes the ID only, so the ID must be set before a user is hashed.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
    }
}
