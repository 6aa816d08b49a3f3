/*
 * Binds BusinessObject to TBLBACKUP_FILE with a long key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLBACKUP_FILEModule : BusinessObject<TBLBACKUP_FILE, long>
    {
        #region Constructor
        public TBLBACKUP_FILEModule()
        {
        }
        #endregion
    }
}
