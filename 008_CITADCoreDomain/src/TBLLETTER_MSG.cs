/*
 * Holds one letter message row as a flat set of mutable fields keyed by a string ID. The fields
 * cover message and transaction type, two numeric CI IDs, status and response codes, serial number
 * and date, signature, MAC and letter content, and approval IDs and times. A second block of
 * fields suffixed _ORG repeats the type, date, serial and CI ID fields and adds two indirect IDs.
 * The class does no checks or conversion. Each property stores and returns exactly what was
 * assigned, and hashing uses only the ID.
 */
using System;
using ProjectBase.Utils;


namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLLETTER_MSG : DomainObject<string>
    {
        private string _MSG_TYPE;
        /// <summary>
        /// Nullable, so a row without this value reads back null rather than 0; callers must check
        /// HasValue before using it as a number.
        /// </summary>
        private long? _O_CI_ID;
        private long? _R_CI_ID;
        private string _TRX_TYPE;
        /// <summary>
        /// Status and response codes are free strings; nothing here limits which values are
        /// allowed.
        /// </summary>
        private string _ERR_STATUS;
        private string _SD_TIME;
        private string _RESPONSE_CODE;
        private string _SERIAL_NO;
        private string _TRX_DATE;
        private string _E_SIGN;
        private string _LETTER_CONTENT;
        private string _TRX_STATUS;
        private string _MAC;
        /// <summary>
        /// Held as short?, narrower than the long? IDs, so a long value must be cast down and can
        /// overflow if it exceeds 32767.
        /// </summary>
        private short? _PROCESS;
        private string _TRX_FILE_NAME;
        /// <summary>
        /// These _ORG fields repeat the names of the main transaction fields but are stored
        /// separately; setting one never updates its counterpart.
        /// </summary>
        private string _TRX_TYPE_ORG;
        private string _TRX_DATE_ORG;
        private string _SERIAL_NO_ORG;
        private long? _O_CI_ID_ORG;
        private long? _O_INDIRECT_ORG;
        private long? _R_INDIRECT_ORG;
        private string _ORIG_ID;
        private string _APPR_ID;
        private string _MSG_REASON;
        /// <summary>
        /// Times are kept as strings, so comparing two of them is a text comparison that only
        /// matches time order when all share one fixed-width format.
        /// </summary>
        private string _CREATE_TIME;
        private string _APPR_TIME;
        private string _APPR_IN_TIME;
        private string _APPR_IN_ID;
        private string _INPUT_TYPE;
        private string _GTW_FLAG;

        #region " Constructors "

        /// <summary>
        /// Constructor for TBLLETTER_MSG type.
        /// </summary>
        public TBLLETTER_MSG()
        {

        }

        /// <summary>
        /// Sets the string key at construction; with the parameterless constructor the ID is
        /// whatever the base class holds until it is assigned.
        /// </summary>
        public TBLLETTER_MSG(string id)
        {
            base.ID = id;
        }

        #endregion


        /// <summary>
        /// Every property is virtual with a trivial body, so a derived type can wrap access without
        /// changing how values are stored.
        /// </summary>
        public virtual string MSG_TYPE
        {
            get { return _MSG_TYPE; }
            set { _MSG_TYPE = value; }
        }

        public virtual long? O_CI_ID
        {
            get { return _O_CI_ID; }
            set { _O_CI_ID = value; }
        }

        public virtual long? R_CI_ID
        {
            get { return _R_CI_ID; }
            set { _R_CI_ID = value; }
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

        /// <summary>
        /// The signature, letter content and MAC are held as given; this class neither computes nor
        /// verifies them.
        /// </summary>
        public virtual string E_SIGN
        {
            get { return _E_SIGN; }
            set { _E_SIGN = value; }
        }

        public virtual string LETTER_CONTENT
        {
            get { return _LETTER_CONTENT; }
            set { _LETTER_CONTENT = value; }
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

        public virtual short? PROCESS
        {
            get { return _PROCESS; }
            set { _PROCESS = value; }
        }

        public virtual string TRX_FILE_NAME
        {
            get { return _TRX_FILE_NAME; }
            set { _TRX_FILE_NAME = value; }
        }

        public virtual string TRX_TYPE_ORG
        {
            get { return _TRX_TYPE_ORG; }
            set { _TRX_TYPE_ORG = value; }
        }

        public virtual string TRX_DATE_ORG
        {
            get { return _TRX_DATE_ORG; }
            set { _TRX_DATE_ORG = value; }
        }

        public virtual string SERIAL_NO_ORG
        {
            get { return _SERIAL_NO_ORG; }
            set { _SERIAL_NO_ORG = value; }
        }

        /// <summary>
        /// Nullable like O_CI_ID, and independent of it: the two may differ or either may be null.
        /// </summary>
        public virtual long? O_CI_ID_ORG
        {
            get { return _O_CI_ID_ORG; }
            set { _O_CI_ID_ORG = value; }
        }

        public virtual long? O_INDIRECT_ORG
        {
            get { return _O_INDIRECT_ORG; }
            set { _O_INDIRECT_ORG = value; }
        }

        public virtual long? R_INDIRECT_ORG
        {
            get { return _R_INDIRECT_ORG; }
            set { _R_INDIRECT_ORG = value; }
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

        public virtual string APPR_IN_TIME
        {
            get { return _APPR_IN_TIME; }
            set { _APPR_IN_TIME = value; }
        }

        public virtual string APPR_IN_ID
        {
            get { return _APPR_IN_ID; }
            set { _APPR_IN_ID = value; }
        }

        public virtual string INPUT_TYPE
        {
            get { return _INPUT_TYPE; }
            set { _INPUT_TYPE = value; }
        }

        /// <summary>
        /// The flag is a string, so its meaning depends on whatever values callers store and
        /// compare against.
        /// </summary>
        public virtual string GTW_FLAG
        {
            get { return _GTW_FLAG; }
            set { _GTW_FLAG = value; }
        }

        /// <summary>
        /// Dereferences ID, so call it only after the ID is set; two messages with the same ID hash
        /// alike even when every other field differs.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
    }
}
