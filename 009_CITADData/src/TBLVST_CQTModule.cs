/*
 * Binds BusinessObject to TBLVST_CQT with a string key, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLVST_CQTModule : BusinessObject<TBLVST_CQT, string>
    {
        #region Constructor
        public TBLVST_CQTModule()
        {
        }
        #endregion
    }
}
