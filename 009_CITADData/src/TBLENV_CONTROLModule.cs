/*
 * Binds BusinessObject to TBLENV_CONTROL with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLENV_CONTROLModule : BusinessObject<TBLENV_CONTROL, string>
    {
        #region Constructor
        public TBLENV_CONTROLModule()
        {
        }
        #endregion
    }
}
