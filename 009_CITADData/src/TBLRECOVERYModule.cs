/*
 * Binds BusinessObject to TBLRECOVERY with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLRECOVERYModule : BusinessObject<TBLRECOVERY, string>
    {
        #region Constructor
        public TBLRECOVERYModule()
        {
        }
        #endregion
    }
}
