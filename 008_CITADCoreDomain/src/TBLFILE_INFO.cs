/*
 * Describes a record identified by a composite key of FILE_NAME and TRX_TYPE, held in the nested
 * DomainObjectID, plus six string properties that are stored and returned without checks. The
 * outer FILE_NAME and TRX_TYPE properties are read-only and read the parts from the inherited id,
 * while DomainObjectID defines equality and hashing over both parts.
 */
using System;

namespace CITAD.Core.Domain
{
	[Serializable]
	public class TBLFILE_INFO:DomainObject<TBLFILE_INFO.DomainObjectID> 
	{
		private string _FILE_TYPE;
		private string _TABLE_NAME;
		private string _SR;
		private string _DESCRIPTION_V;
		private string _DESCRIPTION_E;
		private string _COMMENTS;
		

		public TBLFILE_INFO()
		{

		}
		public TBLFILE_INFO(DomainObjectID id)
		{
			this.ID = id;
		}
		#region Identifier properties
		
		public virtual string FILE_NAME
		{
			get { return id.FILE_NAME; }
		}


		public virtual string TRX_TYPE
		{
			get { return id.TRX_TYPE; }
		}


		#endregion

		public virtual string FILE_TYPE 
		{
			get
			{
				return _FILE_TYPE;
			}
			set
			{
				
				_FILE_TYPE=value;
			}
		}

		public virtual string TABLE_NAME 
		{
			get
			{
				return _TABLE_NAME;
			}
			set
			{
				
				_TABLE_NAME=value;
			}
		}

		public virtual string SR 
		{
			get
			{
				return _SR;
			}
			set
			{
				
				_SR=value;
			}
		}

		public virtual string DESCRIPTION_V 
		{
			get
			{
				return _DESCRIPTION_V;
			}
			set
			{
				
				_DESCRIPTION_V=value;
			}
		}

		public virtual string DESCRIPTION_E 
		{
			get
			{
				return _DESCRIPTION_E;
			}
			set
			{
				
				_DESCRIPTION_E=value;
			}
		}

		public virtual string COMMENTS 
		{
			get
			{
				return _COMMENTS;
			}
			set
			{
				
				_COMMENTS=value;
			}
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
		#region ObjectID Class
		[Serializable]
		public class DomainObjectID
		{
			private string _FILE_NAME;
			
			private string _TRX_TYPE;
			

			public DomainObjectID()
			{}
			
			/// <summary>
			/// Outside code can set the key parts only here, since their setters are protected.
			/// </summary>
			public DomainObjectID(string fILENAME,
			string tRXTYPE
			)
			{
				this._FILE_NAME=fILENAME;
				this._TRX_TYPE=tRXTYPE;
			}

			public string FILE_NAME
			{
				get{ return _FILE_NAME;}
				protected set{_FILE_NAME = value;}
			}
			
			public string TRX_TYPE
			{
				get{ return _TRX_TYPE;}
				protected set{_TRX_TYPE = value;}
			}
			
			/// <summary>
			/// Two keys are equal when both parts match by string value; a null on both sides
			/// counts as a match, and any object that is not a DomainObjectID, or derived from it,
			/// is unequal.
			/// </summary>
			public override bool Equals(object obj)
			{
				if(obj==this) return true;
				if(obj ==null) return false;
				
				DomainObjectID other = obj as DomainObjectID; 
				if (other == null)
				{
					return false;
				}
				else
				{
					if(this.FILE_NAME!=other.FILE_NAME) return false;
					if(this.TRX_TYPE!=other.TRX_TYPE) return false;
					return true;
				}
			}

			/// <summary>
			/// XOR of both part hashes; a null part throws here, as it does for a key built with
			/// the parameterless constructor.
			/// </summary>
			public override int GetHashCode()
			{
				return
					FILE_NAME.GetHashCode()^
					TRX_TYPE.GetHashCode();
			}
		}

		#endregion
	}
}
