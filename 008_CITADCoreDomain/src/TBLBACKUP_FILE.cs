/*
 * Holds one row of backup-file data as a serializable entity keyed by a single long. It carries a
 * parent request number, a file name, a path, a status and a creation time, all but the request
 * number as text. Instances are built empty or with their key, filled through the virtual
 * properties, and hashed by key alone.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLBACKUP_FILE : DomainObject<long>
    {
        #region Private Fields
        private long _BAK_REQ_ID;
        private string _FILE_NAME;
        /// <summary>
        /// The creation time is stored as a string, and no format is enforced here, so ordering or
        /// comparing times is left to callers.
        /// </summary>
        private string _CREATE_TIME;
        private string _PATH;
        private string _STATUS;
        #endregion


        #region Class Construction

        public TBLBACKUP_FILE() { }

        public TBLBACKUP_FILE(long id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        public virtual long BAK_REQ_ID
        {
            get { return _BAK_REQ_ID; }
            set { _BAK_REQ_ID = value; }
        }
        public virtual string FILE_NAME
        {
            get { return _FILE_NAME; }
            set { _FILE_NAME = value; }
        }
        public virtual string CREATE_TIME
        {
            get { return _CREATE_TIME; }
            set { _CREATE_TIME = value; }
        }
        public virtual string PATH
        {
            get { return _PATH; }
            set { _PATH = value; }
        }
        public virtual string STATUS
        {
            get { return _STATUS; }
            set { _STATUS = value; }
        }
        #endregion
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            // The hash depends only on the long key; a key of 42 yields 42 (low 32 bits XOR high
            // 32 bits), whatever the file name, path or status hold.
            return this.ID.GetHashCode();

        }

        #endregion

    }
}
