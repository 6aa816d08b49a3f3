using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLMENU_SERVICE : DomainObject<long> {
		
		private long? _MENU_ID;
		private string _TRX_TYPE;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLMENU_SERVICE() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLMENU_SERVICE(long id) {
			ID = id;
		}

		#endregion

		#region Public Properties

		public virtual long? MENU_ID {
			get { return _MENU_ID; }
			set { _MENU_ID = value; }
		}
		public virtual string TRX_TYPE {
			get { return _TRX_TYPE; }
			set { _TRX_TYPE = value; }
		}
		#endregion
		#region Equals and HashCode

		public override int GetHashCode() {
			// An unsaved entry has ID 0 and hash 0, so two unsaved entries compare equal whatever
			// their MENU_ID and TRX_TYPE.
			return (ID).GetHashCode();
		}

		#endregion
	}
}
