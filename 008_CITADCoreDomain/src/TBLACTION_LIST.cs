/*
 * Holds one record keyed by a long ID with two name strings, NAME_V and NAME_E, and hashes by that
 * key alone, so two instances with the same ID always give the same hash.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLACTION_LIST : DomainObject<long>
    {
        #region private properties instance variables
        private string _NAME_V;
        private string _NAME_E;

        #endregion

        #region Constructors
        /// <summary>
        /// Leaves ID at the base class's default, so assign it before the object is hashed or
        /// stored by key.
        /// </summary>
        public TBLACTION_LIST() {}

        public TBLACTION_LIST(long id)
        {
                base.ID=id;
        }
        #endregion
        #region Public Properties
        public virtual string NAME_V
        {
            get { return _NAME_V; }
            set { _NAME_V = value; }
        }
        public virtual string NAME_E
        {
            get { return _NAME_E; }
            set { _NAME_E = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// Only ID feeds the hash, so editing NAME_V or NAME_E never changes it.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion
    }
}
