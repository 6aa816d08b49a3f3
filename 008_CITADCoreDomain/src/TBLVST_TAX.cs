/*
 * Serializable code-list entry keyed by a string, with a separate CODE column, two name columns
 * and a USED column, all plain text.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLVST_TAX : DomainObject<string>
    {
        #region Private Fields
        /// <summary>
        /// CODE is its own column; nothing here keeps it equal to the string ID.
        /// </summary>
        private string _CODE;
        private string _NAME_V;
        private string _NAME_E;
        private string _USED;
        #endregion


        #region Class Construction

        public TBLVST_TAX() { }

        public TBLVST_TAX(string id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        public virtual string CODE
        {
            get { return _CODE; }
            set { _CODE = value; }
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
        public virtual string USED
        {
            get { return _USED; }
            set { _USED = value; }
        }
        #endregion
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            // base.ID reaches the inherited ID directly; this class declares no ID of its own, so
            // the value matches what this.ID would give.
            return base.ID.GetHashCode();

        }

        #endregion

    }
}
