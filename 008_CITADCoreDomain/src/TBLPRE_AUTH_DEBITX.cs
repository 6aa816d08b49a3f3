/*
 * Holds one pre-authorised debit row as mutable fields keyed by a string ID. The fields cover
 * message and transaction type, two numeric CI IDs, status, response code and reject reason,
 * serial number and date, input type, signature and MAC. They also hold approval IDs and times,
 * and a short block suffixed _ORG with a date, serial and CI ID. There is no logic beyond
 * accessors: values, including dates and times held as strings, pass through unchecked. Hashing
 * uses the ID alone.
 */
using System;
using ProjectBase.Utils;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLPRE_AUTH_DEBITX : DomainObject<string>
    {
        private string _MSG_TYPE;
        private string _TRX_TYPE;
        private string _ERR_STATUS;
        private string _SD_TIME;
        private string _RESPONSE_CODE;
        private string _SERIAL_NO;
        private string _TRX_DATE;
        private string _INPUT_TYPE;
        private string _E_SIGN;
        private string _TRX_STATUS;
        private string _MAC;
        /// <summary>
        /// short? rather than long?, so larger numbers must be cast down and can overflow past
        /// 32767.
        /// </summary>
        private short? _PROCESS;
        /// <summary>
        /// Free text that sits beside ERR_STATUS and RESPONSE_CODE; nothing here ties its value to
        /// either.
        /// </summary>
        private string _REJECT_REASON;
        /// <summary>
        /// Only date, CI ID and serial carry an _ORG copy in this type, with no type field among
        /// them; each is set separately from its main counterpart.
        /// </summary>
        private string _TRX_DATE_ORG;
        private long? _O_CI_ID_ORG;
        private string _SERIAL_NO_ORG;
        private string _ORIG_ID;
        private string _APPR_ID;
        private string _MSG_REASON;
        /// <summary>
        /// Nullable, so a missing CI ID reads back null instead of 0.
        /// </summary>
        private long? _O_CI_ID;
        private long? _R_CI_ID;
        /// <summary>
        /// Stored as text; ordering by these only follows time when every value uses the same
        /// fixed-width format.
        /// </summary>
        private string _CREATE_TIME;
        private string _APPR_TIME;
        private string _TRX_FILE_NAME;
        private string _APPR_IN_TIME;
        private string _APPR_IN_ID;

        #region " Constructors "

        /// <summary>
        /// Constructor for TBLPRE_AUTH_DEBITX type.
        /// </summary>
        public TBLPRE_AUTH_DEBITX() { }

        /// <summary>
        /// Sets the string key up front; the parameterless constructor leaves the key to be
        /// assigned later.
        /// </summary>
        public TBLPRE_AUTH_DEBITX(string id)
        {
            base.ID = id;
        }

        #endregion

        /// <summary>
        /// Virtual accessors let a derived type intercept reads and writes while the backing fields
        /// stay the single store.
        /// </summary>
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

        public virtual string INPUT_TYPE
        {
            get { return _INPUT_TYPE; }
            set { _INPUT_TYPE = value; }
        }

        /// <summary>
        /// The signature and MAC are stored as given; nothing here computes or checks them against
        /// the other fields.
        /// </summary>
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

        public virtual string REJECT_REASON
        {
            get { return _REJECT_REASON; }
            set { _REJECT_REASON = value; }
        }

        public virtual string TRX_DATE_ORG
        {
            get { return _TRX_DATE_ORG; }
            set { _TRX_DATE_ORG = value; }
        }

        public virtual long? O_CI_ID_ORG
        {
            get { return _O_CI_ID_ORG; }
            set { _O_CI_ID_ORG = value; }
        }

        public virtual string SERIAL_NO_ORG
        {
            get { return _SERIAL_NO_ORG; }
            set { _SERIAL_NO_ORG = value; }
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

        public virtual string TRX_FILE_NAME
        {
            get { return _TRX_FILE_NAME; }
            set { _TRX_FILE_NAME = value; }
        }

        /// <summary>
        /// Returns the stored value unchanged; nothing here links it to ORIG_ID or APPR_ID or
        /// checks it.
        /// </summary>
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


        /// <summary>
        /// Hashes the ID only, so it throws if no ID is set, and records sharing an ID hash alike.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
    }
}
