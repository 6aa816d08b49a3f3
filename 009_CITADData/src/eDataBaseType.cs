/*
 * Names two database kinds, MSSQL and ORACLE, with the default values 0 and 1.
 */
using CITAD.Data;
using CITAD.Core.Domain;
using NHibernate;
using NHibernate.Criterion;

namespace CITAD.Data
{
    public enum eDataBaseType
    {
        MSSQL,
        ORACLE
    }
}
