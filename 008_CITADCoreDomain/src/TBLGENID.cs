/*
 * Represents a record keyed only by the pair TABLENAME and CURRENTID, with no other data; the
 * outer properties read both from the inherited id.
 */
using System;

namespace CITAD.Core.Domain
{
	[Serializable]
	public class TBLGENID:DomainObject<TBLGENID.DomainObjectID> 
	{
		public TBLGENID()
		{

		}
		public TBLGENID(DomainObjectID id)
		{
			this.ID = id;
		}
		#region Identifier properties
		
		public virtual string TABLENAME
		{
			get { return id.TABLENAME; }
		}


		public virtual long CURRENTID
		{
			get { return id.CURRENTID; }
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
			private string _TABLENAME;
			
			private long _CURRENTID;
			

			public DomainObjectID()
			{}
			
			public DomainObjectID(string tABLENAME,
			long cURRENTID
			)
			{
				this._TABLENAME=tABLENAME;
				this._CURRENTID=cURRENTID;
			}

			public string TABLENAME
			{
				get{ return _TABLENAME;}
				protected set{_TABLENAME = value;}
			}
			
			public long CURRENTID
			{
				get{ return _CURRENTID;}
				protected set{_CURRENTID = value;}
			}
			
			/// <summary>
			/// Because CURRENTID is part of the key, two records for the same TABLENAME with
			/// different CURRENTID values are different keys and compare unequal.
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
					if(this.TABLENAME!=other.TABLENAME) return false;
					if(this.CURRENTID!=other.CURRENTID) return false;
					return true;
				}
			}

			/// <summary>
			/// XOR of the part hashes; TABLENAME must be non-null here, so a key built with the
			/// parameterless constructor throws when hashed.
			/// </summary>
			public override int GetHashCode()
			{
				return
					TABLENAME.GetHashCode()^
					CURRENTID.GetHashCode();
			}
		}

		#endregion
	}
}
