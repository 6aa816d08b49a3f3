/*
 * Gives TBLWARNING_OVERALL_LIMIT the inherited NHibernate data-access methods, with string
 * identifiers.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLWARNING_OVERALL_LIMITModule : BusinessObject<TBLWARNING_OVERALL_LIMIT, string>
    {
    }
}
