// Stands in for ProjectBase.Utils.Check of the outside library ProjectBase.Utils (not served by any
// registry): the contract checks that 008 (DomainObject) and 009 (NHibernateSessionManager) call.
using System;

namespace ProjectBase.Utils
{
    public static class Check
    {
        /// <summary>Precondition: throws when the assertion does not hold.</summary>
        public static void Require(bool assertion, string message)
        {
            if (!assertion) throw new ArgumentException("Precondition failed: " + message);
        }

        /// <summary>Postcondition: throws when the assertion does not hold.</summary>
        public static void Ensure(bool assertion, string message)
        {
            if (!assertion) throw new InvalidOperationException("Postcondition failed: " + message);
        }
    }
}
