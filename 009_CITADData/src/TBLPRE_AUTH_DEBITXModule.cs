/*
 * Binds BusinessObject to TBLPRE_AUTH_DEBITX with a string key; it declares nothing beyond an
 * empty constructor, so every operation comes from the base class.
 */
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.CommonLog;
using NHibernate;
using NHibernate.Criterion;
using NHibernate.Type;

namespace CITAD.Data{
    public class TBLPRE_AUTH_DEBITXModule : BusinessObject<TBLPRE_AUTH_DEBITX, string>
    {
        #region Constructor
        public TBLPRE_AUTH_DEBITXModule()
        {
        }
        #endregion
    }
}
