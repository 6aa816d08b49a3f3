/*
 * Holds one request record keyed by a long ID, with seven string fields for the requesting user,
 * request time, a from/to date pair, status, a delete marker and an error description. Every
 * value, including the times and dates, is kept as unparsed text, so no format or range is
 * checked, and the hash uses the ID alone.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLBACKUP_REQ : DomainObject<long>
    {
        #region private properties instance variables
        private string _USER_ID;
        private string _REQ_TIME;
        private string _FROM_DATE;
        private string _TO_DATE;
        private string _STATUS;
        private string _IS_DEL;
        private string _ERROR_DES;

        #endregion

        #region Constructors
        public TBLBACKUP_REQ() {}

        public TBLBACKUP_REQ(long id)
        {
                base.ID=id;
        }
        #endregion
        #region Public Properties
        public virtual string USER_ID
        {
            get { return _USER_ID; }
            set { _USER_ID = value; }
        }
        public virtual string REQ_TIME
        {
            get { return _REQ_TIME; }
            set { _REQ_TIME = value; }
        }
        /// <summary>
        /// FROM_DATE and TO_DATE are independent strings, and nothing here checks their order
        /// relative to each other.
        /// </summary>
        public virtual string FROM_DATE
        {
            get { return _FROM_DATE; }
            set { _FROM_DATE = value; }
        }
        public virtual string TO_DATE
        {
            get { return _TO_DATE; }
            set { _TO_DATE = value; }
        }
        public virtual string STATUS
        {
            get { return _STATUS; }
            set { _STATUS = value; }
        }
        public virtual string IS_DEL
        {
            get { return _IS_DEL; }
            set { _IS_DEL = value; }
        }
        public virtual string ERROR_DES
        {
            get { return _ERROR_DES; }
            set { _ERROR_DES = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// The hash ignores every field except ID, so changing STATUS or ERROR_DES while the object
        /// sits in a hashed collection does not move it to another bucket.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion
    }
}
