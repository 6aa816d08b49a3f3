/*
 * Binds BusinessObject to TBLINQ_BALANCE with a String key; it declares nothing beyond an empty
 * constructor.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLINQ_BALANCEModule : BusinessObject<TBLINQ_BALANCE, String>
    {
        #region Constructor
        public TBLINQ_BALANCEModule()
        {
        }
        #endregion
    }
}
