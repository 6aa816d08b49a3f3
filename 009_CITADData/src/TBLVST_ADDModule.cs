/*
 * Binds BusinessObject to TBLVST_ADD with a string key, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLVST_ADDModule : BusinessObject<TBLVST_ADD, string>
    {
        #region Constructor
        public TBLVST_ADDModule()
        {
        }
        #endregion
    }
}
