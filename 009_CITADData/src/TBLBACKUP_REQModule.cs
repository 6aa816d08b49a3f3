/*
 * Binds BusinessObject to TBLBACKUP_REQ with a long key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLBACKUP_REQModule : BusinessObject<TBLBACKUP_REQ, long>
    {
        #region Constructor
        public TBLBACKUP_REQModule()
        {
        }
        #endregion
    }
}
