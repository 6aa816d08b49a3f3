/*
 * Binds BusinessObject to TBLGEN, keyed by its nested DomainObjectID type, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLGENModule : BusinessObject<TBLGEN, TBLGEN.DomainObjectID>
    {
        #region Constructor
        public TBLGENModule()
        {
        }
        #endregion
    }
}
