/*
 * Gives TBLCATEGORISE_LIST the inherited NHibernate data-access methods, with long identifiers.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLCATEGORISE_LISTModule : BusinessObject<TBLCATEGORISE_LIST, long>
    {
    }
}
