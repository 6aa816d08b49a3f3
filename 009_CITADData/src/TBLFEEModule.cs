/*
 * Binds BusinessObject to TBLFEE with a string key; every operation comes from the base class.
 */
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLFEEModule : BusinessObject<TBLFEE, string>
    {
        #region Constructor
        public TBLFEEModule()
        {
        }
        #endregion
    }
}
