/*
 * Carries one string-keyed record of message and transaction data: type, status, serial and date
 * strings, E_SIGN and MAC text, approval and creation details, and a few nullable numeric fields.
 * Every property is a plain virtual accessor over its own field with no validation or conversion,
 * so the object holds exactly what was last assigned. Hashing uses ID alone.
 */
using System;

namespace CITAD.Core.Domain
{
	[Serializable]
	public class TBLFUND_RETURNX:DomainObject<string> 
	{
		/// <summary>
		/// All timestamp-like fields here, such as SD_TIME, TRX_DATE, CREATE_TIME, APPR_TIME and
		/// APPR_IN_TIME, are strings; nothing in this class parses them or checks their format.
		/// </summary>
		private string _MSG_TYPE;
		private string _TRX_TYPE;
		private string _ERR_STATUS;
		private string _SD_TIME;
		private string _RESPONSE_CODE;
		private string _SERIAL_NO;
		private string _TRX_DATE;
		private string _E_SIGN;
		private string _TRX_STATUS;
		private string _TRX_FILE_NAME;
		private string _MAC;
		private string _REJECT_REASON;
		/// <summary>
		/// Nullable, so an unset PROCESS is null and stays distinct from 0.
		/// </summary>
		private System.Nullable<short> _PROCESS;
		/// <summary>
		/// The four RET_ fields mirror TRX_TYPE, TRX_DATE, SERIAL_NO and O_CI_ID in name and type,
		/// but they are held as separate values that no code here keeps in step.
		/// </summary>
		private string _RET_TRX_TYPE;
		private string _RET_TRX_DATE;
		private string _RET_SERIAL_NO;
		/// <summary>
		/// RET_O_CI_ID, O_CI_ID and R_CI_ID are nullable longs, so a missing value reads as null
		/// rather than 0, and callers must check HasValue before reading Value.
		/// </summary>
		private System.Nullable<long> _RET_O_CI_ID;
		private string _ORIG_ID;
		private string _APPR_ID;
		private string _MSG_REASON;
		private string _CREATE_TIME;
		private string _APPR_TIME;
		private System.Nullable<long> _O_CI_ID;
		private System.Nullable<long> _R_CI_ID;
		private string _APPR_IN_TIME;
		private string _APPR_IN_ID;
		private string _INPUT_TYPE;
		private string _GTW_FLAG;
		

		/// <summary>
		/// Leaves every field declared here null until its property is assigned.
		/// </summary>
		public TBLFUND_RETURNX()
		{

		}
		/// <summary>
		/// Sets only the key; the other properties stay null until they are assigned.
		/// </summary>
		public TBLFUND_RETURNX(string id)
		{
			this.ID = id;
		}

		public virtual string MSG_TYPE 
		{
			get
			{
				return _MSG_TYPE;
			}
			set
			{
				
				_MSG_TYPE=value;
			}
		}

		public virtual string TRX_TYPE 
		{
			get
			{
				return _TRX_TYPE;
			}
			set
			{
				
				_TRX_TYPE=value;
			}
		}

		public virtual string ERR_STATUS 
		{
			get
			{
				return _ERR_STATUS;
			}
			set
			{
				
				_ERR_STATUS=value;
			}
		}

		public virtual string SD_TIME 
		{
			get
			{
				return _SD_TIME;
			}
			set
			{
				
				_SD_TIME=value;
			}
		}

		public virtual string RESPONSE_CODE 
		{
			get
			{
				return _RESPONSE_CODE;
			}
			set
			{
				
				_RESPONSE_CODE=value;
			}
		}

		public virtual string SERIAL_NO 
		{
			get
			{
				return _SERIAL_NO;
			}
			set
			{
				
				_SERIAL_NO=value;
			}
		}

		public virtual string TRX_DATE 
		{
			get
			{
				return _TRX_DATE;
			}
			set
			{
				
				_TRX_DATE=value;
			}
		}

		public virtual string E_SIGN 
		{
			get
			{
				return _E_SIGN;
			}
			set
			{
				
				_E_SIGN=value;
			}
		}

		public virtual string TRX_STATUS 
		{
			get
			{
				return _TRX_STATUS;
			}
			set
			{
				
				_TRX_STATUS=value;
			}
		}

		public virtual string TRX_FILE_NAME 
		{
			get
			{
				return _TRX_FILE_NAME;
			}
			set
			{
				
				_TRX_FILE_NAME=value;
			}
		}

		public virtual string MAC 
		{
			get
			{
				return _MAC;
			}
			set
			{
				
				_MAC=value;
			}
		}

		public virtual string REJECT_REASON 
		{
			get
			{
				return _REJECT_REASON;
			}
			set
			{
				
				_REJECT_REASON=value;
			}
		}

		/// <summary>
		/// Returns the stored nullable value as is; reading PROCESS.Value on an unset record throws
		/// InvalidOperationException.
		/// </summary>
		public virtual System.Nullable<short> PROCESS 
		{
			get
			{
				return _PROCESS;
			}
			set
			{
				
				_PROCESS=value;
			}
		}

		public virtual string RET_TRX_TYPE 
		{
			get
			{
				return _RET_TRX_TYPE;
			}
			set
			{
				
				_RET_TRX_TYPE=value;
			}
		}

		public virtual string RET_TRX_DATE 
		{
			get
			{
				return _RET_TRX_DATE;
			}
			set
			{
				
				_RET_TRX_DATE=value;
			}
		}

		public virtual string RET_SERIAL_NO 
		{
			get
			{
				return _RET_SERIAL_NO;
			}
			set
			{
				
				_RET_SERIAL_NO=value;
			}
		}

		public virtual System.Nullable<long> RET_O_CI_ID 
		{
			get
			{
				return _RET_O_CI_ID;
			}
			set
			{
				
				_RET_O_CI_ID=value;
			}
		}

		public virtual string ORIG_ID 
		{
			get
			{
				return _ORIG_ID;
			}
			set
			{
				
				_ORIG_ID=value;
			}
		}

		public virtual string APPR_ID 
		{
			get
			{
				return _APPR_ID;
			}
			set
			{
				
				_APPR_ID=value;
			}
		}

		public virtual string MSG_REASON 
		{
			get
			{
				return _MSG_REASON;
			}
			set
			{
				
				_MSG_REASON=value;
			}
		}

		public virtual string CREATE_TIME 
		{
			get
			{
				return _CREATE_TIME;
			}
			set
			{
				
				_CREATE_TIME=value;
			}
		}

		public virtual string APPR_TIME 
		{
			get
			{
				return _APPR_TIME;
			}
			set
			{
				
				_APPR_TIME=value;
			}
		}

		public virtual System.Nullable<long> O_CI_ID 
		{
			get
			{
				return _O_CI_ID;
			}
			set
			{
				
				_O_CI_ID=value;
			}
		}

		public virtual System.Nullable<long> R_CI_ID 
		{
			get
			{
				return _R_CI_ID;
			}
			set
			{
				
				_R_CI_ID=value;
			}
		}

		public virtual string APPR_IN_TIME 
		{
			get
			{
				return _APPR_IN_TIME;
			}
			set
			{
				
				_APPR_IN_TIME=value;
			}
		}

		public virtual string APPR_IN_ID 
		{
			get
			{
				return _APPR_IN_ID;
			}
			set
			{
				
				_APPR_IN_ID=value;
			}
		}

		public virtual string INPUT_TYPE 
		{
			get
			{
				return _INPUT_TYPE;
			}
			set
			{
				
				_INPUT_TYPE=value;
			}
		}

		public virtual string GTW_FLAG 
		{
			get
			{
				return _GTW_FLAG;
			}
			set
			{
				
				_GTW_FLAG=value;
			}
		}

		/// <summary>
		/// The hash derives from ID only, so two records with the same ID hash alike whatever their
		/// other fields hold.
		/// </summary>
		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
