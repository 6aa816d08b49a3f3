/*
 * A string-keyed record holding PROVINCE_NAME and CONNECT_TYPE, both free strings with no checks.
 * The hash code is derived from the ID only.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLPROVINCE_LIST].
	/// </summary>
	[Serializable]
	public class TBLPROVINCE_LIST: DomainObject<string>
	{		public TBLPROVINCE_LIST() {}

		public TBLPROVINCE_LIST( string id )
		{
			this.ID = id;
		}


		private string _PROVINCE_NAME;
		public virtual string PROVINCE_NAME
		{
			get { return _PROVINCE_NAME; }
			set { _PROVINCE_NAME = value; }
		}
		private string _CONNECT_TYPE;
		public virtual string CONNECT_TYPE
		{
			get { return _CONNECT_TYPE; }
			set { _CONNECT_TYPE = value; }
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
