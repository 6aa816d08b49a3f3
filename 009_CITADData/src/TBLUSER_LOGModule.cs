/*
 * Binds BusinessObject to TBLUSER_LOG with an Int64 key; it declares nothing beyond an empty
 * constructor.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLUSER_LOGModule : BusinessObject<TBLUSER_LOG, Int64>
    {
        #region Constructor
        public TBLUSER_LOGModule()
        {
        }
        #endregion
    }
}
