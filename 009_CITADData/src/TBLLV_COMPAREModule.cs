/*
 * Binds BusinessObject to TBLLV_COMPARE, keyed by its nested DomainObjectID type; all behaviour is
 * inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLLV_COMPAREModule : BusinessObject<TBLLV_COMPARE, TBLLV_COMPARE.DomainObjectID>
    {
        #region Constructor
        public TBLLV_COMPAREModule()
        {
        }
        #endregion
    }
}
