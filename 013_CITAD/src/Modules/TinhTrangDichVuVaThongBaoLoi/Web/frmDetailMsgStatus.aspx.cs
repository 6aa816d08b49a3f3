/*
 * Edits the English and Vietnamese names of one TBLSTATUS_LIST record whose id the session holds
 * under frmMsgStatus_id. On first load the record is read through TBLSTATUS_LISTModule and shown
 * with its id box locked. OK reads it again inside a transaction, stores the two text boxes,
 * commits and goes back to the list page. Cancel removes the session id before leaving, and
 * InitializeCulture applies the session language first.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Threading;
using System.Globalization;

using CITAD.Core.Domain;
using CITAD.Data;

namespace CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web
{
	public partial class frmDetailMsgStatus : System.Web.UI.Page
	{
		#region Variations
		/// <summary>
		/// This key must hold a boxed long, because both reads unbox it with a (long) cast, which
		/// throws if an int or any other type was stored.
		/// </summary>
		private const string c_strMsgStatus_id = "frmMsgStatus_id";				// Ma Trang Thai
		#endregion

		#region Methods
		private void subLoadMsgStatus(long i_strStatusID)
		{
			TBLSTATUS_LIST l_objTBLSTATUS_LIST = new TBLSTATUS_LIST();
			TBLSTATUS_LISTModule l_objTBLSTATUS_LISTModule = new TBLSTATUS_LISTModule();
			l_objTBLSTATUS_LIST = l_objTBLSTATUS_LISTModule.GetById(i_strStatusID);
			txtMaTT.Text = Convert.ToString(l_objTBLSTATUS_LIST.ID);
			txtEnglish.Text = l_objTBLSTATUS_LIST.NAME_E;
			txtVietNam.Text = l_objTBLSTATUS_LIST.NAME_V;
			txtMaTT.Enabled = false;
		}
		#endregion
		#region Events
		protected void Page_Load(object sender, EventArgs e)
		{
			if (!Page.IsPostBack)
			{
				if (Session[c_strMsgStatus_id] != null)
				{
					// Filling the boxes only on the first load keeps a postback from overwriting
					// the user's edits before btnOK_Click reads them.
					subLoadMsgStatus((long)Session[c_strMsgStatus_id]);
					txtEnglish.Focus();
				}
			}

		}
		protected void btnOK_Click(object sender, EventArgs e)
		{
			if (Session[c_strMsgStatus_id] != null)
			{
				TBLSTATUS_LIST l_objTBLSTATUS_LIST = new TBLSTATUS_LIST();
				TBLSTATUS_LISTModule l_objTBLSTATUS_LISTModule = new TBLSTATUS_LISTModule();
				l_objTBLSTATUS_LISTModule.BeginTransaction();
				try
				{
					// The record is read again in this request, inside the transaction, because
					// the page keeps no field from the earlier load.
					l_objTBLSTATUS_LIST = l_objTBLSTATUS_LISTModule.GetById((long)Session[c_strMsgStatus_id], true);
					if (l_objTBLSTATUS_LIST == null) { return; }
					l_objTBLSTATUS_LIST.NAME_E = txtEnglish.Text;
					l_objTBLSTATUS_LIST.NAME_V = txtVietNam.Text;
					l_objTBLSTATUS_LISTModule.SaveOrUpdate(l_objTBLSTATUS_LIST);
					l_objTBLSTATUS_LISTModule.Commit();
				}
				catch (Exception)
				{
					// On failure the changes are rolled back and the exception is passed on, so
					// the user is not redirected to the list.
					l_objTBLSTATUS_LISTModule.Rollback();
					throw;
				}
			}
			// This line is also reached when the session id is missing. So the user lands on the
			// list unless the record is not found or saving throws.
			Response.Redirect("frmMsgStatus.aspx");
		}
		protected void btnBoQua_Click(object sender, EventArgs e)
		{
			Session.Remove(c_strMsgStatus_id);
			Response.Redirect("~/Modules/TinhTrangDichVuVaThongBaoLoi/frmMsgStatus.aspx");
		}
		#endregion
		protected override void InitializeCulture()
		{
			try
			{
				if (Session["gstrLanguage"] != null)
				{
					string language = (string)Session["gstrLanguage"];
					CultureInfo ci = new CultureInfo(language);
					Thread.CurrentThread.CurrentCulture = ci;
					Thread.CurrentThread.CurrentUICulture = ci;
				}
				// A language string that CultureInfo does not recognise throws, and the catch
				// rethrows a plain Exception that carries only the message.
				base.InitializeCulture();
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message);
			}
		}
	}
}
