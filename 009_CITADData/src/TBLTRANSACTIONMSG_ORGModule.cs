/*
 * Binds the generic NHibernate repository base to TBLTRANSACTIONMSG_ORG entities keyed by string.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLTRANSACTIONMSG_ORGModule : BusinessObject<TBLTRANSACTIONMSG_ORG, string>
    {
    }
}
