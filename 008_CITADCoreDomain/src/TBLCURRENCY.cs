/*
 * Describes one currency record keyed by a string ID, with a CURRENCY string and names in two
 * forms for the currency and its country. ID is redeclared as a forwarding property over base.ID,
 * so reads and writes through either name reach the same stored key, and GetHashCode hashes that
 * key.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLCURRENCY : DomainObject<string>
    {
        #region private properties instance variables
        private string _ID;
        private string _CURRENCY;
        private string _NAME_V;
        private string _NAME_E;
        private string _COUNTRYNAME_V;
        private string _COUNTRYNAME_E;

        #endregion

        #region Constructors
        public TBLCURRENCY() {}

        /// <summary>
        /// Stores the key through base.ID, and reading ID afterwards returns the same value through
        /// the forwarding property.
        /// </summary>
        public TBLCURRENCY(string id)
        {
                base.ID=id;
        }
        #endregion
        #region Public Properties
        /// <summary>
        /// This ID hides the base ID member inside this class and forwards to it.
        /// Writing it changes the key, which the base.ID in GetHashCode below reads.
        /// </summary>
        public virtual string ID
        {
            get { return base.ID; }
            set { base.ID = value; }
        }
        public virtual string CURRENCY
        {
            get { return _CURRENCY; }
            set { _CURRENCY = value; }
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
        public virtual string COUNTRYNAME_V
        {
            get { return _COUNTRYNAME_V; }
            set { _COUNTRYNAME_V = value; }
        }
        public virtual string COUNTRYNAME_E
        {
            get { return _COUNTRYNAME_E; }
            set { _COUNTRYNAME_E = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// Reads base.ID directly and so skips any subclass override of the virtual ID; a null key
        /// makes this call throw NullReferenceException.
        /// </summary>
        public override int GetHashCode()
        {
            return base.ID.GetHashCode();
        }
        #endregion
    }
}
