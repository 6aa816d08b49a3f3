/*
 * Holds a single STEP string under a string key and hashes by that key only.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLDATE_STEP : DomainObject<string>
    {
        #region private properties instance variables
        private string _STEP;

        #endregion

        #region Constructors
        public TBLDATE_STEP() {}

        public TBLDATE_STEP(string id)
        {
                base.ID=id;
        }
        #endregion

        #region Public Properties
        public virtual string STEP
        {
            get { return _STEP; }
            set { _STEP = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// Needs a non-null ID, because calling GetHashCode on a null string key throws
        /// NullReferenceException.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion
    }
}
