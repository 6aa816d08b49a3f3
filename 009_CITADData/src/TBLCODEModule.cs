/*
 * Binds the generic NHibernate repository base to TBLCODE entities keyed by string.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLCODEModule : BusinessObject<TBLCODE, string>
    {
    }
}
