/*
 * Binds BusinessObject to TBLTRX_LOCK with a long key, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLTRX_LOCKModule : BusinessObject<TBLTRX_LOCK, long>
    {
        #region Constructor
        public TBLTRX_LOCKModule()
        {
        }
        #endregion
    }
}
