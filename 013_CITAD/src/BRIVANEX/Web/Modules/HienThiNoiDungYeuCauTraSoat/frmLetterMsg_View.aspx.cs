/*
 * Shows letter messages read-only, one at a time, from a list of message IDs kept in a
 * CITADSession under "pstrTrxList"; Next and Previous step through that list. On first load it
 * takes the list's first ID and loads that TBLLETTER_MSG. subObjectToForm then fills the controls
 * from that message, its original TBLTRANSACTIONMSG_ORG transaction and a joined TBLLETTER_MSGX
 * row. The hidden field hidMsg_Key carries the shown message's ID across postbacks, so navigation
 * starts from it. Close disposes the list session and redirects to the master form saved on first
 * load, or to the site root.
 */
#region "Specific using"

using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Globalization;
using CITAD.Core.Domain;
using CITAD.Common;
using CITAD.Data;
using CITAD.MaHoa;
using System.Data;

#endregion

namespace BRIVANEX.Web.Modules.HienThiNoiDungYeuCauTraSoat
{
	public partial class frmLetterMsg_View : System.Web.UI.Page
	{
		#region "Member Variables"
		#region "Define Module"
		/// <summary>
		/// Loads letter messages by ID on first display and on each Next/Previous step.
		/// </summary>
		private TBLLETTER_MSGModule m_mdlTBLLETTER_MSG = new TBLLETTER_MSGModule();
		private TBLLETTER_MSGXModule m_mdlTBLLETTER_MSGX = new TBLLETTER_MSGXModule();
		private TBLTRANSACTIONMSG_AUDITModule m_mdlTBLTRANSACTIONMSG_AUDIT = new TBLTRANSACTIONMSG_AUDITModule();
		/// <summary>
		/// Used by subObjectToForm to find the original transaction that a letter message refers
		/// to.
		/// </summary>
		private TBLTRANSACTIONMSG_ORGModule m_mdlTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORGModule();
		private TBLSERVICE_LISTModule m_mdlTBLSERVICE_LIST = new TBLSERVICE_LISTModule();

		#endregion

		#region "Define Object"
		/// <summary>
		/// Rebuilt from the "pstrTrxList" session key on every request in subLoadForm. The button
		/// handlers run after Page_Load, so they always see it populated.
		/// </summary>
		private CITAD.Common.CITADSession objBRIVANEXSession;
		/// <summary>
		/// Set only on first display; the navigation methods use local variables instead.
		/// </summary>
		private TBLLETTER_MSG m_objLetterMsg = null;
		NHibernate.ITransaction stran;
		#endregion
		#endregion

		#region "enum"

		private enum eFormStatus
		{
			Insert = 0,
			Update = 1,
			Delete = 2
		}
		#endregion

		#region "Private Properties"
		/// <summary>
		/// Asks the session manager singleton for the session on every access rather than caching
		/// it in the page.
		/// </summary>
		private NHibernate.ISession NHibernateSession
		{
			get { return CITAD.Data.NHibernateSessionManager.Instance.GetSession(); }
		}
		#endregion

		#region "Event Handle"

		/// <summary>
		/// The MessageBox gets the script manager before subLoadForm, because subLoadForm may need
		/// to show an error.
		/// </summary>
		protected void Page_Load(object sender, EventArgs e)
		{
			// set for MessageBox
			MessageBox1.ScriptManager1 = ScriptManager1;

			subLoadForm();
		}
		protected void btnNext_Click(object sender, EventArgs e)
		{
			subNextClick();
		}
		protected void btnPrevious_Click(object sender, EventArgs e)
		{
			subPreviousClick();
		}
		/// <summary>
		/// Passing false to Redirect lets the request finish normally instead of ending it with a
		/// thread abort.
		/// </summary>
		protected void btnClose_Click(object sender, EventArgs e)
		{
			objBRIVANEXSession.Dispose();

			// The hidden field holds a path relative to the Modules folder. It was copied from
			// session on first load.
			if (hidMasterForm.Value.Trim().Length > 0)
			{
				Response.Redirect("../../Modules/" + hidMasterForm.Value.Trim(), false);
			}
			else
			{
				Response.Redirect("../../", false);
			}
		}
		#endregion

		#region "Private Methods"
		/// <summary>
		/// Runs on every request. The first-load block runs only when the page is not a postback.
		/// </summary>
		private void subLoadForm()
		{
			try
			{
				objBRIVANEXSession = new CITAD.Common.CITADSession("pstrTrxList");

				// With zero or one ID in the list there is nothing to step to, so both navigation
				// buttons are disabled.
				if (objBRIVANEXSession.Count > 1)
				{
					btnNext.Enabled = true;
					btnPrevious.Enabled = true;
				}
				else
				{
					btnNext.Enabled = false;
					btnPrevious.Enabled = false;
				}

				// An empty key means no message is shown yet. The editable fields are unlocked and
				// the key and MAC cleared; on first load the block below locks them again.
				if (hidMsg_Key.Value.ToString().Length == 0)
				{
					subSetReadOnlyTextBox(false);
					hidMsg_Key.Value = "";
					hidMAC.Value = "";
				}

				if (!IsPostBack)
				{
					ScriptManager1.SetFocus(txtRelation_No_Org.ClientID);
					// Default for the original date, taken from the application's CI date. It is
					// overwritten when a message loads.
					txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(Application["gstrCI_Date"].ToString()).ToString("dd/MM/yyyy");

					if (objBRIVANEXSession.Count > 0)
					{
						// The first ID in the list is the message shown on entry.
						string strID = objBRIVANEXSession.Item(0);
						m_objLetterMsg = m_mdlTBLLETTER_MSG.GetById(strID);
						subObjectToForm(m_objLetterMsg);
						hidMsg_Key.Value = m_objLetterMsg.ID;
					}

					// Read once and then removed from session, so afterwards the value lives only
					// in the hidden field across postbacks.
					if (Session["gstrMasterForm"] != null)
					{
						hidMasterForm.Value = (String)Session["gstrMasterForm"];
						Session.Remove("gstrMasterForm");
					}

					rdbHV.Enabled = false;
					rdbLV.Enabled = false;
					rdbReceive.Enabled = true;
					rdbSend.Enabled = true;
					subSetReadOnlyTextBox(true);
				}
			}
			catch (Exception ex)
			{
				clsCommon.fcnWriteLogFile("HienThiNoiDungYeuCauTraSoat.Load", ex.Message);
				MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
			}
		}

		/// <summary>
		/// The flag only sets the read-only state of the letter content, the original relation
		/// number and the original date. Every other field is always read-only, and the radio
		/// buttons always get the same states. Passing true locks all of them.
		/// </summary>
		private void subSetReadOnlyTextBox(bool i_bl_enable)
		{
			txtAmount.ReadOnly = true;
			txtLetter_Content.ReadOnly = i_bl_enable;
			txtLetter_ContentX.ReadOnly = true;
			txtO_CI_CODE.ReadOnly = true;
			txtO_InDirect_CODE_Org.ReadOnly = true;
			txtR_CI_CODE.ReadOnly = true;
			txtR_InDirect_CODE_Org.ReadOnly = true;
			txtRelation_No_Org.ReadOnly = i_bl_enable;
			txtSD_Time.ReadOnly = true;
			txtSerial_No.ReadOnly = true;
			txtSerial_No_Org.ReadOnly = true;
			txtTrx_Date.ReadOnly = true;
			txtTrx_Date_Org.ReadOnly = i_bl_enable;
			txtTrx_DateX.ReadOnly = true;
			txtTrx_Status.ReadOnly = true;
			txtUser_ID.ReadOnly = true;

			rdbHV.Enabled = false;
			rdbLV.Enabled = false;
			rdbReceive.Enabled = true;
			rdbSend.Enabled = true;

			dtpTRX_Date.ReadOnly = true;
			txtTrxType.ReadOnly = true;
			txtLaiSuat.ReadOnly = true;
			txtKyHan.ReadOnly = true;
			txtCurrency2.ReadOnly = true;
			txtValuablePapers.ReadOnly = true;
		}

		/// <summary>
		/// Doubles single quotes so the value can sit inside a quoted string literal, e.g. a'b
		/// becomes a''b. Null becomes an empty string.
		/// </summary>
		private static string fcnSqlEscape(string i_strValue)
		{
			return i_strValue == null ? "" : i_strValue.Replace("'", "''");
		}

		private void subObjectToForm(TBLLETTER_MSG i_objLetterMsg)
		{
			try
			{
				clsDAL objDAL = new clsDAL();
				string strSQL;
				DataSet objDataSet = new DataSet();

				// Access is checked by substring: if the message's TRX_TYPE does not appear in the
				// user's service string, SRVACC1 is shown and no field is filled.
				string strFmtStatements = clsCommon.fcnGetServiceAccess(Session["gstrLoginID"].ToString());
				if (!strFmtStatements.Contains(i_objLetterMsg.TRX_TYPE))
				{
					MessageBox1.Show("SRVACC1: " + clsCommon.fcnGetMessage("SRVACC1"), MessageBoxType.Error);
					return;
				}

				// Search TBLTRANSACTION
				TBLTRANSACTIONMSG_ORG objTran = null;

				// Finds the original transaction by its type, date, sending CI and serial number,
				// all copied from the letter message.
				string strQuery = "FROM TBLTRANSACTIONMSG_ORG WHERE ";
				strQuery += " TRX_TYPE = '" + fcnSqlEscape(i_objLetterMsg.TRX_TYPE_ORG) + "'";
				strQuery += " AND TRX_DATE = '" + fcnSqlEscape(i_objLetterMsg.TRX_DATE_ORG) + "'";
				strQuery += " AND O_CI_ID = '" + i_objLetterMsg.O_CI_ID_ORG + "'";
				strQuery += " AND SERIAL_NO = '" + fcnSqlEscape(i_objLetterMsg.SERIAL_NO_ORG) + "'";
				List<TBLTRANSACTIONMSG_ORG> objTRX = m_mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strQuery);
				// Without an original transaction the form is left unfilled and only the serial
				// number is reported.
				if (objTRX.Count == 0)
				{
					MessageBox1.Show("Không tồn tại lệnh chuyển tiền gốc serial_no: " + i_objLetterMsg.SERIAL_NO_ORG);
					return;
				}
				// If several rows match, only the first is used.
				objTran = objTRX[0];

				string strCI_Bank = Application["gstrCI_ID"].ToString().Trim();

				txtO_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.O_CI_ID.ToString());
				lblO_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.O_CI_ID.ToString());
				txtR_CI_CODE.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.R_CI_ID.ToString());
				lblR_CI_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.R_CI_ID.ToString());

				txtAmount.Text = clsCommon.fcnFomatAmount(objTran.AMOUNT.ToString());
				txtRelation_No_Org.Text = objTran.RELATION_NO;

				// A null or blank SD_TIME gives an empty field. Otherwise the value is parsed and
				// shown with date and time to the second.
				if (i_objLetterMsg.SD_TIME != null)
				{
					if (i_objLetterMsg.SD_TIME.Trim().Length != 0)
					{
						txtSD_Time.Text = clsCommon.fcnDateExact(i_objLetterMsg.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss");
					}
					else
					{
						txtSD_Time.Text = "";
					}
				}
				else
				{
					txtSD_Time.Text = "";
				}

				txtSerial_No.Text = i_objLetterMsg.SERIAL_NO;
				txtSerial_No_Org.Text = objTran.SERIAL_NO;

				// Appending "" turns a null into an empty string, so the block runs only when
				// OPERT2 has a value.
				if (objTran.OPERT2 + "" != "")
				{
					TBLOPERATION2 objTBLOPERATION2 = new TBLOPERATION2Module().GetById(objTran.OPERT2.ToString());
					// When no TBLOPERATION2 exists for OPERT2, REFERENCE is read as fixed-width
					// fields. Characters 0–7 are DDMMYYYY, shown as DD/MM/YYYY; 8–12 go to
					// LaiSuat; 13–16 go to KyHan; 17–18 are the currency ID. For type 902, the
					// rest from 19 onward is a valuable-papers ID. REFERENCE must have at least 19
					// characters, otherwise Substring throws into the catch below.
					if (objTBLOPERATION2 == null)
					{
						string strReference = objTran.REFERENCE;
						string strTrx_date = strReference.Substring(0, 8);
						dtpTRX_Date.Text = strTrx_date.Substring(0, 2) + "/" + strTrx_date.Substring(2, 2) + "/" + strTrx_date.Substring(4, 4);

						TBLTRX_TYPEModule TBLTRX_TYPEModule = new TBLTRX_TYPEModule();
						TBLTRX_TYPE objTBLTRX_TYPE = TBLTRX_TYPEModule.GetById(objTran.OPERT2.ToString());
						txtTrxType.Text = objTBLTRX_TYPE.ID;
						// Only "en-US" selects the English name; any other language gets NAME_V.
						if (Session["gstrLanguage"].ToString() == "en-US")
						{
							lblTrxType.Text = objTBLTRX_TYPE.NAME_E;
						}
						else
						{
							lblTrxType.Text = objTBLTRX_TYPE.NAME_V;
						}
						txtLaiSuat.Text = strReference.Substring(8, 5);
						txtKyHan.Text = strReference.Substring(13, 4);

						TBLCURRENCYModule TBLCURRENCYModule = new TBLCURRENCYModule();
						TBLCURRENCY objTBLCURRENCY = TBLCURRENCYModule.GetById(strReference.Substring(17, 2));
						txtCurrency2.Text = objTBLCURRENCY.ID;
						lblCurrency.Text = objTBLCURRENCY.CURRENCY;

						if (objTBLTRX_TYPE.ID.Equals("902"))
						{
							TBLVALUABLE_PAPERSModule TBLVALUABLE_PAPERSModule = new TBLVALUABLE_PAPERSModule();
							TBLVALUABLE_PAPERS objTBLVALUABLE_PAPERS = TBLVALUABLE_PAPERSModule.GetById(strReference.Substring(19, strReference.Length - 19));
							txtValuablePapers.Text = objTBLVALUABLE_PAPERS.ID;
							if (Session["gstrLanguage"].ToString() == "en-US")
							{
								lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_E;
							}
							else
							{
								lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_V;
							}
						}

						fdsInterbankMarket.Visible = true;
					}
					else
					{
						fdsInterbankMarket.Visible = false;
					}
				}

				// An empty TRX_DATE leaves the field unchanged. On navigation, subClearForm has
				// already cleared it.
				if (i_objLetterMsg.TRX_DATE != null && i_objLetterMsg.TRX_DATE.Length > 0)
				{
					txtTrx_Date.Text = clsCommon.fcnShortDateExact(i_objLetterMsg.TRX_DATE).ToString("dd/MM/yyyy");
				}
				// The raw original date is written first. It is replaced below by the formatted
				// value when it is not empty.
				txtTrx_Date_Org.Text = objTran.TRX_DATE;

				// When this bank sent the letter, the status comes from the status lookup.
				// Otherwise the response code is shown followed by its description.
				if (i_objLetterMsg.O_CI_ID.ToString() == Application["gstrCI_ID"].ToString())
				{
					txtTrx_Status.Text = clsCommon.fcnGetStatus_S_Trx(i_objLetterMsg.ID, "TBLLETTER_MSG");
				}
				else
				{
					txtTrx_Status.Text = i_objLetterMsg.RESPONSE_CODE + clsCommon.fcnGetReponseDescription(i_objLetterMsg.RESPONSE_CODE);
				}

				// Shows the approver when APPR_ID is set and non-empty. A null or empty APPR_ID
				// falls back to the originator.
				if (i_objLetterMsg.APPR_ID == null)
				{
					txtUser_ID.Text = i_objLetterMsg.ORIG_ID;
				}
				else if (i_objLetterMsg.APPR_ID != "")
				{
					txtUser_ID.Text = i_objLetterMsg.APPR_ID;
				}
				else
				{
					txtUser_ID.Text = i_objLetterMsg.ORIG_ID;
				}

				if (objTran.TRX_DATE != null && objTran.TRX_DATE.Length > 0)
				{
					txtTrx_Date_Org.Text = clsCommon.fcnShortDateExact(objTran.TRX_DATE).ToString("dd/MM/yyyy");
				}
				// The first two characters of the message ID choose HV or LV, so the ID needs at
				// least two characters.
				if (clsCommon.fcnIsHighService(i_objLetterMsg.ID.Substring(0, 2)))
				{
					rdbHV.Checked = true;
					rdbLV.Checked = false;
				}
				else
				{
					rdbLV.Checked = true;
					rdbHV.Checked = false;
				}

				// If the original's sender is the letter's sender, Send is checked; if it is the
				// letter's receiver, Receive is checked. If it is neither, both buttons keep their
				// previous states.
				if (objTran.O_CI_ID == i_objLetterMsg.O_CI_ID)
				{
					rdbSend.Checked = true;
					rdbReceive.Checked = false;
				}
				else if (objTran.O_CI_ID == i_objLetterMsg.R_CI_ID)
				{
					rdbSend.Checked = false;
					rdbReceive.Checked = true;
				}

				txtO_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.O_INDIRECT_ORG.ToString());
				lblO_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.O_INDIRECT_ORG.ToString());

				txtR_InDirect_CODE_Org.Text = clsCommon.fcnGetCICode_ByCI_ID(i_objLetterMsg.R_INDIRECT_ORG.ToString());
				lblR_InDirect_CODE_Org_Name.Text = clsCommon.fcnGetCIName_ByCI_ID(i_objLetterMsg.R_INDIRECT_ORG.ToString());

				hidID.Value = i_objLetterMsg.ID;
				txtLetter_Content.Text = i_objLetterMsg.LETTER_CONTENT;

				// Joins the reply row on serial number, sending CI, date and type, and selects it
				// by the letter's MSG_KEY.
				strSQL = "SELECT ";
				strSQL += "           TBLLETTER_MSGX.LETTER_CONTENT AS LETTER_CONTENT, ";
				strSQL += "           TBLLETTER_MSGX.TRX_DATE AS TRX_DATE ";
				strSQL += "       FROM TBLLETTER_MSG ";
				strSQL += "           INNER JOIN TBLLETTER_MSGX ON TBLLETTER_MSG.SERIAL_NO = TBLLETTER_MSGX.LET_SERIAL_NO ";
				strSQL += "           AND TBLLETTER_MSG.O_CI_ID = TBLLETTER_MSGX.LET_O_CI_ID ";
				strSQL += "           AND TBLLETTER_MSG.TRX_DATE = TBLLETTER_MSGX.LET_TRX_DATE ";
				strSQL += "           AND TBLLETTER_MSG.TRX_TYPE = TBLLETTER_MSGX.LET_TRX_TYPE ";
				strSQL += "       WHERE TBLLETTER_MSG.MSG_KEY = '" + fcnSqlEscape(i_objLetterMsg.ID) + "'";

				objDataSet = new DataSet();
				objDataSet = objDAL.fcnExecQuery(strSQL);

				// Only the first joined row is used. With no rows, the X fields keep whatever they
				// held.
				if (objDataSet.Tables[0].Rows.Count > 0)
				{
					txtLetter_ContentX.Text = objDataSet.Tables[0].Rows[0]["LETTER_CONTENT"].ToString();
					if (!objDataSet.Tables[0].Rows[0].IsNull("TRX_DATE") && objDataSet.Tables[0].Rows[0]["TRX_DATE"].ToString().Length > 0)
					{
						txtTrx_DateX.Text = clsCommon.fcnShortDateExact(objDataSet.Tables[0].Rows[0]["TRX_DATE"].ToString()).ToString("dd/MM/yyyy");
					}
				}

				if (objBRIVANEXSession.Count > 1)
				{
					btnNext.Enabled = true;
					btnPrevious.Enabled = true;
				}
				else
				{
					btnNext.Enabled = false;
					btnPrevious.Enabled = false;
				}

				hidMAC.Value = i_objLetterMsg.MAC;

				// IndexOf is zero-based, so adding one gives the counter shown. The third of five
				// messages displays as "3/5".
				int intCurrent = objBRIVANEXSession.IndexOf(i_objLetterMsg.ID);
				subShowTotal(intCurrent + 1, objBRIVANEXSession.Count);
			}
			catch (Exception ex)
			{
				clsCommon.fcnWriteLogFile("HienThiNoiDungYeuCauTraSoat.frmLetterMsg_View.ObjectToForm", ex.Message);
				MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
			}
		}

		/// <summary>
		/// The flag only decides whether the original relation number is cleared. The letter date
		/// and original date fields are left as they are. Both callers pass true.
		/// </summary>
		private void subClearForm(bool i_blFlag)
		{
			txtAmount.Text = "";
			txtLetter_Content.Text = "";
			txtLetter_ContentX.Text = "";
			txtO_CI_CODE.Text = "";
			txtO_InDirect_CODE_Org.Text = "";
			txtR_CI_CODE.Text = "";
			txtR_InDirect_CODE_Org.Text = "";
			txtSD_Time.Text = "";
			txtSerial_No.Text = "";
			txtSerial_No_Org.Text = "";
			txtTrx_DateX.Text = "";
			txtTrx_Status.Text = "";
			txtUser_ID.Text = "";

			lblO_CI_Name.Text = "";
			lblO_InDirect_CODE_Org_Name.Text = "";
			lblR_CI_Name.Text = "";
			lblR_InDirect_CODE_Org_Name.Text = "";

			fdsInterbankMarket.Visible = false;
			dtpTRX_Date.Text = "";
			txtTrxType.Text = "";
			lblTrxType.Text = "";
			txtLaiSuat.Text = "";
			txtKyHan.Text = "";
			txtCurrency2.Text = "";
			lblCurrency.Text = "";
			txtValuablePapers.Text = "";
			lblValuablePapers.Text = "";

			rdbReceive.Enabled = true;
			rdbSend.Enabled = true;
			rdbLV.Enabled = false;
			rdbHV.Enabled = false;

			if (i_blFlag)
			{
				txtRelation_No_Org.Text = "";
			}
		}

		/// <summary>
		/// Reads the current key before the form is cleared, then moves on from that ID.
		/// </summary>
		private void subNextClick()
		{
			try
			{
				String strID = hidMsg_Key.Value.ToString();
				subClearForm(true);
				String strIDNext = objBRIVANEXSession.NextItem(strID);

				// When NextItem gives an empty string, the first ID is used, so stepping past the
				// end goes back to the start.
				if (strIDNext.Length == 0 && objBRIVANEXSession.Count > 0)
				{
					strIDNext = objBRIVANEXSession.Item(0);
				}

				if (strIDNext.Length > 0)
				{
					TBLLETTER_MSG objOBJ = m_mdlTBLLETTER_MSG.GetById(strIDNext);
					subObjectToForm(objOBJ);
					// Storing the new key lets the next click continue from this message.
					hidMsg_Key.Value = objOBJ.ID;
				}

				// The form is locked again after every step, including when nothing was loaded.
				subSetReadOnlyTextBox(true);
			}
			catch (Exception ex)
			{
				clsCommon.fcnWriteLogFile("HienThiNoiDungYeuCauTraSoat.Next", ex.Message);
				MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
			}
		}

		/// <summary>
		/// Same steps as subNextClick but moving backwards. An empty result also falls back to the
		/// first ID, not the last.
		/// </summary>
		private void subPreviousClick()
		{
			try
			{
				String strID = hidMsg_Key.Value.ToString();
				subClearForm(true);
				String strIDNext = objBRIVANEXSession.PreviousItem(strID);

				if (strIDNext.Length == 0 && objBRIVANEXSession.Count > 0)
				{
					strIDNext = objBRIVANEXSession.Item(0);
				}

				if (strIDNext.Length > 0)
				{
					TBLLETTER_MSG objOBJ = m_mdlTBLLETTER_MSG.GetById(strIDNext);
					subObjectToForm(objOBJ);
					hidMsg_Key.Value = objOBJ.ID;
				}

				subSetReadOnlyTextBox(true);
			}
			catch (Exception ex)
			{
				clsCommon.fcnWriteLogFile("HienThiNoiDungYeuCauTraSoat.Previous", ex.Message);
				MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error);
			}
		}

		private void subShowTotal(int i_intCurrent, int i_intTotal)
		{
			lblTotal.Text = i_intCurrent.ToString() + "/" + i_intTotal.ToString();
		}

		#endregion

		/// <summary>
		/// The language defaults to en-US when the session has none. en-US is set through the
		/// page's culture properties; any other name is applied directly to the current thread, and
		/// an unknown name makes CultureInfo throw.
		/// </summary>
		protected override void InitializeCulture()
		{
			String selectedLanguage = "en-US";
			if (Session["gstrLanguage"] != null)
			{
				selectedLanguage = (string)Session["gstrLanguage"];
			}

			if (selectedLanguage == "en-US")
			{
				Culture = selectedLanguage;
				UICulture = selectedLanguage;
			}
			else
			{
				CultureInfo ci = new CultureInfo(selectedLanguage);
				System.Threading.Thread.CurrentThread.CurrentCulture = ci;
				System.Threading.Thread.CurrentThread.CurrentUICulture = ci;
			}

			base.InitializeCulture();
		}


	}
}
