/*
 * Holds a string-keyed record with four string properties, MA_DBHC, NAME_V, NAME_E and USED, each
 * stored and returned unchanged.
 */
using System;
namespace CITAD.Core.Domain
{
	[Serializable]
	public class TBLVST_MDB:DomainObject<string> 
	{
		private string _MA_DBHC;
		private string _NAME_V;
		private string _NAME_E;
		private string _USED;
		

		public TBLVST_MDB()
		{

		}
		public TBLVST_MDB(string id)
		{
			this.ID = id;
		}

		public virtual string MA_DBHC 
		{
			get
			{
				return _MA_DBHC;
			}
			set
			{
				
				_MA_DBHC=value;
			}
		}

		public virtual string NAME_V 
		{
			get
			{
				return _NAME_V;
			}
			set
			{
				
				_NAME_V=value;
			}
		}

		public virtual string NAME_E 
		{
			get
			{
				return _NAME_E;
			}
			set
			{
				
				_NAME_E=value;
			}
		}

		public virtual string USED 
		{
			get
			{
				return _USED;
			}
			set
			{
				
				_USED=value;
			}
		}

		public override int GetHashCode()
		{
			// base.ID reads the inherited ID and skips any override of ID that a subclass of this
			// class might declare; otherwise it matches this.ID.
			return base.ID.GetHashCode();
		}
	}
}
