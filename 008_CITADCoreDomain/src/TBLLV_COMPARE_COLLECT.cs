using System;

namespace CITAD.Core.Domain {
	
	/// <summary>
	///	Persistent class with a composite key made of
	///	TRX_TYPE, TRX_DATE and SD_RV.
	///	
	///	The key parts are read from the composite id class, without setters. 	
	/// </summary>
	/// 
	[Serializable]
	public class TBLLV_COMPARE_COLLECT : DomainObject<TBLLV_COMPARE_COLLECT.DomainObjectID> {
		
		private string _CURRENCY;
		private string _AMOUNT;
		private long? _TRX_COUNT;
		private string _TRX_FILE_NAME;

		#region Constructors

		/// <summary>
		/// Default constructor for hibernate 
		/// </summary>
		public TBLLV_COMPARE_COLLECT() {}

		/// <summary>
		/// Creates an instance with the given composite id. 
		/// </summary>		
		public TBLLV_COMPARE_COLLECT(DomainObjectID id) {
			// Stores the key in the shared id field that the key getters below read.
			ID = id;
		} 
		
		#endregion
		#region Public Properties

		/// <summary>
		/// Throws NullReferenceException until ID is assigned. The key parts are read-only here, so
		/// replace the whole DomainObjectID to change one of them.
		/// </summary>
		public virtual string TRX_TYPE {
			get { return id.TRX_TYPE; }
		}
		public virtual string TRX_DATE {
			get { return id.TRX_DATE; }
		}
		public virtual string SD_RV {
			get { return id.SD_RV; }
		}
		public virtual string CURRENCY {
			get { return _CURRENCY; }
			set { _CURRENCY = value; }
		}
		public virtual string AMOUNT {
			get { return _AMOUNT; }
			set { _AMOUNT = value; }
		}
		public virtual long? TRX_COUNT {
			get { return _TRX_COUNT; }
			set { _TRX_COUNT = value; }
		}
		public virtual string TRX_FILE_NAME {
			get { return _TRX_FILE_NAME; }
			set { _TRX_FILE_NAME = value; }
		}
		#endregion
		#region Equals and HashCode

		public override int GetHashCode() {
			// Delegates to DomainObjectID.GetHashCode and throws while ID is null. Equals calls it
			// whenever either side is transient and the ids did not already match.
			return (ID).GetHashCode();
		}

		#endregion
		/// <summary>
		/// Composite id class holding all the key properties.
		/// The key values are private and set through the constructor.
		/// </summary>
		[Serializable]
		public class DomainObjectID {
			
			private string _TRX_TYPE;
			private string _TRX_DATE;
			private string _SD_RV;

			#region Constructors
			/// <summary>
			/// Leaves all three parts null, which GetHashCode cannot handle.
			/// </summary>
			public DomainObjectID() {}
			public DomainObjectID(string tRXTYPE, string tRXDATE, string sDRV) {
				this._TRX_TYPE = tRXTYPE;
				this._TRX_DATE = tRXDATE;
				this._SD_RV = sDRV;
			}
			#endregion
			#region public properties

			public string TRX_TYPE {
				get { return _TRX_TYPE; }
				protected set { _TRX_TYPE = value; }
			}
			public string TRX_DATE {
				get { return _TRX_DATE; }
				protected set { _TRX_DATE = value; }
			}
			public string SD_RV {
				get { return _SD_RV; }
				protected set { _SD_RV = value; }
			}
			#endregion
			#region EqualsTo and HashCode
			
			/// <summary>
			/// Compares the parts with string !=, which is ordinal and case-sensitive, so "ab" and
			/// "AB" differ. Two null parts count as equal.
			/// </summary>
			public override bool Equals(object obj) {
				// are they the same instance?
				if (obj == this) {return true;}
				// is it null??
				if (obj == null) { return false;}
				// is the passed a DomainObjectID type??
				DomainObjectID domainObj = obj as DomainObjectID;
				// The HV key is a separate type, so it never equals this key even with the same
				// parts.
				if (domainObj == null) 
				{return false;}
				// are the properties the same?
				if (this.TRX_TYPE!= domainObj.TRX_TYPE)
				{return false;}
				if (this.TRX_DATE!= domainObj.TRX_DATE)
				{return false;}
				if (this.SD_RV!= domainObj.SD_RV)
				{return false;}
				return true;
			}

			//Calculated using all the properties.
			public override int GetHashCode() {
				// XOR lets equal parts cancel: ("X","X","Y") and ("Z","Z","Y") both hash to
				// "Y".GetHashCode(). Any null part throws NullReferenceException.
				return ( TRX_TYPE.GetHashCode() ^ TRX_DATE.GetHashCode() ^ SD_RV.GetHashCode() );
			}

			#endregion
		}
	}
}
