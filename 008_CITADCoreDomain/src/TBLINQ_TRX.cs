/*
 * Holds one record keyed by a string ID, with fourteen fields: thirteen strings and one nullable
 * short. Each field is read and written through a virtual property with no checks. Equality and
 * hashing rest on the ID only, through DomainObject's sealed Equals and the GetHashCode below.
 */
using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLINQ_TRX : DomainObject<string> {
		
		/// <summary>
		/// Fields start null and are kept out of equality. Changing them never alters how the
		/// instance compares or hashes.
		/// </summary>
		private string _MSG_TYPE;
		private string _TRX_TYPE;
		private string _SERIAL_NO;
		private string _ERR_STATUS;
		private string _USER_ID;
		private string _CREATE_TIME;
		private string _TRX_DATE;
		private string _TRX_STATUS;
		private string _RESULT_PROCESS;
		private string _QUEUE_REASON;
		private string _RESPONSE_CODE;
		/// <summary>
		/// The only non-string field. Null means unset, not 0.
		/// </summary>
		private short? _PROCESS;
		private string _SD_TIME;
		private string _SERIAL_NO_ORG;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLINQ_TRX() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLINQ_TRX(string id) {
			// Stores the value in the base id field. A non-null value makes the instance
			// non-transient.
			ID = id;
		}

		#endregion

		#region Public Properties

		public virtual string MSG_TYPE {
			get { return _MSG_TYPE; }
			set { _MSG_TYPE = value; }
		}
		public virtual string TRX_TYPE {
			get { return _TRX_TYPE; }
			set { _TRX_TYPE = value; }
		}
		public virtual string SERIAL_NO {
			get { return _SERIAL_NO; }
			set { _SERIAL_NO = value; }
		}
		public virtual string ERR_STATUS {
			get { return _ERR_STATUS; }
			set { _ERR_STATUS = value; }
		}
		public virtual string USER_ID {
			get { return _USER_ID; }
			set { _USER_ID = value; }
		}
		public virtual string CREATE_TIME {
			get { return _CREATE_TIME; }
			set { _CREATE_TIME = value; }
		}
		public virtual string TRX_DATE {
			get { return _TRX_DATE; }
			set { _TRX_DATE = value; }
		}
		public virtual string TRX_STATUS {
			get { return _TRX_STATUS; }
			set { _TRX_STATUS = value; }
		}
		public virtual string RESULT_PROCESS {
			get { return _RESULT_PROCESS; }
			set { _RESULT_PROCESS = value; }
		}
		public virtual string QUEUE_REASON {
			get { return _QUEUE_REASON; }
			set { _QUEUE_REASON = value; }
		}
		public virtual string RESPONSE_CODE {
			get { return _RESPONSE_CODE; }
			set { _RESPONSE_CODE = value; }
		}
		public virtual short? PROCESS {
			get { return _PROCESS; }
			set { _PROCESS = value; }
		}
		public virtual string SD_TIME {
			get { return _SD_TIME; }
			set { _SD_TIME = value; }
		}
		public virtual string SERIAL_NO_ORG {
			get { return _SERIAL_NO_ORG; }
			set { _SERIAL_NO_ORG = value; }
		}
		#endregion
		#region Equals and HashCode

		/// <summary>
		/// Built from the ID alone. The ID must be non-null here, and it should not change while
		/// the instance is in a hash-based collection.
		/// </summary>
		public override int GetHashCode() {
			return (ID).GetHashCode();
		}

		#endregion
	}
}
