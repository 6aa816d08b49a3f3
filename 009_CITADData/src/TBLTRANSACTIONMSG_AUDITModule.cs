/*
 * Gives TBLTRANSACTIONMSG_AUDIT the inherited NHibernate data-access methods, with long
 * identifiers.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLTRANSACTIONMSG_AUDITModule : BusinessObject<TBLTRANSACTIONMSG_AUDIT, long>
    {
    }
}
