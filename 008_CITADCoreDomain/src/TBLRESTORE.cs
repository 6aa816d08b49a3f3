/*
 * A long-keyed record with USER_ID, RST_TIME, FILE_NAME, PATH, STATUS and ERROR_DES strings, each
 * set and read as is. The hash comes from the ID alone.
 */
using System;
namespace CITAD.Core.Domain
{
	/// <summary>
	/// BO cho table [TBLRESTORE].
	/// </summary>
	[Serializable]
	public class TBLRESTORE: DomainObject<long>
	{		public TBLRESTORE() {}

		public TBLRESTORE( long id )
		{
			this.ID = id;
		}


		private string _USER_ID;
		public virtual string USER_ID
		{
			get { return _USER_ID; }
			set { _USER_ID = value; }
		}
		/// <summary>
		/// RST_TIME is text, so nothing here parses it or orders records by it as a time.
		/// </summary>
		private string _RST_TIME;
		public virtual string RST_TIME
		{
			get { return _RST_TIME; }
			set { _RST_TIME = value; }
		}
		private string _FILE_NAME;
		public virtual string FILE_NAME
		{
			get { return _FILE_NAME; }
			set { _FILE_NAME = value; }
		}
		/// <summary>
		/// PATH and FILE_NAME are kept separately, and nothing here joins them or checks that
		/// either exists.
		/// </summary>
		private string _PATH;
		public virtual string PATH
		{
			get { return _PATH; }
			set { _PATH = value; }
		}
		private string _STATUS;
		public virtual string STATUS
		{
			get { return _STATUS; }
			set { _STATUS = value; }
		}
		private string _ERROR_DES;
		public virtual string ERROR_DES
		{
			get { return _ERROR_DES; }
			set { _ERROR_DES = value; }
		}

		public override int GetHashCode()
		{
			return this.ID.GetHashCode();
		}
	}
}
