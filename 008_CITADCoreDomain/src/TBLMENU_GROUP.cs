/*
 * A record keyed by a pair of longs, MENU_ID and GROUP_ID, held in the nested DomainObjectID. Its
 * only data are the ACTION_RIGHT and USED strings, and the key parts are read-only through the
 * inherited id.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLMENU_GROUP].
	/// </summary>
	[Serializable]
	public class TBLMENU_GROUP: DomainObject<TBLMENU_GROUP.DomainObjectID>
	{
		[Serializable]
		public class DomainObjectID
		{
			public DomainObjectID() {}
			public DomainObjectID( long mENUID, long gROUPID )
			{
				_MENU_ID = mENUID;
				_GROUP_ID = gROUPID;
			}

			private long _MENU_ID;
			public long MENU_ID
			{
				get { return _MENU_ID; }
				protected set { _MENU_ID = value; }
			}
			private long _GROUP_ID;
			public long GROUP_ID
			{
				get { return _GROUP_ID; }
				protected set { _GROUP_ID = value; }
			}
			/// <summary>
			/// Two keys are equal when both longs match. A null argument, or one that is not a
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
				if (this.MENU_ID != theOther.MENU_ID) return false;
				if (this.GROUP_ID != theOther.GROUP_ID) return false;
				return true;
			}
			/// <summary>
			/// XOR of the two long hashes. For small non-negative ids the hash is just the values
			/// XORed. For example, menu 1 with group 2 gives 3, the same as menu 2 with group 1,
			/// and two equal ids give 0. Equals still separates such keys.
			/// </summary>
			public override int GetHashCode()
			{
				return this.MENU_ID.GetHashCode() 
					^ this.GROUP_ID.GetHashCode();
			}
		}

		public TBLMENU_GROUP() {}

		public TBLMENU_GROUP( DomainObjectID id )
		{
			this.ID = id;
		}

		public virtual long MENU_ID
		{
			get { return id.MENU_ID; }
		}
		public virtual long GROUP_ID
		{
			get { return id.GROUP_ID; }
		}

		private string _ACTION_RIGHT;
		public virtual string ACTION_RIGHT
		{
			get { return _ACTION_RIGHT; }
			set { _ACTION_RIGHT = value; }
		}
		private string _USED;
		public virtual string USED
		{
			get { return _USED; }
			set { _USED = value; }
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
