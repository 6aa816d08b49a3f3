/*
 * Holds one lookup entry under a string ID, with strings MA_LH, TEN_VT and USED and names in two
 * forms, and hashes by the key only.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLVST_XNK : DomainObject<string>
    {
        #region private properties instance variables
        /// <summary>
        /// An ordinary field, not part of the key, so editing it leaves the hash unaffected.
        /// </summary>
        private string _MA_LH;
        private string _NAME_V;
        private string _NAME_E;
        private string _TEN_VT;
        private string _USED;

        #endregion

        #region Constructors
        public TBLVST_XNK() {}

        public TBLVST_XNK(string id)
        {
                // Sets the key through base.ID, so after this constructor the object can be hashed
                // as long as id is not null.
                base.ID=id;
        }
        #endregion

        #region Public Properties
        public virtual string MA_LH
        {
            get { return _MA_LH; }
            set { _MA_LH = value; }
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
        public virtual string TEN_VT
        {
            get { return _TEN_VT; }
            set { _TEN_VT = value; }
        }
        public virtual string USED
        {
            get { return _USED; }
            set { _USED = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// A null ID makes base.ID.GetHashCode throw NullReferenceException, so the key must be
        /// assigned before the object is hashed.
        /// </summary>
        public override int GetHashCode()
        {
            return base.ID.GetHashCode();
        }
        #endregion
    }
}
