/*
 * Binds BusinessObject to TBLVST_PHT with a string key, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLVST_PHTModule : BusinessObject<TBLVST_PHT, string>
    {
        #region Constructor
        public TBLVST_PHTModule()
        {
        }
        #endregion
    }
}
