/*
 * Binds BusinessObject to TBLLISTRESPONSECODE with a string key; every operation comes from the
 * base class.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLLISTRESPONSECODEModule : BusinessObject<TBLLISTRESPONSECODE, string>
    {
        #region Constructor
        public TBLLISTRESPONSECODEModule()
        {
        }
        #endregion
    }
}
