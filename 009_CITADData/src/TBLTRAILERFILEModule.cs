/*
 * Binds the NHibernate repository base to TBLTRAILERFILE, keyed by its nested DomainObjectID type.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLTRAILERFILEModule : BusinessObject<TBLTRAILERFILE, TBLTRAILERFILE.DomainObjectID>
    {
    }
}
