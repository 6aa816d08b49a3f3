/*
 * Binds BusinessObject to TBLGENKEY_NEW, keyed by its nested DomainObjectID type; all behaviour is
 * inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLGENKEY_NEWModule : BusinessObject<TBLGENKEY_NEW, TBLGENKEY_NEW.DomainObjectID>
    {
        #region Constructor
        public TBLGENKEY_NEWModule()
        {
        }
        #endregion
    }
}
