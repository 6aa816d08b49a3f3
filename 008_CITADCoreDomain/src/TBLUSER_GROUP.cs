/*
 * Links a user to a group through a two-part key, USER_ID and GROUP_ID, held in the nested
 * DomainObjectID, and adds one settable USED string. The key parts are read-only on the entity, so
 * moving a user to another group means a new key object. DomainObjectID supplies equality and
 * hashing, and its hash needs a non-null USER_ID.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLUSER_GROUP : DomainObject<TBLUSER_GROUP.DomainObjectID>
    {
        #region private properties instance variables
        private string _USED;

        #endregion

        #region Constructors
        public TBLUSER_GROUP()
        {
        }

        public TBLUSER_GROUP(TBLUSER_GROUP.DomainObjectID id)
        {
            base.ID = id;
        }
        #endregion
        #region Public Properties
        public virtual string  USER_ID
        {
            get { return id.USER_ID; }
        }
        public virtual long GROUP_ID
        {
            get { return id.GROUP_ID; }
        }
        /// <summary>
        /// The only settable value; changing it leaves the key and the hash unchanged.
        /// </summary>
        public virtual string USED
        {
            get { return _USED; }
            set { _USED = value; }
        }
        #endregion
        #region HashCode Overrides

        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion

        #region Nested Domain ID Class
        [Serializable]
        public class DomainObjectID
        {
            private string _USER_ID;
            private long _GROUP_ID;
            public DomainObjectID()
            {
            }
            /// <summary>
            /// Does not check its inputs, so a null uSERID is stored and later makes GetHashCode
            /// throw.
            /// </summary>
            public DomainObjectID(string uSERID,long gROUPID)
            {
                _USER_ID=uSERID;
                _GROUP_ID=gROUPID;
            }


            public string  USER_ID
            {
                get { return _USER_ID; }
                protected set { _USER_ID=value; }
            }
            public long GROUP_ID
            {
                get { return _GROUP_ID; }
                protected set { _GROUP_ID=value; }
            }

            /// <summary>
            /// Matches when USER_ID is the same by ordinal, case-sensitive text and GROUP_ID is
            /// equal by value, so ("u1",3) and ("U1",3) are distinct keys.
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
                if (this.USER_ID != that.USER_ID) return false;
                if (this.GROUP_ID != that.GROUP_ID) return false;

                return true;
            }

            /// <summary>
            /// XORs the two hashes. With GROUP_ID 3 the long contributes 3, so the result is the
            /// user string's hash with its two lowest bits flipped.
            /// </summary>
            public override int GetHashCode()
            {
                return
                    this.USER_ID.GetHashCode() ^
                    this.GROUP_ID.GetHashCode() ;
            }
        }
    }
    #endregion
}
