/*
 * Gives TBLVALUABLE_PAPERS the inherited NHibernate data-access methods, with string identifiers.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLVALUABLE_PAPERSModule : BusinessObject<TBLVALUABLE_PAPERS, string>
    {
    }
}
