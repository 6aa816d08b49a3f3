/*
 * Holds a record whose whole content is its three-part key, SERV_CODE, CURRENTKEY and CURRENYEAR,
 * kept in the nested DomainObjectID. The entity has no settable fields of its own, so every
 * property reads through the key, and two instances differ only if their keys differ. Because
 * CURRENTKEY is part of the key, a different counter value means a different key object rather
 * than an edit of this one.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLGENKEY_LETTER : DomainObject<TBLGENKEY_LETTER.DomainObjectID>
    {
        #region Constructors
        public TBLGENKEY_LETTER()
        {
        }

        public TBLGENKEY_LETTER(TBLGENKEY_LETTER.DomainObjectID id)
        {
            base.ID = id;
        }
        #endregion

        #region Public Properties
        public virtual string SERV_CODE
        {
            get { return id.SERV_CODE; }
        }
        /// <summary>
        /// Read-only and taken from the key, so it changes only when a new DomainObjectID is
        /// assigned.
        /// </summary>
        public virtual long CURRENTKEY
        {
            get { return id.CURRENTKEY; }
        }
        public virtual string CURRENYEAR
        {
            get { return id.CURRENYEAR; }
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
            private string _SERV_CODE;
            private long _CURRENTKEY;
            private string _CURRENYEAR;
            public DomainObjectID()
            {
            }
            /// <summary>
            /// Takes the values exactly as given and rejects nothing, neither null strings nor a
            /// negative CURRENTKEY.
            /// </summary>
            public DomainObjectID(string sERVCODE,long cURRENTKEY,string cURRENYEAR)
            {
                _SERV_CODE=sERVCODE;
                _CURRENTKEY=cURRENTKEY;
                _CURRENYEAR=cURRENYEAR;
            }


            public string SERV_CODE
            {
                get { return _SERV_CODE; }
                protected set { _SERV_CODE=value; }
            }
            public long CURRENTKEY
            {
                get { return _CURRENTKEY; }
                protected set { _CURRENTKEY=value; }
            }
            public string CURRENYEAR
            {
                get { return _CURRENYEAR; }
                protected set { _CURRENYEAR=value; }
            }

            /// <summary>
            /// All three parts must match, the strings by ordinal, case-sensitive text and
            /// CURRENTKEY by numeric value. For example, ("S",7,"Y1") and ("S",8,"Y1") are
            /// different keys.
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
                if (this.SERV_CODE != that.SERV_CODE) return false;
                if (this.CURRENTKEY != that.CURRENTKEY) return false;
                if (this.CURRENYEAR != that.CURRENYEAR) return false;

                return true;
            }

            /// <summary>
            /// XORs the three part hashes. For a long, GetHashCode folds the high 32 bits into the
            /// low ones, so a CURRENTKEY of 5 contributes 5. A null SERV_CODE or CURRENYEAR throws
            /// here.
            /// </summary>
            public override int GetHashCode()
            {
                return
                    this.SERV_CODE.GetHashCode() ^
                    this.CURRENTKEY.GetHashCode() ^
                    this.CURRENYEAR.GetHashCode() ;
            }
        }
    }
    #endregion
}
