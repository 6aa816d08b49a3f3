/*
 * Carries one message record keyed by a string ID, with fields for type, status, timing, approval
 * and signature, plus three warning amounts. Every time and amount is kept as text, while O_CI_ID
 * and PROCESS are nullable numbers, so an absent value stays null. The class only stores and
 * returns values, and no field is derived from another. SERIAL_NO and TRX_DATE are ordinary
 * settable fields here, not parts of a key, and the hash rests on the ID alone.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLREG_WARNING_BALANCE : DomainObject<string>
    {
        #region private properties instance variables
        private string _MSG_TYPE;
        private string _TRX_TYPE;
        private string _ERR_STATUS;
        private string _SD_TIME;
        /// <summary>
        /// Nullable, so null marks an absent value and stays distinct from 0.
        /// </summary>
        private long? _O_CI_ID;
        private string _RESPONSE_CODE;
        private string _SERIAL_NO;
        /// <summary>
        /// Stored as text with no date-format check, so changing it never affects the key or the
        /// hash.
        /// </summary>
        private string _TRX_DATE;
        private string _MAC;
        private string _ORIG_ID;
        private string _APPR_ID;
        private string _E_SIGN;
        
        private string _TRX_STATUS;
        private string _FINISH_RESG_TIME;
        /// <summary>
        /// The three warning amounts are independent strings. Nothing orders them or parses them as
        /// numbers, so comparing them as text would rank "9" above "10".
        /// </summary>
        private string _WARN_AMT_1;
        private string _WARN_AMT_2;
        private string _WARN_AMT_3;
        /// <summary>
        /// A short? holds values from -32768 to 32767, or null, so a caller must range-check any
        /// larger count before assigning it.
        /// </summary>
        private short? _PROCESS;
        private string _MSG_REASON;
        /// <summary>
        /// CREATE_TIME and APPR_TIME are free text, and no order between them is checked here.
        /// </summary>
        private string _CREATE_TIME;
        private string _APPR_TIME;

        #endregion

        #region Constructors
        public TBLREG_WARNING_BALANCE() {}

        public TBLREG_WARNING_BALANCE(string id)
        {
                base.ID=id;
        }
        #endregion
        #region Public Properties
        public virtual string MSG_TYPE
        {
            get { return _MSG_TYPE; }
            set { _MSG_TYPE = value; }
        }
        public virtual string TRX_TYPE
        {
            get { return _TRX_TYPE; }
            set { _TRX_TYPE = value; }
        }
        public virtual string ERR_STATUS
        {
            get { return _ERR_STATUS; }
            set { _ERR_STATUS = value; }
        }
        public virtual string SD_TIME
        {
            get { return _SD_TIME; }
            set { _SD_TIME = value; }
        }
        public virtual long? O_CI_ID
        {
            get { return _O_CI_ID; }
            set { _O_CI_ID = value; }
        }
        public virtual string RESPONSE_CODE
        {
            get { return _RESPONSE_CODE; }
            set { _RESPONSE_CODE = value; }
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
        public virtual string MAC
        {
            get { return _MAC; }
            set { _MAC = value; }
        }
        public virtual string ORIG_ID
        {
            get { return _ORIG_ID; }
            set { _ORIG_ID = value; }
        }
        public virtual string APPR_ID
        {
            get { return _APPR_ID; }
            set { _APPR_ID = value; }
        }
        public virtual string E_SIGN
        {
            get { return _E_SIGN; }
            set { _E_SIGN = value; }
        }
        
        public virtual string TRX_STATUS
        {
            get { return _TRX_STATUS; }
            set { _TRX_STATUS = value; }
        }
        public virtual string FINISH_RESG_TIME
        {
            get { return _FINISH_RESG_TIME; }
            set { _FINISH_RESG_TIME = value; }
        }
        public virtual string WARN_AMT_1
        {
            get { return _WARN_AMT_1; }
            set { _WARN_AMT_1 = value; }
        }
        public virtual string WARN_AMT_2
        {
            get { return _WARN_AMT_2; }
            set { _WARN_AMT_2 = value; }
        }
        public virtual string WARN_AMT_3
        {
            get { return _WARN_AMT_3; }
            set { _WARN_AMT_3 = value; }
        }
        public virtual short? PROCESS
        {
            get { return _PROCESS; }
            set { _PROCESS = value; }
        }
        public virtual string MSG_REASON
        {
            get { return _MSG_REASON; }
            set { _MSG_REASON = value; }
        }
        public virtual string CREATE_TIME
        {
            get { return _CREATE_TIME; }
            set { _CREATE_TIME = value; }
        }
        public virtual string APPR_TIME
        {
            get { return _APPR_TIME; }
            set { _APPR_TIME = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// The hash uses only ID, and a null ID makes this call throw NullReferenceException.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion
    }
}
