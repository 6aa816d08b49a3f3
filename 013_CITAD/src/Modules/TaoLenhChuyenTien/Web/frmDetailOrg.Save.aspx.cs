/*
 * Loads the service and fee combo boxes, picks the record to show when the page first opens,
 * snapshots the form values, and saves a new outgoing transfer order. Both fcnSave overloads open
 * a transaction on TBLTRANSACTIONMSG_ORGModule and reject a relation number already used on the
 * current CI date. They then build a TBLTRANSACTIONMSG_ORG from the visible and hidden fields,
 * compute a MAC over the built message, save it, audit it and commit, rolling back on any
 * exception. Session supplies the language and login ID, Application supplies the CI date and TAD
 * code, and objCITADSession collects the IDs of saved records.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using CITAD.Common;
using System.Collections.Generic;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.Controls;
using CITAD.MaHoa;

namespace CITAD.Modules.TaoLenhChuyenTien.Web
{
	public partial class frmDetailOrg : System.Web.UI.Page
	{
		#region - Khai báo -

		#endregion

		#region - Phương thức -

		/// <summary>
		/// Fills cboServ_Code with the services whose code is in the fixed list, using TRX_TYPE as
		/// the value and "code - name" as the text in the session language; errors are logged and
		/// rethrown, so the caller sees the failure.
		/// </summary>
		private void subLoadCboServ_CodeAll()
		{
			try
			{
				var objDAL = new clsDAL();
				// Session["gstrLanguage"] must be set, or ToString throws here; any value other
				// than "vi-VN" selects the English name column.
				var strNAME = Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
				var strSQL = "";
				// SQL Server joins strings with +, while the other database types use ||, so the
				// same query works on both.
				if(objDAL.DataBaseType == eDataBaseType.MSSQL)
					strSQL = " SELECT TRX_TYPE, SERV_CODE + ' - ' + " + strNAME + " AS SERV_CODE_NAME ";
				else
					strSQL = " SELECT TRX_TYPE, SERV_CODE || ' - ' || " + strNAME + " AS SERV_CODE_NAME ";
				strSQL = strSQL + " FROM TBLSERVICE_LIST ";
				strSQL = strSQL + " WHERE SERV_CODE IN ('LF','HF','HP','PA','HN','PN') ";
				strSQL = strSQL + " ORDER BY SERV_CODE ASC ";
				DataSet objDataSet = objDAL.fcnExecQuery(strSQL);
				cboServ_Code.Items.Clear();
				cboServ_Code.DataSource = objDataSet;
				cboServ_Code.DataValueField = "TRX_TYPE";
				cboServ_Code.DataTextField = "SERV_CODE_NAME";
				cboServ_Code.DataBind();
			}
			catch(Exception ex)
			{

				clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.subLoadCboServ_CodeAll", ex.Message);
				throw ex;
			}
		}

		/// <summary>
		/// Binds every row from TBLFEEModule.GetAll, with ID as the value and the Vietnamese or
		/// English fee name as the text, then preselects value "1"; if no bound item has that
		/// value, setting SelectedValue throws ArgumentOutOfRangeException.
		/// </summary>
		private void subLoadCboFee_Flag()
		{
			cboFee_Flag.Items.Clear();
            var objTBLFEE = new TBLFEEModule();
            var objArrayList = objTBLFEE.GetAll();

			cboFee_Flag.DataValueField = "ID";
			if(Session["gstrLanguage"].ToString() == "vi-VN")
				cboFee_Flag.DataTextField = "FEE_NAME_V";
			else
				cboFee_Flag.DataTextField = "FEE_NAME_E";

		    cboFee_Flag.DataSource = objArrayList;
			cboFee_Flag.DataBind();
            cboFee_Flag.SelectedValue = "1";
		}

		/// <summary>
		/// A relation number left in Session takes priority over the queued IDs; if neither is
		/// present, nothing is loaded.
		/// </summary>
		private void fcnInitFirstRecord()
		{
			try
			{
				if(Session[C_RelationNo] != null)
				{
					string strRELATION_NO = (string)Session[C_RelationNo];
					// Removed before the lookup so that the relation number is used once and a
					// later load does not reopen it.
					Session.Remove(C_RelationNo);
					subGetTrxByRELATION_NO(strRELATION_NO);
				}
				else if(objCITADSession.Count > 0)
				{
					// Only the first queued key is looked up; if no row matches, that key is
					// dropped from objCITADSession, an error is shown and the form switches to
					// input mode, otherwise the first matching row is shown.
					var objList = new TBLTRANSACTIONMSG_ORGModule(). GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + objCITADSession.Item(0) + "' ");
					if(objList.Count == 0)
					{
						objCITADSession.Remove(objCITADSession.Item(0));
						//Phần riêng xử lý thông báo
						MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), MessageBoxType.Error);
						subUpdateUI(CitadDBAction.INPUT);
					}
					else
					{
						subShowRecord(objList[0]);
					}
				}
			}
			catch(System.Exception ex)
			{
				clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.fcnInitFirstRecord", ex.Message);
				// Only the message is carried into the new exception, so callers do not receive
				// the original exception type.
				throw new System.Exception(ex.Message);
			}
		}

		/// <summary>
		/// Copies each editable control's current value into the F_ control of the same name,
		/// keeping a snapshot of the form as it stands when this is called; it must run after the
		/// controls are filled.
		/// </summary>
		private void fcnInitCompareValue()
		{
			F_cboServ_Code.Value = cboServ_Code.SelectedValue;
			F_txtRCI_Code.Value = txtRCI_Code.Text;
			F_txtAmount.Value = txtAmount.Text;
			F_txtSD_Name.Value = txtSD_Name.Text;
			F_txtSD_ADDR.Value = txtSD_ADDR.Text;
			F_txtSD_ACCNT.Value = txtSD_ACCNT.Text;
			F_txtO_Indirect_Code.Value = txtO_Indirect_Code.Text;
			F_txtSD_Indentify.Value = txtSD_Indentify.Text;
			F_txtSD_Code.Value = txtSD_Code.Text;

			F_txtRV_Name.Value = txtRV_Name.Text;
			F_txtRV_ADDR.Value = txtRV_ADDR.Text;
			F_txtRV_ACCNT.Value = txtRV_ACCNT.Text;
			F_txtR_Indirect_Code.Value = txtR_Indirect_Code.Text;
			F_txtRV_Indentify.Value = txtRV_Indentify.Text;
			F_txtRV_Code.Value = txtRV_Code.Text;

			F_txtTax_Code.Value = txtTax_Code.Text;
			F_txtReference.Value = txtReference.Text;
			F_txtContent.Value = txtContent.Text;
			F_txtOPRT1.Value = txtOPRT1.Text;
			F_txtOPRT2.Value = txtOPRT2.Text;
			F_cboFee_Flag.Value = cboFee_Flag.SelectedValue;
			F_txtFeeCICode.Value = txtFeeCICode.Text;
		}

        /// <summary>
        /// Hàm nạp giá trị cho comboBox: tax
        /// </summary>
        private void SubLoadCboTax()
        {
            try
            {
                // Fills cboLTH with the TBLVST_TAX rows marked USED = 'U'; unlike the service
                // loader, errors are only logged and not rethrown, so the combo can stay empty
                // without the caller knowing.
                cboLTH.Items.Clear();

                var objDAL = new clsDAL();
                var strNAME = Session["gstrLanguage"].ToString() == "vi-VN" ? "NAME_V" : "NAME_E";
                var strSQL = "";
                if (objDAL.DataBaseType == eDataBaseType.MSSQL)
                    strSQL = " SELECT CODE, CODE + ' - ' + " + strNAME + " AS TAX_CODE_NAME ";
                else
                    strSQL = " SELECT CODE, CODE || ' - ' || " + strNAME + " AS TAX_CODE_NAME ";
                strSQL = strSQL + " FROM TBLVST_TAX ";
                strSQL = strSQL + " WHERE USED = 'U'";
                strSQL = strSQL + " ORDER BY CODE ASC ";

                // The connection is checked before the query runs.
                objDAL.fcnCheckConnection();
                DataSet objDataSet = objDAL.fcnExecQuery(strSQL);
                if (objDataSet.Tables[0] == null)
                    return;
                cboLTH.DataSource = objDataSet.Tables[0];
                cboLTH.DataValueField = "CODE";
                cboLTH.DataTextField = "TAX_CODE_NAME";
                cboLTH.DataBind();
            }
            catch (Exception ex)
            {
                clsCommon.fcnWriteLogFile("TaoLenhChuyenTien.frmDetailOrg.SubLoadCboTax", ex.Message);
            }
        }

		/// <summary>
		/// Check a ecommerce content is exist
		/// </summary>
		/// <param name="ecomID"></param>
		private Boolean CheckEComContentIsExist(String ecomID)
		{
			try
			{
                // Returns true only when a row with this ID is found; any exception during the
                // lookup is reported as false, the same as "not found".
                var ecommerce = new TBLVST_NDKModule().GetById(ecomID);
                return ecommerce != null;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Check a chapter is exist
		/// </summary>
		/// <param name="chapterID"></param>
		private Boolean CheckChapterIsExist(String chapterID)
		{
			try
			{
				// Same rule as the content check: a missing row or a failed lookup both give
				// false.
				var chapter = new TBLVST_MCHModule().GetById(chapterID);
                return chapter != null;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Saves a new order with a freshly generated serial number and returns true; it returns
		/// false on a duplicate relation number or when no serial number could be generated, and
		/// rethrows any exception after rolling back.
		/// </summary>
		private Boolean fcnSave()
		{
			var objTBLIN = new TBLTRANSACTIONMSG_ORGModule();
			// The transaction starts before the duplicate check, so every exit below either rolls
			// back or commits.
			objTBLIN.BeginTransaction();
			try
			{
				// The relation number is checked against the current CI date; a duplicate shows
				// MORG17 and saves nothing.
				if(fcnIsExistRelationNo(txtRelation_No.Text.Trim(), (string)Application["gstrCI_Date"]))
				{
					MessageBox1.Show("MORG17: " + clsCommon.fcnGetMessage("MORG17"), MessageBoxType.Error);
					objTBLIN.Rollback();
					return false;
				}
				else
				{
					//Insert
					var objTBLMSG_IN = new TBLTRANSACTIONMSG_ORG();

					// The entering role sets the initial status string, which user ID field is
					// filled and the process state.
					switch(pPersonAs)
					{
						case PersonAs.Orign:
							objTBLMSG_IN.TRX_STATUS = "100000000000000";
							objTBLMSG_IN.ORIG_ID = (String)Session["gstrLoginID"];
							objTBLMSG_IN.PROCESS = (Int16?)PROCESS.NOT_YET_APPROVE;
							break;
						case PersonAs.Conf:
							objTBLMSG_IN.TRX_STATUS = "110000000000000";
							objTBLMSG_IN.CONFIRM_ID = (String)Session["gstrLoginID"];
							objTBLMSG_IN.PROCESS = (Int16?)PROCESS.NOT_YET_SEND;
							break;
						default:
							break;
					}

					// For services that are not high-value, the last three characters of the
					// status are replaced with "100", so "100000000000000" becomes
					// "100000000000100".
					if(!clsCommon.fcnIsHighServiceByID(cboServ_Code.SelectedValue))//for LF,HP,HN
						objTBLMSG_IN.TRX_STATUS = (objTBLMSG_IN.TRX_STATUS.Substring(0, 12) + "100");

					objTBLMSG_IN.TRX_TYPE = cboServ_Code.SelectedValue;
					objTBLMSG_IN.RELATION_NO = txtRelation_No.Text.Trim();
					objTBLMSG_IN.O_CI_ID = Int64.Parse(hidO_CI_ID.Value.Trim());
					objTBLMSG_IN.R_CI_ID = Int64.Parse(hidR_CI_ID.Value.Trim());
					// Both comma and dot are removed, so "1,234,567" and "1.234.567" each become
					// "1234567", and "12.50" becomes "1250".
					objTBLMSG_IN.AMOUNT = txtAmount.Text.Trim().Replace(",", "").Replace(".", "");
					objTBLMSG_IN.CURRENCY = txtCurrency.Text.Trim();
					objTBLMSG_IN.SD_NAME = txtSD_Name.Text.Trim();
                    objTBLMSG_IN.SD_CODE = txtSD_Code.Text.Trim();
					objTBLMSG_IN.SD_ADDR = txtSD_ADDR.Text.Trim();
					objTBLMSG_IN.SD_ACCNT = txtSD_ACCNT.Text.Trim();
					objTBLMSG_IN.O_INDIRECT_ID = Int64.Parse(hidO_Indirect_ID.Value.Trim());
					objTBLMSG_IN.SD_IDENTIFY = txtSD_Indentify.Text.Trim();
					objTBLMSG_IN.RV_NAME = txtRV_Name.Text.Trim();
                    objTBLMSG_IN.RV_CODE = txtRV_Code.Text.Trim();
					objTBLMSG_IN.RV_ADDR = txtRV_ADDR.Text.Trim();
					objTBLMSG_IN.RV_ACCNT = txtRV_ACCNT.Text.Trim();
					objTBLMSG_IN.R_INDIRECT_ID = Int64.Parse(hidR_Indirect_ID.Value.Trim());
					objTBLMSG_IN.RV_IDENTIFY = txtRV_Indentify.Text.Trim();
					objTBLMSG_IN.TAX_CODE = txtTax_Code.Text.Trim();
                    objTBLMSG_IN.REFERENCE = txtReference.Text.Trim();//nghiệp vụ yêu cầu khi chọn CQT thì nội dung của reference phải dữ nguyên

					objTBLMSG_IN.CONTENT = clsCommon.fcnFomatContent(txtContent.Text.Trim());
					objTBLMSG_IN.OPERT1 = txtOPRT1.Text.Trim();
					objTBLMSG_IN.OPERT2 = txtOPRT2.Text.Trim();

                    // For interbank orders without government bonds, REFERENCE is rebuilt from the
                    // trade date, the rate, the term and the currency. Characters 0–1, 3–4 and 6–9
                    // of a dd/MM/yyyy date give ddMMyyyy. The date text must be at least ten
                    // characters long, or Substring throws.
                    if (chkInterbankMarket.Checked && !chkTPCP.Checked)
                    {
                        if (txtTrxType.Text.Length != 0)
                        {
                            string FormatDD = dtpTRX_Date.Text.Substring(0, 2) + dtpTRX_Date.Text.Substring(3, 2) + dtpTRX_Date.Text.Substring(6, 4);
                            string strTRXNEW = FormatDD + txtLaiSuat.Text + txtKyHan.Text + txtCurrency2.Text;
                            // Only type "902" appends the valuable papers text.
                            if (txtTrxType.Text.Equals("902"))
                                strTRXNEW = strTRXNEW + txtValuablePapers.Text;

                            objTBLMSG_IN.REFERENCE = strTRXNEW;
                            objTBLMSG_IN.OPERT2 = txtTrxType.Text;
                        }
                    }

                    // Runs after the interbank block, so a checked KBNN box replaces any reference
                    // built there with the fixed value and adds the XML extra content.
                    if (chkKBNN.Checked)
                    {
                        objTBLMSG_IN.CONTENT_EX = this.GetXmlStringContentEx();
                        objTBLMSG_IN.REFERENCE = "IBPSVST000";
                    }

                    // Government bonds without interbank give a reference of the fixed prefix
                    // followed by the bond code, replacing anything set above.
                    if (chkTPCP.Checked == true && chkInterbankMarket.Checked == false)
                    {
                        objTBLMSG_IN.REFERENCE = "VSDGOVBOND" + txtGovBonds_Code.Text.Trim();
                    }

                    // With both boxes checked, the bond reference is extended with "TTLNH" and the
                    // same date, rate, term and currency string, but only when a transaction type
                    // is entered.
                    if (chkTPCP.Checked == true && chkInterbankMarket.Checked == true)
                    {
                        objTBLMSG_IN.REFERENCE = "VSDGOVBOND" + txtGovBonds_Code.Text.Trim();
                        if (txtTrxType.Text.Length != 0)
                        {
                            string FormatDD = dtpTRX_Date.Text.Substring(0, 2) + dtpTRX_Date.Text.Substring(3, 2) + dtpTRX_Date.Text.Substring(6, 4);
                            string strTRXNEW = FormatDD + txtLaiSuat.Text + txtKyHan.Text + txtCurrency2.Text;
                            if (txtTrxType.Text.Equals("902"))
                                strTRXNEW = strTRXNEW + txtValuablePapers.Text;

                            objTBLMSG_IN.REFERENCE = objTBLMSG_IN.REFERENCE + "TTLNH" + strTRXNEW;
                            objTBLMSG_IN.OPERT2 = txtTrxType.Text;
                        }
                    }
					objTBLMSG_IN.INPUT_TYPE = "M";
					objTBLMSG_IN.FEE_FLAG = cboFee_Flag.SelectedValue;
					// FEE_CI_ID is set only when the hidden fee bank ID has a value; otherwise it
					// stays unset.
					if(hidFeeCI_ID.Value.Trim().Length > 0)
						objTBLMSG_IN.FEE_CI_ID = Int64.Parse(hidFeeCI_ID.Value.Trim());
					objTBLMSG_IN.TAD_ID = (string)Application["gstrTAD_Code"];

					// The serial number comes from the CI date and TAD code; an empty result rolls
					// back and returns false without showing a message.
					objTBLMSG_IN.SERIAL_NO = clsCommon.fcnCreateSerialNo((String)Application["gstrCI_Date"], (string)Application["gstrTAD_Code"]);
					if(objTBLMSG_IN.SERIAL_NO.Length == 0)
					{
						objTBLIN.Rollback();
						return false;
					}
					objTBLMSG_IN.TRX_DATE = (string)Application["gstrCI_Date"];
					// The time part is the server's local HHmmss appended to the CI date.
					objTBLMSG_IN.CREATE_TIME = (objTBLMSG_IN.TRX_DATE + DateTime.Now.ToString("HHmmss"));
					objTBLMSG_IN.MSG_TYPE = "0200";
					// The key uses the first two characters of the selected service text, which
					// the service loader fills as the service code, and characters 2–3 of the CI
					// date.
					objTBLMSG_IN.ID = clsCommon.fcnCreateKey(cboServ_Code.SelectedItem.Text.Substring(0, 2), Application["gstrCI_Date"].ToString().Substring(2, 2));

					// The new ID is queued before saving; fcnInitFirstRecord later reads the first
					// entry of this list.
					objCITADSession.Add(objTBLMSG_IN.ID);

					// The message and MAC are built after every field is assigned, so they cover
					// the values that are saved.
					string strTemp = clsCommon.fcnMakeMessage(objTBLMSG_IN);
					objTBLMSG_IN.MAC = clsCommon.fcnCreateMAC(strTemp, objTBLMSG_IN.TRX_STATUS, objTBLMSG_IN.PROCESS.Value, objTBLMSG_IN.APPR_IN_ID, objTBLMSG_IN.APPR_IN_TIME);
					objTBLIN.Save(objTBLMSG_IN);
					// The audit entry is written inside the same transaction, before the commit.
					clsCommon.fcnAudit(objTBLMSG_IN.ID, objTBLMSG_IN.O_CI_ID.Value, (String)Session["gstrLoginID"],
						Int64.Parse("1"), (String)Application["gstrCI_Date"], objTBLMSG_IN.TRX_STATUS,
						objTBLMSG_IN.MAC, strTemp, "", "F", objTBLMSG_IN.PROCESS.Value, objTBLMSG_IN.SERIAL_NO, objTBLMSG_IN.TRX_DATE, objTBLMSG_IN.TRX_TYPE);
					objTBLIN.Commit();

					subUpdateUI(CitadDBAction.INPUT);
				}
			}
			catch(Exception ex)
			{
				// Any failure in building, saving or auditing rolls back the transaction before
				// the exception is rethrown.
				objTBLIN.Rollback();
				throw ex;
			}
			return true;
		}

		/// <summary>
		/// Does the same as the other fcnSave, but uses the serial number passed in, which is not
		/// checked for emptiness. Its reference rules also differ: the government bond box is not
		/// read, and interbank and KBNN cannot both apply.
		/// </summary>
		private Boolean fcnSave(String i_strSERIAL_NO)
		{
			var objTBLIN = new TBLTRANSACTIONMSG_ORGModule();
			objTBLIN.BeginTransaction();
			try
			{
				if(fcnIsExistRelationNo(txtRelation_No.Text.Trim(), (string)Application["gstrCI_Date"]))
				{
					MessageBox1.Show("MORG17: " + clsCommon.fcnGetMessage("MORG17"), MessageBoxType.Error);
					objTBLIN.Rollback();
					return false;
				}
				else
				{
					//Insert
					var objTBLMSG_IN = new TBLTRANSACTIONMSG_ORG();

					switch(pPersonAs)
					{
						case PersonAs.Orign:
							objTBLMSG_IN.TRX_STATUS = "100000000000000";
							objTBLMSG_IN.ORIG_ID = (String)Session["gstrLoginID"];
							objTBLMSG_IN.PROCESS = (Int16?)PROCESS.NOT_YET_APPROVE;
							break;
						case PersonAs.Conf:
							objTBLMSG_IN.TRX_STATUS = "110000000000000";
							objTBLMSG_IN.CONFIRM_ID = (String)Session["gstrLoginID"];
							objTBLMSG_IN.PROCESS = (Int16?)PROCESS.NOT_YET_SEND;
							break;
						default:
							break;
					}

					if(!clsCommon.fcnIsHighServiceByID(cboServ_Code.SelectedValue))//for LF,HP,HN
						objTBLMSG_IN.TRX_STATUS = (objTBLMSG_IN.TRX_STATUS.Substring(0, 12) + "100");

					objTBLMSG_IN.TRX_TYPE = cboServ_Code.SelectedValue;
					objTBLMSG_IN.RELATION_NO = txtRelation_No.Text.Trim();
					objTBLMSG_IN.O_CI_ID = Int64.Parse(hidO_CI_ID.Value.Trim());
					objTBLMSG_IN.R_CI_ID = Int64.Parse(hidR_CI_ID.Value.Trim());
					objTBLMSG_IN.AMOUNT = txtAmount.Text.Trim().Replace(",", "").Replace(".", "");
					objTBLMSG_IN.CURRENCY = txtCurrency.Text.Trim();
					objTBLMSG_IN.SD_NAME = txtSD_Name.Text.Trim();
                    objTBLMSG_IN.SD_CODE = txtSD_Code.Text.Trim();
					objTBLMSG_IN.SD_ADDR = txtSD_ADDR.Text.Trim();
					objTBLMSG_IN.SD_ACCNT = txtSD_ACCNT.Text.Trim();
					objTBLMSG_IN.O_INDIRECT_ID = Int64.Parse(hidO_Indirect_ID.Value.Trim());
					objTBLMSG_IN.SD_IDENTIFY = txtSD_Indentify.Text.Trim();
					objTBLMSG_IN.RV_NAME = txtRV_Name.Text.Trim();
                    objTBLMSG_IN.RV_CODE = txtRV_Code.Text.Trim();
					objTBLMSG_IN.RV_ADDR = txtRV_ADDR.Text.Trim();
					objTBLMSG_IN.RV_ACCNT = txtRV_ACCNT.Text.Trim();
					objTBLMSG_IN.R_INDIRECT_ID = Int64.Parse(hidR_Indirect_ID.Value.Trim());
					objTBLMSG_IN.RV_IDENTIFY = txtRV_Indentify.Text.Trim();
					objTBLMSG_IN.TAX_CODE = txtTax_Code.Text.Trim();
                    objTBLMSG_IN.REFERENCE = txtReference.Text.Trim();//nghiệp vụ yêu cầu khi chọn CQT thì nội dung của reference phải dữ nguyên

					objTBLMSG_IN.CONTENT = clsCommon.fcnFomatContent(txtContent.Text.Trim());
					objTBLMSG_IN.OPERT1 = txtOPRT1.Text.Trim();
					objTBLMSG_IN.OPERT2 = txtOPRT2.Text.Trim();
					// FEE_FLAG is set here, before the reference rules, rather than after them as
					// in the other overload.
					objTBLMSG_IN.FEE_FLAG = cboFee_Flag.SelectedValue;

					// When the interbank box is checked, KBNN is ignored; the reference is rebuilt
					// only if a transaction type is entered, and the date text must be at least
					// ten characters long.
					if(chkInterbankMarket.Checked)
					{
						if(txtTrxType.Text.Length != 0)
						{
							String FormatDD = dtpTRX_Date.Text.Substring(0, 2) + dtpTRX_Date.Text.Substring(3, 2) + dtpTRX_Date.Text.Substring(6, 4);
							String strTRXNEW = FormatDD + txtLaiSuat.Text + txtKyHan.Text + txtCurrency2.Text;
							if(txtTrxType.Text.Equals("902"))
								strTRXNEW = strTRXNEW + txtValuablePapers.Text;

							objTBLMSG_IN.REFERENCE = strTRXNEW;
							objTBLMSG_IN.OPERT2 = txtTrxType.Text;
						}
					}
					else if(chkKBNN.Checked)
                    {
						objTBLMSG_IN.CONTENT_EX = this.GetXmlStringContentEx();
						objTBLMSG_IN.REFERENCE = "IBPSVST000";
					}

					objTBLMSG_IN.INPUT_TYPE = "M";
					if(hidFeeCI_ID.Value.Trim().Length > 0)
						objTBLMSG_IN.FEE_CI_ID = Int64.Parse(hidFeeCI_ID.Value.Trim());
					objTBLMSG_IN.TAD_ID = (string)Application["gstrTAD_Code"];
					// The caller's serial number is stored as given.
					objTBLMSG_IN.SERIAL_NO = i_strSERIAL_NO;
					objTBLMSG_IN.TRX_DATE = (string)Application["gstrCI_Date"];
					objTBLMSG_IN.CREATE_TIME = (objTBLMSG_IN.TRX_DATE + DateTime.Now.ToString("HHmmss"));
					objTBLMSG_IN.MSG_TYPE = "0200";
					objTBLMSG_IN.ID = clsCommon.fcnCreateKey(cboServ_Code.SelectedItem.Text.Substring(0, 2), Application["gstrCI_Date"].ToString().Substring(2, 2));

					objCITADSession.Add(objTBLMSG_IN.ID);

					string strTemp = clsCommon.fcnMakeMessage(objTBLMSG_IN);
					// As in the other overload, the MAC is computed only after every field has its
					// final value.
					objTBLMSG_IN.MAC = clsCommon.fcnCreateMAC(strTemp, objTBLMSG_IN.TRX_STATUS, objTBLMSG_IN.PROCESS.Value, objTBLMSG_IN.APPR_IN_ID, objTBLMSG_IN.APPR_IN_TIME);
					objTBLIN.Save(objTBLMSG_IN);
					clsCommon.fcnAudit(objTBLMSG_IN.ID, objTBLMSG_IN.O_CI_ID.Value, (String)Session["gstrLoginID"],
						Int64.Parse("1"), (String)Application["gstrCI_Date"], objTBLMSG_IN.TRX_STATUS,
						objTBLMSG_IN.MAC, strTemp, "", "F", objTBLMSG_IN.PROCESS.Value, objTBLMSG_IN.SERIAL_NO, objTBLMSG_IN.TRX_DATE, objTBLMSG_IN.TRX_TYPE);
					objTBLIN.Commit();

					subUpdateUI(CitadDBAction.INPUT);
				}
			}
			catch(Exception ex)
			{
				objTBLIN.Rollback();
				throw ex;
			}
			return true;
		}
		#endregion
	}
}
