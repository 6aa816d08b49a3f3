/*
 * Binds BusinessObject to TBLMENU_SERVICE with an Int64 key; every operation comes from the base
 * class.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLMENU_SERVICEModule : BusinessObject<TBLMENU_SERVICE, Int64>
    {
        #region Constructor
        public TBLMENU_SERVICEModule()
        {
        }
        #endregion
    }
}
