/*
 * Binds BusinessObject to TBLFILE_REQUEST with an int key; all behaviour is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLFILE_REQUESTModule : BusinessObject<TBLFILE_REQUEST, int>
    {
        #region Constructor
        public TBLFILE_REQUESTModule()
        {
        }
        #endregion
    }
}
