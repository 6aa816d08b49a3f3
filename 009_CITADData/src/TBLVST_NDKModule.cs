/*
 * Exposes the inherited NHibernate data-access methods for TBLVST_NDK entities keyed by string.
 */
#region

using System.Security.Cryptography.X509Certificates;
using CITAD.CommonLog;
using CITAD.Core.Domain;

#endregion

namespace CITAD.Data
{
    public class TBLVST_NDKModule : BusinessObject<TBLVST_NDK, string>
    {
       
    }
}
