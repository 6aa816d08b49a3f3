/*
 * Binds BusinessObject to TBLHV_COMPARE, keyed by its nested DomainObjectID type; all behaviour is
 * inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLHV_COMPAREModule : BusinessObject<TBLHV_COMPARE, TBLHV_COMPARE.DomainObjectID>
    {
        #region Constructor
        public TBLHV_COMPAREModule()
        {
        }
        #endregion
    }
}
