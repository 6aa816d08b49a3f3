/*
 * Binds BusinessObject to TBLWARNING_BALANCE with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLWARNING_BALANCEModule : BusinessObject<TBLWARNING_BALANCE, string>
    {
        #region Constructor
        public TBLWARNING_BALANCEModule()
        {
        }
        #endregion
    }
}
