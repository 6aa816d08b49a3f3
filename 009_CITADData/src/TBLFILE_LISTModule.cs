/*
 * Binds BusinessObject to TBLFILE_LIST with a string key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLFILE_LISTModule : BusinessObject<TBLFILE_LIST, string>
    {
        #region Constructor
        public TBLFILE_LISTModule()
        {
        }
        #endregion
    }
}
