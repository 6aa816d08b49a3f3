/*
 * Serializable transaction record with the same column set as TBLHHV_COMPARE, listed in a
 * different order. It uses the same three-part key of O_CI_ID, SERIAL_NO and TRX_DATE, held in its
 * own nested DomainObjectID. Columns are plain get/set properties with no validation, and the key
 * parts are read-only and come from id. Hashing of the entity goes through its key, and the key's
 * Equals and GetHashCode both use all three parts, so two records match as keys only when all
 * three agree.
 */
using System;

namespace CITAD.Core.Domain
{
    [Serializable]
    public class TBLLV_COMPARE : DomainObject<TBLLV_COMPARE.DomainObjectID>
    {
        #region Private Fields
        /// <summary>
        /// Not a key part: two rows from different transaction files still have equal keys when
        /// O_CI_ID, SERIAL_NO and TRX_DATE agree.
        /// </summary>
        private string _TRX_FILE_NAME;
        private string _TRX_TYPE;
        private string _RESPONSE_CODE;
        /// <summary>
        /// ERR_STATUS and RESPONSE_CODE are separate free-text columns with no rule linking them.
        /// </summary>
        private string _ERR_STATUS;
        private string _TAD_ID;
        private string _E_SIGN;
        /// <summary>
        /// R_CI_ID, O_INDIRECT_ID, R_INDIRECT_ID and FEE_CI_ID are Nullable&lt;long&gt;, so "not
        /// set" (null) differs from 0; O_CI_ID, held in the key as a plain long, has no such state.
        /// </summary>
        private Nullable<long> _R_CI_ID;
        private Nullable<long> _O_INDIRECT_ID;
        private Nullable<long> _R_INDIRECT_ID;
        private string _CURRENCY;
        /// <summary>
        /// Held as text exactly as assigned; arithmetic or totals need a parse outside this class,
        /// and "1,000" and "1000" stay distinct strings.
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
        /// FEE_CI_ID may be null while FEE_FLAG holds a value, or the other way round; this class
        /// does not tie them together.
        /// </summary>
        private Nullable<long> _FEE_CI_ID;
        private string _FEE_FLAG;
        private string _REFERENCE;
        private string _TAX_CODE;
        private string _SD_CODE;
        private string _RV_CODE;
        private string _RELATION_NO;
        /// <summary>
        /// APPR_ID sits last here but is the same kind of column as in TBLHHV_COMPARE; field order
        /// has no effect on behaviour inside this class.
        /// </summary>
        private string _APPR_ID;
        #endregion


        #region Class Construction

        public TBLLV_COMPARE() { }

        /// <summary>
        /// Only the key is set; the columns stay null, the nullable longs included.
        /// </summary>
        public TBLLV_COMPARE(DomainObjectID id)
        {

            this.ID = id;

        }

        #endregion
        #region Virtual Properties
        /// <summary>
        /// Getter only, read from id's O_CI_ID, so the number changes only with a different key
        /// object.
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
        public virtual string RESPONSE_CODE
        {
            get { return _RESPONSE_CODE; }
            set { _RESPONSE_CODE = value; }
        }
        public virtual string ERR_STATUS
        {
            get { return _ERR_STATUS; }
            set { _ERR_STATUS = value; }
        }
        public virtual string TAD_ID
        {
            get { return _TAD_ID; }
            set { _TAD_ID = value; }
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
        public virtual string APPR_ID
        {
            get { return _APPR_ID; }
            set { _APPR_ID = value; }
        }
        #endregion
        #region Object Overrides

        /// <summary>
        /// Generates the hash code for this Object.
        /// </summary>
        /// <returns>The hashcode thats generates.</returns>
        public override int GetHashCode()
        {

            // Delegates to the key; changing AMOUNT or any other column leaves the record's hash
            // as it was.
            return this.ID.GetHashCode();

        }

        #endregion
        #region Inner Class : DomainObjectID

        /// <summary>
        /// Unique identifier for TBLLV_COMPARE.
        /// </summary>
        [Serializable]
        public class DomainObjectID
        {
            #region Private Fields
            /// <summary>
            /// O_CI_ID defaults to 0; SERIAL_NO and TRX_DATE default to null.
            /// </summary>
            private long _O_CI_ID;
            private string _SERIAL_NO;
            private string _TRX_DATE;
            #endregion

            #region Class Construction

            /// <summary>
            /// Produces a key of 0, null, null, which can still be compared with Equals but makes
            /// GetHashCode throw NullReferenceException.
            /// </summary>
            public DomainObjectID()
            {
            }

            /// <summary>
            /// Fixes all three parts at once; the values are stored as given, with no trimming or
            /// null check.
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

                // Protected: outside code cannot shift a part of a key once it is built, which
                // protects hash-based lookups that already hold the key.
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

                // Returns true at once for the same instance, without reading any part.
                if (obj == this) return true;

                if (obj == null) return false;

                // A TBLHHV_COMPARE key with identical values fails this cast, since it is a
                // separate nested type, and so is never equal to this one.
                DomainObjectID _TBLLV_COMPARE = obj as DomainObjectID;
                if (_TBLLV_COMPARE == null) return false;

                // Compare by O_CI_ID
                if (this.O_CI_ID != _TBLLV_COMPARE.O_CI_ID)
                    return false;

                // Compare by SERIAL_NO
                if (this.SERIAL_NO != _TBLLV_COMPARE.SERIAL_NO)
                    return false;

                // Compare by TRX_DATE
                if (this.TRX_DATE != _TBLLV_COMPARE.TRX_DATE)
                    return false;



                // All three parts matched: the long by value, and the strings with the string
                // operator, which is ordinal and case-sensitive and treats two nulls as equal, so
                // "S1" and "s1" differ.
                return true;

            }

            /// <summary>
            /// Returns a hash code for the current object.
            /// </summary>
            /// <returns>A hash code for the current DomainObjectID.</returns>
            public override int GetHashCode()
            {
                // Worked case: O_CI_ID 3 gives 3, and XOR with the two string hashes forms the
                // result. Because XOR is symmetric, swapping the SERIAL_NO and TRX_DATE values
                // gives the same hash while Equals still tells them apart.
                return O_CI_ID.GetHashCode() ^ SERIAL_NO.GetHashCode() ^ TRX_DATE.GetHashCode();
            }


            #endregion
        }
        #endregion

    }
}
