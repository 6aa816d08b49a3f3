/*
 * Binds BusinessObject to TBLACTION with a string key and adds no members.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLACTIONModule : BusinessObject<TBLACTION, string>
    {
        #region Constructor
        public TBLACTIONModule()
        {
        }
        #endregion
    }
}
