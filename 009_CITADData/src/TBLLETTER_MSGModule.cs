/*
 * Binds BusinessObject to TBLLETTER_MSG with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLLETTER_MSGModule : BusinessObject<TBLLETTER_MSG, string>
    {
        #region Constructor
        public TBLLETTER_MSGModule()
        {
        }
        #endregion
    }
}
