/*
 * Binds BusinessObject to TBLBACKUP_DEFINE with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLBACKUP_DEFINEModule : BusinessObject<TBLBACKUP_DEFINE, string>
    {
        #region Constructor
        public TBLBACKUP_DEFINEModule()
        {
        }
        #endregion
    }
}
