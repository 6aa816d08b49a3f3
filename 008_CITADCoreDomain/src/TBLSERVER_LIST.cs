/*
 * Stores one server entry keyed by a long ID, with a province ID, server name and server class
 * held as strings, and hashes by the ID alone.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLSERVER_LIST : DomainObject<long>
    {
        #region private properties instance variables
        /// <summary>
        /// Held as a string and stored as given, with no lookup or numeric conversion.
        /// </summary>
        private string _PROVINCE_ID;
        private string _SERVER_NAME;
        private string _SERVER_CLASS;

        #endregion

        #region Constructors
        public TBLSERVER_LIST() {}

        public TBLSERVER_LIST(long id)
        {
                base.ID=id;
        }
        #endregion
        #region Public Properties
        public virtual string PROVINCE_ID
        {
            get { return _PROVINCE_ID; }
            set { _PROVINCE_ID = value; }
        }
        public virtual string SERVER_NAME
        {
            get { return _SERVER_NAME; }
            set { _SERVER_NAME = value; }
        }
        public virtual string SERVER_CLASS
        {
            get { return _SERVER_CLASS; }
            set { _SERVER_CLASS = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// ID is a long, so a missing key cannot make this throw; an unset ID simply hashes as
        /// whatever default the base holds.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion
    }
}
