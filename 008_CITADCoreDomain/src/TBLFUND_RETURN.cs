/*
 * Holds one record keyed by a string ID, with forty-two data fields: thirty-five strings, six
 * nullable longs and one nullable short. Each field is read and written directly through a virtual
 * property, with no checks or conversion, so dates, times and amounts stay strings. Equality comes
 * from DomainObject, which compares by ID or, for a transient instance, by this class's hash code.
 * That hash depends on the ID alone, so the other fields never affect comparison.
 */
using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLFUND_RETURN : DomainObject<string> {
		
		/// <summary>
		/// Every field starts null and is set only through its property. None of them feeds
		/// GetHashCode or Equals.
		/// </summary>
		private string _MSG_TYPE;
		private string _TRX_TYPE;
		private string _ERR_STATUS;
		private string _SD_TIME;
		private string _RESPONSE_CODE;
		private string _SERIAL_NO;
		private string _TRX_DATE;
		private string _E_SIGN;
		/// <summary>
		/// Nullable so that an unset value stays null instead of 0. Readers must check HasValue
		/// before using Value.
		/// </summary>
		private long? _O_CI_ID;
		private long? _R_CI_ID;
		private string _TRX_STATUS;
		private string _TRX_FILE_NAME;
		private string _RETURN_REASON;
		private string _MAC;
		/// <summary>
		/// Nullable short. Null means no value was set, which is different from 0.
		/// </summary>
		private short? _PROCESS;
		/// <summary>
		/// The fields ending in _ORG repeat the names of fields above them. Nothing in this class
		/// copies or compares values between a field and its _ORG counterpart.
		/// </summary>
		private string _TRX_TYPE_ORG;
		private string _TRX_DATE_ORG;
		private string _SERIAL_NO_ORG;
		private long? _O_CI_ID_ORG;
		private long? _R_CI_ID_ORG;
		private long? _O_INDIRECT_ORG;
		private long? _R_INDIRECT_ORG;
		private string _SD_ACCNT_ORG;
		private string _RV_ACCNT_ORG;
		private string _SD_NAME_ORG;
		private string _RV_NAME_ORG;
		/// <summary>
		/// Kept as a string like the other amount and time fields, so the caller must parse it
		/// before doing any arithmetic.
		/// </summary>
		private string _AMOUNT_ORG;
		private string _SD_IDENTIFY_ORG;
		private string _RV_IDENTIFY_ORG;
		private string _SD_CODE_ORG;
		private string _RV_CODE_ORG;
		private string _TAX_CODE_ORG;
		private string _ORIG_ID;
		private string _APPR_ID;
		private string _MSG_REASON;
		private string _CREATE_TIME;
		private string _APPR_TIME;
		private string _SD_TIME_ORG;
		private string _APPR_IN_TIME;
		private string _APPR_IN_ID;
		private string _INPUT_TYPE;
		/// <summary>
		/// Adding a field after this one also needs a matching property below. It leaves equality
		/// unchanged, since GetHashCode reads only the ID.
		/// </summary>
		private string _GTW_FLAG;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLFUND_RETURN() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLFUND_RETURN(string id) {
			// Assigning through ID stores the value in the base id field. A non-null value makes
			// IsTransient return false.
			ID = id;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Each property passes straight through to its field. Each is virtual, so a subclass such
		/// as a persistence proxy can intercept it.
		/// </summary>
		public virtual string MSG_TYPE {
			get { return _MSG_TYPE; }
			set { _MSG_TYPE = value; }
		}
		public virtual string TRX_TYPE {
			get { return _TRX_TYPE; }
			set { _TRX_TYPE = value; }
		}
		public virtual string ERR_STATUS {
			get { return _ERR_STATUS; }
			set { _ERR_STATUS = value; }
		}
		public virtual string SD_TIME {
			get { return _SD_TIME; }
			set { _SD_TIME = value; }
		}
		public virtual string RESPONSE_CODE {
			get { return _RESPONSE_CODE; }
			set { _RESPONSE_CODE = value; }
		}
		public virtual string SERIAL_NO {
			get { return _SERIAL_NO; }
			set { _SERIAL_NO = value; }
		}
		public virtual string TRX_DATE {
			get { return _TRX_DATE; }
			set { _TRX_DATE = value; }
		}
		public virtual string E_SIGN {
			get { return _E_SIGN; }
			set { _E_SIGN = value; }
		}
		public virtual long? O_CI_ID {
			get { return _O_CI_ID; }
			set { _O_CI_ID = value; }
		}
		public virtual long? R_CI_ID {
			get { return _R_CI_ID; }
			set { _R_CI_ID = value; }
		}
		public virtual string TRX_STATUS {
			get { return _TRX_STATUS; }
			set { _TRX_STATUS = value; }
		}
		public virtual string TRX_FILE_NAME {
			get { return _TRX_FILE_NAME; }
			set { _TRX_FILE_NAME = value; }
		}
		public virtual string RETURN_REASON {
			get { return _RETURN_REASON; }
			set { _RETURN_REASON = value; }
		}
		public virtual string MAC {
			get { return _MAC; }
			set { _MAC = value; }
		}
		public virtual short? PROCESS {
			get { return _PROCESS; }
			set { _PROCESS = value; }
		}
		public virtual string TRX_TYPE_ORG {
			get { return _TRX_TYPE_ORG; }
			set { _TRX_TYPE_ORG = value; }
		}
		public virtual string TRX_DATE_ORG {
			get { return _TRX_DATE_ORG; }
			set { _TRX_DATE_ORG = value; }
		}
		public virtual string SERIAL_NO_ORG {
			get { return _SERIAL_NO_ORG; }
			set { _SERIAL_NO_ORG = value; }
		}
		public virtual long? O_CI_ID_ORG {
			get { return _O_CI_ID_ORG; }
			set { _O_CI_ID_ORG = value; }
		}
		public virtual long? R_CI_ID_ORG {
			get { return _R_CI_ID_ORG; }
			set { _R_CI_ID_ORG = value; }
		}
		public virtual long? O_INDIRECT_ORG {
			get { return _O_INDIRECT_ORG; }
			set { _O_INDIRECT_ORG = value; }
		}
		public virtual long? R_INDIRECT_ORG {
			get { return _R_INDIRECT_ORG; }
			set { _R_INDIRECT_ORG = value; }
		}
		public virtual string SD_ACCNT_ORG {
			get { return _SD_ACCNT_ORG; }
			set { _SD_ACCNT_ORG = value; }
		}
		public virtual string RV_ACCNT_ORG {
			get { return _RV_ACCNT_ORG; }
			set { _RV_ACCNT_ORG = value; }
		}
		public virtual string SD_NAME_ORG {
			get { return _SD_NAME_ORG; }
			set { _SD_NAME_ORG = value; }
		}
		public virtual string RV_NAME_ORG {
			get { return _RV_NAME_ORG; }
			set { _RV_NAME_ORG = value; }
		}
		public virtual string AMOUNT_ORG {
			get { return _AMOUNT_ORG; }
			set { _AMOUNT_ORG = value; }
		}
		public virtual string SD_IDENTIFY_ORG {
			get { return _SD_IDENTIFY_ORG; }
			set { _SD_IDENTIFY_ORG = value; }
		}
		public virtual string RV_IDENTIFY_ORG {
			get { return _RV_IDENTIFY_ORG; }
			set { _RV_IDENTIFY_ORG = value; }
		}
		public virtual string SD_CODE_ORG {
			get { return _SD_CODE_ORG; }
			set { _SD_CODE_ORG = value; }
		}
		public virtual string RV_CODE_ORG {
			get { return _RV_CODE_ORG; }
			set { _RV_CODE_ORG = value; }
		}
		public virtual string TAX_CODE_ORG {
			get { return _TAX_CODE_ORG; }
			set { _TAX_CODE_ORG = value; }
		}
		public virtual string ORIG_ID {
			get { return _ORIG_ID; }
			set { _ORIG_ID = value; }
		}
		public virtual string APPR_ID {
			get { return _APPR_ID; }
			set { _APPR_ID = value; }
		}
		public virtual string MSG_REASON {
			get { return _MSG_REASON; }
			set { _MSG_REASON = value; }
		}
		public virtual string CREATE_TIME {
			get { return _CREATE_TIME; }
			set { _CREATE_TIME = value; }
		}
		public virtual string APPR_TIME {
			get { return _APPR_TIME; }
			set { _APPR_TIME = value; }
		}
		public virtual string SD_TIME_ORG {
			get { return _SD_TIME_ORG; }
			set { _SD_TIME_ORG = value; }
		}
		public virtual string APPR_IN_TIME {
			get { return _APPR_IN_TIME; }
			set { _APPR_IN_TIME = value; }
		}
		public virtual string APPR_IN_ID {
			get { return _APPR_IN_ID; }
			set { _APPR_IN_ID = value; }
		}
		public virtual string INPUT_TYPE {
			get { return _INPUT_TYPE; }
			set { _INPUT_TYPE = value; }
		}
		public virtual string GTW_FLAG {
			get { return _GTW_FLAG; }
			set { _GTW_FLAG = value; }
		}
		#endregion
		#region Equals and HashCode

		/// <summary>
		/// Uses only the ID, so changing the ID after the instance is placed in a hashed collection
		/// leaves it filed under the old hash. A null ID makes this call throw. Because the base
		/// Equals reaches this call when either side is transient, comparing an instance whose ID
		/// is null can also throw.
		/// </summary>
		public override int GetHashCode() {
			return (ID).GetHashCode();
		}

		#endregion
	}
}
