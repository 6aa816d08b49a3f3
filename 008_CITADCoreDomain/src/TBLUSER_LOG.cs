using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLUSER_LOG : DomainObject<long> {
		
		private string _USER_ID;
		private long? _HDD_ID;
		private string _ACTION_TIME;
		private long? _MENU_ID;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLUSER_LOG() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLUSER_LOG(long id) {
			ID = id;
		}

		#endregion

		#region Public Properties

		public virtual string USER_ID {
			get { return _USER_ID; }
			set { _USER_ID = value; }
		}
		public virtual long? HDD_ID {
			get { return _HDD_ID; }
			set { _HDD_ID = value; }
		}
		public virtual string ACTION_TIME {
			get { return _ACTION_TIME; }
			set { _ACTION_TIME = value; }
		}
		public virtual long? MENU_ID {
			get { return _MENU_ID; }
			set { _MENU_ID = value; }
		}
		#endregion
		#region Equals and HashCode

		/// <summary>
		/// long.GetHashCode XORs the high and low 32 bits, so ids 1 and 4294967296 both hash to 1.
		/// Unsaved logs keep ID 0 and hash to 0, so any two of them always compare equal.
		/// </summary>
		public override int GetHashCode() {
			return (ID).GetHashCode();
		}

		#endregion
	}
}
