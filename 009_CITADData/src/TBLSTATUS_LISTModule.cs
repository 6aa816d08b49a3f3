/*
 * Binds the generic NHibernate repository base to TBLSTATUS_LIST entities keyed by long.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLSTATUS_LISTModule : BusinessObject<TBLSTATUS_LIST, long>
    {
    }
}
