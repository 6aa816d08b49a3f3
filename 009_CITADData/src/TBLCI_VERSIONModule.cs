/*
 * Binds BusinessObject to TBLCI_VERSION, keyed by its nested DomainObjectID type; every operation
 * comes from the base class.
 */
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLCI_VERSIONModule : BusinessObject<TBLCI_VERSION, TBLCI_VERSION.DomainObjectID>
    {
        #region Constructor
        public TBLCI_VERSIONModule()
        {
        }
        #endregion
    }
}
