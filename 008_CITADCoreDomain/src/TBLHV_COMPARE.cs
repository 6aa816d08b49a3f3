/*
 * A record keyed by a long, O_CI_ID, together with SERIAL_NO and TRX_DATE strings, all kept in the
 * nested DomainObjectID. It carries a broad set of transaction fields: file name, type, status and
 * response codes, paired SD_ and RV_ name, address, account, identify and code strings, currency
 * and amount, content, E_SIGN, fee and reference data. Every non-key field is a plain settable
 * property with no checks, and the hash is taken from the key alone.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLHV_COMPARE].
	/// </summary>
	[Serializable]
	public class TBLHV_COMPARE: DomainObject<TBLHV_COMPARE.DomainObjectID>
	{
		/// <summary>
		/// Holds the three key parts with protected setters, so outside code can only set them
		/// through the constructor. The parameterless constructor leaves them at their defaults.
		/// </summary>
		[Serializable]
		public class DomainObjectID
		{
			public DomainObjectID() {}
			public DomainObjectID( long oCIID, string sERIALNO, string tRXDATE )
			{
				_O_CI_ID = oCIID;
				_SERIAL_NO = sERIALNO;
				_TRX_DATE = tRXDATE;
			}

			private long _O_CI_ID;
			public long O_CI_ID
			{
				get { return _O_CI_ID; }
				protected set { _O_CI_ID = value; }
			}
			private string _SERIAL_NO;
			public string SERIAL_NO
			{
				get { return _SERIAL_NO; }
				protected set { _SERIAL_NO = value; }
			}
			private string _TRX_DATE;
			public string TRX_DATE
			{
				get { return _TRX_DATE; }
				protected set { _TRX_DATE = value; }
			}
			/// <summary>
			/// Compares by value, the long first and then both strings with the string equality
			/// operator, where two nulls count as equal. A null argument, or an object that is not
			/// a DomainObjectID, gives false, and the same reference returns true early.
			/// </summary>
			public override bool Equals(object obj)
			{
				if (obj == null)
					return false;

				if (obj == this)
					return true;
				
				DomainObjectID theOther = obj as DomainObjectID;
    
				if (theOther == null)
				{
					return false;
				}
				if (this.O_CI_ID != theOther.O_CI_ID) return false;
				if (this.SERIAL_NO != theOther.SERIAL_NO) return false;
				if (this.TRX_DATE != theOther.TRX_DATE) return false;
				return true;
			}
			/// <summary>
			/// XORs all three part hashes, so SERIAL_NO and TRX_DATE must be set before hashing.
			/// Keys whose parts match in value hash alike, as Equals requires.
			/// </summary>
			public override int GetHashCode()
			{
				return this.O_CI_ID.GetHashCode() 
					^ this.SERIAL_NO.GetHashCode() 
					^ this.TRX_DATE.GetHashCode();
			}
		}

		public TBLHV_COMPARE() {}

		public TBLHV_COMPARE( DomainObjectID id )
		{
			this.ID = id;
		}

		/// <summary>
		/// These are read-only views of the key parts through the inherited id; to change one,
		/// replace the whole key object.
		/// </summary>
		public virtual long O_CI_ID
		{
			get { return id.O_CI_ID; }
		}
		public virtual string SERIAL_NO
		{
			get { return id.SERIAL_NO; }
		}
		public virtual string TRX_DATE
		{
			get { return id.TRX_DATE; }
		}

		/// <summary>
		/// TRX_FILE_NAME and the other string fields accept null or any length, since no limit is
		/// enforced here.
		/// </summary>
		private string _TRX_FILE_NAME;
		public virtual string TRX_FILE_NAME
		{
			get { return _TRX_FILE_NAME; }
			set { _TRX_FILE_NAME = value; }
		}
		private string _TRX_TYPE;
		public virtual string TRX_TYPE
		{
			get { return _TRX_TYPE; }
			set { _TRX_TYPE = value; }
		}
		private string _ERR_STATUS;
		public virtual string ERR_STATUS
		{
			get { return _ERR_STATUS; }
			set { _ERR_STATUS = value; }
		}
		private string _RESPONSE_CODE;
		public virtual string RESPONSE_CODE
		{
			get { return _RESPONSE_CODE; }
			set { _RESPONSE_CODE = value; }
		}
		private string _TAD_ID;
		public virtual string TAD_ID
		{
			get { return _TAD_ID; }
			set { _TAD_ID = value; }
		}
		private string _APPR_ID;
		public virtual string APPR_ID
		{
			get { return _APPR_ID; }
			set { _APPR_ID = value; }
		}
		private string _E_SIGN;
		public virtual string E_SIGN
		{
			get { return _E_SIGN; }
			set { _E_SIGN = value; }
		}
		/// <summary>
		/// Unlike the long key part, these ids are nullable longs, so a record can leave them
		/// empty.
		/// </summary>
		private Nullable<long> _R_CI_ID;
		public virtual Nullable<long> R_CI_ID
		{
			get { return _R_CI_ID; }
			set { _R_CI_ID = value; }
		}
		private Nullable<long> _O_INDIRECT_ID;
		public virtual Nullable<long> O_INDIRECT_ID
		{
			get { return _O_INDIRECT_ID; }
			set { _O_INDIRECT_ID = value; }
		}
		private Nullable<long> _R_INDIRECT_ID;
		public virtual Nullable<long> R_INDIRECT_ID
		{
			get { return _R_INDIRECT_ID; }
			set { _R_INDIRECT_ID = value; }
		}
		private string _CURRENCY;
		public virtual string CURRENCY
		{
			get { return _CURRENCY; }
			set { _CURRENCY = value; }
		}
		/// <summary>
		/// AMOUNT is stored as text. Nothing here parses it into a number, so its format is
		/// whatever the caller puts in.
		/// </summary>
		private string _AMOUNT;
		public virtual string AMOUNT
		{
			get { return _AMOUNT; }
			set { _AMOUNT = value; }
		}
		private string _SD_NAME;
		public virtual string SD_NAME
		{
			get { return _SD_NAME; }
			set { _SD_NAME = value; }
		}
		private string _SD_ADDR;
		public virtual string SD_ADDR
		{
			get { return _SD_ADDR; }
			set { _SD_ADDR = value; }
		}
		private string _SD_ACCNT;
		public virtual string SD_ACCNT
		{
			get { return _SD_ACCNT; }
			set { _SD_ACCNT = value; }
		}
		private string _RV_NAME;
		public virtual string RV_NAME
		{
			get { return _RV_NAME; }
			set { _RV_NAME = value; }
		}
		private string _RV_ADDR;
		public virtual string RV_ADDR
		{
			get { return _RV_ADDR; }
			set { _RV_ADDR = value; }
		}
		private string _RV_ACCNT;
		public virtual string RV_ACCNT
		{
			get { return _RV_ACCNT; }
			set { _RV_ACCNT = value; }
		}
		private string _CONTENT;
		public virtual string CONTENT
		{
			get { return _CONTENT; }
			set { _CONTENT = value; }
		}
		private string _OPERT1;
		public virtual string OPERT1
		{
			get { return _OPERT1; }
			set { _OPERT1 = value; }
		}
		private string _OPERT2;
		public virtual string OPERT2
		{
			get { return _OPERT2; }
			set { _OPERT2 = value; }
		}
		private string _SD_IDENTIFY;
		public virtual string SD_IDENTIFY
		{
			get { return _SD_IDENTIFY; }
			set { _SD_IDENTIFY = value; }
		}
		private string _RV_IDENTIFY;
		public virtual string RV_IDENTIFY
		{
			get { return _RV_IDENTIFY; }
			set { _RV_IDENTIFY = value; }
		}
		private string _AUTHORIZED;
		public virtual string AUTHORIZED
		{
			get { return _AUTHORIZED; }
			set { _AUTHORIZED = value; }
		}
		private Nullable<long> _FEE_CI_ID;
		public virtual Nullable<long> FEE_CI_ID
		{
			get { return _FEE_CI_ID; }
			set { _FEE_CI_ID = value; }
		}
		private string _FEE_FLAG;
		public virtual string FEE_FLAG
		{
			get { return _FEE_FLAG; }
			set { _FEE_FLAG = value; }
		}
		private string _REFERENCE;
		public virtual string REFERENCE
		{
			get { return _REFERENCE; }
			set { _REFERENCE = value; }
		}
		private string _TAX_CODE;
		public virtual string TAX_CODE
		{
			get { return _TAX_CODE; }
			set { _TAX_CODE = value; }
		}
		private string _SD_CODE;
		public virtual string SD_CODE
		{
			get { return _SD_CODE; }
			set { _SD_CODE = value; }
		}
		private string _RV_CODE;
		public virtual string RV_CODE
		{
			get { return _RV_CODE; }
			set { _RV_CODE = value; }
		}
		private string _RELATION_NO;
		public virtual string RELATION_NO
		{
			get { return _RELATION_NO; }
			set { _RELATION_NO = value; }
		}

		/// <summary>
		/// The entity hash delegates to the key hash above, so it is fixed once the key is set and
		/// ignores every non-key field.
		/// </summary>
		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
