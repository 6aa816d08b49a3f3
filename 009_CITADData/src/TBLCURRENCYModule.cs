/*
 * Binds BusinessObject to TBLCURRENCY with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLCURRENCYModule : BusinessObject<TBLCURRENCY, string>
    {
        #region Constructor
        public TBLCURRENCYModule()
        {
        }
        #endregion
    }
}
