/*
 * Binds BusinessObject to TBLUSER_GROUP, keyed by its nested DomainObjectID type; all behaviour is
 * inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLUSER_GROUPModule : BusinessObject<TBLUSER_GROUP, TBLUSER_GROUP.DomainObjectID>
    {
        #region Constructor
        public TBLUSER_GROUPModule()
        {
        }
        #endregion
    }
}
