/*
 * Exposes the inherited NHibernate data-access methods for TBLCERT_INFO entities keyed by string.
 */
#region

using System.Security.Cryptography.X509Certificates;
using CITAD.Core.Domain;
using CITAD.CommonLog;

#endregion

namespace CITAD.Data
{
    public class TBLCERT_INFOModule : BusinessObject<TBLCERT_INFO, string>
    {

    }
}
