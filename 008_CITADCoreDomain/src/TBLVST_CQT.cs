using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a single id.
	/// </summary>
	/// 
	[Serializable]
	public class TBLVST_CQT : DomainObject<string> {
		
		/// <summary>
		/// CQT_ID is a plain long, not nullable like the longs elsewhere, so an unset value reads
		/// as 0. It takes no part in equality, which uses the string ID.
		/// </summary>
		private long _CQT_ID;
		private string _MA_CQTHU;
		private string _NAME_V;
		private string _NAME_E;
		private string _USED;

		#region Constructors
		
		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLVST_CQT() {}

		/// <summary>
		/// Creates an instance with the given id. 
		/// </summary>		
		public TBLVST_CQT(string id) {
			ID = id;
		}

		#endregion

		#region Public Properties

		public virtual long CQT_ID {
			get { return _CQT_ID; }
			set { _CQT_ID = value; }
		}
		public virtual string MA_CQTHU {
			get { return _MA_CQTHU; }
			set { _MA_CQTHU = value; }
		}
		public virtual string NAME_V {
			get { return _NAME_V; }
			set { _NAME_V = value; }
		}
		public virtual string NAME_E {
			get { return _NAME_E; }
			set { _NAME_E = value; }
		}
		public virtual string USED {
			get { return _USED; }
			set { _USED = value; }
		}
		#endregion
		#region Equals and HashCode

		public override int GetHashCode() {
			// Throws NullReferenceException while ID is null, as after the parameterless
			// constructor.
			return (ID).GetHashCode();
		}

		#endregion
	}
}
