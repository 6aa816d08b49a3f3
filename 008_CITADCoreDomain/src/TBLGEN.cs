/*
 * Represents a record whose whole content is its composite key of TRX_DATE, TRX_SERIAL and
 * RELATION_B; the class declares no other data. The three outer properties read the parts from the
 * inherited id, and DomainObjectID defines equality and hashing over all three.
 */
using System;

namespace CITAD.Core.Domain
{
	[Serializable]
	public class TBLGEN:DomainObject<TBLGEN.DomainObjectID> 
	{
		public TBLGEN()
		{

		}
		public TBLGEN(DomainObjectID id)
		{
			this.ID = id;
		}
		#region Identifier properties
		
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


		#endregion

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
		#region ObjectID Class
		[Serializable]
		public class DomainObjectID
		{
			private string _TRX_DATE;
			
			private long _TRX_SERIAL;
			
			private long _RELATION_B;
			

			public DomainObjectID()
			{}
			
			public DomainObjectID(string tRXDATE,
			long tRXSERIAL,
			long rELATIONB
			)
			{
				this._TRX_DATE=tRXDATE;
				this._TRX_SERIAL=tRXSERIAL;
				this._RELATION_B=rELATIONB;
			}

			public string TRX_DATE
			{
				get{ return _TRX_DATE;}
				protected set{_TRX_DATE = value;}
			}
			
			public long TRX_SERIAL
			{
				get{ return _TRX_SERIAL;}
				protected set{_TRX_SERIAL = value;}
			}
			
			public long RELATION_B
			{
				get{ return _RELATION_B;}
				protected set{_RELATION_B = value;}
			}
			
			/// <summary>
			/// Equal only when all three parts match, with TRX_DATE compared by string value and
			/// the two longs compared numerically.
			/// </summary>
			public override bool Equals(object obj)
			{
				if(obj==this) return true;
				if(obj ==null) return false;
				
				DomainObjectID other = obj as DomainObjectID; 
				if (other == null)
				{
					return false;
				}
				else
				{
					if(this.TRX_DATE!=other.TRX_DATE) return false;
					if(this.TRX_SERIAL!=other.TRX_SERIAL) return false;
					if(this.RELATION_B!=other.RELATION_B) return false;
					return true;
				}
			}

			/// <summary>
			/// XOR makes the hash order-blind. Keys (d, 1, 2) and (d, 2, 1) both give hash(d)^1^2,
			/// because a small long hashes to itself, so they collide even though Equals tells them
			/// apart. A null TRX_DATE throws.
			/// </summary>
			public override int GetHashCode()
			{
				return
					TRX_DATE.GetHashCode()^
					TRX_SERIAL.GetHashCode()^
					RELATION_B.GetHashCode();
			}
		}

		#endregion
	}
}
