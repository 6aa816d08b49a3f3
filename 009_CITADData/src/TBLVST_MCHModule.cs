/*
 * Binds the generic NHibernate repository base to TBLVST_MCH entities keyed by string.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLVST_MCHModule : BusinessObject<TBLVST_MCH, string>
    {
    }
}
