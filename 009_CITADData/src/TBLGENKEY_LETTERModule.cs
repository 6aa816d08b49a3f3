/*
 * Binds BusinessObject to TBLGENKEY_LETTER, keyed by its nested DomainObjectID type; all behaviour
 * is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLGENKEY_LETTERModule : BusinessObject<TBLGENKEY_LETTER, TBLGENKEY_LETTER.DomainObjectID>
    {
        #region Constructor
        public TBLGENKEY_LETTERModule()
        {
        }
        #endregion
    }
}
