/*
 * Binds the NHibernate repository base to TBLLV_COMPARE_COLLECT, keyed by its nested
 * DomainObjectID.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLLV_COMPARE_COLLECTModule :
        BusinessObject<TBLLV_COMPARE_COLLECT, TBLLV_COMPARE_COLLECT.DomainObjectID>
    {
    }
}
