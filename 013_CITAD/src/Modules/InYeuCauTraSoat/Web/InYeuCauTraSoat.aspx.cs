/*
 * Lists inquiry letters and inquiry replies for the current bank in a paged grid, then prints the
 * ticked rows through a report viewer page. Rows not yet printed are marked as printed at the same
 * time. fncQuery builds one SQL statement from three inputs: the direction radio (outgoing
 * inquiries, replies, incoming inquiries), the not-printed/printed radio, and the date and text
 * filters. A menu click goes through fcnPrint, which sends replies to PrintLETTER_MSGX and the
 * other two directions to subPrint. Both print methods keep only rows whose original transaction
 * passes fcnCheckMAC, fill 41 paired report parameters, and mark each row through a
 * subUpdatePrinter method. They then hand data, report name and parameters to XemBaoCao.aspx
 * through Session. Printed state is character 11 of a 15-character TRX_STATUS, read from the
 * original transaction for outgoing inquiries and from the letter row otherwise.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Common;
using System.Data;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using System.Globalization;
using System.IO;
using System.Collections;
using BRIVANEX.PREFIX;
namespace CITAD.Modules.InYeuCauTraSoat.Web
{
	public partial class InYeuCauTraSoat : System.Web.UI.Page
	{
		/// <summary>
		/// Assigned anew in Page_Load on every request, postbacks included, under the name passed
		/// there.
		/// </summary>
		CITADSession m_objCITADSession;
		/// <summary>
		/// Backing state for the Error property; Success is only written through that property's
		/// setter.
		/// </summary>
		bool Success = false;
		String MessageError = null;
		//---------------------------------------------------------------------------------
		#region UPDATE MSG_ORG --  fcnUpdatePrint
		//---------------------------------------------------------------------------------
		private void subUpdateTrxStatusFalse(string i_strMSG_KEY)
		{
			// Loads the original transaction by key inside a transaction, sets PROCESS to 8 and
			// TRX_STATUS to fifteen zeros, commits, and logs the new values with the serial
			// number; any failure rolls back.
			TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
			TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();

			objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();

			// The loop runs one pass: a failed read rolls back and leaves the record untouched,
			// and a successful read reaches the break at once.
			for (int i = 0; i < 5; i++)
			{
				try
				{
					objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();
					objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY, true);
				}
				catch (Exception)
				{
					objTBLTRANSACTIONMSG_ORGModule.Rollback();
					return;
				}

				break;
			}

			try
			{
				String strStringToSign = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG);

				// An empty message string from fcnMakeMessage is logged with the serial number and
				// the method returns before any field is changed.
				if (strStringToSign == "")
				{
					clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdateTrxStatusFalse", objTBLTRANSACTIONMSG_ORG.SERIAL_NO+"MakeMessage null");
					return;
				}

				// After this update the log line reads, for example, "SERIAL_NO:<serial> PROCESS:8
				// TRX_STATUS:000000000000000".
				objTBLTRANSACTIONMSG_ORG.PROCESS = (short)8;
				objTBLTRANSACTIONMSG_ORG.TRX_STATUS = "000000000000000";
				objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);
				objTBLTRANSACTIONMSG_ORGModule.Commit();
				String strLog = "SERIAL_NO:" + objTBLTRANSACTIONMSG_ORG.SERIAL_NO +
					" PROCESS:" + objTBLTRANSACTIONMSG_ORG.PROCESS +
					" TRX_STATUS:" + objTBLTRANSACTIONMSG_ORG.TRX_STATUS;
				clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdateTrxStatusFalse GD sai MAC:", strLog);
			}
			catch (Exception ex)
			{
				// Any exception from building the message, updating or committing is logged with
				// its message and the transaction is rolled back.
				clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdateTrxStatusFalse GD sai MAC Exception ", ex.Message);
				objTBLTRANSACTIONMSG_ORGModule.Rollback();
			}
		}

		private void subUpdatePrinterTBLLETTER_MSGX(string i_strMSG_KEY)
		{
			string strTemp = "";
			// Status is written only in the not-printed view, so printing marks rows as printed;
			// in the printed view (reprint) the method returns and the stored status stays as it
			// is.
			if (rdbNoPrint.Checked)
			{
				// These two characters replace positions 11 and 12 of TRX_STATUS, and position 11
				// is the one the list query reads as the printed flag.
				strTemp = "11";
			}
			else
			{
				return;
			}

			TBLLETTER_MSGXModule objTBLLETTER_MSGXModule = new TBLLETTER_MSGXModule();
			TBLLETTER_MSGX objTBLLETTER_MSGX = new TBLLETTER_MSGX();

			objTBLLETTER_MSGXModule.BeginTransaction();

			for (int i = 0; i < 5; i++)
			{
				try
				{
					objTBLLETTER_MSGXModule.BeginTransaction();
					// Reads the reply letter by its key inside the transaction opened above; a
					// read failure rolls back and the method returns without changes.
					objTBLLETTER_MSGX = objTBLLETTER_MSGXModule.GetById(i_strMSG_KEY, true);
				}
				catch (Exception)
				{
					objTBLLETTER_MSGXModule.Rollback();
					return;
				}

				break;
			}

			try
			{
				// Keeps the first ten characters and the last three and overwrites the middle two.
				// For example, "000000000000000" becomes "000000000011000", whose position 11 is
				// no longer '0', so the row moves to the printed list.
				objTBLLETTER_MSGX.TRX_STATUS = objTBLLETTER_MSGX.TRX_STATUS.Substring(0, 10) + strTemp + objTBLLETTER_MSGX.TRX_STATUS.Substring(12, 3);
				objTBLLETTER_MSGXModule.Update(objTBLLETTER_MSGX);
				objTBLLETTER_MSGXModule.Commit();
			}
			catch (Exception)
			{
				// A status shorter than 15 characters makes Substring throw; that and any update
				// or commit error roll back, so the row stays unprinted.
				objTBLLETTER_MSGXModule.Rollback();
			}
		}
		private void subUpdatePrinterTBLLETTER_MSG(string i_strMSG_KEY)
		{
			// Same marking as the reply version, but on the inquiry table; subPrint calls it for
			// incoming inquiries with the inquiry's own key.
			string strTemp = "";
			if (rdbNoPrint.Checked)
			{
				strTemp = "11";
			}
			else
			{
				return;
			}

			TBLLETTER_MSGModule objTBLLETTER_MSGModule = new TBLLETTER_MSGModule();
			TBLLETTER_MSG objTBLLETTER_MSG = new TBLLETTER_MSG();

			objTBLLETTER_MSGModule.BeginTransaction();

			for (int i = 0; i < 5; i++)
			{
				try
				{
					objTBLLETTER_MSGModule.BeginTransaction();
					objTBLLETTER_MSG = objTBLLETTER_MSGModule.GetById(i_strMSG_KEY, true);
				}
				catch (Exception)
				{
					objTBLLETTER_MSGModule.Rollback();
					return;
				}

				break;
			}

			try
			{
				// Same splice as for replies: characters 11 and 12 become "11", and the first ten
				// and last three are kept.
				objTBLLETTER_MSG.TRX_STATUS = objTBLLETTER_MSG.TRX_STATUS.Substring(0, 10) + strTemp + objTBLLETTER_MSG.TRX_STATUS.Substring(12, 3);
				objTBLLETTER_MSGModule.Update(objTBLLETTER_MSG);
				objTBLLETTER_MSGModule.Commit();
			}
			catch (Exception)
			{
				objTBLLETTER_MSGModule.Rollback();
			}
		}
		private void subUpdatePrinter(string i_strMSG_KEY)
		{
			// Marks an original transaction as printed. subPrint calls it for outgoing inquiries,
			// whose printed flag the list query reads from the original transaction rather than
			// the letter. It also rebuilds the transaction's MAC.
			string strTemp = "";
			if (rdbNoPrint.Checked)
			{
				strTemp = "11";
			}
			else
			{
				return;
			}

			TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
			TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG = new TBLTRANSACTIONMSG_ORG();

			objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();

			for (int i = 0; i < 5; i++)
			{
				try
				{
					objTBLTRANSACTIONMSG_ORGModule.BeginTransaction();
					objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(i_strMSG_KEY, true);
				}
				catch (Exception)
				{
					objTBLTRANSACTIONMSG_ORGModule.Rollback();
					return;
				}

				break;
			}

			try
			{
				// The status must be changed before the message and MAC are built below, because
				// both take the new TRX_STATUS as input.
				objTBLTRANSACTIONMSG_ORG.TRX_STATUS = objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(0, 10) + strTemp + objTBLTRANSACTIONMSG_ORG.TRX_STATUS.Substring(12, 3);

				// An empty message string means no MAC can be built; the change is rolled back so
				// the status and MAC in the database stay as they were.
				String strStringToSign = clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG);
				if (strStringToSign == "")
				{
					clsCommon.fcnWriteLogFileBankCode("InGiayBao.subUpdatePrinter", objTBLTRANSACTIONMSG_ORG.SERIAL_NO+"MakeMessage null");
					objTBLTRANSACTIONMSG_ORGModule.Rollback();
					return;
				}


				// The new MAC is computed from the message string plus the updated status,
				// PROCESS, APPR_IN_ID and APPR_IN_TIME, so the stored MAC corresponds to the
				// status being written.
				objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(strStringToSign, objTBLTRANSACTIONMSG_ORG.TRX_STATUS,
					(int)objTBLTRANSACTIONMSG_ORG.PROCESS.Value,
					objTBLTRANSACTIONMSG_ORG.APPR_IN_ID,
					objTBLTRANSACTIONMSG_ORG.APPR_IN_TIME);


				// Status and MAC are written in a single update and committed together.
				objTBLTRANSACTIONMSG_ORGModule.Update(objTBLTRANSACTIONMSG_ORG);
				objTBLTRANSACTIONMSG_ORGModule.Commit();
			}
			catch (Exception)
			{
				// Covers a status shorter than 15 characters, a null PROCESS (reading .Value
				// throws) and any failure from MAC creation or the update; all of them roll back.
				objTBLTRANSACTIONMSG_ORGModule.Rollback();
			}
		}
		//---------------------------------------------------------------------------------
		#endregion
		bool bolCheck()
		{
			// GridView.Rows holds only the rows of the current page, so ticks are checked on that
			// page alone; the method returns true at the first ticked chkOne box.
			for (int i = 0; i < grvInYeuCauTraSoat.Rows.Count; i++)
			{
				GridViewRow gvr = grvInYeuCauTraSoat.Rows[i];
				HtmlInputCheckBox cb = (HtmlInputCheckBox)gvr.FindControl("chkOne");
				if (cb.Checked)
				{
					return true;
				}
			}
			return false;
		}
		//---------------------------------------------------------------------------------
		#region Load Page
		//---------------------------------------------------------------------------------
		private void fncQuery(int intPageIndex)
		{
			string strAccept_TrxType = "'" + clsCommon.fcnGetTRX_TYPE_Access(Session["gstrLoginID"].ToString(), (int)CitadMenuID.InGiayBao).Replace(",", "','") + "'";
			
			// Both print menu items are disabled and the grid and total are cleared first, so a
			// query that stops on a bad date, or finds nothing, leaves no stale rows to print.
			Menu1.Items[1].Enabled = false;
			Menu1.Items[2].Enabled = false;
			grvInYeuCauTraSoat.DataSource = null;
			grvInYeuCauTraSoat.DataBind();
			lblTong.Text = "0";
			// Shows a zero total before the query runs; the real count replaces it once a result
			// table comes back.
			lblTong.Text = clsCommon.fcnGetMessage("IGB000T") + ": 0 " + clsCommon.fcnGetMessage("IGB00T1");

			clsDAL objDAL = new clsDAL();
			// The substring function name differs by database: SUBSTRING on SQL Server, SUBSTR on
			// Oracle.
			string strSUBSTR = "SUBSTR";
			if (objDAL.DataBaseType == eDataBaseType.MSSQL)
			{
				strSUBSTR = "SUBSTRING";
			}
			else
				if (objDAL.DataBaseType == eDataBaseType.ORACLE)
				{
					strSUBSTR = "SUBSTR";
				}

			string _strQuery = "";
			string strWHERE = "";
			string strJoin = "";
			string strFromDate = "";
			string strToDate = "";
			bool blCodition = false;

			if (rdbTraSoatDi.Checked)
			{
				// Outgoing inquiries come from TBLLETTER_MSG. Serial, relation number and date
				// come from the joined original transaction, and the bank is the receiving one. No
				// and LOAIGIAODICH are placeholders filled per row below, and ID is the key the
				// print methods read from DataKeys.
				_strQuery = "SELECT  '0' AS No,'' as LOAIGIAODICH,tblTrans.SERIAL_NO ," +
					"tblTrans.MSG_KEY ,tblTrans.RELATION_NO , tblCI.CI_CODE , tblCI.CI_NAME ,tblTrans.TRX_DATE,tbl.MSG_KEY AS  ID" +
					" FROM  TBLLETTER_MSG tbl ";
				
				strWHERE = " tbl.TRX_TYPE IN('106001', '206001') ";
				
			}
			else
				if (rdbTraLoiTraSoat.Checked)
				{
					// Replies come from TBLLETTER_MSGX, with the sending bank joined in;
					// RELATION_NO is blank because no original transaction is joined.
					_strQuery = "SELECT  '0' AS No,'' as LOAIGIAODICH,tbl.SERIAL_NO ," +
						"tbl.MSG_KEY ,'' as RELATION_NO , tblCI.CI_CODE , tblCI.CI_NAME ,tbl.TRX_DATE,tbl.MSG_KEY AS  ID" +
						" FROM  TBLLETTER_MSGX tbl ";
					
					strWHERE = " tbl.TRX_TYPE IN('101001', '105003', '106001',";
					strWHERE += "                          '302009', '206001', '105001', ";
					strWHERE += "                         '209001', '201001', '109001',";
					strWHERE += "                         '109003', '209002', '205001',";
					strWHERE += "                         '209003', '105004', '205003',";
					strWHERE += "                         '302007', '106002', '109002','205004', '206002')";
					
				}
				else
					if (rdbTraSoatDen.Checked)
					{
						// Incoming inquiries also come from TBLLETTER_MSG but use the letter's own
						// serial and date and join the sending bank.
						_strQuery = "SELECT  '0' AS No,'' as LOAIGIAODICH,tbl.SERIAL_NO ," +
							"tbl.MSG_KEY ,'' as RELATION_NO , tblCI.CI_CODE , tblCI.CI_NAME ,tbl.TRX_DATE,tbl.MSG_KEY AS  ID" +
							" FROM  TBLLETTER_MSG tbl ";
						
						strWHERE = " tbl.TRX_TYPE IN('101001', '105003', '106001',";
						strWHERE += "             '302009', '206001', '105001', ";
						strWHERE += "             '209001', '201001', '109001',";
						strWHERE += "             '109003', '209002', '205001',";
						strWHERE += "             '209003', '105004', '205003',";
						strWHERE += "             '302007', '106002', '109002','205004', '206002')";

					}

			// From-date only gives a range up to the bank's current date
			// (Application["gstrCI_Date"]); to-date only gives just an upper bound; both give a
			// closed range; neither adds no date condition.
			if (chkTuNgay.Checked || chkDenNgay.Checked) // Check  Từ ngày đến ngày
			{
				if (chkTuNgay.Checked && !chkDenNgay.Checked) // Có chọn từ ngày không chọn đến ngày
				{
					// Kiểm tra từ ngày có đúng định dạng ngày tháng.
					if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
					{
						MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
						return;
					}
					// Input is parsed as dd/MM/yyyy and converted by fcnDateToShortDateString to
					// the form TRX_DATE holds; the comparison is done on strings.
					strFromDate = (clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new DateTimeFormatInfo())));
					strWHERE += "AND tbl.TRX_DATE>= '" + strFromDate + "' AND tbl.TRX_DATE <= '" + Application["gstrCI_Date"] + "'";
				}
				else if (!chkTuNgay.Checked && chkDenNgay.Checked) // Không chọn từ ngày chọn đến ngày 
				{
					// Kiểm tra đến ngày có đúng định dạng ngày tháng.
					if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
					{
						MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
						return;
					}
					strToDate = (clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new DateTimeFormatInfo())));
					// With only the to-date, no lower bound is set, so all earlier letters are
					// included.
					strWHERE = strWHERE + " AND tbl.TRX_DATE <= '" + strToDate + "'";
				}
				else
				{
					//Có chọn từ đến ngày
					// Kiểm tra từ ngày và đến ngày có đúng định dạng ngày tháng.
					if (!clsCommon.fcnValidDate(dtpTuNgay.Text))
					{
						MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
						return;
					}
					if (!clsCommon.fcnValidDate(dtpDenNgay.Text))
					{
						MessageBox1.Show("VMSG20: " + clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Warning);
						return;
					}
					strFromDate = (clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpTuNgay.Text, "dd/MM/yyyy", new DateTimeFormatInfo())));
					strToDate = (clsCommon.fcnDateToShortDateString(DateTime.ParseExact(dtpDenNgay.Text, "dd/MM/yyyy", new DateTimeFormatInfo())));
					// Both dates are checked before either is used, so one bad box stops the query
					// and shows the same warning.
					strWHERE += "AND tbl.TRX_DATE>= '" + strFromDate + "' AND tbl.TRX_DATE <= '" + strToDate + "'";

				}

			}
			//Lọc số hiệu giao dịch
			if (txtSoHieuGD.Text.Trim() != "") 
				strWHERE += "AND tbl.SERIAL_NO like '%" + txtSoHieuGD.Text.Trim().Replace("'", "''") + "%'";
			//Lọc số hiệu bút toán
			if (rdbTraSoatDi.Checked && txtSoButtoan.Text.Trim() != "") 
				strWHERE += "AND tblTrans.RELATION_NO like '%" + txtSoButtoan.Text.Trim().Replace("'", "''") + "%'";

			// The relation-number filter above uses tblTrans, which only this outgoing branch
			// joins.
			if (rdbTraSoatDi.Checked)
			{
				// Each inquiry is tied to its original transaction by type, date, sending bank and
				// serial number, the same four keys the print methods use to look it up again.
				strJoin += " INNER JOIN TBLTRANSACTIONMSG_ORG tblTrans ON tbl.TRX_TYPE_ORG = tblTrans.TRX_TYPE ";
				strJoin += " AND tbl.TRX_DATE_ORG =tblTrans.TRX_DATE";
				strJoin += " AND tbl.O_CI_ID_ORG =tblTrans.O_CI_ID";
				strJoin += " AND tbl.SERIAL_NO_ORG =tblTrans.Serial_No";
				strJoin += " INNER JOIN TBLCI_LIST tblCI ON tbl.R_CI_ID = tblCI.CI_ID ";

				if (rdbNoPrint.Checked)
				{
					// The printed flag for outgoing inquiries is read from the original
					// transaction's TRX_STATUS, which is the record subUpdatePrinter changes.
					strWHERE = strWHERE + "AND " + strSUBSTR + "(tblTrans.TRX_STATUS,11,1) = '0' ";
				}
				else if (rdbPrinted.Checked)
				{
					strWHERE = strWHERE + " AND " + strSUBSTR + "(tblTrans.TRX_STATUS,11,1) <> '0' ";
				}
				
				// Outgoing inquiries are limited to original transactions sent by this bank
				// (Application["gstrCI_ID"]).
				strWHERE = strWHERE + " AND tblTrans.O_CI_ID='" + Application["gstrCI_ID"].ToString() + "' ";

				if (txtOCI_Code.Text.Trim() != "")
				{
					// Quotes in the typed bank code are doubled so the text stays inside the
					// literal; for example O'B becomes O''B and matches by substring.
					strWHERE = strWHERE + " AND TBLCI.CI_CODE Like '%" + txtOCI_Code.Text.Trim().Replace("'", "''") + "%' ";
				}
				// Only inquiries whose RESPONSE_CODE ends in 000 are listed in this view.
				strWHERE += " AND tbl.RESPONSE_CODE LIKE '%000' ";
			}
			else if (rdbTraLoiTraSoat.Checked)
			{
				// For replies the printed flag is read from the reply row itself, and the replies
				// must be addressed to this bank.
				strJoin += " INNER JOIN TBLCI_LIST tblci ON tbl.O_CI_ID = tblci.CI_ID ";
				
				strJoin += "INNER JOIN TBLSERVICE_LIST tblserv ON tbl.TRX_TYPE = tblserv.TRX_TYPE ";
				
				if (rdbNoPrint.Checked)
				{
					strWHERE = strWHERE + "AND " + strSUBSTR + "(tbl.TRX_STATUS,11,1) = '0' ";
				}
				else if (rdbPrinted.Checked)
				{
					strWHERE = strWHERE + " AND " + strSUBSTR + "(tbl.TRX_STATUS,11,1) <> '0' ";
				}
				
				strWHERE = strWHERE + " AND tbl.R_CI_ID='" + Application["gstrCI_ID"].ToString() + "' ";

				if (txtOCI_Code.Text.Trim() != "")
				{
					strWHERE = strWHERE + " AND TBLCI.CI_CODE Like '%" + txtOCI_Code.Text.Trim().Replace("'", "''") + "%' ";
				}
				// Replies also need position 6 of TRX_STATUS to be '1'; PrintLETTER_MSGX repeats
				// this condition when it queries the ticked rows again.
				strWHERE += "AND " + strSUBSTR + "(tbl.TRX_STATUS, 6, 1) = '1' ";
			}
			else if (rdbTraSoatDen.Checked)
			{
				// Incoming inquiries use the same printed-flag and receiving-bank checks as
				// replies, with no position-6 condition.
				strJoin += " INNER JOIN TBLCI_LIST tblCI ON tbl.O_CI_ID=tblCI.CI_ID ";
				
				strJoin += " INNER JOIN TBLSERVICE_LIST tblserv ON tbl.TRX_TYPE = tblserv.TRX_TYPE";
				
				if (rdbNoPrint.Checked)
				{
					strWHERE = strWHERE + " AND " + strSUBSTR + "(tbl.TRX_STATUS,11,1)= '0' ";
				}
				else if (rdbPrinted.Checked)
				{
					strWHERE = strWHERE + " AND " + strSUBSTR + "(tbl.TRX_STATUS,11,1)<> '0' ";
				}
				
				strWHERE = strWHERE + " AND tbl.R_CI_ID='" + Application["gstrCI_ID"].ToString() + "' ";

				if (txtOCI_Code.Text.Trim() != "")
				{
					strWHERE = strWHERE + " AND TBLCI.CI_CODE Like '%" + txtOCI_Code.Text.Trim().Replace("'", "''") + "%' ";
				}
			}

			// The joins are appended only together with the WHERE clause, since the conditions
			// refer to the joined aliases.
			if (strWHERE != string.Empty)
			{
				_strQuery += strJoin;
				_strQuery = _strQuery + " WHERE " + strWHERE;
			}


			// The ORDER BY comes from the sort column and direction that
			// grvInYeuCauTraSoat_Sorting stores in ViewState; when nothing is stored it is empty
			// and the database order is kept.
			String strOrderString = CITAD.Common.CitadSortGrid.OrderString(objDAL.DataBaseType, this.ViewState);
			if (strOrderString != "")
			{
				_strQuery = _strQuery + " ORDER BY " + strOrderString;
			}

			DataSet ds = new DataSet();
			// The statement is sent as built, with SUBSTR or SUBSTRING already chosen for the
			// database type.
			ds = objDAL.fcnExecQuery(_strQuery);
			if (ds.Tables[0] != null)
			{
				if (ds.Tables[0].Rows.Count > 0)
				{
					// Rows are numbered from 1 across the whole result, not per page, before
					// binding.
					int intNo = 0;
					foreach (DataRow dr in ds.Tables[0].Rows)
					{
						dr["No"] = intNo + 1;
						//Loại giao dịch
						intNo++;

						// The type label depends on the first two characters of MSG_KEY. They are
						// searched in a comma-separated string: "PA", "LF" or "LN" give Trxmsg47,
						// and every other prefix, "HF" to "HN" included, gives Trxmsg48.
						String strTrxinitials = dr["MSG_KEY"].ToString().Substring(0, 2);

						if ("PA,LF,LN".IndexOf(strTrxinitials) > -1)  // Giao dịch ghi có
						{
							dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg47");
						}
						else if ("HF,HP,PN,HN".IndexOf(strTrxinitials) > -1)  // Giao dịch ghi nợ
						{
							dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg48");
						}
						else { dr["LOAIGIAODICH"] = clsCommon.fcnGetMessage("Trxmsg48"); }
						//Định dạng lại ngày
						if (dr["TRX_DATE"] != System.DBNull.Value && dr["TRX_DATE"].ToString().Length == 8)
						{
							// Only eight-character date strings are converted for display; NULLs
							// and other lengths are shown as stored.
							dr["TRX_DATE"] = clsCommon.subStringToDate(dr["TRX_DATE"].ToString());
						}
					}

					// AcceptChanges clears the edit state of the rows changed above before the
					// table is bound.
					ds.Tables[0].AcceptChanges();

					grvInYeuCauTraSoat.DataSource = ds;
					// The page index is set before DataBind so that paging and sorting show the
					// requested page of the new result.
					grvInYeuCauTraSoat.PageIndex = intPageIndex;
					grvInYeuCauTraSoat.DataBind();
					// In the not-printed view only the first print item is enabled; in the printed
					// view both items depend on the access check below.
					if (rdbNoPrint.Checked)
					{
						Menu1.Items[1].Enabled = true;
						Menu1.Items[2].Enabled = false;
					}
					else
					{
						// Reprint is enabled only for users whose menu access list contains 28.
						// Print prints these printed rows again too, so it takes the same right.
						int intTemp = 28;
						String grantMenu = "," + clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";

						Menu1.Items[1].Enabled = grantMenu.Contains("," + intTemp + ",");
						Menu1.Items[2].Enabled = grantMenu.Contains("," + intTemp + ",");
					}

				}
				// The total counts every row returned, across all pages; with no rows it shows 0
				// and both menu items stay disabled.
				int i_rows = ds.Tables[0].Rows.Count;
				lblTong.Text = clsCommon.fcnGetMessage("IGB000T") + ": " + i_rows + " " + clsCommon.fcnGetMessage("IGB00T1");
			}
		}
		//---------------------------------------------------------------------------------
		private void fcnPrint(bool i_blPrint)
		{
			// Nothing is printed unless a row on the current page is ticked; message IGB0011 is
			// shown, or MORG114 when IGB0011 has no text.
			bool bolCheck1 = bolCheck();
			if (!bolCheck1)
			{
				if (clsCommon.fcnGetMessage("IGB0011") != null)
				{
					MessageBox1.Show("IGB0011: " + clsCommon.fcnGetMessage("IGB0011"), MessageBoxType.Info);
				}
				else
				{
					MessageBox1.Show("MORG114: " + clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Info);
				}
				return;
			}
			// Set first here, then overwritten with the full page address by the print method
			// before it redirects.
			Session["BACKURL"] = "InYeuCauTraSoat/InYeuCauTraSoat.aspx";
			// Both menu actions and both print-state views lead to the same routing: replies go to
			// PrintLETTER_MSGX and the two inquiry directions to subPrint. The not-printed or
			// printed view decides inside those methods whether rows are marked.
			if (i_blPrint)
			{
				if (rdbNoPrint.Checked)
				{
					if (rdbTraLoiTraSoat.Checked)
					{
						this.PrintLETTER_MSGX();
					}					
					else
					{
						this.subPrint();
					}
				}
				else
				{
					if (rdbTraLoiTraSoat.Checked)
					{
						this.PrintLETTER_MSGX();
					}
					else
					{
						this.subPrint();
					}
				}
			}
			else
			{
				if (rdbTraLoiTraSoat.Checked)
				{
					this.PrintLETTER_MSGX();
				}
				else
				{
					this.subPrint();
				}
			}
			// Re-runs the list from page 0 so that rows just marked as printed leave the
			// not-printed view.
			fncQuery(0);
		}
		//---------------------------------------------------------------------------------
		private void PrintLETTER_MSGX()
		{
			try
			{
				// Prints the ticked replies. For each ticked row it loads the reply, then the
				// inquiry the reply answers, then that inquiry's original transaction. Rows whose
				// original transaction passes fcnCheckMAC are kept, then queried again to fill the
				// report rows and parameters, and marked as printed in the not-printed view.
				ArrayList alMSGKEY = new ArrayList();
				string strWHERE = "";
				string strIn = "";
				string strOut = "";
				string strMSGKEY = "";
				string strMSGKEY_Year = "";
				string strInYear = "";
				bool bl04A = false;
				string strQuery = "";


				clsDAL objDAL = new clsDAL();

				TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
				TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG;

				TBLLETTER_MSGModule objTBLLETTER_MSGModule = new TBLLETTER_MSGModule();
				TBLLETTER_MSG objTBLLETTER_MSG = null;
				List<TBLLETTER_MSG> lisTBLLETTER_MSG = new List<TBLLETTER_MSG>();

				TBLLETTER_MSGXModule objTBLLETTER_MSGXModule = new TBLLETTER_MSGXModule();
				TBLLETTER_MSGX objTBLLETTER_MSGX = null;

				foreach (GridViewRow dr in grvInYeuCauTraSoat.Rows)
				{
					HtmlInputCheckBox cb = (HtmlInputCheckBox)dr.FindControl("chkOne");
					if (cb.Checked)
					{
						// ID is the reply's MSG_KEY, taken from the DataKeys of the rendered row.
						strMSGKEY = grvInYeuCauTraSoat.DataKeys[dr.RowIndex]["ID"].ToString();
						objTBLLETTER_MSGX = objTBLLETTER_MSGXModule.GetById(strMSGKEY);
						if (objTBLLETTER_MSGX == null)
						{
							// A missing reply stores the message in Error and returns at once, so
							// no row is printed or marked for this click.
							Error = "Không tồn tại lệnh trả lời tra soát id:" + strMSGKEY;
							return;
						}
						strWHERE = "";
						strWHERE += " FROM TBLLETTER_MSG";
						// The answered inquiry is found through the reply's LET_ fields;
						// LET_O_CI_ID is inserted without quotes.
						strWHERE += " WHERE SERIAL_NO = '" + fcnSqlText(objTBLLETTER_MSGX.LET_SERIAL_NO) + "' ";
						strWHERE += "   AND TRX_DATE = '" + fcnSqlText(objTBLLETTER_MSGX.LET_TRX_DATE) + "' ";
						strWHERE += "   AND O_CI_ID = " + objTBLLETTER_MSGX.LET_O_CI_ID;
						lisTBLLETTER_MSG = objTBLLETTER_MSGModule.GetByQueryString(strWHERE);
						if (lisTBLLETTER_MSG.Count == 0)
						{
							Error = "Không tồn tại lệnh tra soát gốc serial_no: " + objTBLLETTER_MSGX.LET_SERIAL_NO;
							return;
						}
						objTBLLETTER_MSG = lisTBLLETTER_MSG[0];
						// The original transaction is found by the four ORG keys stored on the
						// inquiry, the same join the list query uses for outgoing inquiries.
						strQuery = "SELECT *  FROM TBLTRANSACTIONMSG_ORG WHERE ";
						strQuery += " TRX_TYPE = '" + fcnSqlText(objTBLLETTER_MSG.TRX_TYPE_ORG) + "'";
						strQuery += " AND TRX_DATE = '" + fcnSqlText(objTBLLETTER_MSG.TRX_DATE_ORG) + "'";
						strQuery += " AND O_CI_ID = '" + fcnSqlText(objTBLLETTER_MSG.O_CI_ID_ORG) + "'";
						strQuery += " AND SERIAL_NO = '" + fcnSqlText(objTBLLETTER_MSG.SERIAL_NO_ORG) + "'";
						DataSet dsResult = objDAL.fcnExecQuery(strQuery);

						// The first matching row gives the key and date; if there is none,
						// indexing Rows[0] throws, and the catch below logs the exception and
						// throws it again.
						strMSGKEY_Year = dsResult.Tables[0].Rows[0]["MSG_KEY"].ToString();
						strInYear = dsResult.Tables[0].Rows[0]["TRX_DATE"].ToString();
						objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(strMSGKEY_Year);
						// When fcnCheckMAC returns false the row is silently left out, so it is
						// neither printed nor marked as printed.
						bl04A = clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG);
						if (bl04A == true)
						{
							// Quoted key and date lists are built with a leading comma. alMSGKEY
							// keeps the same keys, in tick order, for marking rows later.
							strOut = strOut + ",'" + fcnSqlText(strMSGKEY) + "'";
							strIn = strIn + ",'" + fcnSqlText(strInYear) + "'";
							alMSGKEY.Add(strMSGKEY);
						}
					}
				}

				// Drops the leading comma: ",'K1','K2'" becomes "'K1','K2'". With no row kept the
				// string is empty, and Substring(1) throws into the catch below.
				strOut = strOut.Substring(1);
				strIn = strIn.Substring(1);
				// Blank and zero columns are placeholders that the loop below fills per row; they
				// feed the report data set.
				strWHERE = "SELECT tbl.SERIAL_NO,'' as RELATION_NO, '' as CREATE_TIME, '' as TRX_DATE_ORG, ";
				strWHERE += "'' as O_CI_ID,'' as TRX_DATE_ORG,tbl.MSG_KEY AS ID,'' as LETTER_CONTENT_X, tbl.letter_content, ";
				strWHERE += "0 as AMOUNT,'' as O_CI_ID_ORG_NAME,'' as R_CI_ID_ORG_NAME, tbl.TRX_TYPE,tbl.CREATE_TIME,  ";
				strWHERE += "'' as O_CI_ID_CODE,'' as O_CI_ID_NAME, '' as O_CI_CODE_ORG, '' as R_CI_CODE_ORG  ";
				strWHERE += "FROM TBLLETTER_MSGX tbl ";
				strWHERE += "INNER JOIN TBLCI_LIST tblci ON tbl.O_CI_ID = tblci.CI_ID ";
				strWHERE += "INNER JOIN TBLSERVICE_LIST tblserv ON tbl.TRX_TYPE = tblserv.TRX_TYPE ";
				strWHERE += "WHERE tbl.TRX_TYPE IN ('101001', '105003', '106001', '302009', '206001', '105001', '209001', ";
				strWHERE += "'201001', '109001', '109003', '209002', '205001', '209003', '105004', ";
				strWHERE += "'205003', '302007', '106002', '109002', '205004', '206002') ";
				if (rdbNoPrint.Checked)
				{
					// The query repeats the list filters (printed flag, receiving bank, position
					// 6) and narrows the result to the kept keys and collected dates.
					strWHERE += "AND tbl.TRX_DATE IN (" + strIn.Trim() + ") AND SUBSTR(tbl.TRX_STATUS, 11, 1) = '0' ";
				}
				else
				{
					strWHERE += "AND tbl.TRX_DATE IN (" + strIn + ") AND SUBSTR(tbl.TRX_STATUS, 11, 1) <> '0' ";
				}
				strWHERE += "AND tbl.R_CI_ID = '" + Application["gstrCI_ID"].ToString() + "' ";
				strWHERE += " AND SUBSTR(tbl.TRX_STATUS, 6, 1) = '1' ";
				strWHERE += "and tbl.Msg_Key IN (" + strOut + ") ";

				// The statement is written with SUBSTR and switched to SUBSTRING here on SQL
				// Server, the same choice fncQuery makes before it builds its query.
				if (objDAL.DataBaseType == eDataBaseType.MSSQL) strWHERE = strWHERE.Replace("SUBSTR(", "SUBSTRING(");
				DataSet ds = new DataSet();
				ds = objDAL.fcnExecQuery(strWHERE);

				// strTableFields and strTabledValue are paired by index: entry i of the first
				// names the report parameter that gets entry i of the second. Both hold 41
				// entries.
				string[] strTableFields = new string[41];
				string[] strTabledValue = new string[41];
				strTableFields[0] = "pr_LM_SerialNo";
				strTableFields[1] = "pr_LM_TrxDate";
				strTableFields[4] = "pr_LM_TrxDate2";
				strTableFields[2] = "pr_LM_OCIName";
				strTableFields[3] = "pr_LM_LetterContent";
				strTableFields[5] = "pr_LM_OCIID";

				strTableFields[6] = "pr_ORG_RelationNo";
				strTableFields[7] = "pr_ORG_TrxDate";
				strTableFields[8] = "pr_ORG_OCIName";
				strTableFields[9] = "pr_ORG_RCIName";
				strTableFields[10] = "pr_ORG_OCIID";
				strTableFields[11] = "pr_ORG_RCIID";
				strTableFields[12] = "pr_lbl_O_CI_Name";

				strTableFields[13] = "pr_lbl_Report_Title";
				strTableFields[14] = "pr_lbl_Serial_No_LM";
				strTableFields[15] = "pr_lbl_Trx_Date_LM";
				strTableFields[16] = "pr_lbl_Trx_Date_2_LM";
				strTableFields[17] = "pr_lbl_R_CI_Name_LM";
				strTableFields[18] = "pr_lbl_TransactionMsg";
				strTableFields[19] = "pr_lbl_Relation_No";
				strTableFields[20] = "pr_lbl_Trx_Date_ORG";
				strTableFields[21] = "pr_lbl_O_CI_Name_ORG";
				strTableFields[22] = "pr_lbl_R_CI_Name_ORG";
				strTableFields[23] = "pr_lbl_Letter_Content";
				strTableFields[24] = "pr_lbl_KeToan";
				strTableFields[25] = "pr_lbl_KiemSoat";
				strTableFields[26] = "pr_lbl_ChuTaiKhoan";

				strTableFields[27] = "lblDienTraLoiTraSoat";
				strTableFields[28] = "lblSoDienTraLoi";
				strTableFields[29] = "txtSoDienTraLoi";
				strTableFields[30] = "KTCoTraLoi";
				strTableFields[31] = "txtNgayLapTL";
				strTableFields[32] = "txtGioLapTL";
				strTableFields[33] = "lblNoiDungTraLoi";
				strTableFields[34] = "txtNoiDungTraLoi";
				strTableFields[35] = "pr_lbl_Amount";
				strTableFields[36] = "pr_Amount";
				strTableFields[37] = "prMau08";
				strTableFields[38] = "prMau09";
				strTableFields[39] = "pr_SoButToan";
				strTableFields[40] = "pr_lbl_SoButToan";

				// intLoop pairs the nth result row with the nth key in alMSGKEY when rows are
				// marked as printed.
				int intLoop = 0;

				foreach (DataRow drMsg in ds.Tables[0].Rows)
				{
					// The reply, inquiry and original transaction are looked up again for each
					// result row, because the query returns only the reply's own columns.
					objTBLLETTER_MSGX = objTBLLETTER_MSGXModule.GetById(drMsg["ID"].ToString());

					strWHERE = "";
					strWHERE += " FROM TBLLETTER_MSG";
					strWHERE += " WHERE SERIAL_NO = '" + fcnSqlText(objTBLLETTER_MSGX.LET_SERIAL_NO) + "' ";
					strWHERE += "   AND TRX_DATE = '" + fcnSqlText(objTBLLETTER_MSGX.LET_TRX_DATE) + "' ";
					strWHERE += "   AND O_CI_ID = " + objTBLLETTER_MSGX.LET_O_CI_ID;
					lisTBLLETTER_MSG = objTBLLETTER_MSGModule.GetByQueryString(strWHERE);
					objTBLLETTER_MSG = lisTBLLETTER_MSG[0];

					strQuery = "SELECT *  FROM TBLTRANSACTIONMSG_ORG WHERE ";
					strQuery += " TRX_TYPE = '" + fcnSqlText(objTBLLETTER_MSG.TRX_TYPE_ORG) + "'";
					strQuery += " AND TRX_DATE = '" + fcnSqlText(objTBLLETTER_MSG.TRX_DATE_ORG) + "'";
					strQuery += " AND O_CI_ID = '" + fcnSqlText(objTBLLETTER_MSG.O_CI_ID_ORG) + "'";
					strQuery += " AND SERIAL_NO = '" + fcnSqlText(objTBLLETTER_MSG.SERIAL_NO_ORG) + "'";
					DataSet dsResult = objDAL.fcnExecQuery(strQuery);

					strMSGKEY_Year = dsResult.Tables[0].Rows[0]["MSG_KEY"].ToString();

					objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(strMSGKEY_Year);

					// The row's serial number is replaced with the answered inquiry's serial, so
					// the report shows the inquiry number.
					drMsg["SERIAL_NO"] = objTBLLETTER_MSG.SERIAL_NO;
					
					strTabledValue[0] = objTBLLETTER_MSG.SERIAL_NO;
					
					string strCreateTime_LM = objTBLLETTER_MSG.CREATE_TIME.ToString();
					// Only a 14-character CREATE_TIME is parsed and shown as dd/MM/yyyy HH:mm:ss;
					// any other length leaves both date parameters blank.
					if (strCreateTime_LM.Length == 14)
					{
						drMsg["CREATE_TIME"] = clsCommon.fcnDateExact(strCreateTime_LM).ToString("dd/MM/yyyy HH:mm:ss");
						strTabledValue[1] = clsCommon.fcnDateExact(strCreateTime_LM).ToString("dd/MM/yyyy HH:mm:ss");
					}
					else
					{
						strTabledValue[1] = "";
						strTabledValue[4] = "";
					}
					drMsg["O_CI_ID_NAME"] = clsCommon.fcnGetCIName_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
					strTabledValue[2] = clsCommon.fcnGetCIName_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
					
					strTabledValue[3] = objTBLLETTER_MSG.LETTER_CONTENT;

					drMsg["O_CI_ID_CODE"] = clsCommon.fcnGetCICode_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
					strTabledValue[5] = clsCommon.fcnGetCICode_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());

					strTabledValue[6] = objTBLLETTER_MSG.SERIAL_NO_ORG;

					
					DateTime objDate = clsCommon.fcnShortDateExact(objTBLLETTER_MSG.TRX_DATE_ORG);
					strTabledValue[7] = objDate.ToString("dd/MM/yyyy");

					drMsg["O_CI_ID_ORG_NAME"] = clsCommon.fcnGetCIName_ByCI_ID(objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString());
					drMsg["R_CI_ID_ORG_NAME"] = clsCommon.fcnGetCIName_ByCI_ID(objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString());
					drMsg["O_CI_CODE_ORG"] = clsCommon.fcnGetCICode_ByCI_ID(objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString());
					drMsg["R_CI_CODE_ORG"] = clsCommon.fcnGetCICode_ByCI_ID(objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString());

					strTabledValue[8] = clsCommon.fcnGetCIName_ByCI_ID(objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString());
					strTabledValue[9] = clsCommon.fcnGetCIName_ByCI_ID(objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString());
					strTabledValue[10] = clsCommon.fcnGetCICode_ByCI_ID(objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString());
					strTabledValue[11] = clsCommon.fcnGetCICode_ByCI_ID(objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString());
					
					
					// Entries 12 to 28 are localized labels from fcnGetMessage; several are
					// upper-cased for headings.
					strTabledValue[12] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
					strTabledValue[13] = clsCommon.fcnGetMessage("rptDienTraSoat").ToUpper();
					strTabledValue[14] = clsCommon.fcnGetMessage("rptSoDienTraSoat");
					strTabledValue[15] = clsCommon.fcnGetMessage("rptNgayGioLap");
					strTabledValue[16] = clsCommon.fcnGetMessage("rptGioLap");
					strTabledValue[17] = clsCommon.fcnGetMessage("rptNganHangGui");
					strTabledValue[18] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");
					strTabledValue[19] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
					strTabledValue[20] = clsCommon.fcnGetMessage("rptNgayGiaoDich");
					strTabledValue[21] = clsCommon.fcnGetMessage("rptNganHangGui");
					strTabledValue[22] = clsCommon.fcnGetMessage("rptNganHangNhan");

					// A trailing colon is removed from the label (for example "Content:" becomes
					// "Content"); an empty message makes Substring throw.
					string strNDYC = clsCommon.fcnGetMessage("rptNoiDungYeuCauTraSoat").Trim();
					if (strNDYC.Substring(strNDYC.Length - 1, 1) == ":")
					{
						strNDYC = strNDYC.Remove(strNDYC.Length - 1, 1);
					}
					strTabledValue[23] = strNDYC;

					strTabledValue[24] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
					strTabledValue[25] = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper();
					strTabledValue[26] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();

					strTabledValue[27] = clsCommon.fcnGetMessage("rptDienTraLoiTraSoat").ToUpper();
					strTabledValue[28] = clsCommon.fcnGetMessage("rptSoDienTraLoi");

					strTabledValue[37] = "TTLNH-08";
					strTabledValue[38] = "TTLNH-09";
					
					// A null RELATION_NO becomes an empty string instead of failing on ToString.
					strTabledValue[39] = objTBLTRANSACTIONMSG_ORG.RELATION_NO == null ? "" : objTBLTRANSACTIONMSG_ORG.RELATION_NO.ToString();
					strTabledValue[40] = clsCommon.fcnGetMessage("rptSoButToan").Trim();

					// Entry 30 set to "CoTraLoi" is the value the report receives in KTCoTraLoi;
					// entry 29 is the reply's serial, and entry 34 its text.
					if (objTBLLETTER_MSGX != null)
					{
						strTabledValue[30] = "CoTraLoi";
						strTabledValue[29] = objTBLLETTER_MSGX.SERIAL_NO;
						string strCreateTime = objTBLLETTER_MSGX.CREATE_TIME;
						if (strCreateTime.Length == 14)
						{
							strTabledValue[31] = clsCommon.fcnDateExact(strCreateTime).ToString("dd/MM/yyyy HH:mm:ss");
						}
						else
						{
							strTabledValue[31] = "";
							strTabledValue[32] = "";
						}
						strTabledValue[34] = objTBLLETTER_MSGX.LETTER_CONTENT;
					}

					string strNDTS = clsCommon.fcnGetMessage("rptNoiDungTraLoi").Trim();
					if (strNDTS.Substring(strNDTS.Length - 1, 1) == ":")
					{
						strNDTS = strNDTS.Remove(strNDTS.Length - 1, 1);
					}
					strTabledValue[33] = strNDTS;
					strTabledValue[35] = clsCommon.fcnGetMessage("GWRpt016");
					// Unlike the two labels above, this one must end in a colon, and one is
					// appended when missing.
					if (strTabledValue[35].Trim().Substring(strTabledValue[35].Trim().Length - 1, 1) != ":")
						strTabledValue[35] += ":";

					drMsg["AMOUNT"] = clsCommon.fcnFomatAmount(objTBLTRANSACTIONMSG_ORG.AMOUNT);
					
					strTabledValue[36] = clsCommon.fcnFomatAmount(objTBLTRANSACTIONMSG_ORG.AMOUNT);

					// Every parameter still null becomes an empty string, so the report gets a
					// value for all 41 names.
					for (int i = 0; i < strTabledValue.Length; i++)
					{
						if (strTabledValue[i] == null)
						{
							strTabledValue[i] = "";
						}
					}
					// Marks the reply as printed in the not-printed view; in the printed view the
					// call returns without changes.
					subUpdatePrinterTBLLETTER_MSGX(alMSGKEY[intLoop].ToString());
					intLoop++;
				}

				// The parameter arrays are reused for every row, so the values stored in Session
				// are those of the last row processed; the data set carries the per-row columns.
				ds.Tables[0].AcceptChanges();
				Session["Data"] = ds;
				Session["TenBaoCao"] = "rptTaoLenhTraSoat_1.rpt";
				Session["TenPara"] = strTableFields;
				Session["GiaTriPara"] = strTabledValue;
				Session["BACKURL"] = Request.Url.AbsoluteUri;
				// Passing false does not end the response, so fcnPrint goes on to re-run the list
				// before the redirect is sent.
				Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", false);
			}
			catch (Exception ex)
			{
				// The error is logged with its message and thrown again to the caller.
				clsCommon.fcnWriteLogFileBankCode("InGiayBao.fcnPrint", ex.Message);
				throw ex;
			}
		}
		private void subPrint()
		{
			try
			{
				// Prints ticked inquiries. For outgoing inquiries the original transaction is
				// marked and re-signed; for incoming inquiries the letter itself is marked. The
				// flow otherwise matches PrintLETTER_MSGX: check MAC, query again, fill parameters
				// per row, redirect.
				ArrayList alMSGKEY = new ArrayList();
				string strWHERE = "";
				string strIn = "";
				string strOut = "";
				string strMSGKEY = "";
				string strMSGKEY_Year = "";
				string strInYear = "";
				bool bl04A = false;
				string strQuery = "";


				clsDAL objDAL = new clsDAL();

				TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new TBLTRANSACTIONMSG_ORGModule();
				TBLTRANSACTIONMSG_ORG objTBLTRANSACTIONMSG_ORG;

				TBLLETTER_MSGModule objTBLLETTER_MSGModule = new TBLLETTER_MSGModule();
				TBLLETTER_MSG objTBLLETTER_MSG = null;

				TBLLETTER_MSGXModule objTBLLETTER_MSGXModule = new TBLLETTER_MSGXModule();
				TBLLETTER_MSGX objTBLLETTER_MSGX = null;

				foreach (GridViewRow dr in grvInYeuCauTraSoat.Rows)
				{
					HtmlInputCheckBox cb = (HtmlInputCheckBox)dr.FindControl("chkOne");
					if (cb.Checked)
					{
						strMSGKEY = grvInYeuCauTraSoat.DataKeys[dr.RowIndex]["ID"].ToString();

						// A reply key is first mapped to the inquiry it answers; otherwise the
						// ticked key is the inquiry's own MSG_KEY.
						if (rdbTraLoiTraSoat.Checked)
						{
							objTBLLETTER_MSGX = objTBLLETTER_MSGXModule.GetById(strMSGKEY);
							if (objTBLLETTER_MSGX == null)
							{
								Error = "Không tồn tại lệnh trả lời tra soát id:" + strMSGKEY;
								return;
							}
							strWHERE += " FROM TBLLETTER_MSG";
							strWHERE += " WHERE SERIAL_NO = '" + fcnSqlText(objTBLLETTER_MSGX.LET_SERIAL_NO) + "' ";
							strWHERE += "   AND TRX_DATE = '" + fcnSqlText(objTBLLETTER_MSGX.LET_TRX_DATE) + "' ";
							strWHERE += "   AND O_CI_ID = " + objTBLLETTER_MSGX.LET_O_CI_ID;
							List<TBLLETTER_MSG> lisTBLLETTER_MSG = objTBLLETTER_MSGModule.GetByQueryString(strWHERE);
							if (lisTBLLETTER_MSG.Count == 0)
							{
								Error = "Không tồn tại lệnh tra soát gốc serial_no: " + objTBLLETTER_MSGX.LET_SERIAL_NO;
								return;
							}
							objTBLLETTER_MSG = lisTBLLETTER_MSG[0];
						}
						else
						{
							// A missing inquiry stores the message in Error and returns before
							// anything is printed or marked.
							objTBLLETTER_MSG = objTBLLETTER_MSGModule.GetById(strMSGKEY);
							if (objTBLLETTER_MSG == null)
							{
								Error = "Không tồn tại lệnh trả lời tra soát id:" + strMSGKEY;
								return;
							}
						}

						strQuery = "SELECT *  FROM TBLTRANSACTIONMSG_ORG WHERE ";
						strQuery += " TRX_TYPE = '" + fcnSqlText(objTBLLETTER_MSG.TRX_TYPE_ORG) + "'";
						strQuery += " AND TRX_DATE = '" + fcnSqlText(objTBLLETTER_MSG.TRX_DATE_ORG) + "'";
						strQuery += " AND O_CI_ID = '" + fcnSqlText(objTBLLETTER_MSG.O_CI_ID_ORG) + "'";
						strQuery += " AND SERIAL_NO = '" + fcnSqlText(objTBLLETTER_MSG.SERIAL_NO_ORG) + "'";
						DataSet dsResult = objDAL.fcnExecQuery(strQuery);
						// Key and date of the original transaction; its MAC decides whether the
						// row is kept.
						strMSGKEY_Year = dsResult.Tables[0].Rows[0]["MSG_KEY"].ToString();
						strInYear = dsResult.Tables[0].Rows[0]["TRX_DATE"].ToString();
						objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(strMSGKEY_Year);
						bl04A = clsCommon.fcnCheckMAC(objTBLTRANSACTIONMSG_ORG);
						if (bl04A == true)
						{
							strOut = strOut + ",'" + fcnSqlText(strMSGKEY) + "'";
							strIn = strIn + ",'" + fcnSqlText(strInYear) + "'";
							// Outgoing inquiries keep the original transaction's key, because
							// their printed flag lives there; incoming inquiries keep the letter
							// key.
							if (rdbTraSoatDi.Checked)
							{
								alMSGKEY.Add(strMSGKEY_Year);
							}
							else
							{
								alMSGKEY.Add(strMSGKEY);
							}
						}
					}
				}

				// Same comma stripping as in PrintLETTER_MSGX: ",'K1'" becomes "'K1'".
				strOut = strOut.Substring(1);
				strIn = strIn.Substring(1);

				// Repeats the outgoing list query (join on the four original keys, printed flag on
				// the original transaction, sending bank, response code ending in 000) for the
				// kept keys only.
				if (rdbTraSoatDi.Checked)
				{
					strWHERE = "SELECT tbl.SERIAL_NO,'' as RELATION_NO, '' as CREATE_TIME, '' as TRX_DATE_ORG, ";
					strWHERE += "'' as O_CI_ID,'' as TRX_DATE_ORG,tbl.MSG_KEY AS ID,'' as LETTER_CONTENT_X, tbl.letter_content, ";
					strWHERE += "0 as AMOUNT,'' as O_CI_ID_ORG_NAME,'' as R_CI_ID_ORG_NAME, tbl.TRX_TYPE,tbl.CREATE_TIME,  ";
					strWHERE += "'' as O_CI_ID_CODE,'' as O_CI_ID_NAME, '' as O_CI_CODE_ORG, '' as R_CI_CODE_ORG  ";
					strWHERE += "FROM TBLLETTER_MSG tbl ";
					strWHERE += "INNER JOIN TBLTRANSACTIONMSG_ORG tblTrans ON tbl.TRX_TYPE_ORG =tblTrans.TRX_TYPE ";
					strWHERE += "AND tbl.TRX_DATE_ORG =tblTrans.TRX_DATE AND tbl.O_CI_ID_ORG =tblTrans.O_CI_ID ";
					strWHERE += "AND tbl.SERIAL_NO_ORG = tblTrans.Serial_No ";
					strWHERE += "INNER JOIN TBLCI_LIST tblCI ON tbl.R_CI_ID = tblCI.CI_ID ";
					strWHERE += "WHERE tbl.TRX_TYPE IN ('106001', '206001') AND tbl.TRX_DATE IN (" + strIn + ") ";
					if (rdbNoPrint.Checked)
					{
						strWHERE += "AND SUBSTR(tblTrans.TRX_STATUS, 11, 1) = '0' AND tblTrans.O_CI_ID = '" + Application["gstrCI_ID"].ToString() + "' ";
					}
					else
					{
						strWHERE += "AND SUBSTR(tblTrans.TRX_STATUS, 11, 1) <> '0' AND tblTrans.O_CI_ID = '" + Application["gstrCI_ID"].ToString() + "' ";
					}
					strWHERE += "AND tbl.RESPONSE_CODE LIKE '%000' and tbl.Msg_Key IN (" + strOut + ") ";
				}
				else if (rdbTraSoatDen.Checked)
				{
					// Repeats the incoming list query for the kept keys: printed flag on the
					// letter and this bank as receiver.
					strWHERE = "SELECT tbl.SERIAL_NO,'' as RELATION_NO, '' as CREATE_TIME, '' as TRX_DATE_ORG, ";
					strWHERE += "'' as O_CI_ID,'' as TRX_DATE_ORG,tbl.MSG_KEY AS ID,'' as LETTER_CONTENT_X, tbl.letter_content, ";
					strWHERE += "0 as AMOUNT,'' as O_CI_ID_ORG_NAME,'' as R_CI_ID_ORG_NAME, tbl.TRX_TYPE,tbl.CREATE_TIME,  ";
					strWHERE += "'' as O_CI_ID_CODE,'' as O_CI_ID_NAME, '' as O_CI_CODE_ORG, '' as R_CI_CODE_ORG  ";
					strWHERE += "FROM TBLLETTER_MSG tbl ";
					strWHERE += "INNER JOIN TBLCI_LIST tblCI ON tbl.O_CI_ID = tblCI.CI_ID ";
					strWHERE += "INNER JOIN TBLSERVICE_LIST tblserv ON tbl.TRX_TYPE = tblserv.TRX_TYPE ";
					strWHERE += "WHERE tbl.TRX_TYPE IN ('101001', '105003', '106001', '302009', '206001', '105001', '209001','201001', '109001', '109003', '209002', '205001', '209003', '105004','205003', '302007', '106002', '109002', '205004', '206002') AND tbl.TRX_DATE IN (" + strIn + ") ";
					if (rdbNoPrint.Checked)
					{
						strWHERE += "AND SUBSTR(tbl.TRX_STATUS, 11, 1) = '0' AND tbl.R_CI_ID = '" + Application["gstrCI_ID"].ToString() + "' ";
					}
					else
					{
						strWHERE += "AND SUBSTR(tbl.TRX_STATUS, 11, 1) <> '0' AND tbl.R_CI_ID = '" + Application["gstrCI_ID"].ToString() + "' ";
					}
					strWHERE += "AND tbl.Msg_Key IN (" + strOut + ") ";
				}

				if (objDAL.DataBaseType == eDataBaseType.MSSQL) strWHERE = strWHERE.Replace("SUBSTR(", "SUBSTRING(");
				DataSet ds = new DataSet();
				ds = objDAL.fcnExecQuery(strWHERE);

				string[] strTableFields = new string[41];
				string[] strTabledValue = new string[41];
				strTableFields[0] = "pr_LM_SerialNo";
				strTableFields[1] = "pr_LM_TrxDate";
				strTableFields[4] = "pr_LM_TrxDate2";
				strTableFields[2] = "pr_LM_OCIName";
				strTableFields[3] = "pr_LM_LetterContent";
				strTableFields[5] = "pr_LM_OCIID";

				strTableFields[6] = "pr_ORG_RelationNo";
				strTableFields[7] = "pr_ORG_TrxDate";
				strTableFields[8] = "pr_ORG_OCIName";
				strTableFields[9] = "pr_ORG_RCIName";
				strTableFields[10] = "pr_ORG_OCIID";
				strTableFields[11] = "pr_ORG_RCIID";
				strTableFields[12] = "pr_lbl_O_CI_Name";

				strTableFields[13] = "pr_lbl_Report_Title";
				strTableFields[14] = "pr_lbl_Serial_No_LM";
				strTableFields[15] = "pr_lbl_Trx_Date_LM";
				strTableFields[16] = "pr_lbl_Trx_Date_2_LM";
				strTableFields[17] = "pr_lbl_R_CI_Name_LM";
				strTableFields[18] = "pr_lbl_TransactionMsg";
				strTableFields[19] = "pr_lbl_Relation_No";
				strTableFields[20] = "pr_lbl_Trx_Date_ORG";
				strTableFields[21] = "pr_lbl_O_CI_Name_ORG";
				strTableFields[22] = "pr_lbl_R_CI_Name_ORG";
				strTableFields[23] = "pr_lbl_Letter_Content";
				strTableFields[24] = "pr_lbl_KeToan";
				strTableFields[25] = "pr_lbl_KiemSoat";
				strTableFields[26] = "pr_lbl_ChuTaiKhoan";

				strTableFields[27] = "lblDienTraLoiTraSoat";
				strTableFields[28] = "lblSoDienTraLoi";
				strTableFields[29] = "txtSoDienTraLoi";
				strTableFields[30] = "KTCoTraLoi";
				strTableFields[31] = "txtNgayLapTL";
				strTableFields[32] = "txtGioLapTL";
				strTableFields[33] = "lblNoiDungTraLoi";
				strTableFields[34] = "txtNoiDungTraLoi";
				strTableFields[35] = "pr_lbl_Amount";
				strTableFields[36] = "pr_Amount";
				strTableFields[37] = "prMau08";
				strTableFields[38] = "prMau09";
				strTableFields[39] = "pr_SoButToan";
				strTableFields[40] = "pr_lbl_SoButToan";

				int intLoop = 0;

				foreach (DataRow drMsg in ds.Tables[0].Rows)
				{
					// The result's ID is the inquiry key, which leads back to its original
					// transaction by the four ORG keys.
					objTBLLETTER_MSG = objTBLLETTER_MSGModule.GetById(drMsg["ID"].ToString());					
					
					strQuery = "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE ";
					strQuery += " TRX_TYPE = '" + fcnSqlText(objTBLLETTER_MSG.TRX_TYPE_ORG) + "'";
					strQuery += " AND TRX_DATE = '" + fcnSqlText(objTBLLETTER_MSG.TRX_DATE_ORG) + "'";
					strQuery += " AND O_CI_ID = '" + fcnSqlText(objTBLLETTER_MSG.O_CI_ID_ORG) + "'";
					strQuery += " AND SERIAL_NO = '" + fcnSqlText(objTBLLETTER_MSG.SERIAL_NO_ORG) + "'";
					DataSet dsResult = objDAL.fcnExecQuery(strQuery);

					strMSGKEY_Year = dsResult.Tables[0].Rows[0]["MSG_KEY"].ToString();

					objTBLTRANSACTIONMSG_ORG = objTBLTRANSACTIONMSG_ORGModule.GetById(strMSGKEY_Year);

					// The reply to this inquiry is looked up by the inquiry's serial number,
					// sending bank, date and type. When none is found, objTBLLETTER_MSGX and the
					// reply fields are cleared.
					strWHERE = " FROM TBLLETTER_MSGX WHERE ";
					strWHERE += " LET_SERIAL_NO='" + fcnSqlText(objTBLLETTER_MSG.SERIAL_NO) + "'";
					strWHERE += " AND LET_O_CI_ID='" + fcnSqlText(objTBLLETTER_MSG.O_CI_ID) + "'";
					strWHERE += " AND LET_TRX_DATE='" + fcnSqlText(objTBLLETTER_MSG.TRX_DATE) + "'";
					strWHERE += " AND LET_TRX_TYPE='" + fcnSqlText(objTBLLETTER_MSG.TRX_TYPE) + "'";

					List<TBLLETTER_MSGX> lstTBLLETTER_MSGX = objTBLLETTER_MSGXModule.GetByQueryString(strWHERE);
					if (lstTBLLETTER_MSGX.Count != 0)
						objTBLLETTER_MSGX = lstTBLLETTER_MSGX[0];
					else
					{
						objTBLLETTER_MSGX = null;
						strTabledValue[29] = strTabledValue[30] = strTabledValue[31] = strTabledValue[32] = strTabledValue[34] = "";
					}


					// For inquiries the row keeps the letter's own serial number.
					drMsg["SERIAL_NO"] = objTBLLETTER_MSG.SERIAL_NO;
					strTabledValue[0] = objTBLLETTER_MSG.SERIAL_NO;



					// A 14-character creation time fills both date parameters 1 and 4; any other
					// length leaves both blank.
					string strCreateTime_LM = objTBLLETTER_MSG.CREATE_TIME.ToString();
					if (strCreateTime_LM.Length == 14)
					{
						strTabledValue[1] = clsCommon.fcnDateExact(strCreateTime_LM).ToString("dd/MM/yyyy HH:mm:ss");
						strTabledValue[4] = clsCommon.fcnDateExact(strCreateTime_LM).ToString("dd/MM/yyyy HH:mm:ss");
					}
					else
					{
						strTabledValue[1] = "";
						strTabledValue[4] = "";
					}
					drMsg["O_CI_ID_NAME"] = clsCommon.fcnGetCIName_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
					strTabledValue[2] = clsCommon.fcnGetCIName_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
					strTabledValue[3] = objTBLLETTER_MSG.LETTER_CONTENT;

					drMsg["O_CI_ID_CODE"] = clsCommon.fcnGetCICode_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
					strTabledValue[5] = clsCommon.fcnGetCICode_ByCI_ID(objTBLLETTER_MSG.O_CI_ID.ToString());
					strTabledValue[6] = objTBLLETTER_MSG.SERIAL_NO_ORG;

					DateTime objDate = clsCommon.fcnShortDateExact(objTBLLETTER_MSG.TRX_DATE_ORG);
					strTabledValue[7] = objDate.ToString("dd/MM/yyyy");

					drMsg["O_CI_ID_ORG_NAME"] = clsCommon.fcnGetCIName_ByCI_ID(objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString());
					drMsg["R_CI_ID_ORG_NAME"] = clsCommon.fcnGetCIName_ByCI_ID(objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString());
					drMsg["O_CI_CODE_ORG"] = clsCommon.fcnGetCICode_ByCI_ID(objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString());
					drMsg["R_CI_CODE_ORG"] = clsCommon.fcnGetCICode_ByCI_ID(objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString());

					strTabledValue[8] = clsCommon.fcnGetCIName_ByCI_ID(objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString());
					strTabledValue[9] = clsCommon.fcnGetCIName_ByCI_ID(objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString());
					strTabledValue[10] = clsCommon.fcnGetCICode_ByCI_ID(objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString());
					strTabledValue[11] = clsCommon.fcnGetCICode_ByCI_ID(objTBLTRANSACTIONMSG_ORG.R_CI_ID.ToString());

					strTabledValue[12] = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper();
					strTabledValue[13] = clsCommon.fcnGetMessage("rptDienTraSoat").ToUpper();
					strTabledValue[14] = clsCommon.fcnGetMessage("rptSoDienTraSoat");
					strTabledValue[15] = clsCommon.fcnGetMessage("rptNgayGioLap");
					strTabledValue[16] = clsCommon.fcnGetMessage("rptGioLap");
					strTabledValue[17] = clsCommon.fcnGetMessage("rptNganHangGui");
					strTabledValue[18] = clsCommon.fcnGetMessage("rptThongTinGiaoDichGoc");
					strTabledValue[19] = clsCommon.fcnGetMessage("rptSoHieuGiaoDich");
					strTabledValue[20] = clsCommon.fcnGetMessage("rptNgayGiaoDich");
					strTabledValue[21] = clsCommon.fcnGetMessage("rptNganHangGui");
					strTabledValue[22] = clsCommon.fcnGetMessage("rptNganHangNhan");
					string strNDYC = clsCommon.fcnGetMessage("rptNoiDungYeuCauTraSoat").Trim();
					if (strNDYC.Substring(strNDYC.Length - 1, 1) == ":")
					{
						strNDYC = strNDYC.Remove(strNDYC.Length - 1, 1);
					}
					strTabledValue[23] = strNDYC;

					strTabledValue[24] = clsCommon.fcnGetMessage("rptKeToan").ToUpper();
					strTabledValue[25] = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper();
					strTabledValue[26] = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper();

					strTabledValue[27] = clsCommon.fcnGetMessage("rptDienTraLoiTraSoat").ToUpper();
					strTabledValue[28] = clsCommon.fcnGetMessage("rptSoDienTraLoi");
					string strNDTS = clsCommon.fcnGetMessage("rptNoiDungTraLoi").Trim();
					if (strNDTS.Substring(strNDTS.Length - 1, 1) == ":")
					{
						strNDTS = strNDTS.Remove(strNDTS.Length - 1, 1);
					}
					strTabledValue[33] = strNDTS;
					strTabledValue[35] = clsCommon.fcnGetMessage("GWRpt016");
					if (strTabledValue[35].Trim().Substring(strTabledValue[35].Trim().Length - 1, 1) != ":")
						strTabledValue[35] += ":";

					// The amount comes from the original transaction and is formatted with
					// fcnFomatAmount for the data set and for parameter 36.
					drMsg["AMOUNT"] = clsCommon.fcnFomatAmount(objTBLTRANSACTIONMSG_ORG.AMOUNT);

					strTabledValue[36] = clsCommon.fcnFomatAmount(objTBLTRANSACTIONMSG_ORG.AMOUNT);

					strTabledValue[37] = "TTLNH-08";
					strTabledValue[38] = "TTLNH-09";
					strTabledValue[39] = objTBLTRANSACTIONMSG_ORG.RELATION_NO == null ? "" : objTBLTRANSACTIONMSG_ORG.RELATION_NO.ToString();

					if (objTBLLETTER_MSGX != null)
					{
						strTabledValue[29] = objTBLLETTER_MSGX.SERIAL_NO;
						strTabledValue[30] = "CoTraLoi";
						string strCreateTime = objTBLLETTER_MSGX.CREATE_TIME;
						if (strCreateTime.Length == 14)
						{
							strTabledValue[31] = clsCommon.fcnDateExact(strCreateTime).ToString("dd/MM/yyyy HH:mm:ss");
						}
						else
						{
							strTabledValue[31] = "";
							strTabledValue[32] = "";
						}
						strTabledValue[34] = objTBLLETTER_MSGX.LETTER_CONTENT;
					}
					strTabledValue[40] = clsCommon.fcnGetMessage("rptSoButToan").Trim();

					for (int i = 0; i < strTabledValue.Length; i++)
					{
						if (strTabledValue[i] == null)
						{
							strTabledValue[i] = "";
						}
					}
					// intLoop matches the result row to alMSGKEY. Outgoing inquiries re-sign the
					// original transaction through subUpdatePrinter; incoming inquiries update the
					// letter status only.
					if (rdbTraSoatDi.Checked)
					{						
						subUpdatePrinter(alMSGKEY[intLoop].ToString());
					}
					else
					{
						subUpdatePrinterTBLLETTER_MSG(alMSGKEY[intLoop].ToString());
					}
					intLoop++;
				}
				ds.Tables[0].AcceptChanges();
				Session["Data"] = ds;
				Session["TenBaoCao"] = "rptTaoLenhTraSoat_1.rpt";
				Session["TenPara"] = strTableFields;
				Session["GiaTriPara"] = strTabledValue;
				Session["BACKURL"] = Request.Url.AbsoluteUri;
				// Without the false argument the redirect ends the current response.
				Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx");
			}
			catch (Exception ex)
			{
				// Logged under a different log routine than the reply path, then thrown again.
				clsCommon.fcnWriteLogFile("InYeuCauTraSoat.subPrint", ex.Message);
				throw ex;
			}
		}
		#endregion
		private static string fcnSqlText(object i_objValue)
		{
			// Converts any value to text and doubles single quotes for a SQL literal; for example
			// O'B becomes O''B, and null becomes an empty string through Convert.ToString.
			return Convert.ToString(i_objValue).Replace("'", "''");
		}
		private String Error
		{
			get { return this.MessageError; }
			set
			{
				// Setting a non-empty message sets Success to true; an empty string sets it to
				// false.
				Success = value != "";
				this.MessageError = value;
			}
		}
		#region Updates the user interface
		//---------------------------------------------------------------------------------
		private void fcnUpdateUI()
		{
			// Both print items are disabled after any filter change, so printing needs a fresh
			// inquiry that matches the filters now on screen.
			Menu1.Items[1].Enabled = false;
			Menu1.Items[2].Enabled = false;
		}
		//---------------------------------------------------------------------------------
		#endregion

		#region WebForm Events
		//---------------------------------------------------------------------------------
		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Created on every request, postbacks included, before anything else runs.
			m_objCITADSession = new CITADSession("TAO_LENH_TRA_SOAT");

			//Binding Script Manager to MessageBox user File
			MessageBox1.ScriptManager1 = ScriptManager1;

			if (!this.Page.IsPostBack)
			{
				//Set grid size
				grvInYeuCauTraSoat.PageSize = clsCommon.fcnGetGRID_SIZE();
				// The first load queries page 0 with the default filters; page size comes from
				// fcnGetGRID_SIZE.
				fncQuery(0);

				//set check ngày tháng
				chkTuNgay.Checked = false;
				chkDenNgay.Checked = false;
				dtpTuNgay.Enabled = false;
				dtpDenNgay.Enabled = false;

				// The bank date is stored as yyyyMMdd and rearranged to dd/MM/yyyy, the format
				// fncQuery parses: characters 6-7 are the day, 4-5 the month and 0-3 the year.
				dtpTuNgay.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);
				dtpDenNgay.Text = Application["gstrCI_Date"].ToString().Substring(6, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(4, 2) + "/" + Application["gstrCI_Date"].ToString().Substring(0, 4);

				// The menu is disabled again after the first query, so the user must press inquiry
				// before printing.
				fcnUpdateUI();
			}
		}
		//---------------------------------------------------------------------------------
		private void Page_PreLoad(object sender, EventArgs e)
		{
			try
			{
				// Access to the page requires 84 in the user's menu access list.
				int intModule = 84;
				// Wrapping the list in commas allows whole-entry matches only: ",1,184,28," does
				// not contain ",84,", so 184 does not grant access.
				String grantMenu = "," + clsCommon.fcnGetMenuAccess((String)Session["gstrLoginID"]) + ",";
				if (!grantMenu.Contains("," + intModule + ","))
				{
					Response.Redirect("~/Default.aspx");
				}

			}
			catch (Exception)
			{

				// Any failure of the check, such as a missing login in Session, also sends the
				// user to the default page.
				Response.Redirect("~/Default.aspx");
			}
		}
		//---------------------------------------------------------------------------------
		// Menu events
		//---------------------------------------------------------------------------------
		protected void Menu1_MenuItemClick(object sender, System.Web.UI.WebControls.MenuEventArgs e)
		{
			// Print and reprint both go through fcnPrint; inquiry re-runs the list from page 0;
			// close returns to the default page without ending the response.
			switch (e.Item.Value.ToString())
			{
				case "mnuClose":
					Response.Redirect("~/Default.aspx", false);
					break;
				case "mnuPrint":
					fcnPrint(true);
					break;
				case "mnuReprint":
					fcnPrint(false);
					break;
				case "mnuIquiry":
					this.fncQuery(0);
					break;
			}
		}
		//---------------------------------------------------------------------------------
		// date post back events
		//---------------------------------------------------------------------------------
		protected void dtpNgayGD_TextChanged(object sender, EventArgs e)
		{
			// Changing a date only disables printing; the list is refreshed when the user presses
			// inquiry.
			fcnUpdateUI();
		}
		//---------------------------------------------------------------------------------
		// chang radio buttons chang checked
		//---------------------------------------------------------------------------------
		protected void rdbTraSoatDi_CheckedChanged(object sender, EventArgs e)
		{
			fcnUpdateUI();
		}
		//---------------------------------------------------------------------------------
		protected void rdbTraLoiTraSoat_CheckedChanged(object sender, EventArgs e)
		{
			fcnUpdateUI();
		}
		//---------------------------------------------------------------------------------
		protected void rdbTraSoatDen_CheckedChanged(object sender, EventArgs e)
		{
			fcnUpdateUI();
		}
		//---------------------------------------------------------------------------------
		protected void rdbNoPrint_CheckedChanged(object sender, EventArgs e)
		{
			fcnUpdateUI();
		}
		//---------------------------------------------------------------------------------
		protected void rdbPrinted_CheckedChanged(object sender, EventArgs e)
		{
			fcnUpdateUI();
		}

		//---------------------------------------------------------------------------------
		// grid events
		//---------------------------------------------------------------------------------
		protected void grvInYeuCauTraSoat_PageIndexChanging(object sender, System.Web.UI.WebControls.GridViewPageEventArgs e)
		{
			// The grid keeps no data between requests, so each page change runs the query again
			// for the new page.
			this.grvInYeuCauTraSoat.PageIndex = e.NewPageIndex;
			this.fncQuery(e.NewPageIndex);
		}
		//---------------------------------------------------------------------------------
		protected void grvInYeuCauTraSoat_RowDataBound(object sender, System.Web.UI.WebControls.GridViewRowEventArgs e)
		{
			if (e.Row.RowType == DataControlRowType.DataRow)
			{
				// Each data row carries its MSG_KEY as an HTML attribute and calls client hover
				// handlers to change its colour.
				e.Row.Attributes.Add("msg_key", DataBinder.Eval(e.Row.DataItem, "MSG_KEY").ToString());
				e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);");
				e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);");
			}
		}

		protected void grvInYeuCauTraSoat_Sorting(object sender, System.Web.UI.WebControls.GridViewSortEventArgs e)
		{
			// Clicking the column that is already sorted ascending switches it to descending. On
			// the first sort the expression comparison fails, so the direction cast is never
			// reached while ViewState is empty.
			if (e.SortExpression == (String)this.ViewState["_SortExpression"] && (SortDirection)this.ViewState["_SortDirection"] == SortDirection.Ascending)
			{
				e.SortDirection = SortDirection.Descending;
			}

			// Check SortExpression to set DataType for column
			this.ViewState["_ConvertToNumber"] = false;
			// Only AMOUNT is flagged for numeric ordering; every other column keeps
			// _ConvertToNumber false.
			if (e.SortExpression == "AMOUNT")
			{
				this.ViewState["_ConvertToNumber"] = true;
			}

			// Saved for CitadSortGrid.OrderString, which fncQuery reads to build the ORDER BY.
			this.ViewState["_SortDirection"] = e.SortDirection;
			this.ViewState["_SortExpression"] = e.SortExpression;
			fncQuery(grvInYeuCauTraSoat.PageIndex);
		}

		protected void chkTuNgay_CheckedChanged(object sender, EventArgs e)
		{
			// The date box can only be edited while its checkbox is ticked; fncQuery reads the box
			// only when the checkbox is ticked.
			if (chkTuNgay.Checked)
			{
				dtpTuNgay.Enabled = true;
			}
			else
			{
				dtpTuNgay.Enabled = false;
			}
		}
		protected void chkDenNgay_CheckedChanged(object sender, EventArgs e)
		{
			if (chkDenNgay.Checked)
			{
				dtpDenNgay.Enabled = true;
			}
			else
			{
				dtpDenNgay.Enabled = false;
			}
		}
		//---------------------------------------------------------------------------------
		// change language
		protected override void InitializeCulture()
		{
			try
			{
				if (Session["gstrLanguage"] != null)
				{
					// The culture comes from the session language name; an unknown name makes the
					// CultureInfo constructor throw.
					String selectedLanguage = (string)Session["gstrLanguage"];
					System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(selectedLanguage);

					System.Threading.Thread.CurrentThread.CurrentCulture = ci;
					System.Threading.Thread.CurrentThread.CurrentUICulture = ci;

				}
				// Both the formatting culture and the UI culture are set before the base call, so
				// localized resources and formats follow the session language.
				base.InitializeCulture();

			}
			catch (Exception ex)
			{
				// Any failure is thrown again as a new Exception that keeps only the original
				// message.
				throw new Exception(ex.Message);
			}

		}
		//---------------------------------------------------------------------------------
		#endregion
	}
}
