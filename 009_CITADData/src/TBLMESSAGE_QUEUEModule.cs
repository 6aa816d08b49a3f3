/*
 * Binds BusinessObject to TBLMESSAGE_QUEUE, keyed by its nested DomainObjectID type; all behaviour
 * is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLMESSAGE_QUEUEModule : BusinessObject<TBLMESSAGE_QUEUE, TBLMESSAGE_QUEUE.DomainObjectID>
    {
        #region Constructor
        public TBLMESSAGE_QUEUEModule()
        {
        }
        #endregion
    }
}
