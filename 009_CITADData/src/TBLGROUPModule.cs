/*
 * Binds BusinessObject to TBLGROUP with an Int64 key; every operation comes from the base class.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLGROUPModule : BusinessObject<TBLGROUP, Int64>
    {
        #region Constructor
        public TBLGROUPModule()
        {
        }
        #endregion
    }
}
