/*
 * Holds one response-code entry keyed by a string, with descriptions in two forms and two string
 * flags, RESEND and AUTO_IQ. The flags are plain text, no fixed set of values is enforced, and the
 * hash depends only on the key.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLLISTRESPONSECODE : DomainObject<string>
    {
        #region private properties instance variables
        private string _DESCRIPTION_E;
        private string _DESCRIPTION_V;
        private string _RESEND;
        private string _AUTO_IQ;

        #endregion

        #region Constructors
        public TBLLISTRESPONSECODE() {}

        public TBLLISTRESPONSECODE(string id)
        {
                base.ID=id;
        }
        #endregion
        #region Public Properties
        public virtual string DESCRIPTION_E
        {
            get { return _DESCRIPTION_E; }
            set { _DESCRIPTION_E = value; }
        }
        public virtual string DESCRIPTION_V
        {
            get { return _DESCRIPTION_V; }
            set { _DESCRIPTION_V = value; }
        }
        /// <summary>
        /// Any string is accepted, so callers decide which values count as set; the same holds for
        /// AUTO_IQ.
        /// </summary>
        public virtual string RESEND
        {
            get { return _RESEND; }
            set { _RESEND = value; }
        }
        public virtual string AUTO_IQ
        {
            get { return _AUTO_IQ; }
            set { _AUTO_IQ = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// A null key makes this throw, so ID must be assigned before the object goes into a hashed
        /// collection.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion
    }
}
