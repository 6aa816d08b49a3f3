/*
 * Serializable entity keyed by a long that pairs two names, both plain text with no checks on
 * length or emptiness.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLCI_SYSTEM : DomainObject<long>
    {
        #region Private Fields
        private string _CI_SYSTEM_NAME;
        private string _CI_NAME;
        #endregion


        #region Class Construction

        public TBLCI_SYSTEM() { }

        /// <summary>
        /// Sets only the key; both names stay null until they are assigned.
        /// </summary>
        public TBLCI_SYSTEM(long id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        public virtual string CI_SYSTEM_NAME
        {
            get { return _CI_SYSTEM_NAME; }
            set { _CI_SYSTEM_NAME = value; }
        }
        public virtual string CI_NAME
        {
            get { return _CI_NAME; }
            set { _CI_NAME = value; }
        }
        #endregion
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            // Only the key feeds the hash, so changing either name leaves the hash as it was.
            return this.ID.GetHashCode();

        }

        #endregion

    }
}
