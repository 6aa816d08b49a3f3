/*
 * Binds BusinessObject to TBLHHV_COMPARE_COLLECT, keyed by its nested DomainObjectID type; every
 * operation comes from the base class.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLHHV_COMPARE_COLLECTModule : BusinessObject<TBLHHV_COMPARE_COLLECT, TBLHHV_COMPARE_COLLECT.DomainObjectID>
    {
        #region Constructor
        public TBLHHV_COMPARE_COLLECTModule()
        {
        }
        #endregion
    }
}
