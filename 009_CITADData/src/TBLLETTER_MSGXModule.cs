/*
 * Binds BusinessObject to TBLLETTER_MSGX with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLLETTER_MSGXModule : BusinessObject<TBLLETTER_MSGX, string>
    {
        #region Constructor
        public TBLLETTER_MSGXModule()
        {
        }
        #endregion
    }
}
