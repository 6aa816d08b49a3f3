/*
 * Binds the NHibernate repository base to TBLMENU_GROUP, keyed by its nested DomainObjectID type.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLMENU_GROUPModule : BusinessObject<TBLMENU_GROUP, TBLMENU_GROUP.DomainObjectID>
    {
    }
}
