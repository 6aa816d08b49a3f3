/*
 * Binds BusinessObject to TBLREG_WARNING_BALANCE with a string key; every operation comes from the
 * base class.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLREG_WARNING_BALANCEModule : BusinessObject<TBLREG_WARNING_BALANCE, string>
    {
        #region Constructor
        public TBLREG_WARNING_BALANCEModule()
        {
        }
        #endregion
    }
}
