/*
 * A string-keyed record whose key is set through the constructor. It carries VALUE, UNIT,
 * DESCRIPTION and DISPLAY strings, none of which is parsed or checked here.
 */
using System;
namespace CITAD.Core.Domain
{
    /// <summary>
    /// BO cho table [TBLENV_CONTROL].
    /// </summary>
    [Serializable]
    public class TBLENV_CONTROL : DomainObject<string>
    {
        public TBLENV_CONTROL() { }

        public TBLENV_CONTROL(string id)
        {
            this.ID = id;
        }

        private string _VALUE;
        public virtual string VALUE
        {
            get { return _VALUE; }
            set { _VALUE = value; }
        }
        private string _UNIT;
        public virtual string UNIT
        {
            get { return _UNIT; }
            set { _UNIT = value; }
        }
        private string _DESCRIPTION;
        public virtual string DESCRIPTION
        {
            get { return _DESCRIPTION; }
            set { _DESCRIPTION = value; }
        }
        private string _DISPLAY;
        public virtual string DISPLAY
        {
            get { return _DISPLAY; }
            set { _DISPLAY = value; }
        }

        /// <summary>
        /// The hash is taken from the string ID only, so editing VALUE or any other field never
        /// changes where the object sits in a hashed collection.
        /// </summary>
        public override int GetHashCode()
        {
            return this.ID.GetHashCode();
        }
    }
}
