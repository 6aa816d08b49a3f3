/*
 * Holds one record keyed by a long ID that pairs a long BAK_REQ_ID with a TABLE_NAME string; both
 * properties store and return their values without checks.
 */
using System;

namespace CITAD.Core.Domain
{
	[Serializable]
	public class TBLBACKUP_TABLE:DomainObject<long> 
	{
		private long _BAK_REQ_ID;
		private string _TABLE_NAME;
		

		public TBLBACKUP_TABLE()
		{

		}
		public TBLBACKUP_TABLE(long id)
		{
			this.ID = id;
		}

		public virtual long BAK_REQ_ID 
		{
			get
			{
				return _BAK_REQ_ID;
			}
			set
			{
				
				_BAK_REQ_ID=value;
			}
		}

		public virtual string TABLE_NAME 
		{
			get
			{
				return _TABLE_NAME;
			}
			set
			{
				
				_TABLE_NAME=value;
			}
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
