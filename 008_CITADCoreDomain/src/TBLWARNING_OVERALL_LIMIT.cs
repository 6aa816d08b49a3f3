/*
 * Carries a string-keyed record of a message, its transaction details and warning figures such as
 * OVERALL_LIMIT, CURRENT_LIMIT, CURRENT_WARN_LEVEL and WARNING_COUNT. Each property stores and
 * returns its value with no validation, and hashing uses ID alone.
 */
using System;

namespace CITAD.Core.Domain
{
	[Serializable]
	public class TBLWARNING_OVERALL_LIMIT:DomainObject<string> 
	{
		private string _MSG_TYPE;
		private string _TRX_TYPE;
		private string _ERR_STATUS;
		/// <summary>
		/// R_CI_ID is the only numeric field and is nullable, so an absent value reads as null, not
		/// 0.
		/// </summary>
		private System.Nullable<long> _R_CI_ID;
		private string _RESPONSE_CODE;
		private string _SERIAL_NO;
		private string _TRX_DATE;
		/// <summary>
		/// WARNING_TIME and TRX_DATE are strings, and this class enforces no format on them.
		/// </summary>
		private string _WARNING_TIME;
		/// <summary>
		/// The limit, level and count fields are strings, not numbers. Nothing here parses them,
		/// and comparing them as text orders "9" after "10", so any numeric use needs parsing
		/// first.
		/// </summary>
		private string _OVERALL_LIMIT;
		private string _CURRENT_LIMIT;
		private string _CURRENT_WARN_LEVEL;
		private string _WARNING_COUNT;
		private string _TRX_FILE_NAME;
		

		public TBLWARNING_OVERALL_LIMIT()
		{

		}
		public TBLWARNING_OVERALL_LIMIT(string id)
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

		public virtual string WARNING_TIME 
		{
			get
			{
				return _WARNING_TIME;
			}
			set
			{
				
				_WARNING_TIME=value;
			}
		}

		public virtual string OVERALL_LIMIT 
		{
			get
			{
				return _OVERALL_LIMIT;
			}
			set
			{
				
				_OVERALL_LIMIT=value;
			}
		}

		public virtual string CURRENT_LIMIT 
		{
			get
			{
				return _CURRENT_LIMIT;
			}
			set
			{
				
				_CURRENT_LIMIT=value;
			}
		}

		public virtual string CURRENT_WARN_LEVEL 
		{
			get
			{
				return _CURRENT_WARN_LEVEL;
			}
			set
			{
				
				_CURRENT_WARN_LEVEL=value;
			}
		}

		public virtual string WARNING_COUNT 
		{
			get
			{
				return _WARNING_COUNT;
			}
			set
			{
				
				_WARNING_COUNT=value;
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

		/// <summary>
		/// The hash comes from ID only, so records sharing an ID hash alike regardless of their
		/// warning figures.
		/// </summary>
		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
