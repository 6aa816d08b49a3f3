/*
 * A string-keyed fee record with two name strings and no other data. Its hash code is taken from
 * the ID alone, so changing a name leaves the hash unchanged.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLFEE].
	/// </summary>
	[Serializable]
	public class TBLFEE: DomainObject<string>
	{		public TBLFEE() {}

		public TBLFEE( string id )
		{
			this.ID = id;
		}


		private string _FEE_NAME_E;
		public virtual string FEE_NAME_E
		{
			get { return _FEE_NAME_E; }
			set { _FEE_NAME_E = value; }
		}
		private string _FEE_NAME_V;
		public virtual string FEE_NAME_V
		{
			get { return _FEE_NAME_V; }
			set { _FEE_NAME_V = value; }
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
