/*
 * Binds the NHibernate repository base to TBLPROGRESS, keyed by its nested DomainObjectID type.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLPROGRESSModule : BusinessObject<TBLPROGRESS, TBLPROGRESS.DomainObjectID>
    {
    }
}
