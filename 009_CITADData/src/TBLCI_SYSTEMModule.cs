/*
 * Binds BusinessObject to TBLCI_SYSTEM with an Int64 key; every operation comes from the base
 * class.
 */
using System;
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data{
    public class TBLCI_SYSTEMModule : BusinessObject<TBLCI_SYSTEM, Int64>
    {
        #region Constructor
        public TBLCI_SYSTEMModule()
        {
        }
        #endregion
    }
}
