/*
 * Records one audit entry under a long ID, holding the user, the message reference, category and
 * action identifiers, the action time, and the message's status, content, reason and delete
 * marker. O_CI_ID, CAT_ID and ACTION_ID are nullable longs and PROCESS is a nullable short, so any
 * of them may be absent. SERIAL_NO, TRX_DATE and TRX_TYPE are plain settable strings that do not
 * form a key here. Values are stored without validation, and the hash uses only the ID.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLTRANSACTIONMSG_AUDIT : DomainObject<long>
    {
        #region private properties instance variables
        private long? _O_CI_ID;
        private string _USER_ID;
        /// <summary>
        /// Nullable, so a missing category stays null instead of being read as 0; ACTION_ID works
        /// the same way.
        /// </summary>
        private long? _CAT_ID;
        private long? _ACTION_ID;
        private string _ACTION_TIME;
        private string _TRX_STATUS;
        private string _MAC;
        /// <summary>
        /// Text of any length is accepted, and no size limit is applied in this class.
        /// </summary>
        private string _MSG_CONTENT;
        private string _MSG_REASON;
        private string _MSG_DELETE;
        /// <summary>
        /// A nullable short, holding values from -32768 to 32767, or null when unset.
        /// </summary>
        private short? _PROCESS;
        private string _SERIAL_NO;
        private string _TRX_DATE;
        private string _TRX_TYPE;

        #endregion

        #region Constructors
        public TBLTRANSACTIONMSG_AUDIT() {}

        public TBLTRANSACTIONMSG_AUDIT(long id)
        {
                base.ID=id;
        }
        #endregion
        #region Public Properties
        public virtual long? O_CI_ID
        {
            get { return _O_CI_ID; }
            set { _O_CI_ID = value; }
        }
        public virtual string USER_ID
        {
            get { return _USER_ID; }
            set { _USER_ID = value; }
        }
        public virtual long? CAT_ID
        {
            get { return _CAT_ID; }
            set { _CAT_ID = value; }
        }
        public virtual long? ACTION_ID
        {
            get { return _ACTION_ID; }
            set { _ACTION_ID = value; }
        }
        public virtual string ACTION_TIME
        {
            get { return _ACTION_TIME; }
            set { _ACTION_TIME = value; }
        }
        public virtual string TRX_STATUS
        {
            get { return _TRX_STATUS; }
            set { _TRX_STATUS = value; }
        }
        public virtual string MAC
        {
            get { return _MAC; }
            set { _MAC = value; }
        }
        public virtual string MSG_CONTENT
        {
            get { return _MSG_CONTENT; }
            set { _MSG_CONTENT = value; }
        }
        public virtual string MSG_REASON
        {
            get { return _MSG_REASON; }
            set { _MSG_REASON = value; }
        }
        public virtual string MSG_DELETE
        {
            get { return _MSG_DELETE; }
            set { _MSG_DELETE = value; }
        }
        public virtual short? PROCESS
        {
            get { return _PROCESS; }
            set { _PROCESS = value; }
        }
        public virtual string SERIAL_NO
        {
            get { return _SERIAL_NO; }
            set { _SERIAL_NO = value; }
        }
        public virtual string TRX_DATE
        {
            get { return _TRX_DATE; }
            set { _TRX_DATE = value; }
        }
        public virtual string TRX_TYPE
        {
            get { return _TRX_TYPE; }
            set { _TRX_TYPE = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// The hash uses only the ID, so changing any audit field after insertion into a hashed
        /// collection leaves the entry in the same bucket.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion
    }
}
