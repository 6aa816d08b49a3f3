/*
 * Holds one record keyed by a string ID with two text values, NAME_V and NAME_E, which are stored
 * and returned unchanged.
 */
using System;

namespace CITAD.Core.Domain
{
	[Serializable]
	public class TBLACTION:DomainObject<string> 
	{
		private string _NAME_V;
		private string _NAME_E;
		

		public TBLACTION()
		{

		}
		public TBLACTION(string id)
		{
			this.ID = id;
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

		/// <summary>
		/// The hash comes from ID alone, so two instances with equal IDs hash alike.
		/// </summary>
		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
