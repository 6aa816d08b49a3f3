/*
 * Binds BusinessObject to TBLSERVER_LIST with an Int64 key; every operation comes from the base
 * class.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;

namespace CITAD.Data{
    public class TBLSERVER_LISTModule : BusinessObject<TBLSERVER_LIST, Int64>
    {
        #region Constructor
        public TBLSERVER_LISTModule()
        {
        }
        #endregion
    }
}
