using System;

namespace CITAD.Core.Domain {

	/// <summary>
	/// The id half of DomainObject: comparing two objects by their persistent ids.
	/// </summary>
	public abstract partial class DomainObject<IdT> {

		/// <summary>
		/// True when both objects are persistent (non-default ids) and their ids are equal.
		/// </summary>
		private bool HasSameNonDefaultIdAs(DomainObject<IdT> compareTo) {
			return !IsTransient() && !compareTo.IsTransient() && ID.Equals(compareTo.ID);
		}
	}
}
