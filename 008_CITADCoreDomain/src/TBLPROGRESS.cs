using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a composite key made of
	///	TODATE and SERVICE.
	///	
	///	The key parts are read from the composite id class, without setters. 	
	/// </summary>
	/// 
	[Serializable]
	public class TBLPROGRESS : DomainObject<TBLPROGRESS.DomainObjectID> {
		
		/// <summary>
		/// The four figures are strings, and nothing in this class parses or totals them.
		/// </summary>
		private string _DR_OUT;
		private string _CR_OUT;
		private string _DR_IN;
		private string _CR_IN;

		#region Constructors

		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLPROGRESS() {}

		/// <summary>
		/// Creates an instance with the given composite id. 
		/// </summary>		
		public TBLPROGRESS(DomainObjectID id) {
			// Stores the key in the shared id field read by TODATE and SERVICE.
			ID = id;
		} 
		
		#endregion
		#region Public Properties

		/// <summary>
		/// Throws NullReferenceException until ID is assigned. To change a key part, assign a new
		/// DomainObjectID.
		/// </summary>
		public virtual string TODATE {
			get { return id.TODATE; }
		}
		public virtual string SERVICE {
			get { return id.SERVICE; }
		}
		public virtual string DR_OUT {
			get { return _DR_OUT; }
			set { _DR_OUT = value; }
		}
		public virtual string CR_OUT {
			get { return _CR_OUT; }
			set { _CR_OUT = value; }
		}
		public virtual string DR_IN {
			get { return _DR_IN; }
			set { _DR_IN = value; }
		}
		public virtual string CR_IN {
			get { return _CR_IN; }
			set { _CR_IN = value; }
		}
		#endregion
		#region Equals and HashCode

		public override int GetHashCode() {
			// Delegates to DomainObjectID.GetHashCode and throws while ID is null.
			return (ID).GetHashCode();
		}

		#endregion
		/// <summary>
		/// Composite id class holding all the key properties.
		/// The key values are private and set through the constructor.
		/// </summary>
		[Serializable]
		public class DomainObjectID {
			
			private string _TODATE;
			private string _SERVICE;

			#region Constructors
			/// <summary>
			/// Leaves both parts null, which GetHashCode cannot handle.
			/// </summary>
			public DomainObjectID() {}
			public DomainObjectID(string tODATE, string sERVICE) {
				this._TODATE = tODATE;
				this._SERVICE = sERVICE;
			}
			#endregion
			#region public properties

			public string TODATE {
				get { return _TODATE; }
				protected set { _TODATE = value; }
			}
			public string SERVICE {
				get { return _SERVICE; }
				protected set { _SERVICE = value; }
			}
			#endregion
			#region EqualsTo and HashCode
			
			/// <summary>
			/// Compares the parts with string !=, which is ordinal and case-sensitive. Two null
			/// parts count as equal.
			/// </summary>
			public override bool Equals(object obj) {
				// are they the same instance?
				if (obj == this) {return true;}
				// is it null??
				if (obj == null) { return false;}
				// is the passed a DomainObjectID type??
				DomainObjectID domainObj = obj as DomainObjectID;
				if (domainObj == null) 
				{return false;}
				// are the properties the same?
				if (this.TODATE!= domainObj.TODATE)
				{return false;}
				if (this.SERVICE!= domainObj.SERVICE)
				{return false;}
				return true;
			}

			//Calculated using all the properties.
			public override int GetHashCode() {
				// When TODATE equals SERVICE the XOR is 0, so ("A","A") and ("B","B") share hash
				// 0. Swapped pairs such as ("A","B") and ("B","A") share a hash too. Any null part
				// throws.
				return ( TODATE.GetHashCode() ^ SERVICE.GetHashCode() );
			}

			#endregion
		}
	}
}
