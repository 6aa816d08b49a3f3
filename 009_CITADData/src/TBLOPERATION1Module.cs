/*
 * Binds BusinessObject to TBLOPERATION1 with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLOPERATION1Module : BusinessObject<TBLOPERATION1, string>
    {
        #region Constructor
        public TBLOPERATION1Module()
        {
        }
        #endregion
    }
}
