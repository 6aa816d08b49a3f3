/*
 * Binds the generic NHibernate repository base to TBLTRX_TYPE entities keyed by string.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLTRX_TYPEModule : BusinessObject<TBLTRX_TYPE, string>
    {
    }
}
