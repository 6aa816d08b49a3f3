/*
 * Binds BusinessObject to TBLBACKUP_TABLE with a long key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLBACKUP_TABLEModule : BusinessObject<TBLBACKUP_TABLE, long>
    {
        #region Constructor
        public TBLBACKUP_TABLEModule()
        {
        }
        #endregion
    }
}
