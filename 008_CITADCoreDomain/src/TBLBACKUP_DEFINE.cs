using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLBACKUP_DEFINE : DomainObject<string> {
		
		private string _NAME_V;
		private string _NAME_E;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLBACKUP_DEFINE() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLBACKUP_DEFINE(string id) {
			ID = id;
		}

		#endregion

		#region Public Properties

		public virtual string NAME_V {
			get { return _NAME_V; }
			set { _NAME_V = value; }
		}
		public virtual string NAME_E {
			get { return _NAME_E; }
			set { _NAME_E = value; }
		}
		#endregion
		#region Equals and HashCode

		public override int GetHashCode() {
			// Hashes the string id only, and throws NullReferenceException while ID is null.
			return (ID).GetHashCode();
		}

		#endregion
	}
}
