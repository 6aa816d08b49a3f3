/*
 * Binds BusinessObject to TBLFILE_INFO, keyed by its nested DomainObjectID type; all behaviour is
 * inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLFILE_INFOModule : BusinessObject<TBLFILE_INFO, TBLFILE_INFO.DomainObjectID>
    {
        #region Constructor
        public TBLFILE_INFOModule()
        {
        }
        #endregion
    }
}
