/*
 * Binds BusinessObject to TBLFUND_RETURNX with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLFUND_RETURNXModule : BusinessObject<TBLFUND_RETURNX, string>
    {
        #region Constructor
        public TBLFUND_RETURNXModule()
        {
        }
        #endregion
    }
}
