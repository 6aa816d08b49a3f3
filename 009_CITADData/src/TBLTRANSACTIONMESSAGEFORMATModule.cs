/*
 * Binds BusinessObject to TBLTRANSACTIONMESSAGEFORMAT with a string key; it declares nothing
 * beyond an empty constructor.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLTRANSACTIONMESSAGEFORMATModule : BusinessObject<TBLTRANSACTIONMESSAGEFORMAT, string>
    {
        #region Constructor
        public TBLTRANSACTIONMESSAGEFORMATModule()
        {
        }
        #endregion
    }
}
