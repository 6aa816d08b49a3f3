/*
 * Binds BusinessObject to TBLHV_COMPARE_COLLECT, keyed by its nested DomainObjectID type; every
 * operation comes from the base class.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLHV_COMPARE_COLLECTModule : BusinessObject<TBLHV_COMPARE_COLLECT, TBLHV_COMPARE_COLLECT.DomainObjectID>
    {
        #region Constructor
        public TBLHV_COMPARE_COLLECTModule()
        {
        }
        #endregion
    }
}
