using System;

namespace CITAD.Core.Domain
{
    /// <summary>
    /// Login record keyed by HDD_ID and user ID together; LOGINAT is the only mutable field.
    /// </summary>
    [Serializable]
    public class TBLLOGIN : DomainObject<TBLLOGIN.DomainObjectID>
    {
        #region Private Fields
        private string _LOGINAT;
        #endregion


        #region Class Construction

        public TBLLOGIN() { }

        public TBLLOGIN(DomainObjectID id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        /// <summary>
        /// Key part, read-only through this entity.
        /// </summary>
        public virtual long HDD_ID
        {

            get
            {

                return id.HDD_ID;

            }

        }
        /// <summary>
        /// Compared case-sensitively, so "abc" and "ABC" are different logins.
        /// </summary>
        public virtual string USERID
        {

            get
            {

                return id.USERID;

            }

        }
        public virtual string LOGINAT
        {
            get { return _LOGINAT; }
            set { _LOGINAT = value; }
        }
        #endregion
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            // Throws if ID is unset.
            return this.ID.GetHashCode();

        }

        #endregion
        #region Inner Class : DomainObjectID

        /// <summary>
        /// Unique identifier for TBLLOGIN.
        /// </summary>
        [Serializable]
        public class DomainObjectID
        {
            #region Private Fields
            private long _HDD_ID;
            private string _USERID;
            #endregion

            #region Class Construction

            public DomainObjectID()
            {
            }

            /// <summary>
            /// Both parts are required; a null USERID makes the hash throw.
            /// </summary>
            public DomainObjectID(long hDDID, string uSERID)
            {

                _HDD_ID = hDDID;
                _USERID = uSERID;
            }
            #endregion

            #region Public Properties
            public long HDD_ID
            {
                get
                {

                    return _HDD_ID;

                }

                protected set
                {

                    _HDD_ID = value;

                }
            }
            public string USERID
            {
                get
                {

                    return _USERID;

                }

                protected set
                {

                    _USERID = value;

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

                // Identity fast path.
                if (obj == this) return true;

                if (obj == null) return false;

                // Other types are unequal.
                DomainObjectID _TBLLOGIN = obj as DomainObjectID;
                if (_TBLLOGIN == null) return false;

                // Compare by HDD_ID
                if (this.HDD_ID != _TBLLOGIN.HDD_ID)
                    return false;

                // Compare by USERID
                if (this.USERID != _TBLLOGIN.USERID)
                    return false;



                return true;

            }

            /// <summary>
            /// Returns a hash code for the current object.
            /// </summary>
            /// <returns>A hash code for the current DomainObjectID.</returns>
            public override int GetHashCode()
            {
                // Throws on a null USERID.
                return HDD_ID.GetHashCode() ^ USERID.GetHashCode();
            }


            #endregion
        }
        #endregion

    }
}
