#region

using CITAD.Core.Domain;
using NHibernate.Expression;

#endregion

namespace CITAD.Data
{
    public class TBLRESTOREModule : BusinessObject<TBLRESTORE, long>
    {
    }
}
