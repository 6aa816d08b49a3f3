/*
 * Holds one record keyed by a string ID, with eight string fields that are read and written as
 * they are. Equality and hashing come from DomainObject and depend on the ID alone.
 */
using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLCERT_INFO : DomainObject<string> {
		
		/// <summary>
		/// Every field starts null and changes only through its setter. None is validated or
		/// parsed, and none takes part in equality.
		/// </summary>
		private string _APPROVER_ID;
		private string _CI_CODE;
		private string _CERT_STATUS;
		private string _TIME_REVOKED;
		private string _TIME_EXPIRY;
		private string _CONTENTS;
		private string _CERT_TYPE;
		private string _MAC;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLCERT_INFO() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLCERT_INFO(string id) {
			ID = id;
		}

		#endregion

		#region Public Properties

		public virtual string APPROVER_ID {
			get { return _APPROVER_ID; }
			set { _APPROVER_ID = value; }
		}
		public virtual string CI_CODE {
			get { return _CI_CODE; }
			set { _CI_CODE = value; }
		}
		public virtual string CERT_STATUS {
			get { return _CERT_STATUS; }
			set { _CERT_STATUS = value; }
		}
		public virtual string TIME_REVOKED {
			get { return _TIME_REVOKED; }
			set { _TIME_REVOKED = value; }
		}
		public virtual string TIME_EXPIRY {
			get { return _TIME_EXPIRY; }
			set { _TIME_EXPIRY = value; }
		}
		public virtual string CONTENTS {
			get { return _CONTENTS; }
			set { _CONTENTS = value; }
		}
		public virtual string CERT_TYPE {
			get { return _CERT_TYPE; }
			set { _CERT_TYPE = value; }
		}
		public virtual string MAC {
			get { return _MAC; }
			set { _MAC = value; }
		}
		#endregion
		#region Equals and HashCode

		/// <summary>
		/// Hashes the ID only, so the base Equals treats two instances with equal ID hashes as
		/// matching when either one is transient. The ID must be non-null here, because calling
		/// GetHashCode on a null string throws.
		/// </summary>
		public override int GetHashCode() {
			return (ID).GetHashCode();
		}

		#endregion
	}
}
