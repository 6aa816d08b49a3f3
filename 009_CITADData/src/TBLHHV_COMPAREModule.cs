/*
 * Binds BusinessObject to TBLHHV_COMPARE, keyed by its nested DomainObjectID type; all behaviour
 * is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLHHV_COMPAREModule : BusinessObject<TBLHHV_COMPARE, TBLHHV_COMPARE.DomainObjectID>
    {
        #region Constructor
        public TBLHHV_COMPAREModule()
        {
        }
        #endregion
    }
}
