/*
 * Binds BusinessObject to TBLBACKUP_DEFINE_DETAIL, keyed by its nested DomainObjectID type; it
 * declares nothing beyond an empty constructor.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLBACKUP_DEFINE_DETAILModule : BusinessObject<TBLBACKUP_DEFINE_DETAIL, TBLBACKUP_DEFINE_DETAIL.DomainObjectID>
    {
        #region Constructor
        public TBLBACKUP_DEFINE_DETAILModule()
        {
        }
        #endregion
    }
}
