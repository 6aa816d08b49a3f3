/*
 * A string-keyed message record holding type, status and response codes, times kept as strings, a
 * serial number and date, E_SIGN and MAC text, letter content, and ORIG_ID and APPR_ID strings. It
 * also has a group of LET_-prefixed fields holding a serial number, a nullable long, a date and a
 * type. All fields are plain settable properties with no validation, and the hash is taken from
 * the ID alone.
 */
using System;

namespace CITAD.Core.Domain
{
    /// <summary>
    /// BO cho table [TBLLETTER_MSGX].
    /// </summary>
    [Serializable]
    public class TBLLETTER_MSGX : DomainObject<string>
    {
        public TBLLETTER_MSGX() { }
        
        /// <summary>
        /// Sets only the key; every other field stays null until it is assigned.
        /// </summary>
        public TBLLETTER_MSGX(string id)
        {
            this.ID = id;
        }

        private string _MSG_TYPE;
        public virtual string MSG_TYPE
        {
            get { return _MSG_TYPE; }
            set { _MSG_TYPE = value; }
        }
        private string _TRX_TYPE;
        public virtual string TRX_TYPE
        {
            get { return _TRX_TYPE; }
            set { _TRX_TYPE = value; }
        }
        private string _ERR_STATUS;
        public virtual string ERR_STATUS
        {
            get { return _ERR_STATUS; }
            set { _ERR_STATUS = value; }
        }
        /// <summary>
        /// SD_TIME, RCI_TIME, CREATE_TIME, APPR_TIME and APPR_IN_TIME are kept as strings, so no
        /// date parsing happens in this class. Any ordering on them is a text comparison unless the
        /// caller parses them.
        /// </summary>
        private string _SD_TIME;
        public virtual string SD_TIME
        {
            get { return _SD_TIME; }
            set { _SD_TIME = value; }
        }
        private string _RESPONSE_CODE;
        public virtual string RESPONSE_CODE
        {
            get { return _RESPONSE_CODE; }
            set { _RESPONSE_CODE = value; }
        }
        private string _SERIAL_NO;
        public virtual string SERIAL_NO
        {
            get { return _SERIAL_NO; }
            set { _SERIAL_NO = value; }
        }
        private string _TRX_DATE;
        public virtual string TRX_DATE
        {
            get { return _TRX_DATE; }
            set { _TRX_DATE = value; }
        }
        private string _E_SIGN;
        public virtual string E_SIGN
        {
            get { return _E_SIGN; }
            set { _E_SIGN = value; }
        }
        private string _RCI_TIME;
        public virtual string RCI_TIME
        {
            get { return _RCI_TIME; }
            set { _RCI_TIME = value; }
        }
        private string _TRX_STATUS;
        public virtual string TRX_STATUS
        {
            get { return _TRX_STATUS; }
            set { _TRX_STATUS = value; }
        }
        private string _MAC;
        public virtual string MAC
        {
            get { return _MAC; }
            set { _MAC = value; }
        }
        /// <summary>
        /// PROCESS is a nullable short here, while TBLMESSAGE_QUEUE keeps a field of the same name
        /// as a string, so values moved between the two need converting.
        /// </summary>
        private Nullable<short> _PROCESS;
        public virtual Nullable<short> PROCESS
        {
            get { return _PROCESS; }
            set { _PROCESS = value; }
        }
        private string _LETTER_CONTENT;
        public virtual string LETTER_CONTENT
        {
            get { return _LETTER_CONTENT; }
            set { _LETTER_CONTENT = value; }
        }
        private string _TRX_FILE_NAME;
        public virtual string TRX_FILE_NAME
        {
            get { return _TRX_FILE_NAME; }
            set { _TRX_FILE_NAME = value; }
        }
        private string _ORIG_ID;
        public virtual string ORIG_ID
        {
            get { return _ORIG_ID; }
            set { _ORIG_ID = value; }
        }
        private string _APPR_ID;
        public virtual string APPR_ID
        {
            get { return _APPR_ID; }
            set { _APPR_ID = value; }
        }
        private string _MSG_REASON;
        public virtual string MSG_REASON
        {
            get { return _MSG_REASON; }
            set { _MSG_REASON = value; }
        }
        private string _CREATE_TIME;
        public virtual string CREATE_TIME
        {
            get { return _CREATE_TIME; }
            set { _CREATE_TIME = value; }
        }
        private string _APPR_TIME;
        public virtual string APPR_TIME
        {
            get { return _APPR_TIME; }
            set { _APPR_TIME = value; }
        }
        /// <summary>
        /// The LET_ fields mirror SERIAL_NO, TRX_DATE, TRX_TYPE and O_CI_ID in name and type, but
        /// they are stored separately. Setting one group never updates the other.
        /// </summary>
        private string _LET_SERIAL_NO;
        public virtual string LET_SERIAL_NO
        {
            get { return _LET_SERIAL_NO; }
            set { _LET_SERIAL_NO = value; }
        }
        private Nullable<long> _LET_O_CI_ID;
        public virtual Nullable<long> LET_O_CI_ID
        {
            get { return _LET_O_CI_ID; }
            set { _LET_O_CI_ID = value; }
        }
        private string _LET_TRX_DATE;
        public virtual string LET_TRX_DATE
        {
            get { return _LET_TRX_DATE; }
            set { _LET_TRX_DATE = value; }
        }
        private string _LET_TRX_TYPE;
        public virtual string LET_TRX_TYPE
        {
            get { return _LET_TRX_TYPE; }
            set { _LET_TRX_TYPE = value; }
        }
        /// <summary>
        /// O_CI_ID and R_CI_ID are nullable here, whereas TBLHV_COMPARE requires O_CI_ID as a
        /// non-null long key part.
        /// </summary>
        private Nullable<long> _O_CI_ID;
        public virtual Nullable<long> O_CI_ID
        {
            get { return _O_CI_ID; }
            set { _O_CI_ID = value; }
        }
        private Nullable<long> _R_CI_ID;
        public virtual Nullable<long> R_CI_ID
        {
            get { return _R_CI_ID; }
            set { _R_CI_ID = value; }
        }
        private string _APPR_IN_TIME;
        public virtual string APPR_IN_TIME
        {
            get { return _APPR_IN_TIME; }
            set { _APPR_IN_TIME = value; }
        }
        private string _APPR_IN_ID;
        public virtual string APPR_IN_ID
        {
            get { return _APPR_IN_ID; }
            set { _APPR_IN_ID = value; }
        }
        /// <summary>
        /// INPUT_TYPE and GTW_FLAG are free strings, and no allowed values are checked in this
        /// class.
        /// </summary>
        private string _INPUT_TYPE;
        public virtual string INPUT_TYPE
        {
            get { return _INPUT_TYPE; }
            set { _INPUT_TYPE = value; }
        }
        private string _GTW_FLAG;
        public virtual string GTW_FLAG
        {
            get { return _GTW_FLAG; }
            set { _GTW_FLAG = value; }
        }

        /// <summary>
        /// The hash is the ID's hash only, so changing LETTER_CONTENT or any status field does not
        /// move the object within a hash-based collection.
        /// </summary>
        public override int GetHashCode()
        {
            return this.ID.GetHashCode();
        }
    }
}
