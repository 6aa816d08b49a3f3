using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLHDD_SERIAL : DomainObject<long> {
		
		private string _COMPUTER_NAME;
		private string _HDD_SERIAL;
		private string _IS_LOCKED;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLHDD_SERIAL() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLHDD_SERIAL(long id) {
			ID = id;
		}

		#endregion

		#region Public Properties

		public virtual string COMPUTER_NAME {
			get { return _COMPUTER_NAME; }
			set { _COMPUTER_NAME = value; }
		}
		public virtual string HDD_SERIAL {
			get { return _HDD_SERIAL; }
			set { _HDD_SERIAL = value; }
		}
		public virtual string IS_LOCKED {
			get { return _IS_LOCKED; }
			set { _IS_LOCKED = value; }
		}
		#endregion
		#region Equals and HashCode

		public override int GetHashCode() {
			// Unsaved rows keep ID 0 and hash 0, so any two of them compare equal even with
			// different HDD_SERIAL values.
			return (ID).GetHashCode();
		}

		#endregion
	}
}
