/*
 * Gives TBLSERVICE_LIST the inherited NHibernate data-access methods, with string identifiers.
 */
#region

using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLSERVICE_LISTModule : BusinessObject<TBLSERVICE_LIST, string>
    {
    }
}
