/*
 * Binds BusinessObject to TBLGENID, keyed by its nested DomainObjectID type, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLGENIDModule : BusinessObject<TBLGENID, TBLGENID.DomainObjectID>
    {
        #region Constructor
        public TBLGENIDModule()
        {
        }
        #endregion
    }
}
