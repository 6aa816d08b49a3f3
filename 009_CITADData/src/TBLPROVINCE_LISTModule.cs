/*
 * Binds the generic NHibernate repository base to TBLPROVINCE_LIST entities keyed by string.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLPROVINCE_LISTModule : BusinessObject<TBLPROVINCE_LIST, string>
    {
    }
}
