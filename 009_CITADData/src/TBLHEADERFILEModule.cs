/*
 * Binds the NHibernate repository base to TBLHEADERFILE, keyed by its nested DomainObjectID type.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLHEADERFILEModule : BusinessObject<TBLHEADERFILE, TBLHEADERFILE.DomainObjectID>
    {
    }
}
