/*
 * Binds BusinessObject to TBLGROUP_RIGHT, keyed by its nested DomainObjectID type; all behaviour
 * is inherited.
 */
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLGROUP_RIGHTModule : BusinessObject<TBLGROUP_RIGHT, TBLGROUP_RIGHT.DomainObjectID>
    {
        #region Constructor
        public TBLGROUP_RIGHTModule()
        {
        }
        #endregion
    }
}
