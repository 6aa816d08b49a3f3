/*
 * Binds BusinessObject to TBLVST_XNK with a string key, adding nothing.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLVST_XNKModule : BusinessObject<TBLVST_XNK, string>
    {
        #region Constructor
        public TBLVST_XNKModule()
        {
        }
        #endregion
    }
}
