using System;

using ProjectBase.Utils;

namespace CITAD.Core.Domain {

	/// <summary>
	/// Base class for domain objects.
	/// 
	/// The id type is passed in as generic. By using the
	/// DomainObject class, certain methods are automatically generated
	/// and behavior is enforced for objects of that type.
	/// </summary>
	public abstract partial class DomainObject<IdT> {

		/// <summary>
		/// Defaults to null for string and composite ids and to 0 for long ids, and both count as
		/// transient. Composite subclasses read this field directly in their key getters.
		/// </summary>
		protected IdT id = default(IdT);

		/// <summary>
		/// The persistent identifier of the object.
		/// </summary>
		public virtual IdT ID {
			get { return id; }
			// Every subclass hashes its id, so changing ID changes the object's hash. Set it
			// before the object goes into a hashed collection.
			set { id = value; }
		}
		
		#region Equals
	
		/// <summary>
		/// Two domain objects are equal if they share the same non-default id, or,
		/// when either of them is transient, if they have the same business signature.
		/// </summary>
		/// <param name="obj">A DomainObject object to check equality with the current object
		/// </param>
		/// <returns>true if both objects are equal</returns>
		public sealed override bool Equals(object obj) {
			DomainObject<IdT> compareTo = obj as DomainObject<IdT>;
			// && binds tighter than ||, so a shared non-default id is enough on its own. The hash
			// comparison is reached only when at least one side is transient.
			return (compareTo != null) && (HasSameNonDefaultIdAs(compareTo) || (IsTransient() || compareTo.IsTransient()) && HasSameBusinessSignatureAs(compareTo));
		}
		
		// override-able because it might not make a difference 
		// (e.g. if the identity is the same as the contents)
		public virtual bool IsTransient() {
			// The null test runs first, so a null string or composite id never reaches Equals. For
			// long ids only 0 is transient.
			return (ID == null) || ID.Equals(default(IdT));
		}
		
		private bool HasSameBusinessSignatureAs(DomainObject<IdT> compareTo) {
			Check.Require(!(compareTo == null), "compareTo may not be null");
			// The business signature is only the hash, so different values that hash alike compare
			// equal.
			return GetHashCode().Equals(compareTo.GetHashCode());
		}
		
		/// <summary>
		/// Business signature hash code, implemented by each domain class.
		/// </summary>
		/// <returns>The hashcode </returns>
		public abstract override int GetHashCode();
		
		#endregion
	}
}
