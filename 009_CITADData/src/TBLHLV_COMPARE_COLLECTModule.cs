/*
 * Binds the NHibernate repository base to TBLHLV_COMPARE_COLLECT, keyed by its nested
 * DomainObjectID.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLHLV_COMPARE_COLLECTModule :
        BusinessObject<TBLHLV_COMPARE_COLLECT, TBLHLV_COMPARE_COLLECT.DomainObjectID>
    {
    }
}
