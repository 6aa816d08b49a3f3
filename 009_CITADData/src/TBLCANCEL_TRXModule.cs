/*
 * Binds BusinessObject to TBLCANCEL_TRX with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLCANCEL_TRXModule : BusinessObject<TBLCANCEL_TRX, string>
    {
        #region Constructor
        public TBLCANCEL_TRXModule()
        {
        }
        #endregion
    }
}
