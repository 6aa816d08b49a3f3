/*
 * Binds the generic NHibernate repository base to TBLRESTORE entities keyed by long.
 */
#region

using CITAD.Core.Domain;
using NHibernate.Criterion;

#endregion

namespace CITAD.Data
{
    public class TBLRESTOREModule : BusinessObject<TBLRESTORE, long>
    {
    }
}
