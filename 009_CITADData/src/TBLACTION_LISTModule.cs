/*
 * Binds the generic NHibernate repository base to TBLACTION_LIST entities keyed by long.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLACTION_LISTModule : BusinessObject<TBLACTION_LIST, long>
    {
    }
}
