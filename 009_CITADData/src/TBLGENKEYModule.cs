/*
 * Binds BusinessObject to TBLGENKEY, keyed by its nested DomainObjectID type, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLGENKEYModule : BusinessObject<TBLGENKEY, TBLGENKEY.DomainObjectID>
    {
        #region Constructor
        public TBLGENKEYModule()
        {
        }
        #endregion
    }
}
