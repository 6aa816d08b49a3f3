/*
 * Binds BusinessObject to TBLVST_TAX with a string key, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLVST_TAXModule : BusinessObject<TBLVST_TAX, string>
    {
        #region Constructor
        public TBLVST_TAXModule()
        {
        }
        #endregion
    }
}
