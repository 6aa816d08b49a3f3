using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLVALUABLE_PAPERS : DomainObject<string> {
		
		private string _ID;
		private string _NAME_V;
		private string _NAME_E;
		private string _COMMENTS;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLVALUABLE_PAPERS() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLVALUABLE_PAPERS(string id) {
			// Sets base.ID and the ID field below, so hashing, equality and the ID property agree.
			base.ID = id;
			_ID = id;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Hides DomainObject.ID instead of overriding it. It reads _ID and writes both _ID and
		/// base.ID, which Equals, IsTransient and GetHashCode use.
		/// </summary>
		public virtual string ID {
			get { return _ID; }
			set { _ID = value; base.ID = value; }
		}
		public virtual string NAME_V {
			get { return _NAME_V; }
			set { _NAME_V = value; }
		}
		public virtual string NAME_E {
			get { return _NAME_E; }
			set { _NAME_E = value; }
		}
		public virtual string COMMENTS {
			get { return _COMMENTS; }
			set { _COMMENTS = value; }
		}
		#endregion
		#region Equals and HashCode

		public override int GetHashCode() {
			// Throws NullReferenceException while base.ID is null, as after the parameterless
			// constructor.
			return (base.ID).GetHashCode();
		}

		#endregion
	}
}
