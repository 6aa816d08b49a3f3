/*
 * Binds BusinessObject to TBLFUND_RETURN with a string key; every operation comes from the base
 * class.
 */
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLFUND_RETURNModule : BusinessObject<TBLFUND_RETURN, string>
    {
        #region Constructor
        public TBLFUND_RETURNModule()
        {
        }
        #endregion
    }
}
