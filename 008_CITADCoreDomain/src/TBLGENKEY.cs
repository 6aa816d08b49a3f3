using System;

namespace CITAD.Core.Domain
{
    /// <summary>
    /// Counter row per service code and year. The counter value itself is part of the identity.
    /// </summary>
    [Serializable]
    public class TBLGENKEY : DomainObject<TBLGENKEY.DomainObjectID>
    {
        #region Class Construction

        public TBLGENKEY() { }

        public TBLGENKEY(DomainObjectID id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        public virtual string SERV_CODE
        {

            get
            {

                return id.SERV_CODE;

            }

        }
        /// <summary>
        /// Because CURRENTKEY is in the key, advancing the counter means building a new key, and
        /// with it a new identity.
        /// </summary>
        public virtual long CURRENTKEY
        {

            get
            {

                return id.CURRENTKEY;

            }

        }
        public virtual string CURRENYEAR
        {

            get
            {

                return id.CURRENYEAR;

            }

        }
        #endregion
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            return this.ID.GetHashCode();

        }

        #endregion
        #region Inner Class : DomainObjectID

        /// <summary>
        /// Unique identifier for TBLGENKEY.
        /// </summary>
        [Serializable]
        public class DomainObjectID
        {
            #region Private Fields
            private string _SERV_CODE;
            private long _CURRENTKEY;
            private string _CURRENYEAR;
            #endregion

            #region Class Construction

            public DomainObjectID()
            {
            }

            /// <summary>
            /// All three parts form the identity, so two rows for the same service and year with
            /// different counters are distinct objects.
            /// </summary>
            public DomainObjectID(string sERVCODE, long cURRENTKEY, string cURRENYEAR)
            {

                _SERV_CODE = sERVCODE;
                _CURRENTKEY = cURRENTKEY;
                _CURRENYEAR = cURRENYEAR;
            }
            #endregion

            #region Public Properties
            public string SERV_CODE
            {
                get
                {

                    return _SERV_CODE;

                }

                protected set
                {

                    _SERV_CODE = value;

                }
            }
            public long CURRENTKEY
            {
                get
                {

                    return _CURRENTKEY;

                }

                protected set
                {

                    _CURRENTKEY = value;

                }
            }
            public string CURRENYEAR
            {
                get
                {

                    return _CURRENYEAR;

                }

                protected set
                {

                    _CURRENYEAR = value;

                }
            }
            #endregion

            #region Inherited Methods



            /// <summary>
            /// Indicates whether the current object is equal to another object of the same type.
            /// </summary>
            /// <param name="obj">An object to compare with this object.</param>
            /// <returns>true if the current object is equal to the other parameter; otherwise, false.</returns>
            public override bool Equals(object obj)
            {

                // Reference equality short-circuit before the field comparison.
                if (obj == this) return true;

                if (obj == null) return false;

                // Objects that are not of this key type are unequal.
                DomainObjectID _TBLGENKEY = obj as DomainObjectID;
                if (_TBLGENKEY == null) return false;

                // Compare by SERV_CODE
                if (this.SERV_CODE != _TBLGENKEY.SERV_CODE)
                    return false;

                // Compare by CURRENTKEY
                if (this.CURRENTKEY != _TBLGENKEY.CURRENTKEY)
                    return false;

                // Compare by CURRENYEAR
                if (this.CURRENYEAR != _TBLGENKEY.CURRENYEAR)
                    return false;



                return true;

            }

            /// <summary>
            /// Returns a hash code for the current object.
            /// </summary>
            /// <returns>A hash code for the current DomainObjectID.</returns>
            public override int GetHashCode()
            {
                // Throws if SERV_CODE or CURRENYEAR is null. XOR of equal parts cancels, so some
                // different keys can share a hash.
                return SERV_CODE.GetHashCode() ^ CURRENTKEY.GetHashCode() ^ CURRENYEAR.GetHashCode();
            }


            #endregion
        }
        #endregion

    }
}
