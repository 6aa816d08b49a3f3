/*
 * A record whose whole content is a three-part key, a TRX_DATE string and two longs, held in the
 * nested DomainObjectID. The outer class only exposes these parts read-only through the inherited
 * id and hashes that key.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLGEN_LETTER].
	/// </summary>
	[Serializable]
	public class TBLGEN_LETTER: DomainObject<TBLGEN_LETTER.DomainObjectID>
	{
		[Serializable]
		public class DomainObjectID
		{
			public DomainObjectID() {}
			public DomainObjectID( string tRXDATE, long tRXSERIAL, long rELATIONB )
			{
				_TRX_DATE = tRXDATE;
				_TRX_SERIAL = tRXSERIAL;
				_RELATION_B = rELATIONB;
			}

			private string _TRX_DATE;
			public string TRX_DATE
			{
				get { return _TRX_DATE; }
				protected set { _TRX_DATE = value; }
			}
			private long _TRX_SERIAL;
			public long TRX_SERIAL
			{
				get { return _TRX_SERIAL; }
				protected set { _TRX_SERIAL = value; }
			}
			private long _RELATION_B;
			public long RELATION_B
			{
				get { return _RELATION_B; }
				protected set { _RELATION_B = value; }
			}
			/// <summary>
			/// Compares the date string by value, then both longs, and stops at the first part that
			/// differs. The same reference returns true early.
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
				if (this.TRX_DATE != theOther.TRX_DATE) return false;
				if (this.TRX_SERIAL != theOther.TRX_SERIAL) return false;
				if (this.RELATION_B != theOther.RELATION_B) return false;
				return true;
			}
			/// <summary>
			/// XOR of the three part hashes, so TRX_DATE must be non-null here. For small
			/// non-negative longs the hash of each long is its own value. So serial 3 with relation
			/// 5 hashes the same as serial 5 with relation 3.
			/// </summary>
			public override int GetHashCode()
			{
				return this.TRX_DATE.GetHashCode() 
					^ this.TRX_SERIAL.GetHashCode() 
					^ this.RELATION_B.GetHashCode();
			}
		}

		public TBLGEN_LETTER() {}

		public TBLGEN_LETTER( DomainObjectID id )
		{
			this.ID = id;
		}

		public virtual string TRX_DATE
		{
			get { return id.TRX_DATE; }
		}
		public virtual long TRX_SERIAL
		{
			get { return id.TRX_SERIAL; }
		}
		public virtual long RELATION_B
		{
			get { return id.RELATION_B; }
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
