/*
 * A string-keyed record with a single NAME string. The hash comes only from the ID, and its
 * members match TBLOPERATION2 one for one.
 */
using System;
namespace CITAD.Core.Domain
{
    /// <summary>
    /// BO cho table [TBLOPERATION1].
    /// </summary>
    [Serializable]
    public class TBLOPERATION1 : DomainObject<string>
    {
        public TBLOPERATION1() { }

        public TBLOPERATION1(string id)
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
