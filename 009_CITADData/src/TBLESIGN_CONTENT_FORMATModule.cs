/*
 * Binds BusinessObject to TBLESIGN_CONTENT_FORMAT, keyed by its nested DomainObjectID type; it
 * declares nothing beyond an empty constructor.
 */
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLESIGN_CONTENT_FORMATModule : BusinessObject<TBLESIGN_CONTENT_FORMAT, TBLESIGN_CONTENT_FORMAT.DomainObjectID>
    {
        #region Constructor
        public TBLESIGN_CONTENT_FORMATModule()
        {
        }
        #endregion
    }
}
