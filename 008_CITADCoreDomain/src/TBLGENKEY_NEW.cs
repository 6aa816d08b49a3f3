using System;

namespace CITAD.Core.Domain
{
    /// <summary>
    /// Same structure as TBLGENKEY, with its own key type, so their keys never compare equal.
    /// </summary>
    [Serializable]
    public class TBLGENKEY_NEW : DomainObject<TBLGENKEY_NEW.DomainObjectID>
    {
        #region Class Construction

        public TBLGENKEY_NEW() { }

        public TBLGENKEY_NEW(DomainObjectID id)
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
        /// Part of the identity; a new counter value needs a new key object.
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
        /// Unique identifier for TBLGENKEY_NEW.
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
            /// All three values define identity; differing counters give distinct rows.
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

                // Reference fast path.
                if (obj == this) return true;

                if (obj == null) return false;

                // Non-matching types, including TBLGENKEY's key, are unequal.
                DomainObjectID _TBLGENKEY_NEW = obj as DomainObjectID;
                if (_TBLGENKEY_NEW == null) return false;

                // Compare by SERV_CODE
                if (this.SERV_CODE != _TBLGENKEY_NEW.SERV_CODE)
                    return false;

                // Compare by CURRENTKEY
                if (this.CURRENTKEY != _TBLGENKEY_NEW.CURRENTKEY)
                    return false;

                // Compare by CURRENYEAR
                if (this.CURRENYEAR != _TBLGENKEY_NEW.CURRENYEAR)
                    return false;



                return true;

            }

            /// <summary>
            /// Returns a hash code for the current object.
            /// </summary>
            /// <returns>A hash code for the current DomainObjectID.</returns>
            public override int GetHashCode()
            {
                // Throws if either string part is null.
                return SERV_CODE.GetHashCode() ^ CURRENTKEY.GetHashCode() ^ CURRENYEAR.GetHashCode();
            }


            #endregion
        }
        #endregion

    }
}
