/*
 * Binds BusinessObject to TBLUSER with a String key; it declares nothing beyond an empty
 * constructor.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLUSERModule : BusinessObject<TBLUSER, String>
    {
        #region Constructor
        public TBLUSERModule()
        {
        }
        #endregion
    }
}
