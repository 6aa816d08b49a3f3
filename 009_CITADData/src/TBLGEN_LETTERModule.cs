/*
 * Binds BusinessObject to TBLGEN_LETTER, keyed by its nested DomainObjectID type; all behaviour is
 * inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLGEN_LETTERModule : BusinessObject<TBLGEN_LETTER, TBLGEN_LETTER.DomainObjectID>
    {
        #region Constructor
        public TBLGEN_LETTERModule()
        {
        }
        #endregion
    }
}
