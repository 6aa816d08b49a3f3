/*
 * Gives TBLOPERATION2 the inherited NHibernate data-access methods, with string identifiers.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLOPERATION2Module : BusinessObject<TBLOPERATION2, string>
    {
    }
}
