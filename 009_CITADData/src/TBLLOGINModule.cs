/*
 * Binds the NHibernate repository base to TBLLOGIN, keyed by its nested DomainObjectID type.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLLOGINModule : BusinessObject<TBLLOGIN, TBLLOGIN.DomainObjectID>
    {
    }
}
