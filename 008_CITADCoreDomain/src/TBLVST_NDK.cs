/*
 * Holds one lookup entry keyed by a string ID, with strings MA_NDKT and MA_CHA, names in two forms
 * and a USED string. The class only stores values, and its hash reads base.ID directly.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLVST_NDK : DomainObject<string>
    {
        #region private properties instance variables
        /// <summary>
        /// An ordinary field, separate from the ID key, so setting it never changes the key or the
        /// hash.
        /// </summary>
        private string _MA_NDKT;
        private string _NAME_V;
        private string _NAME_E;
        private string _MA_CHA;
        private string _USED;

        #endregion

        #region Constructors
        public TBLVST_NDK() {}

        public TBLVST_NDK(string id)
        {
                base.ID=id;
        }
        #endregion

        #region Public Properties
        public virtual string MA_NDKT
        {
            get { return _MA_NDKT; }
            set { _MA_NDKT = value; }
        }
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
        public virtual string MA_CHA
        {
            get { return _MA_CHA; }
            set { _MA_CHA = value; }
        }
        /// <summary>
        /// A free-form string; no set of allowed values is enforced here.
        /// </summary>
        public virtual string USED
        {
            get { return _USED; }
            set { _USED = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// Reads base.ID, which is the same member that ID names because this class does not
        /// redeclare it; a null key throws NullReferenceException.
        /// </summary>
        public override int GetHashCode()
        {
            return base.ID.GetHashCode();
        }
        #endregion
    }
}
