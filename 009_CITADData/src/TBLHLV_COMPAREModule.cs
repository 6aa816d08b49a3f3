/*
 * Binds BusinessObject to TBLHLV_COMPARE, keyed by its nested DomainObjectID type; all behaviour
 * is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLHLV_COMPAREModule : BusinessObject<TBLHLV_COMPARE, TBLHLV_COMPARE.DomainObjectID>
    {
        #region Constructor
        public TBLHLV_COMPAREModule()
        {
        }
        #endregion
    }
}
