/*
 * Binds the generic NHibernate repository base to TBLMENU_LIST entities keyed by long.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLMENU_LISTModule : BusinessObject<TBLMENU_LIST, long>
    {
    }
}
