/*
 * Binds BusinessObject to TBLINQ_TRX with a String key; every operation comes from the base class.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLINQ_TRXModule : BusinessObject<TBLINQ_TRX, String>
    {
        #region Constructor
        public TBLINQ_TRXModule()
        {
        }
        #endregion
    }
}
