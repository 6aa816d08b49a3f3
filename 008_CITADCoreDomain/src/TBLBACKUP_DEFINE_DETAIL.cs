/*
 * Represents a record keyed by the pair BACKUP_DEF_CODE and TABLE_NAME, which live in the nested
 * DomainObjectID rather than in the entity. The entity exposes the two key parts as read-only
 * properties that read through the base class's id, and carries three settable strings:
 * DATE_FIELD, IS_MSG_KEY and KEY_LIST. DomainObjectID defines equality and hashing of the key, and
 * the entity's GetHashCode delegates to it, so both key strings must be non-null before the object
 * is hashed.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLBACKUP_DEFINE_DETAIL : DomainObject<TBLBACKUP_DEFINE_DETAIL.DomainObjectID>
    {
        #region private properties instance variables
        private string _DATE_FIELD;
        private string _IS_MSG_KEY;
        private string _KEY_LIST;

        #endregion

        #region Constructors
        public TBLBACKUP_DEFINE_DETAIL()
        {
        }

        public TBLBACKUP_DEFINE_DETAIL(TBLBACKUP_DEFINE_DETAIL.DomainObjectID id)
        {
            base.ID = id;
        }
        #endregion
        
        #region Public Properties
        /// <summary>
        /// There is no setter, so changing this part of the key means assigning a new
        /// DomainObjectID rather than editing this value.
        /// </summary>
        public virtual string BACKUP_DEF_CODE
        {
            get { return id.BACKUP_DEF_CODE; }
        }
        public virtual string TABLE_NAME
        {
            get { return id.TABLE_NAME; }
        }
        public virtual string DATE_FIELD
        {
            get { return _DATE_FIELD; }
            set { _DATE_FIELD = value; }
        }
        public virtual string IS_MSG_KEY
        {
            get { return _IS_MSG_KEY; }
            set { _IS_MSG_KEY = value; }
        }
        public virtual string KEY_LIST
        {
            get { return _KEY_LIST; }
            set { _KEY_LIST = value; }
        }
        #endregion
        #region HashCode Overrides

        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion

        #region Nested Domain ID Class
        /// <summary>
        /// Marked on its own because [Serializable] on the outer class does not extend to nested
        /// types.
        /// </summary>
        [Serializable]
        public class DomainObjectID
        {
            private string _BACKUP_DEF_CODE;
            private string _TABLE_NAME;
            /// <summary>
            /// Leaves both key strings null, which makes GetHashCode below throw; the protected
            /// setters let only this class or a subclass fill them afterwards.
            /// </summary>
            public DomainObjectID()
            {
            }
            public DomainObjectID(string bACKUPDEFCODE,string tABLENAME)
            {
                _BACKUP_DEF_CODE=bACKUPDEFCODE;
                _TABLE_NAME=tABLENAME;
            }


            public string BACKUP_DEF_CODE
            {
                get { return _BACKUP_DEF_CODE;  }
                protected set { _BACKUP_DEF_CODE=value; }
            }
            public string TABLE_NAME
            {
                get { return _TABLE_NAME; }
                protected set { _TABLE_NAME=value; }
            }

            /// <summary>
            /// Two keys are equal when both strings match by the string != operator, which compares
            /// ordinally and is case-sensitive, and a null part equals only another null part. For
            /// example, ("B1","T") and ("B1","t") are different keys.
            /// </summary>
            public override bool Equals(object obj)
            {
                if (obj == this) return true;
                if (obj == null) return false;
                DomainObjectID that = obj as DomainObjectID;
                if (that == null)
                {
                    return false;
                }
                if (this.BACKUP_DEF_CODE != that.BACKUP_DEF_CODE) return false;
                if (this.TABLE_NAME != that.TABLE_NAME) return false;

                return true;
            }

            /// <summary>
            /// Combines the two string hashes with XOR, so swapping the values between the fields
            /// gives the same hash; this is allowed because Equals still tells the keys apart. A
            /// null part throws NullReferenceException here.
            /// </summary>
            public override int GetHashCode()
            {
                return
                    this.BACKUP_DEF_CODE.GetHashCode() ^
                    this.TABLE_NAME.GetHashCode() ;
            }
        }
    }
    #endregion
}
