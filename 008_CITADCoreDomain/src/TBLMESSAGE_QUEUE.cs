/*
 * A record keyed by MSG_KEY and TRX_TYPE strings held in the nested DomainObjectID. It carries
 * SERIAL_NO, TRX_DATE, MSG_CONTENT, CREATE_BLOCK, PROCESS and SQ strings, a nullable byte
 * PRIORITY, SD_TIME and RESPONSE_CODE strings and a nullable long R_CI_ID. The hash comes from the
 * key only.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLMESSAGE_QUEUE].
	/// </summary>
	[Serializable]
	public class TBLMESSAGE_QUEUE: DomainObject<TBLMESSAGE_QUEUE.DomainObjectID>
	{
		[Serializable]
		public class DomainObjectID
		{
			public DomainObjectID() {}
			public DomainObjectID( string mSG_KEY, string tRX_TYPE )
			{
				_MSG_KEY = mSG_KEY;
				_TRX_TYPE = tRX_TYPE;
			}

			private string _MSG_KEY;
			public string MSG_KEY
			{
				get { return _MSG_KEY; }
				protected set { _MSG_KEY = value; }
			}
			private string _TRX_TYPE;
			public string TRX_TYPE
			{
				get { return _TRX_TYPE; }
				protected set { _TRX_TYPE = value; }
			}
			/// <summary>
			/// Both strings are compared by value, with nulls equal only to nulls, and an identical
			/// reference short-circuits to true.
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
				if (this.MSG_KEY != theOther.MSG_KEY) return false;
				if (this.TRX_TYPE != theOther.TRX_TYPE) return false;
				return true;
			}
			/// <summary>
			/// XOR of the two string hashes, so MSG_KEY and TRX_TYPE must be non-null. A key whose
			/// two strings are identical hashes to 0, since x ^ x is 0.
			/// </summary>
			public override int GetHashCode()
			{
				return this.MSG_KEY.GetHashCode() 
					^ this.TRX_TYPE.GetHashCode();
			}
		}

		public TBLMESSAGE_QUEUE() {}

		public TBLMESSAGE_QUEUE( DomainObjectID id )
		{
			this.ID = id;
		}

		public virtual string MSG_KEY
		{
			get { return id.MSG_KEY; }
		}
		public virtual string TRX_TYPE
		{
			get { return id.TRX_TYPE; }
		}

		private string _SERIAL_NO;
		public virtual string SERIAL_NO
		{
			get { return _SERIAL_NO; }
			set { _SERIAL_NO = value; }
		}
		private string _TRX_DATE;
		public virtual string TRX_DATE
		{
			get { return _TRX_DATE; }
			set { _TRX_DATE = value; }
		}
		private string _MSG_CONTENT;
		public virtual string MSG_CONTENT
		{
			get { return _MSG_CONTENT; }
			set { _MSG_CONTENT = value; }
		}
		private string _CREATE_BLOCK;
		public virtual string CREATE_BLOCK
		{
			get { return _CREATE_BLOCK; }
			set { _CREATE_BLOCK = value; }
		}
		private string _PROCESS;
		public virtual string PROCESS
		{
			get { return _PROCESS; }
			set { _PROCESS = value; }
		}
		/// <summary>
		/// PRIORITY is a nullable byte, so it holds 0 to 255 or null. Assigning a larger int needs
		/// an explicit cast, which the caller must make.
		/// </summary>
		private Nullable<byte> _PRIORITY;
		public virtual Nullable<byte> PRIORITY
		{
			get { return _PRIORITY; }
			set { _PRIORITY = value; }
		}
		private string _SQ;
		public virtual string SQ
		{
			get { return _SQ; }
			set { _SQ = value; }
		}
		private string _SD_TIME;
		public virtual string SD_TIME
		{
			get { return _SD_TIME; }
			set { _SD_TIME = value; }
		}
		private string _RESPONSE_CODE;
		public virtual string RESPONSE_CODE
		{
			get { return _RESPONSE_CODE; }
			set { _RESPONSE_CODE = value; }
		}
		private Nullable<long> _R_CI_ID;
		public virtual Nullable<long> R_CI_ID
		{
			get { return _R_CI_ID; }
			set { _R_CI_ID = value; }
		}

		/// <summary>
		/// The entity hash is the key hash, so it ignores MSG_CONTENT, PRIORITY and every other
		/// non-key field.
		/// </summary>
		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
