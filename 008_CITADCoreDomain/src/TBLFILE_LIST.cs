/*
 * Serializable entity keyed by a string, describing one file by a timestamp, a transaction date,
 * an update flag, a status, a size, a record count and a further key column. Every field is stored
 * as text, the numeric-sounding ones included, so any conversion happens outside this class.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLFILE_LIST : DomainObject<string>
    {
        #region Private Fields
        private string _SD_TIME;
        private string _TRX_DATE;
        private string _UPDATE_SUCC;
        private string _SR;
        private string _FILE_STATUS;
        /// <summary>
        /// FILE_SIZE and RECORD_COUNT are strings, so "100" and "0100" are different values here,
        /// and nothing checks that they hold digits.
        /// </summary>
        private string _FILE_SIZE;
        private string _RECORD_COUNT;
        /// <summary>
        /// FILE_KEY is an ordinary settable column, separate from the string ID that hashing uses.
        /// </summary>
        private string _FILE_KEY;
        #endregion


        #region Class Construction

        public TBLFILE_LIST() { }

        public TBLFILE_LIST(string id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        public virtual string SD_TIME
        {
            get { return _SD_TIME; }
            set { _SD_TIME = value; }
        }
        public virtual string TRX_DATE
        {
            get { return _TRX_DATE; }
            set { _TRX_DATE = value; }
        }
        public virtual string UPDATE_SUCC
        {
            get { return _UPDATE_SUCC; }
            set { _UPDATE_SUCC = value; }
        }
        public virtual string SR
        {
            get { return _SR; }
            set { _SR = value; }
        }
        public virtual string FILE_STATUS
        {
            get { return _FILE_STATUS; }
            set { _FILE_STATUS = value; }
        }
        public virtual string FILE_SIZE
        {
            get { return _FILE_SIZE; }
            set { _FILE_SIZE = value; }
        }
        public virtual string RECORD_COUNT
        {
            get { return _RECORD_COUNT; }
            set { _RECORD_COUNT = value; }
        }
        public virtual string FILE_KEY
        {
            get { return _FILE_KEY; }
            set { _FILE_KEY = value; }
        }
        #endregion
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            // The hash comes from the string key alone and follows string hashing, so "a1" and
            // "A1" normally hash differently; the eight other columns never affect it.
            return this.ID.GetHashCode();

        }

        #endregion

    }
}
