/*
 * Records one file request under a string key, holding the transaction type, file name, user,
 * creation time, an ESIGN value and a status, all as plain strings. Nothing here is validated or
 * derived: the object only carries values, and its hash depends on the key alone.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLFILE_REQUEST : DomainObject<string>
    {
        #region private properties instance variables
        private string _TRX_TYPE;
        private string _TRX_FILE_NAME;
        private string _USER_ID;
        private string _CREATE_TIME;
        private string _ESIGN;
        private string _STATUS;

        #endregion

        #region Constructors
        /// <summary>
        /// Leaves the key unset, so assign ID before hashing; a null string key throws in
        /// GetHashCode.
        /// </summary>
        public TBLFILE_REQUEST() {}

        public TBLFILE_REQUEST(string id)
        {
                base.ID=id;
        }
        #endregion
        #region Public Properties
        public virtual string TRX_TYPE
        {
            get { return _TRX_TYPE; }
            set { _TRX_TYPE = value; }
        }
        public virtual string TRX_FILE_NAME
        {
            get { return _TRX_FILE_NAME; }
            set { _TRX_FILE_NAME = value; }
        }
        public virtual string USER_ID
        {
            get { return _USER_ID; }
            set { _USER_ID = value; }
        }
        public virtual string CREATE_TIME
        {
            get { return _CREATE_TIME; }
            set { _CREATE_TIME = value; }
        }
        /// <summary>
        /// Stored exactly as given, with no check on its length or content.
        /// </summary>
        public virtual string ESIGN
        {
            get { return _ESIGN; }
            set { _ESIGN = value; }
        }
        public virtual string STATUS
        {
            get { return _STATUS; }
            set { _STATUS = value; }
        }
        #endregion
        #region HashCode Overrides

        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion
    }
}
