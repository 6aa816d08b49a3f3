/*
 * Gives TBLINQ_OVERALL_LIMIT the inherited NHibernate data-access methods, with string
 * identifiers.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLINQ_OVERALL_LIMITModule : BusinessObject<TBLINQ_OVERALL_LIMIT, string>
    {
    }
}
