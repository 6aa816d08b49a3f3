/*
 * Part of the gateway monitoring page that fills three grids from the gateway database through
 * clsDataAccess: incoming transactions of one date, outgoing result files of that date, and the
 * transactions inside the selected result file. Each loader builds SQL text from txtDate, header
 * filter textboxes or Session values, runs it, adds one blank row when the result is empty so the
 * grid still renders its header, then rewrites codes in the rows as names in the Session language.
 * Session keys carry page indexes, the selected file and filter text across postbacks. Paging
 * handlers store the new index in Session before reloading, and selecting a transaction stores its
 * keys in Session and redirects to the detail view.
 */
using System;
using System.Data;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Text.RegularExpressions;

using CITAD.Common;
using CITAD.Data;
using BRIVANEX.PREFIX;
using CIGATEWAY;

namespace CITAD.Modules.CIGATEWAY_Monitoring.Web
{
	public partial class frmCIGateWayProc : System.Web.UI.Page
	{
		#region Load Information
		/// <summary>
		/// Lists the incoming transactions of the date in txtDate with check code 05, 06 or 07. The
		/// passed where text is cleared at once, so filters come only from the grid's header
		/// textboxes and the radio buttons.
		/// </summary>
		private void subLoadInTrans_DB(string i_strWhereForm, int i_intPageIndex)
		{
			clsDataAccess clsDataAccess1 = new clsDataAccess();
			string TCICODE = "";
			TBLCI_LISTModule clsCIModule = new TBLCI_LISTModule();
			CITAD.Core.Domain.TBLCI_LIST clsCIIF = new CITAD.Core.Domain.TBLCI_LIST();
			// The own bank's CI code is looked up by the BANK_ID environment value; long.Parse
			// throws if that value is not a number, and TCICODE stays "" when no record is found.
			clsCIIF = (CITAD.Core.Domain.TBLCI_LIST)clsCIModule.GetById(long.Parse(CITAD.Common.clsCommon.fcnGetENVControl("BANK_ID").ToString()));
			if (clsCIIF != null)
			{
				TCICODE = clsCIIF.CI_CODE;
			}
			string sqlIncomingFile = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, O_CI_CODE, CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE " +
									 "FROM TBLSERVICE_LIST  service " +
									 "JOIN TBLTRANSACTIONMSG_GTW  trans " +
									 " ON service.TRX_TYPE = trans.TRX_TYPE " +
									 " WHERE trans.TRX_DATE = '" + DateToString(txtDate.Text).Replace("'", "''") + "' AND " +
									 " CHECK_CODE  IN ('05','06','07') "
									 ;

			i_strWhereForm = "";
			//lấy key tìm kiếm trên grid
			string strSERIAL_NO = "";
			string strRELATION_NO = "";
			string strO_CI_CODE = "";
			string strAMT = "";
			// The header row exists only when the grid already has rows, so on a first load no
			// text filter applies. Session filter text is copied into the header textboxes first,
			// so the reads that follow see the last saved filters.
			if (grvIncomingProcessByDB.Rows.Count > 0)
			{
				if (Session["SerianNo_IncomingProcessByDB"] != null)
				{
					((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["SerianNo_IncomingProcessByDB"].ToString();                     
				}

				if (Session["RelationNo_IncomingProcessByDB"] != null)
				{
					((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text = Session["RelationNo_IncomingProcessByDB"].ToString(); 
				}

				if (Session["OCICODE_IncomingProcessByDB"] != null)
				{
					((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["OCICODE_IncomingProcessByDB"].ToString();
 
				}

				if (Session["Amount_IncomingProcessByDB"] != null)
				{
					((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text = Session["Amount_IncomingProcessByDB"].ToString();
 
				}
			}
			if (grvIncomingProcessByDB.Rows.Count > 0)
			{
				strSERIAL_NO = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text;
				strRELATION_NO = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text;
				strO_CI_CODE = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text;
				strAMT = ((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text;
				// A value holding a single quote is skipped, not escaped. For example, serial
				// "AB'1" adds no serial condition and the list is not narrowed by it.
				if (strSERIAL_NO != "" && strSERIAL_NO.IndexOf("'") < 0)
				{
					i_strWhereForm = i_strWhereForm + " AND SERIAL_NO LIKE '%" + strSERIAL_NO + "%' ";
				}
				if (strRELATION_NO != "" && strRELATION_NO.IndexOf("'") < 0)
				{
					i_strWhereForm = i_strWhereForm + " AND RELATION_NO LIKE '%" + strRELATION_NO + "%' ";
				}
				if (strO_CI_CODE != "" && strO_CI_CODE.IndexOf("'") < 0)
				{
					i_strWhereForm = i_strWhereForm + " AND O_CI_CODE LIKE '%" + strO_CI_CODE + "%' ";
				}
				if (strAMT != "")
				{
					// Only plain digits pass, so "1000" filters by amount while "1,000" adds no
					// condition. AMOUNT is compared with LIKE, as text.
					Regex objIntPattern = new Regex("^\\d*$");
					if (objIntPattern.IsMatch(strAMT))
					{
						i_strWhereForm = i_strWhereForm + " AND AMOUNT LIKE '%" + strAMT + "%' ";
					}
					
				}

			}

			sqlIncomingFile = sqlIncomingFile + i_strWhereForm;
			CITAD.Data.clsDAL objDL = new CITAD.Data.clsDAL();
			// The same two-character prefix filter is written once per database type: SUBSTRING
			// for MSSQL, SUBSTR for Oracle. Both inner branches append the same condition; only
			// the case of AND differs. A TRX_TYPE of "201001" has prefix "20" and is kept when
			// rdbGTCDenBangDB is checked. With neither radio checked, no prefix filter is added.
			if ((objDL.DataBaseType == CITAD.Data.eDataBaseType.MSSQL))
			{
				if (i_strWhereForm != "")
				{
					if (rdbGTCDenBangDB.Checked == true)
					{
						sqlIncomingFile = sqlIncomingFile + " and SUBSTRING(service.TRX_TYPE,1,2) IN ('20','30') ";
					}

					if (rdbGTTDenBangDB.Checked == true)
					{
						sqlIncomingFile = sqlIncomingFile + " and SUBSTRING(service.TRX_TYPE,1,2) IN ('10') ";
					}
				}
				else if (i_strWhereForm == "")
				{
					if (rdbGTCDenBangDB.Checked == true)
					{
						sqlIncomingFile = sqlIncomingFile + " AND SUBSTRING(service.TRX_TYPE,1,2) IN ('20','30') ";
					}

					if (rdbGTTDenBangDB.Checked == true)
					{
						sqlIncomingFile = sqlIncomingFile + " AND SUBSTRING(service.TRX_TYPE,1,2) IN ('10') ";
					}

				}
			}

			else if ((objDL.DataBaseType == CITAD.Data.eDataBaseType.ORACLE))
			{
				if (i_strWhereForm != "")
				{
					if (rdbGTCDenBangDB.Checked == true)
					{
						sqlIncomingFile = sqlIncomingFile + " and SUBSTR(service.TRX_TYPE,1,2) IN ('20','30') ";
					}

					if (rdbGTTDenBangDB.Checked == true)
					{

						sqlIncomingFile = sqlIncomingFile + " and SUBSTR(service.TRX_TYPE,1,2) IN ('10') ";
					}
				}
				else if (i_strWhereForm == "")
				{
					if (rdbGTCDenBangDB.Checked == true)
					{
						sqlIncomingFile = sqlIncomingFile + " AND SUBSTR(service.TRX_TYPE,1,2) IN ('20','30') ";
					}

					if (rdbGTTDenBangDB.Checked == true)
					{
						sqlIncomingFile = sqlIncomingFile + " AND SUBSTR(service.TRX_TYPE,1,2) IN ('10') ";
					}

				}
			}

			// The direction radio decides how the own bank code is matched: as receiver with
			// TYPE_FLAG 0, as originator with TYPE_FLAG 1, or as receiver with TYPE_FLAG 1. With
			// none of the three checked, no direction filter is added.
			if (rdbGDChuyentien.Checked == true)
			{
				sqlIncomingFile = sqlIncomingFile + " AND R_CI_CODE = '" + TCICODE + "' AND TYPE_FLAG = '0' ";
			}
			else if (rdbDLDoiChieuDi.Checked == true)
			{
				sqlIncomingFile = sqlIncomingFile + " AND O_CI_CODE = '" + TCICODE + "' AND TYPE_FLAG IN ('1') ";
			}
			else if (rdbDLDoiChieuDen.Checked == true)
			{
				sqlIncomingFile = sqlIncomingFile + " AND R_CI_CODE = '" + TCICODE + "' AND TYPE_FLAG IN ('1') ";
			}


			DataSet objDB = new DataSet();
			// ORDER BY goes last because every condition above has to come before it.
			sqlIncomingFile = sqlIncomingFile + " ORDER BY RELATION_NO ";
			try

			{
				objDB = clsDataAccess1.ExecuteDataSet(sqlIncomingFile);
			}
			catch (Exception objex)
			{
				// On a query failure the message MORG162 is shown and the error logged, and the
				// method returns before the grid is touched, so it keeps its earlier rows.
				MessageBox1.Show("MORG162: " + CITAD.Common.clsCommon.fcnGetMessage("MORG162"), CITAD.Common.MessageBoxType.Error);
				CITAD.Common.clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subLoadIncomingFile", objex.Message);
				return;
			}

			if (objDB == null)
			{
				lblTotalInTrx.Text = " 0";
			}
			else
			{
				// The total counts only real rows; it is set before the blank row below is added,
				// so an empty day shows 0.
				lblTotalInTrx.Text = " " + objDB.Tables[0].Rows.Count;
			}

			if (objDB.Tables[0].Rows.Count == 0)
			{
				// The blank row keeps the header, with its filter textboxes and status list, on
				// screen when nothing matched.
				objDB.Tables[0].Rows.Add(objDB.Tables[0].NewRow());
			}

			for (int i = 0; i < objDB.Tables[0].Rows.Count; i++)
			{
				// A real row (non-empty RELATION_NO) with a null amount shows "0". The blank row
				// keeps its null amount, and other amounts are formatted by fcnFormatAmountGTW.
				if (System.Convert.IsDBNull(objDB.Tables[0].Rows[i]["AMOUNT"]) && objDB.Tables[0].Rows[i]["RELATION_NO"].ToString() != "")
				{
					objDB.Tables[0].Rows[i]["AMOUNT"] = "0";
				}
				else if (!System.Convert.IsDBNull(objDB.Tables[0].Rows[i]["AMOUNT"]))
				{
					objDB.Tables[0].Rows[i]["AMOUNT"] = clsCommon.fcnFormatAmountGTW(objDB.Tables[0].Rows[i]["AMOUNT"].ToString());
				}
			}
			//Update Page size
			string strGridSize = clsCommon.fcnGetENVControl("GRID_SIZE");
			// An empty GRID_SIZE gives 10 rows a page; a value that is not a number makes
			// int.Parse throw.
			if (strGridSize == "")
			{
				grvIncomingProcessByDB.PageSize = 10;
			}
			else
			{
				grvIncomingProcessByDB.PageSize = int.Parse(strGridSize);
			}

			grvIncomingProcessByDB.DataSource = objDB.Tables[0];
			grvIncomingProcessByDB.PageIndex = i_intPageIndex;
			grvIncomingProcessByDB.DataBind();

			// A page index saved in Session is applied after binding and takes over from
			// i_intPageIndex; when none is saved, 0 is stored.
			if (Session["intPageIndex_grvIncomingProcessByDB"] != null)
			{
				grvIncomingProcessByDB.PageIndex = int.Parse(Session["intPageIndex_grvIncomingProcessByDB"].ToString());
			}
			else
			{
				Session["intPageIndex_grvIncomingProcessByDB"] = 0;
			}

			//Neu gridview chi co mot record va khong co data thi an hien thi cac control
			int i_DataBind;
			// A single row whose relation-number link is empty is the blank row, so the controls
			// of its first cell are hidden.
			if (grvIncomingProcessByDB.Rows.Count == 1 && ((LinkButton)grvIncomingProcessByDB.Rows[0].Cells[4].FindControl("lblRELATION_NO")).Text == "")
			{
				for (i_DataBind = 0; i_DataBind < grvIncomingProcessByDB.Rows[0].Cells[0].Controls.Count; i_DataBind++)
				{
					grvIncomingProcessByDB.Rows[0].Cells[0].Controls[i_DataBind].Visible = false;
				}
			}

			//Bind values for Combobox
			DataTable dtbService = new DataTable();
			// Both the service list and the status list with code 03 are read once and reused for
			// every grid row below.
			dtbService = subGetService();

			DataSet dstAllValue = new DataSet();
			dstAllValue = subGetParams("03");

		   

			if (grvIncomingProcessByDB.Rows.Count > 0)
			{
				Label lblTRX_TYPE = new Label();
				Label lblCHECK_CODE = new Label();
				//gắn TRXType
				foreach (GridViewRow RowData in grvIncomingProcessByDB.Rows)
				{
					// The labels are found by ID inside fixed cell positions, so reordering the
					// grid's columns needs these indexes changed.
					lblTRX_TYPE = (Label)RowData.Cells[2].FindControl("lblTRX_TYPE");
					lblCHECK_CODE = (Label)RowData.Cells[7].FindControl("lblCHECK_CODE");
					

					// A type code that matches a service row is replaced by NAME_V for vi-VN or
					// NAME_E for en-US. For any other language, or a code with no match, the code
					// text is left as is.
					for (int i_cbo = 0; i_cbo < dtbService.Rows.Count; i_cbo++)
					{
						if (lblTRX_TYPE.Text == dtbService.Rows[i_cbo]["TRX_TYPE"].ToString())
						{
							if (Session["gstrLanguage"].ToString() == "vi-VN")
							{
								lblTRX_TYPE.Text = dtbService.Rows[i_cbo]["NAME_V"].ToString();
							}
							else if (Session["gstrLanguage"].ToString() == "en-US")
							{
								lblTRX_TYPE.Text = dtbService.Rows[i_cbo]["NAME_E"].ToString();
							}
						}
					}
				 

					// The check code is replaced the same way, by Desc_VN or Desc_EN of the status
					// row whose Status_code equals it.
					for (int i_cbo = 0; i_cbo < dstAllValue.Tables[0].Rows.Count; i_cbo++)
					{
						if (lblCHECK_CODE == null)
						{
							lblCHECK_CODE.Text = "";
						}
						else
						{
							if (lblCHECK_CODE.Text == dstAllValue.Tables[0].Rows[i_cbo]["Status_code"].ToString())
							{
								if (Session["gstrLanguage"].ToString() == "vi-VN")
								{
									lblCHECK_CODE.Text = dstAllValue.Tables[0].Rows[i_cbo]["Desc_VN"].ToString();
								}
								else if (Session["gstrLanguage"].ToString() == "en-US")
								{
									lblCHECK_CODE.Text = dstAllValue.Tables[0].Rows[i_cbo]["Desc_EN"].ToString();
								}
							}
						}
					}//end for dstAllValue
				}//end for grvIncomingProcessByDB.Rows
			}


			{
				DropDownList cboInTrxStatus = new DropDownList();
				//Bind values In HEADER
				if (grvIncomingProcessByDB.Rows.Count > 0)
				{

					// The header status list is rebuilt on every load from subGetParams("03", "",
					// "'05'"), its value being Status_code and its text the description in the
					// Session language.
					cboInTrxStatus = (DropDownList)grvIncomingProcessByDB.HeaderRow.Cells[7].FindControl("cboInTrxStatus");

					cboInTrxStatus.DataSource = null;
					cboInTrxStatus.DataSource = subGetParams("03", "", "'05'").Tables[0];
					cboInTrxStatus.DataValueField = "Status_code";

					if (Session["gstrLanguage"].ToString() == "vi-VN")
					{
						cboInTrxStatus.DataTextField = "Desc_VN";
					}
					else if (Session["gstrLanguage"].ToString() == "en-US")
					{
						cboInTrxStatus.DataTextField = "Desc_EN";
					}
					cboInTrxStatus.DataBind();

					if (Session["gstrLanguage"].ToString() == "vi-VN")
					{
						// "All" is put first and selected, so any status picked before is reset by
						// each load.
						cboInTrxStatus.Items.Insert(0, new ListItem("Tất cả", "All"));
					}
					else if (Session["gstrLanguage"].ToString() == "en-US")
					{
						cboInTrxStatus.Items.Insert(0, new ListItem("All", "All"));
					}
				   

					cboInTrxStatus.SelectedIndex = 0;

				}

			}


			// Binding recreated the header textboxes empty, so the saved filter text is written
			// back for the user to see.
			if (grvIncomingProcessByDB.Rows.Count > 0)
			{
				if (Session["SerianNo_IncomingProcessByDB"] != null)
				{
					((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[3].FindControl("txtSerianNo")).Text = Session["SerianNo_IncomingProcessByDB"].ToString();
				}
				if (Session["RelationNo_IncomingProcessByDB"] != null)
				{
					((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[4].FindControl("txtInRelationNo")).Text = Session["RelationNo_IncomingProcessByDB"].ToString();
				}
				if (Session["OCICODE_IncomingProcessByDB"] != null)
				{
					((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[5].FindControl("txtOCICode")).Text = Session["OCICODE_IncomingProcessByDB"].ToString();
				}
				if (Session["Amount_IncomingProcessByDB"] != null)
				{
					((TextBox)grvIncomingProcessByDB.HeaderRow.Cells[6].FindControl("txtInAMT")).Text = Session["Amount_IncomingProcessByDB"].ToString();
				}
			}
		}

		/// <summary>
		/// Lists the outgoing result files (FILE_TYPE 02) of the date, selects one and loads that
		/// file's transactions into the second grid.
		/// </summary>
		private void subLoadOutgoingFileResult(int i_intPageIndex)
		{
			string strSQL = "";
			clsDataAccess dtaMain = new clsDataAccess();
			DataSet dtsFileOutgoingLayOut = new DataSet();
			strSQL = " SELECT   FILE_NAME, TRX_DATE, CREATE_TIME, FILE_STATUS, FILE_TYPE, TRX_CNT, SUCC_CNT, ERR_CNT, UPDATE_TIME, FileErrorMsg, ProcessingTime " +
				"FROM  TBLFILES_GTW" +
				" WHERE FILE_TYPE = '02' AND TRX_DATE = '" + DateToString(txtDate.Text.Trim()).Replace("'", "''") + "' ";

			// A page index saved in Session takes over from the passed one.
			if (Session["intSelectedPageIndex_Tab4"] != null)
			{
				i_intPageIndex = int.Parse(Session["intSelectedPageIndex_Tab4"].ToString());
			}

			try
			{
				strSQL = strSQL + " ORDER BY FILE_NAME ";

				// This inner catch shows MORG162 and returns for a failed query; the outer catch
				// logs other errors and throws them again.
				try
				{
					dtsFileOutgoingLayOut = dtaMain.ExecuteDataSet(strSQL);
				}
				catch (Exception objex)
				{
					MessageBox1.Show("MORG162: " + CITAD.Common.clsCommon.fcnGetMessage("MORG162"), CITAD.Common.MessageBoxType.Error);
					CITAD.Common.clsCommon.fcnWriteLogFile("CIGATEWAY_Monitoring.web.frmCIGATEWAYProc.subLoadOutgoingFileResult", objex.Message);
					return;
				}

				if ((dtsFileOutgoingLayOut != null) && dtsFileOutgoingLayOut.Tables[0].Rows.Count == 0)
				{
					dtsFileOutgoingLayOut.Tables[0].Rows.Add(dtsFileOutgoingLayOut.Tables[0].NewRow());
				}

				grvOutgoingFileResult.DataSource = dtsFileOutgoingLayOut;
				grvOutgoingFileResult.PageIndex = i_intPageIndex;
				grvOutgoingFileResult.DataBind();

				// The saved selection is used only while it is less than the row count. For
				// example, a saved 7 on a page of 5 rows selects row 0, while Session still holds
				// 7.
				if (Session["intSelectedFILE_INDEX_RESULT"] != null)
				{
					if (int.Parse(Session["intSelectedFILE_INDEX_RESULT"].ToString()) < grvOutgoingFileResult.Rows.Count)
					{
						grvOutgoingFileResult.SelectedIndex = int.Parse(Session["intSelectedFILE_INDEX_RESULT"].ToString());
					}
					else
					{
						grvOutgoingFileResult.SelectedIndex = 0;
					}
				}
				else
				{
					Session["intSelectedFILE_INDEX_RESULT"] = 0;
					grvOutgoingFileResult.SelectedIndex = 0;
				}

				string strFILE_NAME = "";
				// For the blank row, FILE_NAME is empty, so the transaction query looks for file
				// name ''. The chosen name is kept in Session for other handlers.
				strFILE_NAME = grvOutgoingFileResult.SelectedDataKey["FILE_NAME"].ToString();

				Session["strSelectedFILE_NAME_RESULT"] = strFILE_NAME;
				int i_intPageIndex_Tran = 0;
				if (Session["intSelectedPageIndex_Tab4_Trans"] != null)
				{
					i_intPageIndex_Tran = int.Parse(Session["intSelectedPageIndex_Tab4_Trans"].ToString());
				}

				// The transaction grid opens on its own page index saved in Session, or 0.
				subLoadTrans_ByOutgoingFileResult(strFILE_NAME, i_intPageIndex_Tran);

			}
			catch (Exception ex)
			{
				CITAD.Common.clsCommon.fcnWriteLogFile("frmCIGateWayProc.subLoadOutgoingFileResult", ex.Message);
				throw ex;
			}
		}

		/// <summary>
		/// Two-argument overload: Session filters are added whenever the key exists, even when
		/// empty; an empty value gives LIKE '%%', which matches every non-null value. It does not
		/// write the filter text back into the header.
		/// </summary>
		private void subLoadTrans_ByOutgoingFileResult(string i_strFILE_NAME, int i_intPageIndex)
		{
			string strSQL = "";
			strSQL = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, LinePosition, " +
						" O_CI_CODE, CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE, RESPONSE_CODE " +
						" FROM TBLSERVICE_LIST service JOIN TBLTRANSACTIONMSG_GTW trans " +
						" ON service.TRX_TYPE = trans.TRX_TYPE " +
						" WHERE trans.FILE_NAME_RESULT = '" + i_strFILE_NAME.Replace("'", "''") + "' AND TRX_DATE = '" + DateToString(txtDate.Text.Trim()).Replace("'", "''") + "' ";

			// Quotes in Session filter values are doubled, unlike the header filters of the
			// incoming list, which skip such values.
			string strWhereForm = "";

			if (Session["strRELATION_NO_ByOutgoingFileResult"] != null)
			{
				strWhereForm = strWhereForm + " AND RELATION_NO like '%" + Session["strRELATION_NO_ByOutgoingFileResult"].ToString().Replace("'", "''") + "%' ";
			}

			if (Session["strR_CI_CODE_ByOutgoingFileResult"] != null)
			{
				strWhereForm = strWhereForm + " AND R_CI_CODE like '%" + Session["strR_CI_CODE_ByOutgoingFileResult"].ToString().Replace("'", "''") + "%' ";
			}

			if (Session["strOutAMT_ByOutgoingFileResult"] != null)
			{
				strWhereForm = strWhereForm + " AND AMOUNT like '%" + Session["strOutAMT_ByOutgoingFileResult"].ToString().Replace("'", "''") + "%' ";
			}

			if (strWhereForm.Trim() != "")
			{
				strSQL = strSQL + strWhereForm;
			}

			clsDataAccess dtaMain = new clsDataAccess();
			DataSet dtsResult = new DataSet();

			try
			{
				// Rows keep the order of their line positions in the result file.
				strSQL = strSQL + " ORDER BY LinePosition ";

				dtsResult = dtaMain.ExecuteDataSet(strSQL);

				if ((dtsResult != null) && dtsResult.Tables[0].Rows.Count == 0)
				{
					dtsResult.Tables[0].Rows.Add(dtsResult.Tables[0].NewRow());
				}

				grvTrans_OutgoingFileResult.DataSource = dtsResult;
				grvTrans_OutgoingFileResult.PageIndex = i_intPageIndex;
				grvTrans_OutgoingFileResult.DataBind();

				// A saved transaction page index is applied after binding and takes over from
				// i_intPageIndex.
				if (Session["intSelectedPageIndex_Tab4_Trans"] != null)
				{
					grvTrans_OutgoingFileResult.PageIndex = int.Parse(Session["intSelectedPageIndex_Tab4_Trans"].ToString());
				}

				//Bind values for Combobox
				DataTable dtbService = new DataTable();
				dtbService = subGetService();

				DataSet dstAllValue = new DataSet();
				dstAllValue = subGetParams("03");

				if (grvTrans_OutgoingFileResult.Rows.Count > 0)
				{
					Label lblTRX_TYPE = new Label();
					Label lblREASON_DECLINE = new Label();
					Label lblAmount = new Label();
					
					//gắn TRXType
					foreach (GridViewRow RowData in grvTrans_OutgoingFileResult.Rows)
					{
						lblTRX_TYPE = (Label)RowData.Cells[2].FindControl("lblTRX_TYPE");
						lblREASON_DECLINE = (Label)RowData.Cells[6].FindControl("lblRESPONSE_CODE");
						lblAmount = (Label)RowData.Cells[5].FindControl("lblAMOUNT");

						for (int i_cbo = 0; i_cbo < dtbService.Rows.Count; i_cbo++)
						{
							if (lblTRX_TYPE.Text == dtbService.Rows[i_cbo]["TRX_TYPE"].ToString())
							{
								if (Session["gstrLanguage"].ToString() == "vi-VN")
								{
									lblTRX_TYPE.Text = dtbService.Rows[i_cbo]["NAME_V"].ToString();
								}
								else if (Session["gstrLanguage"].ToString() == "en-US")
								{
									lblTRX_TYPE.Text = dtbService.Rows[i_cbo]["NAME_E"].ToString();
								}
							}
						}
						// The response code in each row is replaced by its description from
						// fcnGetReponseDescription.
						lblREASON_DECLINE.Text = CITAD.Common.clsCommon.fcnGetReponseDescription(lblREASON_DECLINE.Text.Trim());

						// Only non-empty amounts are formatted, so the blank row is left as it is.
						if (lblAmount.Text.Trim() != "")
						{
							lblAmount.Text = clsCommon.fcnFormatAmountGTW(lblAmount.Text);
						}
					}

				}
			}
			catch (Exception ex)
			{
				CITAD.Common.clsCommon.fcnWriteLogFile("frmCIGateWayProc.subLoadTrans_ByOutgoingFileResult", ex.Message);
				throw ex;
			}
		}

		/// <summary>
		/// Three-argument overload, used when paging: i_strWhere is not read. Session filters whose
		/// value is empty or blank are skipped, and the filter text is written back into the header
		/// afterwards.
		/// </summary>
		private void subLoadTrans_ByOutgoingFileResult(string i_strFILE_NAME, int i_intPageIndex, string i_strWhere)
		{
			string strSQL = "";
			strSQL = "SELECT NAME_E, NAME_V, RELATION_NO, R_CI_CODE, AMOUNT, LinePosition, " +
						" O_CI_CODE, CHECK_CODE, SERV_CODE, SERIAL_NO, service.TRX_TYPE, TRX_DATE, RESPONSE_CODE " +
						" FROM TBLSERVICE_LIST service JOIN TBLTRANSACTIONMSG_GTW trans " +
						" ON service.TRX_TYPE = trans.TRX_TYPE " +
						" WHERE trans.FILE_NAME_RESULT = '" + i_strFILE_NAME.Replace("'", "''") + "' AND TRX_DATE = '" + DateToString(txtDate.Text.Trim()).Replace("'", "''") + "' ";

			string strWhereForm = "";

			if (Session["strRELATION_NO_ByOutgoingFileResult"] != null && Session["strRELATION_NO_ByOutgoingFileResult"].ToString().Trim() != "")
			{
				strWhereForm = " AND RELATION_NO like '%" + Session["strRELATION_NO_ByOutgoingFileResult"].ToString().Replace("'", "''") + "%' ";
			}

			if (Session["strR_CI_CODE_ByOutgoingFileResult"] != null && Session["strR_CI_CODE_ByOutgoingFileResult"].ToString().Trim() != "")
			{
				// Both branches give the same text: the condition is appended to whatever has been
				// built so far.
				if (strWhereForm.Trim().Length > 0)
				{
					strWhereForm = strWhereForm + " AND R_CI_CODE like '%" + Session["strR_CI_CODE_ByOutgoingFileResult"].ToString().Replace("'", "''") + "%' ";
				}
				else
				{
					strWhereForm = " AND R_CI_CODE like '%" + Session["strR_CI_CODE_ByOutgoingFileResult"].ToString().Replace("'", "''") + "%' ";
				}
				
			}

			if (Session["strOutAMT_ByOutgoingFileResult"] != null && Session["strOutAMT_ByOutgoingFileResult"].ToString().Trim() != "")
			{
				if (strWhereForm.Trim().Length > 0)
				{
					strWhereForm = strWhereForm + " AND AMOUNT like '%" + Session["strOutAMT_ByOutgoingFileResult"].ToString().Replace("'", "''") + "%' ";
				}
				else
				{
					strWhereForm = " AND AMOUNT like '%" + Session["strOutAMT_ByOutgoingFileResult"].ToString().Replace("'", "''") + "%' ";
				}
			}

			if (strWhereForm.Trim().Length > 0)
			{
				strSQL = strSQL + strWhereForm;
			}

			clsDataAccess dtaMain = new clsDataAccess();
			DataSet dtsResult = new DataSet();

			try
			{
				strSQL = strSQL + " ORDER BY LinePosition ";

				dtsResult = dtaMain.ExecuteDataSet(strSQL);

				if ((dtsResult != null) && dtsResult.Tables[0].Rows.Count == 0)
				{
					dtsResult.Tables[0].Rows.Add(dtsResult.Tables[0].NewRow());
				}

				grvTrans_OutgoingFileResult.DataSource = dtsResult;
				grvTrans_OutgoingFileResult.PageIndex = i_intPageIndex;
				grvTrans_OutgoingFileResult.DataBind();

				if (Session["intSelectedPageIndex_Tab4_Trans"] != null)
				{
					grvTrans_OutgoingFileResult.PageIndex = int.Parse(Session["intSelectedPageIndex_Tab4_Trans"].ToString());
				}

				//Bind values for Combobox
				DataTable dtbService = new DataTable();
				dtbService = subGetService();

				DataSet dstAllValue = new DataSet();
				dstAllValue = subGetParams("03");

				if (grvTrans_OutgoingFileResult.Rows.Count > 0)
				{
					Label lblTRX_TYPE = new Label();
					Label lblREASON_DECLINE = new Label();
					Label lblAmount = new Label();
					
					//gắn TRXType
					foreach (GridViewRow RowData in grvTrans_OutgoingFileResult.Rows)
					{
						lblTRX_TYPE = (Label)RowData.Cells[2].FindControl("lblTRX_TYPE");
						lblREASON_DECLINE = (Label)RowData.Cells[6].FindControl("lblRESPONSE_CODE");
						lblAmount = (Label)RowData.Cells[5].FindControl("lblAMOUNT");

						for (int i_cbo = 0; i_cbo < dtbService.Rows.Count; i_cbo++)
						{
							if (lblTRX_TYPE.Text == dtbService.Rows[i_cbo]["TRX_TYPE"].ToString())
							{
								if (Session["gstrLanguage"].ToString() == "vi-VN")
								{
									lblTRX_TYPE.Text = dtbService.Rows[i_cbo]["NAME_V"].ToString();
								}
								else if (Session["gstrLanguage"].ToString() == "en-US")
								{
									lblTRX_TYPE.Text = dtbService.Rows[i_cbo]["NAME_E"].ToString();
								}
							}
						}
						lblREASON_DECLINE.Text = CITAD.Common.clsCommon.fcnGetReponseDescription(lblREASON_DECLINE.Text.Trim());
						// Here every amount, including the blank row's, is formatted by
						// fcnFomatAmount rather than fcnFormatAmountGTW.
						lblAmount.Text = clsCommon.fcnFomatAmount(lblAmount.Text);
					}

				}

				// Binding recreated the header textboxes, so the saved filters are copied into
				// them again.
				if (grvTrans_OutgoingFileResult.Rows.Count > 0)
				{
					if (Session["strRELATION_NO_ByOutgoingFileResult"] != null)
					{
						((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[3].FindControl("txtOutRelationNo")).Text = Session["strRELATION_NO_ByOutgoingFileResult"].ToString().Trim();
					}

					if (Session["strR_CI_CODE_ByOutgoingFileResult"] != null)
					{
						((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[4].FindControl("txtRCICode")).Text = Session["strR_CI_CODE_ByOutgoingFileResult"].ToString().Trim();
					}

					if (Session["strOutAMT_ByOutgoingFileResult"] != null)
					{
						((TextBox)grvTrans_OutgoingFileResult.HeaderRow.Cells[5].FindControl("txtOutAMT")).Text = Session["strOutAMT_ByOutgoingFileResult"].ToString().Trim();
					}
				}

			}
			catch (Exception ex)
			{
				CITAD.Common.clsCommon.fcnWriteLogFile("frmCIGateWayProc.subLoadTrans_ByOutgoingFileResult", ex.Message);
				throw ex;
			}
		}
		#endregion Load Information

		#region Event
		/// <summary>
		/// Numbers each file row across pages. For example, page index 1 with 10 rows a page and
		/// row index 3 gives 1 * 10 + 4 = 14.
		/// </summary>
		protected void grvOutgoingFileResult_RowDataBound(object sender, GridViewRowEventArgs e)
		{
			int Loci_i = 0;

			if (e.Row.RowType == DataControlRowType.DataRow)
			{
				Loci_i = e.Row.RowIndex + 1;
				int intNumber = grvOutgoingFileResult.PageIndex * grvOutgoingFileResult.PageSize + Loci_i;
				e.Row.Cells[0].Text = intNumber.ToString();

				// CREATE_TIME is parsed by fcnDateExact and shown as dd/MM/yyyy HH:mm:ss; an empty
				// value leaves the cell as bound.
				if (DataBinder.Eval(e.Row.DataItem, "CREATE_TIME").ToString() != "")
				{
					e.Row.Cells[2].Text = clsCommon.fcnDateExact(DataBinder.Eval(e.Row.DataItem, "CREATE_TIME").ToString()).ToString("dd/MM/yyyy HH:mm:ss");
				}

				// The blank row has no file name, so its row number is cleared.
				if (DataBinder.Eval(e.Row.DataItem, "FILE_NAME").ToString() == "")
				{
					e.Row.Cells[0].Text = "";
				}
			}
		}

		protected void grvOutgoingFileResult_PageIndexChanging(object sender, GridViewPageEventArgs e)
		{
			// The index must be in Session before the reload, because subLoadOutgoingFileResult
			// reads it from there over its argument.
			Session["intSelectedPageIndex_Tab4"] = e.NewPageIndex;
			subLoadOutgoingFileResult(e.NewPageIndex);
		}

		protected void grvTrans_OutgoingFileResult_RowDataBound(object sender, GridViewRowEventArgs e)
		{
			if (e.Row.RowType == DataControlRowType.DataRow)
			{
				// The blank row loses its first-cell controls and its cell 1 text, so it offers
				// nothing to select.
				if (DataBinder.Eval(e.Row.DataItem, "RELATION_NO").ToString() == "")
				{
					e.Row.Cells[1].Text = "";
					for (int i = 0; i < e.Row.Cells[0].Controls.Count; i++)
					{
						e.Row.Cells[0].Controls[i].Visible = false;
					}
				}
			}
		}

		protected void grvTrans_OutgoingFileResult_PageIndexChanging(object sender, GridViewPageEventArgs e)
		{
			// Stored first, since the loader applies the Session index after binding.
			Session["intSelectedPageIndex_Tab4_Trans"] = e.NewPageIndex;

			string strFILE_NAME = "";

			if (grvOutgoingFileResult.Rows.Count > 0)
			{
				// The transactions shown belong to the file selected in the file grid; with no
				// file rows the name stays "".
				strFILE_NAME = grvOutgoingFileResult.SelectedDataKey["FILE_NAME"].ToString();
			}
			subLoadTrans_ByOutgoingFileResult(strFILE_NAME, e.NewPageIndex, "");
		}

		protected void grvTrans_OutgoingFileResult_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Each list gets exactly one entry: the date, originating CI code and relation number
			// of the selected transaction, or three empty strings when the grid has no rows.
			_ArrayListTRX_DATE = new ArrayList();
			_ArrayListO_CI_CODE = new ArrayList();
			_ArrayListRELATION_NO = new ArrayList();

			string strTRX_DATE = "";
			string strOCICODE = "";
			string strRELATION_NO = "";

			if (grvTrans_OutgoingFileResult.Rows.Count > 0)
			{
				strTRX_DATE = grvTrans_OutgoingFileResult.SelectedDataKey["TRX_DATE"].ToString();
				strOCICODE = grvTrans_OutgoingFileResult.SelectedDataKey["O_CI_CODE"].ToString();
				strRELATION_NO = grvTrans_OutgoingFileResult.SelectedDataKey["RELATION_NO"].ToString();
			}

			_ArrayListTRX_DATE.Add(strTRX_DATE);
			_ArrayListO_CI_CODE.Add(strOCICODE);
			_ArrayListRELATION_NO.Add(strRELATION_NO);

			Session["arlTRX_DATE"] = _ArrayListTRX_DATE;
			Session["arlO_CI_CODE"] = _ArrayListO_CI_CODE;
			Session["arlRELATION_NO"] = _ArrayListRELATION_NO;

			// With false, Response.End is not called, so the rest of the page lifecycle still runs
			// before the browser follows the redirect.
			Response.Redirect("frmTrxCore_View.aspx", false);
		}

		#endregion Event
	}
}
