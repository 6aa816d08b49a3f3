/*
 * Describes one field of a transaction message format, keyed by a string ID. Each field has a
 * number, two headings, a type, a size and a code, plus a long list of nullable numeric columns.
 * Each column is named after either a table or a short code, with import, export, notify and
 * response columns and a string MONEYFIELD at the end. The class attaches no meaning to these
 * numbers: every property stores and returns what was assigned, null included, and only the ID
 * takes part in hashing.
 */
using System;
using ProjectBase.Utils;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLTRANSACTIONMESSAGEFORMAT: DomainObject<string>
    {
        /// <summary>
        /// Nullable, so a format row without a number reads back null; code that sorts or indexes
        /// by it must handle that case first.
        /// </summary>
        private long? _FIELD_NO;
        /// <summary>
        /// Two separate headings are kept side by side; setting one leaves the other untouched.
        /// </summary>
        private string _FIELD_HEADING;
        private string _FIELD_HEADINGVN;
        /// <summary>
        /// The type is a free string and the size a nullable number; nothing here checks that a
        /// value matches either.
        /// </summary>
        private string _FIELD_TYPE;
        private long? _FIELD_SIZE;
        /// <summary>
        /// Stored as given, with no lookup or validation.
        /// </summary>
        private string _NFIELD_CODE;
        /// <summary>
        /// HEADERFILE and TRAILERFILE are plain nullable numbers like the columns below; the class
        /// gives them no special handling.
        /// </summary>
        private long? _HEADERFILE;
        private long? _TRAILERFILE;
        /// <summary>
        /// Columns from here on are named after tables; several share names with entity classes in
        /// this namespace, but here each is only a long? value.
        /// </summary>
        private long? _TBLHHV_COMPARE;
        private long? _TBLHLV_COMPARE;
        private long? _TBLHV_COMPARE;
        private long? _TBLLV_COMPARE;
        /// <summary>
        /// The _COLLECT columns are separate values from the matching compare columns above;
        /// changing one never updates the other.
        /// </summary>
        private long? _TBLHV_COMPARE_COLLECT;
        private long? _TBLLV_COMPARE_COLLECT;
        private long? _TBLHHV_COMPARE_COLLECT;
        private long? _TBLHLV_COMPARE_COLLECT;
        private long? _TBLCI_LIST;
        private long? _TBLCI_SYSTEM;
        private long? _TBLPROVINCE_LIST;
        private long? _TBLSERVER_LIST;
        private long? _TBLTRANSACTIONMSG_ORG;
        private long? _TBLPRE_AUTH_DEBITX;
        private long? _TBLFUND_RETURN;
        private long? _TBLFUND_RETURNX;
        private long? _TBLLETTER_MSG;
        private long? _TBLLETTER_MSGX;
        private long? _TBLCANCEL_TRX;
        private long? _TBLWARNING_BALANCE;
        private long? _TBLWARNING_OVERALL_LIMIT;
        /// <summary>
        /// The two-letter columns from here on are each a nullable long with trivial accessors;
        /// this class gives them no further meaning.
        /// </summary>
        private long? _LF;
        private long? _PA;
        private long? _LI;
        private long? _HF;
        private long? _HI;
        private long? _BI;
        private long? _HP;
        private long? _HD;
        private long? _HN;
        private long? _LN;
        private long? _PN;
        private long? _WR;
        private long? _WN;
        private long? _OI;
        private long? _OW;
        private long? _LM;
        private long? _HM;
        private long? _LR;
        private long? _HR;
        private long? _LC;
        private long? _HC;
        private long? _LA;
        private long? _LU;
        private long? _LS;
        private long? _LE;
        private long? _LT;
        private long? _FF;
        private long? _HA;
        private long? _HU;
        private long? _HS;
        private long? _HE;
        private long? _HT;
        private long? _RC;
        private long? _MA;
        private long? _SY;
        private long? _RS;
        private long? _RP;
        private long? _CC;
        private long? _CH;
        /// <summary>
        /// IMPORT and EXPORT are independent nullable numbers; nothing here keeps them consistent
        /// with each other or with the columns above.
        /// </summary>
        private long? _IMPORT;
        private long? _EXPORT;
        /// <summary>
        /// The one string among the trailing columns, so it cannot hold the same kind of value as
        /// its numeric neighbours without conversion by the caller.
        /// </summary>
        private string _MONEYFIELD;
        /// <summary>
        /// Independent nullable numbers, like the table columns above.
        /// </summary>
        private long? _MESSAGE_NOTIFY;
        private long? _MESSAGE_RESPONSE;

        #region " Constructors "

        /// <summary>
        /// Constructor for TBLTRANSACTIONMESSAGEFORMAT type.
        /// </summary>
        public TBLTRANSACTIONMESSAGEFORMAT() { }

        /// <summary>
        /// Sets the string key at construction; the parameterless constructor leaves it for later
        /// assignment.
        /// </summary>
        public TBLTRANSACTIONMESSAGEFORMAT(string id)
        {
            base.ID = id;
        }

        #endregion

        /// <summary>
        /// Properties are virtual with trivial bodies, so a derived type can intercept access while
        /// the backing fields remain the only store.
        /// </summary>
        public virtual long? FIELD_NO
        {
            get { return _FIELD_NO; }
            set { _FIELD_NO = value; }
        }

        public virtual string FIELD_HEADING
        {
            get { return _FIELD_HEADING; }
            set { _FIELD_HEADING = value; }
        }

        public virtual string FIELD_HEADINGVN
        {
            get { return _FIELD_HEADINGVN; }
            set { _FIELD_HEADINGVN = value; }
        }

        public virtual string FIELD_TYPE
        {
            get { return _FIELD_TYPE; }
            set { _FIELD_TYPE = value; }
        }

        public virtual long? FIELD_SIZE
        {
            get { return _FIELD_SIZE; }
            set { _FIELD_SIZE = value; }
        }

        public virtual string NFIELD_CODE
        {
            get { return _NFIELD_CODE; }
            set { _NFIELD_CODE = value; }
        }

        public virtual long? HEADERFILE
        {
            get { return _HEADERFILE; }
            set { _HEADERFILE = value; }
        }

        public virtual long? TRAILERFILE
        {
            get { return _TRAILERFILE; }
            set { _TRAILERFILE = value; }
        }

        /// <summary>
        /// A null here stays distinct from 0, so callers must test HasValue before using it in
        /// arithmetic or comparisons.
        /// </summary>
        public virtual long? TBLHHV_COMPARE
        {
            get { return _TBLHHV_COMPARE; }
            set { _TBLHHV_COMPARE = value; }
        }

        public virtual long? TBLHLV_COMPARE
        {
            get { return _TBLHLV_COMPARE; }
            set { _TBLHLV_COMPARE = value; }
        }

        public virtual long? TBLHV_COMPARE
        {
            get { return _TBLHV_COMPARE; }
            set { _TBLHV_COMPARE = value; }
        }

        public virtual long? TBLLV_COMPARE
        {
            get { return _TBLLV_COMPARE; }
            set { _TBLLV_COMPARE = value; }
        }

        public virtual long? TBLHV_COMPARE_COLLECT
        {
            get { return _TBLHV_COMPARE_COLLECT; }
            set { _TBLHV_COMPARE_COLLECT = value; }
        }

        public virtual long? TBLLV_COMPARE_COLLECT
        {
            get { return _TBLLV_COMPARE_COLLECT; }
            set { _TBLLV_COMPARE_COLLECT = value; }
        }

        public virtual long? TBLHHV_COMPARE_COLLECT
        {
            get { return _TBLHHV_COMPARE_COLLECT; }
            set { _TBLHHV_COMPARE_COLLECT = value; }
        }

        public virtual long? TBLHLV_COMPARE_COLLECT
        {
            get { return _TBLHLV_COMPARE_COLLECT; }
            set { _TBLHLV_COMPARE_COLLECT = value; }
        }

        public virtual long? TBLCI_LIST
        {
            get { return _TBLCI_LIST; }
            set { _TBLCI_LIST = value; }
        }

        public virtual long? TBLCI_SYSTEM
        {
            get { return _TBLCI_SYSTEM; }
            set { _TBLCI_SYSTEM = value; }
        }

        public virtual long? TBLPROVINCE_LIST
        {
            get { return _TBLPROVINCE_LIST; }
            set { _TBLPROVINCE_LIST = value; }
        }

        public virtual long? TBLSERVER_LIST
        {
            get { return _TBLSERVER_LIST; }
            set { _TBLSERVER_LIST = value; }
        }

        public virtual long? TBLTRANSACTIONMSG_ORG
        {
            get { return _TBLTRANSACTIONMSG_ORG; }
            set { _TBLTRANSACTIONMSG_ORG = value; }
        }

        /// <summary>
        /// Inside this class the simple name TBLPRE_AUTH_DEBITX resolves to this long? property,
        /// not to the entity class of the same name, so code here that needs the type must qualify
        /// it with its namespace.
        /// </summary>
        public virtual long? TBLPRE_AUTH_DEBITX
        {
            get { return _TBLPRE_AUTH_DEBITX; }
            set { _TBLPRE_AUTH_DEBITX = value; }
        }

        public virtual long? TBLFUND_RETURN
        {
            get { return _TBLFUND_RETURN; }
            set { _TBLFUND_RETURN = value; }
        }

        public virtual long? TBLFUND_RETURNX
        {
            get { return _TBLFUND_RETURNX; }
            set { _TBLFUND_RETURNX = value; }
        }

        /// <summary>
        /// Shadows the TBLLETTER_MSG entity class in the same way, so within this class the bare
        /// name means this number.
        /// </summary>
        public virtual long? TBLLETTER_MSG
        {
            get { return _TBLLETTER_MSG; }
            set { _TBLLETTER_MSG = value; }
        }

        public virtual long? TBLLETTER_MSGX
        {
            get { return _TBLLETTER_MSGX; }
            set { _TBLLETTER_MSGX = value; }
        }

        public virtual long? TBLCANCEL_TRX
        {
            get { return _TBLCANCEL_TRX; }
            set { _TBLCANCEL_TRX = value; }
        }

        public virtual long? TBLWARNING_BALANCE
        {
            get { return _TBLWARNING_BALANCE; }
            set { _TBLWARNING_BALANCE = value; }
        }

        public virtual long? TBLWARNING_OVERALL_LIMIT
        {
            get { return _TBLWARNING_OVERALL_LIMIT; }
            set { _TBLWARNING_OVERALL_LIMIT = value; }
        }

        /// <summary>
        /// Returns the stored value unchanged; no default is supplied when it is null.
        /// </summary>
        public virtual long? LF
        {
            get { return _LF; }
            set { _LF = value; }
        }

        public virtual long? PA
        {
            get { return _PA; }
            set { _PA = value; }
        }

        public virtual long? LI
        {
            get { return _LI; }
            set { _LI = value; }
        }

        public virtual long? HF
        {
            get { return _HF; }
            set { _HF = value; }
        }

        public virtual long? HI
        {
            get { return _HI; }
            set { _HI = value; }
        }

        public virtual long? BI
        {
            get { return _BI; }
            set { _BI = value; }
        }

        public virtual long? HP
        {
            get { return _HP; }
            set { _HP = value; }
        }

        public virtual long? HD
        {
            get { return _HD; }
            set { _HD = value; }
        }

        public virtual long? HN
        {
            get { return _HN; }
            set { _HN = value; }
        }

        public virtual long? LN
        {
            get { return _LN; }
            set { _LN = value; }
        }

        public virtual long? PN
        {
            get { return _PN; }
            set { _PN = value; }
        }

        public virtual long? WR
        {
            get { return _WR; }
            set { _WR = value; }
        }

        public virtual long? WN
        {
            get { return _WN; }
            set { _WN = value; }
        }

        public virtual long? OI
        {
            get { return _OI; }
            set { _OI = value; }
        }

        public virtual long? OW
        {
            get { return _OW; }
            set { _OW = value; }
        }

        public virtual long? LM
        {
            get { return _LM; }
            set { _LM = value; }
        }

        public virtual long? HM
        {
            get { return _HM; }
            set { _HM = value; }
        }

        public virtual long? LR
        {
            get { return _LR; }
            set { _LR = value; }
        }

        public virtual long? HR
        {
            get { return _HR; }
            set { _HR = value; }
        }

        public virtual long? LC
        {
            get { return _LC; }
            set { _LC = value; }
        }

        public virtual long? HC
        {
            get { return _HC; }
            set { _HC = value; }
        }

        public virtual long? LA
        {
            get { return _LA; }
            set { _LA = value; }
        }

        public virtual long? LU
        {
            get { return _LU; }
            set { _LU = value; }
        }

        public virtual long? LS
        {
            get { return _LS; }
            set { _LS = value; }
        }

        public virtual long? LE
        {
            get { return _LE; }
            set { _LE = value; }
        }

        public virtual long? LT
        {
            get { return _LT; }
            set { _LT = value; }
        }

        /// <summary>
        /// Stored and returned unchanged like every other column; it has no link to the columns
        /// around it.
        /// </summary>
        public virtual long? FF
        {
            get { return _FF; }
            set { _FF = value; }
        }

        public virtual long? HA
        {
            get { return _HA; }
            set { _HA = value; }
        }

        public virtual long? HU
        {
            get { return _HU; }
            set { _HU = value; }
        }

        public virtual long? HS
        {
            get { return _HS; }
            set { _HS = value; }
        }

        public virtual long? HE
        {
            get { return _HE; }
            set { _HE = value; }
        }

        public virtual long? HT
        {
            get { return _HT; }
            set { _HT = value; }
        }

        public virtual long? RC
        {
            get { return _RC; }
            set { _RC = value; }
        }

        public virtual long? MA
        {
            get { return _MA; }
            set { _MA = value; }
        }

        public virtual long? SY
        {
            get { return _SY; }
            set { _SY = value; }
        }

        public virtual long? RS
        {
            get { return _RS; }
            set { _RS = value; }
        }

        public virtual long? RP
        {
            get { return _RP; }
            set { _RP = value; }
        }

        public virtual long? CC
        {
            get { return _CC; }
            set { _CC = value; }
        }

        public virtual long? CH
        {
            get { return _CH; }
            set { _CH = value; }
        }

        /// <summary>
        /// Returns the stored value unchanged; nothing here sets it from or checks it against
        /// EXPORT.
        /// </summary>
        public virtual long? IMPORT
        {
            get { return _IMPORT; }
            set { _IMPORT = value; }
        }

        public virtual long? EXPORT
        {
            get { return _EXPORT; }
            set { _EXPORT = value; }
        }

        /// <summary>
        /// Passes the string through unchanged; nothing here checks it against FIELD_TYPE or any
        /// numeric column.
        /// </summary>
        public virtual string MONEYFIELD
        {
            get { return _MONEYFIELD; }
            set { _MONEYFIELD = value; }
        }

        public virtual long? MESSAGE_NOTIFY
        {
            get { return _MESSAGE_NOTIFY; }
            set { _MESSAGE_NOTIFY = value; }
        }

        /// <summary>
        /// Returns the stored value unchanged; it is not derived from MESSAGE_NOTIFY.
        /// </summary>
        public virtual long? MESSAGE_RESPONSE
        {
            get { return _MESSAGE_RESPONSE; }
            set { _MESSAGE_RESPONSE = value; }
        }


        /// <summary>
        /// Uses only the ID, so two format rows with the same key hash alike even if their columns
        /// differ; the ID must be set before hashing.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
    }
}
