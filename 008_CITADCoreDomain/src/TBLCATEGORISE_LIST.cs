/*
 * A long-keyed record carrying two name strings. Its hash code comes from the ID alone, so objects
 * with equal IDs hash alike whatever their names hold.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLCATEGORISE_LIST].
	/// </summary>
	[Serializable]
	public class TBLCATEGORISE_LIST: DomainObject<long>
	{		public TBLCATEGORISE_LIST() {}

		public TBLCATEGORISE_LIST( long id )
		{
			this.ID = id;
		}


		private string _NAME_E;
		public virtual string NAME_E
		{
			get { return _NAME_E; }
			set { _NAME_E = value; }
		}
		private string _NAME_V;
		public virtual string NAME_V
		{
			get { return _NAME_V; }
			set { _NAME_V = value; }
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
