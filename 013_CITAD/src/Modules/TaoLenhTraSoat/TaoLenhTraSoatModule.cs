/*
 * Holds a static accessor that asks the NHibernate session manager singleton for a session on
 * every read, a method that reads the database type of a new clsDAL, and a read-only pair of
 * message id and message content.
 */
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using NHibernate;

namespace CITAD.Modules.TaoLenhTraSoat
{
	public class TaoLenhTraSoatModule
	{
		/// <summary>
		/// Nothing is cached here, so each read returns whatever session the manager's GetSession
		/// call currently hands out.
		/// </summary>
		private static ISession NHibernateSession
		{
			get { return CITAD.Data.NHibernateSessionManager.Instance.GetSession(); }
		}
		#region Methods

		public static void fcnTestDAL()
		{
			CITAD.Data.clsDAL l_Dal = new CITAD.Data.clsDAL();
			CITAD.Data.eDataBaseType l_DataType = l_Dal.DataBaseType;
			switch (l_DataType)
			{
				case CITAD.Data.eDataBaseType.ORACLE:
					{
						break;
					}
				case CITAD.Data.eDataBaseType.MSSQL:
					{
						break;
					}
				default:
					break;
			}
		}
		#endregion
	}

	/// <summary>
	/// Both values are set only through the constructor and are exposed only through getters. A
	/// default instance holds null in both.
	/// </summary>
	public struct cboTrangThai
	{
		private string _strMsgID;
		private string _strMsgContent;
		public cboTrangThai(string i_strMsgID, string i_strMsgContent)
		{
			_strMsgID = i_strMsgID;
			_strMsgContent = i_strMsgContent;
		}
		public string strMsgID { get { return _strMsgID; } }
		public string strMsgContent { get { return _strMsgContent; } }

	}

}
