/*
 * Holds one transaction record keyed by three parts, O_CI_ID, SERIAL_NO and TRX_DATE, which are
 * kept in the nested DomainObjectID, plus 31 settable fields with parallel SD_ and RV_ groups of
 * name, address, account, identify and code. The amount is stored as text, and four identifiers
 * are nullable longs, so a missing value is null rather than 0. The key parts are read-only on the
 * entity, and DomainObjectID supplies equality and hashing, so all three parts must be set, with
 * both strings non-null, before the object is hashed.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLHLV_COMPARE : DomainObject<TBLHLV_COMPARE.DomainObjectID>
    {
        #region private properties instance variables
        private string _TRX_FILE_NAME;
        private string _TRX_TYPE;
        private string _RESPONSE_CODE;
        private string _TAD_ID;
        private string _APPR_ID;
        private string _E_SIGN;
        /// <summary>
        /// Nullable, so an unset value stays null and remains distinct from a real 0;
        /// O_INDIRECT_ID, R_INDIRECT_ID and FEE_CI_ID follow the same pattern.
        /// </summary>
        private long? _R_CI_ID;
        private long? _O_INDIRECT_ID;
        private long? _R_INDIRECT_ID;
        private string _CURRENCY;
        /// <summary>
        /// Kept as text, with no numeric parsing, rounding or currency check, so "100" and "100.00"
        /// are different values.
        /// </summary>
        private string _AMOUNT;
        private string _SD_NAME;
        private string _SD_ADDR;
        private string _SD_ACCNT;
        private string _RV_NAME;
        private string _RV_ADDR;
        private string _RV_ACCNT;
        private string _CONTENT;
        private string _OPERT1;
        private string _OPERT2;
        private string _SD_IDENTIFY;
        private string _RV_IDENTIFY;
        private string _AUTHORIZED;
        /// <summary>
        /// Set separately from FEE_FLAG, and this class does not tie the two together.
        /// </summary>
        private long? _FEE_CI_ID;
        private string _FEE_FLAG;
        private string _REFERENCE;
        private string _TAX_CODE;
        private string _SD_CODE;
        private string _RV_CODE;
        private string _RELATION_NO;
        private string _ERR_STATUS;

        #endregion

        #region Constructors
        public TBLHLV_COMPARE()
        {
        }

        public TBLHLV_COMPARE(TBLHLV_COMPARE.DomainObjectID id)
        {
            base.ID = id;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// A read-only part of the key. Unlike the nullable identifiers it is a plain long, so it
        /// is 0 when the key was built with the parameterless constructor.
        /// </summary>
        public virtual long O_CI_ID
        {
            get { return id.O_CI_ID; }
        }
        public virtual string SERIAL_NO
        {
            get { return id.SERIAL_NO; }
        }
        /// <summary>
        /// Because this is a string, the key compares dates by exact text, and the same day written
        /// in two formats gives two different keys.
        /// </summary>
        public virtual string TRX_DATE
        {
            get { return id.TRX_DATE; }
        }
        public virtual string TRX_FILE_NAME
        {
            get { return _TRX_FILE_NAME; }
            set { _TRX_FILE_NAME = value; }
        }
        public virtual string TRX_TYPE
        {
            get { return _TRX_TYPE; }
            set { _TRX_TYPE = value; }
        }
        public virtual string RESPONSE_CODE
        {
            get { return _RESPONSE_CODE; }
            set { _RESPONSE_CODE = value; }
        }
        public virtual string TAD_ID
        {
            get { return _TAD_ID; }
            set { _TAD_ID = value; }
        }
        public virtual string APPR_ID
        {
            get { return _APPR_ID; }
            set { _APPR_ID = value; }
        }
        public virtual string E_SIGN
        {
            get { return _E_SIGN; }
            set { _E_SIGN = value; }
        }
        /// <summary>
        /// Has a getter and setter, unlike the key parts above, so it can change without affecting
        /// the key or the hash.
        /// </summary>
        public virtual long?  R_CI_ID
        {
            get { return _R_CI_ID; }
            set { _R_CI_ID = value; }
        }
        public virtual long? O_INDIRECT_ID
        {
            get { return _O_INDIRECT_ID; }
            set { _O_INDIRECT_ID = value; }
        }
        public virtual long? R_INDIRECT_ID
        {
            get { return _R_INDIRECT_ID; }
            set { _R_INDIRECT_ID = value; }
        }
        public virtual string CURRENCY
        {
            get { return _CURRENCY; }
            set { _CURRENCY = value; }
        }
        public virtual string AMOUNT
        {
            get { return _AMOUNT; }
            set { _AMOUNT = value; }
        }
        public virtual string SD_NAME
        {
            get { return _SD_NAME; }
            set { _SD_NAME = value; }
        }
        public virtual string SD_ADDR
        {
            get { return _SD_ADDR; }
            set { _SD_ADDR = value; }
        }
        public virtual string SD_ACCNT
        {
            get { return _SD_ACCNT; }
            set { _SD_ACCNT = value; }
        }
        public virtual string RV_NAME
        {
            get { return _RV_NAME; }
            set { _RV_NAME = value; }
        }
        public virtual string RV_ADDR
        {
            get { return _RV_ADDR; }
            set { _RV_ADDR = value; }
        }
        public virtual string RV_ACCNT
        {
            get { return _RV_ACCNT; }
            set { _RV_ACCNT = value; }
        }
        public virtual string CONTENT
        {
            get { return _CONTENT; }
            set { _CONTENT = value; }
        }
        public virtual string OPERT1
        {
            get { return _OPERT1; }
            set { _OPERT1 = value; }
        }
        public virtual string OPERT2
        {
            get { return _OPERT2; }
            set { _OPERT2 = value; }
        }
        public virtual string SD_IDENTIFY
        {
            get { return _SD_IDENTIFY; }
            set { _SD_IDENTIFY = value; }
        }
        public virtual string RV_IDENTIFY
        {
            get { return _RV_IDENTIFY; }
            set { _RV_IDENTIFY = value; }
        }
        public virtual string AUTHORIZED
        {
            get { return _AUTHORIZED; }
            set { _AUTHORIZED = value; }
        }
        public virtual long? FEE_CI_ID
        {
            get { return _FEE_CI_ID; }
            set { _FEE_CI_ID = value; }
        }
        public virtual string FEE_FLAG
        {
            get { return _FEE_FLAG; }
            set { _FEE_FLAG = value; }
        }
        public virtual string REFERENCE
        {
            get { return _REFERENCE; }
            set { _REFERENCE = value; }
        }
        public virtual string TAX_CODE
        {
            get { return _TAX_CODE; }
            set { _TAX_CODE = value; }
        }
        public virtual string SD_CODE
        {
            get { return _SD_CODE; }
            set { _SD_CODE = value; }
        }
        public virtual string RV_CODE
        {
            get { return _RV_CODE; }
            set { _RV_CODE = value; }
        }
        public virtual string RELATION_NO
        {
            get { return _RELATION_NO; }
            set { _RELATION_NO = value; }
        }
        public virtual string ERR_STATUS
        {
            get { return _ERR_STATUS; }
            set { _ERR_STATUS = value; }
        }
        #endregion
        #region HashCode Overrides

        /// <summary>
        /// Delegates to DomainObjectID.GetHashCode, so it throws when SERIAL_NO or TRX_DATE is
        /// null.
        /// </summary>
        public override int GetHashCode()
        {
            return ID.GetHashCode();
        }
        #endregion

        #region Nested Domain ID Class
        /// <summary>
        /// Marked on its own because the outer [Serializable] does not extend to nested types.
        /// </summary>
        [Serializable]
        public class DomainObjectID
        {
            private long _O_CI_ID;
            private string _SERIAL_NO;
            private string _TRX_DATE;
            /// <summary>
            /// Leaves O_CI_ID at 0 and both strings null; the protected setters let only this class
            /// or a subclass fill them afterwards.
            /// </summary>
            public DomainObjectID()
            {
            }
            public DomainObjectID(long oCIID,string sERIALNO,string tRXDATE)
            {
                _O_CI_ID=oCIID;
                _SERIAL_NO=sERIALNO;
                _TRX_DATE=tRXDATE;
            }


            public long O_CI_ID
            {
                get { return _O_CI_ID; }
                protected set { _O_CI_ID=value; }
            }
            public string SERIAL_NO
            {
                get { return _SERIAL_NO; }
                protected set { _SERIAL_NO=value; }
            }
            public string TRX_DATE
            {
                get { return _TRX_DATE; }
                protected set { _TRX_DATE=value; }
            }

            /// <summary>
            /// All three parts must match: O_CI_ID by value, and the strings by ordinal,
            /// case-sensitive comparison in which null equals only null. For example, (10,"A1","X")
            /// and (10,"a1","X") are different keys.
            /// </summary>
            public override bool Equals(object obj)
            {
                if (obj == this) return true;
                if (obj == null) return false;
                DomainObjectID that = obj as DomainObjectID;
                if (that == null)
                {
                    return false;
                }
                if (this.O_CI_ID != that.O_CI_ID) return false;
                if (this.SERIAL_NO != that.SERIAL_NO) return false;
                if (this.TRX_DATE != that.TRX_DATE) return false;

                return true;
            }

            /// <summary>
            /// XORs the three part hashes, so equal hashes cancel. With O_CI_ID 10 and SERIAL_NO
            /// and TRX_DATE both "X", the two string hashes give 0 together and the result is 10,
            /// the long's hash. Such collisions are allowed because Equals still separates the
            /// keys.
            /// </summary>
            public override int GetHashCode()
            {
                return
                    this.O_CI_ID.GetHashCode() ^
                    this.SERIAL_NO.GetHashCode() ^
                    this.TRX_DATE.GetHashCode() ;
            }
        }
    }
    #endregion
}
