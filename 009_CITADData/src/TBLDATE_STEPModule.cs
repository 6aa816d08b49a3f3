/*
 * Binds BusinessObject to TBLDATE_STEP with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLDATE_STEPModule : BusinessObject<TBLDATE_STEP, string>
    {
        #region Constructor
        public TBLDATE_STEPModule()
        {
        }
        #endregion
    }
}
