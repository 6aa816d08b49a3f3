/*
 * Models a file record whose identity is the pair of file name and version, held in the nested key
 * type, while size, created and modified values are plain mutable strings. The entity's FILE_NAME
 * and FILE_VERSION read through to that key and have no setters of their own. Hashing defers to
 * the key, so two records with the same name and version hash alike whatever their other fields
 * hold.
 */
using System;
using ProjectBase.Utils;


namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLCI_VERSION : DomainObject<TBLCI_VERSION.DomainObjectID>
    {
        private string _FILE_SIZE;
        private string _FILE_CREATED;
        private string _FILE_MODIFIED;

        #region " Constructors "

        /// <summary>
        /// Constructor for TBLCI_VERSION type.
        /// </summary>
        public TBLCI_VERSION()
        {

        }

        /// <summary>
        /// Builds a record around an existing key, so its name and version are fixed by that key
        /// from the start.
        /// </summary>
        public TBLCI_VERSION(DomainObjectID id)
        {
            base.ID = id;
        }

        #endregion

        /// <summary>
        /// Value-type key: two instances built from the same strings compare equal and hash alike,
        /// so either can find the same record.
        /// </summary>
        [Serializable]
        public class DomainObjectID
        {
            private string _FILE_NAME;
            private string _FILE_VERSION;

            /// <summary>
            /// Constructor for DomainObjectID type.
            /// </summary>
            public DomainObjectID()
            {

            }

            /// <summary>
            /// The parameterless constructor leaves both parts null, and GetHashCode then throws,
            /// so set both parts before the key is hashed or stored in a hashed collection.
            /// </summary>
            public DomainObjectID(string fILENAME, string fILEVERSION)
            {
                _FILE_NAME = fILENAME;
                _FILE_VERSION = fILEVERSION;
            }

            public string FILE_NAME
            {
                get { return _FILE_NAME; }
                // Protected, so outside code can set the parts only through the two-argument
                // constructor.
                protected set { _FILE_NAME = value; }
            }

            public string FILE_VERSION
            {
                get { return _FILE_VERSION; }
                protected set { _FILE_VERSION = value; }
            }

            /// <summary>
            /// Compares by value using string equality, which is ordinal and case-sensitive:
            /// ("a.dll","1.0") and ("A.dll","1.0") are different keys.
            /// </summary>
            public override bool Equals(object obj)
            {
                // Same instance: equal.
                if (System.Object.ReferenceEquals(obj, this))
                {
                    return true;
                }

                // Null is never equal to an instance.
                if (obj == null)
                {
                    return false;
                }

                // Return true if the fields match:
                DomainObjectID domObject = obj as DomainObjectID;
                if (domObject == null)
                {
                    return false;
                }

                if (FILE_NAME != domObject.FILE_NAME) return false;
                if (FILE_VERSION != domObject.FILE_VERSION) return false;

                return true;
            }

            /// <summary>
            /// XOR of the two part hashes keeps equal keys on equal hashes; swapped parts such as
            /// ("x","y") and ("y","x") give the same hash, and Equals still tells them apart.
            /// </summary>
            public override int GetHashCode()
            {
                return FILE_NAME.GetHashCode() ^ FILE_VERSION.GetHashCode();
            }
        }

        /// <summary>
        /// Read-only here because the name is part of the key; a different name means building a
        /// new key.
        /// </summary>
        public virtual string FILE_NAME
        {
            get
            {
                return id.FILE_NAME;
            }
        }

        public virtual string FILE_VERSION
        {
            get
            {
                return id.FILE_VERSION;
            }
        }


        public virtual string FILE_SIZE
        {
            get { return _FILE_SIZE; }
            set { _FILE_SIZE = value; }
        }

        public virtual string FILE_CREATED
        {
            get { return _FILE_CREATED; }
            set { _FILE_CREATED = value; }
        }

        public virtual string FILE_MODIFIED
        {
            get { return _FILE_MODIFIED; }
            set { _FILE_MODIFIED = value; }
        }


        /// <summary>
        /// Uses only the key, so editing size or dates never changes the hash of a stored record.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
    }
}
