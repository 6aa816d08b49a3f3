/*
 * A record keyed by a pair of strings, TRX_TYPE and FIELD_CODE, that are held together in the
 * nested DomainObjectID. The outer class exposes both key parts read-only through the inherited
 * id. It adds a nullable FIELD_INDEX and FIELD_LEN, a FIELD_TYPE string and a TABLE_NAME string.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLESIGN_CONTENT_FORMAT].
	/// </summary>
	[Serializable]
	public class TBLESIGN_CONTENT_FORMAT: DomainObject<TBLESIGN_CONTENT_FORMAT.DomainObjectID>
	{
		[Serializable]
		public class DomainObjectID
		{
			public DomainObjectID() {}
			public DomainObjectID( string tRXTYPE, string fIELDCODE )
			{
				_TRX_TYPE = tRXTYPE;
				_FIELD_CODE = fIELDCODE;
			}

			private string _TRX_TYPE;
			public string TRX_TYPE
			{
				get { return _TRX_TYPE; }
				protected set { _TRX_TYPE = value; }
			}
			private string _FIELD_CODE;
			public string FIELD_CODE
			{
				get { return _FIELD_CODE; }
				protected set { _FIELD_CODE = value; }
			}
			/// <summary>
			/// Two keys are equal when both string parts match by value, and a null part counts as
			/// equal only to another null. A null argument, or an object that is not a
			/// DomainObjectID, gives false.
			/// </summary>
			public override bool Equals(object obj)
			{
				if (obj == null)
					return false;

				if (obj == this)
					return true;
				
				DomainObjectID theOther = obj as DomainObjectID;
    
				if (theOther == null)
				{
					return false;
				}
				if (this.TRX_TYPE != theOther.TRX_TYPE) return false;
				if (this.FIELD_CODE != theOther.FIELD_CODE) return false;
				return true;
			}
			/// <summary>
			/// XORs the two string hashes, so both parts must be non-null when hashing. Swapping
			/// the strings between the two parts gives the same hash, and Equals then tells such
			/// keys apart.
			/// </summary>
			public override int GetHashCode()
			{
				return this.TRX_TYPE.GetHashCode() 
					^ this.FIELD_CODE.GetHashCode();
			}
		}

		public TBLESIGN_CONTENT_FORMAT() {}

		public TBLESIGN_CONTENT_FORMAT( DomainObjectID id )
		{
			this.ID = id;
		}

		public virtual string TRX_TYPE
		{
			get { return id.TRX_TYPE; }
		}
		public virtual string FIELD_CODE
		{
			get { return id.FIELD_CODE; }
		}

		private Nullable<int> _FIELD_INDEX;
		public virtual Nullable<int> FIELD_INDEX
		{
			get { return _FIELD_INDEX; }
			set { _FIELD_INDEX = value; }
		}
		private Nullable<int> _FIELD_LEN;
		public virtual Nullable<int> FIELD_LEN
		{
			get { return _FIELD_LEN; }
			set { _FIELD_LEN = value; }
		}
		private string _FIELD_TYPE;
		public virtual string FIELD_TYPE
		{
			get { return _FIELD_TYPE; }
			set { _FIELD_TYPE = value; }
		}
		private string _TABLE_NAME;
		public virtual string TABLE_NAME
		{
			get { return _TABLE_NAME; }
			set { _TABLE_NAME = value; }
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
