/*
 * A string-keyed record with one NAME string, built like TBLOPERATION1. GetHashCode uses the ID
 * alone, so renaming never changes the hash.
 */
using System;
namespace CITAD.Core.Domain
{
    /// <summary>
    /// BO cho table [TBLOPERATION2].
    /// </summary>
    [Serializable]
    public class TBLOPERATION2 : DomainObject<string>
    {
        public TBLOPERATION2() { }

        public TBLOPERATION2(string id)
        {
            this.ID = id;
        }

        private string _NAME;
        public virtual string NAME
        {
            get { return _NAME; }
            set { _NAME = value; }
        }

        public override int GetHashCode()
        {
            return this.ID.GetHashCode();
        }
    }
}
