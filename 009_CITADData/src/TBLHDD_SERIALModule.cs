/*
 * Binds BusinessObject to TBLHDD_SERIAL with an Int64 key; all behaviour is inherited.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLHDD_SERIALModule : BusinessObject<TBLHDD_SERIAL, Int64>
    {
        #region Constructor
        public TBLHDD_SERIALModule()
        {
        }
        #endregion
    }
}
