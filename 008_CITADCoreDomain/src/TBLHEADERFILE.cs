/*
 * Serializable header record whose identity is a pair of strings, a transaction file name and a
 * transaction date, wrapped in the nested DomainObjectID. The key parts are read-only on the
 * entity and can be set only through DomainObjectID's constructor or a subclass. The CI_ID, record
 * style, sequence and count columns can be set freely. Equality and hashing of the key use both
 * parts, and the entity's own hash defers to the key's.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLHEADERFILE : DomainObject<TBLHEADERFILE.DomainObjectID>
    {
        #region Private Fields
        /// <summary>
        /// Nullable, so a header can exist with no CI_ID; HasValue tells the two cases apart.
        /// </summary>
        private Nullable<long> _CI_ID;
        private string _RECORD_STYLE;
        private string _SEQUECE;
        /// <summary>
        /// The count is kept as text, like SEQUECE, and nothing here checks that it is numeric.
        /// </summary>
        private string _RECORD_COUNT;
        #endregion


        #region Class Construction

        public TBLHEADERFILE() { }

        public TBLHEADERFILE(DomainObjectID id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        /// <summary>
        /// No setter: the value is read from id's TRX_FILE_NAME, so changing it means supplying a
        /// different DomainObjectID.
        /// </summary>
        public virtual string TRX_FILE_NAME
        {

            get
            {

                return id.TRX_FILE_NAME;

            }

        }
        public virtual string TRX_DATE
        {

            get
            {

                return id.TRX_DATE;

            }

        }
        public virtual Nullable<long> CI_ID
        {
            get { return _CI_ID; }
            set { _CI_ID = value; }
        }
        public virtual string RECORD_STYLE
        {
            get { return _RECORD_STYLE; }
            set { _RECORD_STYLE = value; }
        }
        public virtual string SEQUECE
        {
            get { return _SEQUECE; }
            set { _SEQUECE = value; }
        }
        public virtual string RECORD_COUNT
        {
            get { return _RECORD_COUNT; }
            set { _RECORD_COUNT = value; }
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
        /// Unique identifier for TBLHEADERFILE.
        /// </summary>
        [Serializable]
        public class DomainObjectID
        {
            #region Private Fields
            private string _TRX_FILE_NAME;
            private string _TRX_DATE;
            #endregion

            #region Class Construction

            /// <summary>
            /// Leaves both parts null; hashing such a key throws NullReferenceException, because
            /// GetHashCode calls a method on each string.
            /// </summary>
            public DomainObjectID()
            {
            }

            public DomainObjectID(string tRXFILENAME, string tRXDATE)
            {

                _TRX_FILE_NAME = tRXFILENAME;
                _TRX_DATE = tRXDATE;
            }
            #endregion

            #region Public Properties
            public string TRX_FILE_NAME
            {
                get
                {

                    return _TRX_FILE_NAME;

                }

                // Protected, so outside code cannot alter a key part after construction, which
                // keeps the hash of a key already stored in a hash table stable.
                protected set
                {

                    _TRX_FILE_NAME = value;

                }
            }
            public string TRX_DATE
            {
                get
                {

                    return _TRX_DATE;

                }

                protected set
                {

                    _TRX_DATE = value;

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

                if (obj == this) return true;

                if (obj == null) return false;

                // The as cast also accepts subclasses of DomainObjectID, so a derived key with the
                // same two strings compares equal.
                DomainObjectID _TBLHEADERFILE = obj as DomainObjectID;
                if (_TBLHEADERFILE == null) return false;

                // Compare by TRX_FILE_NAME
                if (this.TRX_FILE_NAME != _TBLHEADERFILE.TRX_FILE_NAME)
                    return false;

                // Compare by TRX_DATE
                if (this.TRX_DATE != _TBLHEADERFILE.TRX_DATE)
                    return false;



                // Reached only when both strings match under the string != operator, an ordinal,
                // case-sensitive comparison in which two nulls count as equal.
                return true;

            }

            /// <summary>
            /// Returns a hash code for the current object.
            /// </summary>
            /// <returns>A hash code for the current DomainObjectID.</returns>
            public override int GetHashCode()
            {
                // XOR makes the hash order-blind: ("A","B") and ("B","A") hash alike although
                // Equals tells them apart, and equal parts such as ("X","X") cancel to 0.
                return TRX_FILE_NAME.GetHashCode() ^ TRX_DATE.GetHashCode();
            }


            #endregion
        }
        #endregion

    }
}
