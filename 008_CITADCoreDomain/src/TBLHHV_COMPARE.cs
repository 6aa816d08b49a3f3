/*
 * Serializable transaction record keyed by a nested DomainObjectID made of a long O_CI_ID, a
 * serial number and a transaction date. It carries the same columns as TBLLV_COMPARE: file name,
 * type, response and error status, sender and receiver details, currency, amount, fee and tax
 * data. Each column is a plain property with no checks. The three key parts are exposed read-only
 * on the entity; the entity hash defers to the key, whose Equals and GetHashCode use all three
 * parts.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLHHV_COMPARE : DomainObject<TBLHHV_COMPARE.DomainObjectID>
    {
        #region Private Fields
        /// <summary>
        /// TRX_FILE_NAME here is an ordinary settable column, not part of the key, so two records
        /// from different files with the same O_CI_ID, SERIAL_NO and TRX_DATE have equal keys.
        /// </summary>
        private string _TRX_FILE_NAME;
        private string _TRX_TYPE;
        private string _RESPONSE_CODE;
        private string _TAD_ID;
        private string _APPR_ID;
        private string _E_SIGN;
        /// <summary>
        /// R_CI_ID, O_INDIRECT_ID, R_INDIRECT_ID and FEE_CI_ID are nullable longs and may be
        /// absent, whereas O_CI_ID lives in the key as a plain long and can never be null.
        /// </summary>
        private Nullable<long> _R_CI_ID;
        private Nullable<long> _O_INDIRECT_ID;
        private Nullable<long> _R_INDIRECT_ID;
        private string _CURRENCY;
        /// <summary>
        /// The amount is kept as a string with no parsing, rounding or currency check, so "1000"
        /// and "1000.00" stay distinct values.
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
        private Nullable<long> _FEE_CI_ID;
        private string _FEE_FLAG;
        private string _REFERENCE;
        private string _TAX_CODE;
        private string _SD_CODE;
        private string _RV_CODE;
        private string _RELATION_NO;
        private string _ERR_STATUS;
        #endregion


        #region Class Construction

        public TBLHHV_COMPARE() { }

        /// <summary>
        /// Stores the given key; every other column stays null until set, the nullable longs
        /// included.
        /// </summary>
        public TBLHHV_COMPARE(DomainObjectID id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        /// <summary>
        /// No setter: the number is read from id's O_CI_ID.
        /// </summary>
        public virtual long O_CI_ID
        {

            get
            {

                return id.O_CI_ID;

            }

        }
        public virtual string SERIAL_NO
        {

            get
            {

                return id.SERIAL_NO;

            }

        }
        public virtual string TRX_DATE
        {

            get
            {

                return id.TRX_DATE;

            }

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
        /// <summary>
        /// RESPONSE_CODE and ERR_STATUS are independent strings; nothing here keeps them consistent
        /// with each other.
        /// </summary>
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
        public virtual Nullable<long> R_CI_ID
        {
            get { return _R_CI_ID; }
            set { _R_CI_ID = value; }
        }
        public virtual Nullable<long> O_INDIRECT_ID
        {
            get { return _O_INDIRECT_ID; }
            set { _O_INDIRECT_ID = value; }
        }
        public virtual Nullable<long> R_INDIRECT_ID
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
        /// <summary>
        /// FEE_CI_ID and FEE_FLAG are set separately; the class does not require one when the other
        /// is present.
        /// </summary>
        public virtual Nullable<long> FEE_CI_ID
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
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            // The entity hash equals the key's hash, so for a fixed key it stays the same however
            // many columns change; only the key's three parts matter.
            return this.ID.GetHashCode();

        }

        #endregion
        #region Inner Class : DomainObjectID

        /// <summary>
        /// Unique identifier for TBLHHV_COMPARE.
        /// </summary>
        [Serializable]
        public class DomainObjectID
        {
            #region Private Fields
            /// <summary>
            /// The key parts are a non-nullable long defaulting to 0 and two strings defaulting to
            /// null.
            /// </summary>
            private long _O_CI_ID;
            private string _SERIAL_NO;
            private string _TRX_DATE;
            #endregion

            #region Class Construction

            /// <summary>
            /// Leaves O_CI_ID at 0 and both strings null; GetHashCode on such a key throws
            /// NullReferenceException, so such a key cannot be hashed.
            /// </summary>
            public DomainObjectID()
            {
            }

            /// <summary>
            /// The only public way to give the key values; after this, the protected setters keep
            /// it unchangeable from outside.
            /// </summary>
            public DomainObjectID(long oCIID, string sERIALNO, string tRXDATE)
            {

                _O_CI_ID = oCIID;
                _SERIAL_NO = sERIALNO;
                _TRX_DATE = tRXDATE;
            }
            #endregion

            #region Public Properties
            public long O_CI_ID
            {
                get
                {

                    return _O_CI_ID;

                }

                // Protected setter: only DomainObjectID or a derived class can change a part,
                // which keeps a stored key's hash from shifting under a hash table.
                protected set
                {

                    _O_CI_ID = value;

                }
            }
            public string SERIAL_NO
            {
                get
                {

                    return _SERIAL_NO;

                }

                protected set
                {

                    _SERIAL_NO = value;

                }
            }
            public string TRX_DATE
            {
                get
                {

                    return _TRX_DATE;

                }

                protected set
                {

                    _TRX_DATE = value;

                }
            }
            #endregion

            #region Inherited Methods



            /// <summary>
            /// Indicates whether the current object is equal to another object of the same type.
            /// </summary>
            /// <param name="obj">An object to compare with this object.</param>
            /// <returns>true if the current object is equal to the other parameter; otherwise, false.</returns>
            public override bool Equals(object obj)
            {

                // Same-reference shortcut; == is reference equality here because obj is typed
                // object.
                if (obj == this) return true;

                if (obj == null) return false;

                // The as cast accepts derived key types too. It yields null for anything else,
                // including a TBLLV_COMPARE key with the same values, since that is a different
                // nested class.
                DomainObjectID _TBLHHV_COMPARE = obj as DomainObjectID;
                if (_TBLHHV_COMPARE == null) return false;

                // Compare by O_CI_ID
                if (this.O_CI_ID != _TBLHHV_COMPARE.O_CI_ID)
                    return false;

                // Compare by SERIAL_NO
                if (this.SERIAL_NO != _TBLHHV_COMPARE.SERIAL_NO)
                    return false;

                // Compare by TRX_DATE
                if (this.TRX_DATE != _TBLHHV_COMPARE.TRX_DATE)
                    return false;



                // Reached when O_CI_ID matches as a number and SERIAL_NO and TRX_DATE match
                // ordinally and case-sensitively, with null matching null; "a01" and "A01" are
                // different serials here.
                return true;

            }

            /// <summary>
            /// Returns a hash code for the current object.
            /// </summary>
            /// <returns>A hash code for the current DomainObjectID.</returns>
            public override int GetHashCode()
            {
                // XORs the three part hashes. For O_CI_ID the long hash is the low 32 bits XOR the
                // high 32 bits, so 7 contributes 7. A null SERIAL_NO or TRX_DATE throws
                // NullReferenceException before any value is returned.
                return O_CI_ID.GetHashCode() ^ SERIAL_NO.GetHashCode() ^ TRX_DATE.GetHashCode();
            }


            #endregion
        }
        #endregion

    }
}
