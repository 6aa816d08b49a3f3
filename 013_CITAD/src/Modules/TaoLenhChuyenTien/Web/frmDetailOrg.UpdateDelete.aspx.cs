/*
 * Updates or deletes one saved order-transfer message while keeping the database, the session
 * navigation list (objCITADSession) and the form in step. fcnUpdate and fcnDelete follow the same
 * path: they open a transaction, load the record by the key in hidMsg_Key, then check that the
 * record exists, that its service is active, that its MAC verifies, and that the current role may
 * edit it. A refused request shows a warning, reloads the form and rolls back. An accepted update
 * writes the form fields, derives the status and reference, signs the record with a new MAC,
 * audits it and commits. When the service code has changed, the update instead deletes the record
 * and saves a new one through fcnSave. A delete audits the removal and moves the form to the next
 * record in the session list.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using CITAD.Common;

namespace CITAD.Modules.TaoLenhChuyenTien.Web
{
    public partial class frmDetailOrg : System.Web.UI.Page
    {
        #region Modify 27/1/2010 Update Information

        /// <summary>
        /// Returns false when it refuses: the relation number is already taken, the record is gone,
        /// its service is inactive, its MAC fails, or the user may not edit it. Otherwise it
        /// returns true after committing. The record it works on is the one whose key is in
        /// hidMsg_Key. Any exception is rolled back and rethrown to the caller.
        /// </summary>
        private bool fcnUpdate(string i_strMSG_KEY)
        {
            Data.TBLTRANSACTIONMSG_ORGModule objTransMsgModule = new Data.TBLTRANSACTIONMSG_ORGModule();
            // Every exit from here ends the transaction: each refusal calls Rollback before
            // returning, each success path calls Commit, and the catch rolls back.
            objTransMsgModule.BeginTransaction();
            try
            {
                // Stops with MORG17 when fcnIsExistRelationNo reports the typed relation number
                // for the current CI date and this record's key.
                if (fcnIsExistRelationNo(txtRelation_No.Text.Trim(), (string)Application["gstrCI_Date"], hidMsg_Key.Value.Trim()))
                {
                    MessageBox1.Show("MORG17: " + CITAD.Common.clsCommon.fcnGetMessage("MORG17"), CITAD.Common.MessageBoxType.Warning);
                    objTransMsgModule.Rollback();
                    return false;
                }
                Core.Domain.TBLTRANSACTIONMSG_ORG objTransMsgInfo = new Core.Domain.TBLTRANSACTIONMSG_ORG();
                objTransMsgInfo = objTransMsgModule.GetById(hidMsg_Key.Value.Trim(), true);
                if (objTransMsgInfo == null)
                {
                    // The key no longer resolves to a row, so it is taken out of the session
                    // navigation list and the form goes back to input mode.
                    objCITADSession.Remove(hidMsg_Key.Value.Trim());
                    MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                    subUpdateUI(CitadDBAction.INPUT);
                    objTransMsgModule.Rollback();
                    return false;
                }
                if (!fcnIsSERVICE_CODE(objTransMsgInfo.TRX_TYPE))
                {
                    objCITADSession.Remove(objTransMsgInfo.ID);
                    MessageBox1.Show("MORG100: " + CITAD.Common.clsCommon.fcnGetMessage("MORG100") + objTransMsgInfo.RELATION_NO, CITAD.Common.MessageBoxType.Warning);
                    objTransMsgModule.Rollback();
                    return false;
                }
                CitadDBAction mintStatus = CitadDBAction.READONLY;
                // The MAC is not checked for INPUT_TYPE "C" or for PROCESS 1. fcnDelete, by
                // contrast, checks the MAC with no exceptions.
                if (objTransMsgInfo.INPUT_TYPE != "C")
                {
                    if (objTransMsgInfo.PROCESS != 1 && !CITAD.Common.clsCommon.fcnCheckMAC(objTransMsgInfo))
                    {
                        MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                        subShowRecord(objTransMsgInfo);
                        objTransMsgModule.Rollback();
                        return false;
                    }
                }

                // Once fcnIsEdit allows the role and status, the recorded confirmer or originator
                // may always modify the record. Other users may modify it only by process state:
                // confirmers at PROCESS 1 or 6, everyone else at PROCESS 1 or 4. For example, a
                // confirmer who is not CONFIRM_ID can still edit at PROCESS 6.
                if (CITAD.Common.clsCommon.fcnIsEdit((int)pPersonAs, objTransMsgInfo.TRX_STATUS))
                {
                    string myORIG_ID = "";
                    // A role other than Conf or Orign leaves myORIG_ID empty. It therefore falls
                    // to the non-Conf PROCESS test below unless the login ID is also empty.
                    switch (pPersonAs)
                    {
                        case CITAD.Common.PersonAs.Conf:
                            myORIG_ID = objTransMsgInfo.CONFIRM_ID + "";
                            break;
                        case CITAD.Common.PersonAs.Orign:
                            myORIG_ID = objTransMsgInfo.ORIG_ID + "";
                            break;
                    }
                    if (myORIG_ID == (string)Session["gstrLoginID"])
                    {
                        mintStatus = CitadDBAction.MODIFY;
                    }
                    else
                    {
                        if (pPersonAs == CITAD.Common.PersonAs.Conf)
                        {
                            if (objTransMsgInfo.PROCESS.Value == 1 || objTransMsgInfo.PROCESS.Value == 6)
                            {
                                mintStatus = CitadDBAction.MODIFY;
                            }
                        }
                        else
                        {
                            if (objTransMsgInfo.PROCESS.Value == 1 || objTransMsgInfo.PROCESS.Value == 4)
                            {
                                mintStatus = CitadDBAction.MODIFY;
                            }
                        }
                    }
                }

                // READONLY refuses the edit and reloads the record. MODIFY, and any other value,
                // carry on to the save.
                switch (mintStatus)
                {
                    case CitadDBAction.READONLY:
                        MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                        subShowRecord(objTransMsgInfo);
                        objTransMsgModule.Rollback();
                        return false;
                    case CitadDBAction.MODIFY:
                    default:
                        #region Updated 12/2/2010: Kiem tra xem message da duoc doi sang dang loai nao

                        // If the user picked a different service code, the record is not updated
                        // in place. It is deleted and audited, and fcnSave then creates a new
                        // record under the same serial number.
                        if (cboServ_Code.SelectedValue != objTransMsgInfo.TRX_TYPE)
                        {
                            // The message text is built before Delete so that the audit row holds
                            // the content of the deleted record.
                            string strMSGMAKE = CITAD.Common.clsCommon.fcnMakeMessage(objTransMsgInfo);
                            objTransMsgModule.Delete(objTransMsgInfo);
                            //Lấy vị trí xóa
                            int index = objCITADSession.IndexOf(objTransMsgInfo.ID);
                            //Xóa messages trong session.
                            objCITADSession.Remove(objTransMsgInfo.ID);

                            // This audit uses action code 5 with flag "T", the same pair that
                            // fcnDelete logs.
                            CITAD.Common.clsCommon.fcnAudit(objTransMsgInfo.ID, (long)objTransMsgInfo.O_CI_ID.Value, (string)Session["gstrLoginID"], long.Parse("5"), (string)Application["gstrCI_Date"], objTransMsgInfo.TRX_STATUS, objTransMsgInfo.MAC, strMSGMAKE, objTransMsgInfo.MSG_REASON, "T", (long)(int)objTransMsgInfo.PROCESS.Value, objTransMsgInfo.SERIAL_NO, objTransMsgInfo.TRX_DATE, objTransMsgInfo.TRX_TYPE);
                            // The delete and its audit are committed here, before fcnSave runs, so
                            // the new record is saved outside this transaction.
                            objTransMsgModule.Commit();

                            fcnSave(objTransMsgInfo.SERIAL_NO);

                            //Tìm item hiện thời đang xem gán vị trí mới
                            string strItemID = objCITADSession.Item(objCITADSession.Count - 1);
                            // The last session entry is treated as the record fcnSave just added.
                            // It is moved into the slot the old record held, which keeps the
                            // navigation order, and then displayed.
                            objCITADSession.Remove(strItemID);
                            objCITADSession.Insert(index, strItemID);
                            subShowRecord(strItemID);

                            return true;
                        }
                        #endregion

                        objTransMsgInfo.RELATION_NO = txtRelation_No.Text.Trim();
                        // long.Parse throws on an empty or non-numeric hidden ID. The catch then
                        // rolls back and rethrows.
                        objTransMsgInfo.O_CI_ID = long.Parse(hidO_CI_ID.Value.Trim());
                        objTransMsgInfo.R_CI_ID = long.Parse(hidR_CI_ID.Value.Trim());
                        objTransMsgInfo.AMOUNT = txtAmount.Text.Trim();
                        objTransMsgInfo.CURRENCY = txtCurrency.Text.Trim();
                        objTransMsgInfo.SD_NAME = txtSD_Name.Text.Trim();
                        objTransMsgInfo.SD_CODE = txtSD_Code.Text.Trim();
                        objTransMsgInfo.SD_ADDR = txtSD_ADDR.Text.Trim();
                        objTransMsgInfo.SD_ACCNT = txtSD_ACCNT.Text.Trim();
                        objTransMsgInfo.O_INDIRECT_ID = long.Parse(hidO_Indirect_ID.Value.Trim());
                        objTransMsgInfo.SD_IDENTIFY = txtSD_Indentify.Text.Trim();
                        objTransMsgInfo.RV_NAME = txtRV_Name.Text.Trim();
                        objTransMsgInfo.RV_CODE = txtRV_Code.Text.Trim();
                        objTransMsgInfo.RV_ADDR = txtRV_ADDR.Text.Trim();
                        objTransMsgInfo.RV_ACCNT = txtRV_ACCNT.Text.Trim();
                        objTransMsgInfo.R_INDIRECT_ID = long.Parse(hidR_Indirect_ID.Value.Trim());
                        objTransMsgInfo.RV_IDENTIFY = txtRV_Indentify.Text.Trim();
                        objTransMsgInfo.TAX_CODE = txtTax_Code.Text.Trim();
                        objTransMsgInfo.REFERENCE = txtReference.Text.Trim();
                        objTransMsgInfo.CONTENT = CITAD.Common.clsCommon.fcnFomatContent(txtContent.Text.Trim());
                        objTransMsgInfo.OPERT1 = txtOPRT1.Text.Trim();
                        objTransMsgInfo.OPERT2 = txtOPRT2.Text.Trim();
                        objTransMsgInfo.FEE_FLAG = cboFee_Flag.SelectedValue;

                        #region Updated 4/5/2010
                        // The branches are tested in this order, so interbank-only wins over KBNN
                        // when both are ticked. KBNN is used only when the interbank-only case
                        // fails, and the plain case clears CONTENT_EX.
                        if (chkInterbankMarket.Checked && !chkTPCP.Checked)
                        {
                            if (txtTrxType.Text.Length > 0)
                            {
                                // dd/MM/yyyy text is turned into ddMMyyyy, and the rate, term and
                                // currency are appended to it. Transaction type 902 also appends
                                // the valuable-papers code. OPERT2 then carries the transaction
                                // type.
                                string tradeDateStr = dtpTRX_Date.Text.Substring(0, 2) + dtpTRX_Date.Text.Substring(3, 2) + dtpTRX_Date.Text.Substring(6, 4);
                                string referenceStr = tradeDateStr + txtLaiSuat.Text + txtKyHan.Text + txtCurrency2.Text;
                                if (txtTrxType.Text.Equals("902"))
                                {
                                    referenceStr += txtValuablePapers.Text;
                                }
                                objTransMsgInfo.REFERENCE = referenceStr;
                                objTransMsgInfo.OPERT2 = txtTrxType.Text;
                                objTransMsgInfo.CONTENT_EX = string.Empty;
                            }
                        }
                        else if (chkKBNN.Checked)
                        {
                            objTransMsgInfo.CONTENT_EX = GetXmlStringContentEx();
                            objTransMsgInfo.REFERENCE = "IBPSVST000";
                        }
                        else if (chkTPCP.Checked && !chkInterbankMarket.Checked)
                        {
                            // The government-bond reference is "VSDGOVBOND" followed by the
                            // trimmed bond code.
                            objTransMsgInfo.REFERENCE = "VSDGOVBOND" + txtGovBonds_Code.Text.Trim();
                            objTransMsgInfo.CONTENT_EX = string.Empty;
                        }
                        else if (chkTPCP.Checked && chkInterbankMarket.Checked)
                        {
                            objTransMsgInfo.REFERENCE = "VSDGOVBOND" + txtGovBonds_Code.Text.Trim();
                            objTransMsgInfo.CONTENT_EX = string.Empty;
                            if (txtTrxType.Text.Length > 0)
                            {
                                string tradeDateStr = dtpTRX_Date.Text.Substring(0, 2) + dtpTRX_Date.Text.Substring(3, 2) + dtpTRX_Date.Text.Substring(6, 4);
                                string referenceStr = tradeDateStr + txtLaiSuat.Text + txtKyHan.Text + txtCurrency2.Text;
                                if (txtTrxType.Text.Equals("902"))
                                {
                                    referenceStr += txtValuablePapers.Text;
                                }
                                // When both boxes are ticked, the reference becomes the bond
                                // prefix and code, then "TTLNH", then the same interbank string as
                                // above.
                                objTransMsgInfo.REFERENCE = objTransMsgInfo.REFERENCE.ToString() + "TTLNH" + referenceStr;
                                objTransMsgInfo.OPERT2 = txtTrxType.Text;
                                objTransMsgInfo.CONTENT_EX = string.Empty;
                            }
                        }
                        else
                        {
                            objTransMsgInfo.CONTENT_EX = string.Empty;
                        }
                        #endregion

                        // CREATE_TIME is filled only once: the CI date followed by the current
                        // HHmmss. Later updates keep the first value.
                        if ((objTransMsgInfo.CREATE_TIME + "") == "")
                        {
                            objTransMsgInfo.CREATE_TIME = (string)Application["gstrCI_Date"] + System.DateTime.Now.ToString("HHmmss");
                        }

                        // An empty fee-bank hidden field leaves FEE_CI_ID as it was stored.
                        if (hidFeeCI_ID.Value.Trim().Length > 0)
                        {
                            objTransMsgInfo.FEE_CI_ID = long.Parse(hidFeeCI_ID.Value.Trim());
                        }

                        // The originator sets the 15-character status "100000000000000" and
                        // PROCESS 2. The confirmer sets "110000000000000" and PROCESS 3. Any other
                        // role leaves both unchanged.
                        switch (pPersonAs)
                        {
                            case CITAD.Common.PersonAs.Orign:
                                objTransMsgInfo.TRX_STATUS = "1" + string.Empty.PadRight(14, '0');
                                objTransMsgInfo.ORIG_ID = (string)Session["gstrLoginID"];
                                objTransMsgInfo.PROCESS = 2;
                                break;
                            case CITAD.Common.PersonAs.Conf:
                                objTransMsgInfo.TRX_STATUS = "11" + string.Empty.PadRight(13, '0');
                                objTransMsgInfo.CONFIRM_ID = (string)Session["gstrLoginID"];
                                objTransMsgInfo.PROCESS = 3;
                                break;
                        }
                        if (!clsCommon.fcnIsHighServiceByID(objTransMsgInfo.TRX_TYPE))
                        {
                            // For services that fcnIsHighServiceByID does not mark, the first 12
                            // status characters are kept and "100" is added. For example,
                            // "110000000000000" becomes "110000000000100".
                            objTransMsgInfo.TRX_STATUS = objTransMsgInfo.TRX_STATUS.Substring(0, 12) + "100";
                        }

                        // The MAC is built from the message text, status and process after all of
                        // them are final. Changing a field after this line would store a MAC that
                        // was not computed over the saved values.
                        string strMSGMAKE2 = clsCommon.fcnMakeMessage(objTransMsgInfo);
                        objTransMsgInfo.MAC = clsCommon.fcnCreateMAC(strMSGMAKE2, objTransMsgInfo.TRX_STATUS, (int)objTransMsgInfo.PROCESS.Value, objTransMsgInfo.APPR_IN_ID, objTransMsgInfo.APPR_IN_TIME);
                        objTransMsgModule.Update(objTransMsgInfo);

                        // The update audit uses action code 2 with flag "F" and an empty reason.
                        CITAD.Common.clsCommon.fcnAudit(objTransMsgInfo.ID, (long)objTransMsgInfo.O_CI_ID.Value, (string)Session["gstrLoginID"], long.Parse("2"), (string)Application["gstrCI_Date"], objTransMsgInfo.TRX_STATUS, objTransMsgInfo.MAC, strMSGMAKE2, "", "F", (long)(int)objTransMsgInfo.PROCESS.Value, objTransMsgInfo.SERIAL_NO, objTransMsgInfo.TRX_DATE, objTransMsgInfo.TRX_TYPE);
                        objTransMsgModule.Commit();
                        subShowRecord(objTransMsgInfo);
                        break;
                }
            }
            catch (Exception exp)
            {
                objTransMsgModule.Rollback();
                throw exp;
            }
            return true;
        }

        #endregion
        #region Delete Information
        /// <summary>
        /// Uses the same existence, service, MAC and rights checks as fcnUpdate, then deletes the
        /// record, shows the next one and audits. On any exception it rolls back, shows MORG06 and
        /// still returns true. A refusal returns false.
        /// </summary>
        private bool fcnDelete(string i_strMSG_KEY)
        {
            Data.TBLTRANSACTIONMSG_ORGModule objTransMsgModule = new Data.TBLTRANSACTIONMSG_ORGModule();
            objTransMsgModule.BeginTransaction();
            try
            {

                Core.Domain.TBLTRANSACTIONMSG_ORG objTransMsgInfo = new Core.Domain.TBLTRANSACTIONMSG_ORG();
                objTransMsgInfo = objTransMsgModule.GetById(hidMsg_Key.Value.Trim(), true);
                if (objTransMsgInfo == null)
                {
                    objCITADSession.Remove(hidMsg_Key.Value.Trim());
                    MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                    subUpdateUI(CitadDBAction.INPUT);
                    objTransMsgModule.Rollback();
                    return false;
                }
                if (!fcnIsSERVICE_CODE(objTransMsgInfo.TRX_TYPE))
                {
                    objCITADSession.Remove(objTransMsgInfo.ID);
                    MessageBox1.Show("MORG100: " + CITAD.Common.clsCommon.fcnGetMessage("MORG100") + objTransMsgInfo.RELATION_NO, CITAD.Common.MessageBoxType.Warning);
                    objTransMsgModule.Rollback();
                    return false;
                }
                CitadDBAction mintStatus = CitadDBAction.READONLY;
                // The MAC is checked regardless of INPUT_TYPE or PROCESS, and a failure does not
                // reload the form.
                if (!CITAD.Common.clsCommon.fcnCheckMAC(objTransMsgInfo))
                {
                    MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                    objTransMsgModule.Rollback();
                    return false;
                }
                if (CITAD.Common.clsCommon.fcnIsEdit((int)pPersonAs, objTransMsgInfo.TRX_STATUS))
                {
                    string myORIG_ID = "";
                    switch (pPersonAs)
                    {
                        case CITAD.Common.PersonAs.Conf:
                            myORIG_ID = objTransMsgInfo.CONFIRM_ID + "";
                            break;
                        case CITAD.Common.PersonAs.Orign:
                            myORIG_ID = objTransMsgInfo.ORIG_ID + "";
                            break;
                    }
                    if (myORIG_ID == (string)Session["gstrLoginID"])
                    {
                        mintStatus = CitadDBAction.MODIFY;
                    }
                    else
                    {
                        if (pPersonAs == CITAD.Common.PersonAs.Conf)
                        {
                            if (objTransMsgInfo.PROCESS.Value == 1 || objTransMsgInfo.PROCESS.Value == 6)
                            {
                                mintStatus = CitadDBAction.MODIFY;
                            }
                        }
                        else
                        {
                            if (objTransMsgInfo.PROCESS.Value == 1 || objTransMsgInfo.PROCESS.Value == 4)
                            {
                                mintStatus = CitadDBAction.MODIFY;
                            }
                        }
                    }
                }

                switch (mintStatus)
                {
                    case CitadDBAction.READONLY:
                        MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                        subShowRecord(objTransMsgInfo);
                        objTransMsgModule.Rollback();
                        return false;
                    case CitadDBAction.MODIFY:
                    default:
                        // The message text is built from the ID before the row is deleted, so the
                        // audit can record its content.
                        string myMSGMAKE = clsCommon.fcnMakeMessage(objTransMsgInfo.ID);
                        objTransMsgModule.Delete(objTransMsgInfo);
                        //Must use NextItem function instead of Item function.
                        string strItemID = objCITADSession.NextItem(objTransMsgInfo.ID);
                        //Xóa messages trong session.
                        objCITADSession.Remove(objTransMsgInfo.ID);

                        // The next key is read before Remove, because the removed ID can no longer
                        // serve as a reference point. With no records left, the form returns to
                        // input mode.
                        if (objCITADSession.Count > 0)
                        {
                            subShowRecord(objTransMsgModule.GetById(strItemID));
                        }
                        else
                        {
                            subUpdateUI(CitadDBAction.INPUT);
                        }
                        // The audit is written in the same transaction as the delete, so both are
                        // committed together.
                        CITAD.Common.clsCommon.fcnAudit(objTransMsgInfo.ID, (long)objTransMsgInfo.O_CI_ID.Value, (string)Session["gstrLoginID"], long.Parse("5"), (string)Application["gstrCI_Date"], objTransMsgInfo.TRX_STATUS, objTransMsgInfo.MAC, myMSGMAKE, objTransMsgInfo.MSG_REASON, "T", (long)(int)objTransMsgInfo.PROCESS.Value, objTransMsgInfo.SERIAL_NO, objTransMsgInfo.TRX_DATE, objTransMsgInfo.TRX_TYPE);
                        objTransMsgModule.Commit();
                        break;
                }
                return true;
            }
            catch (Exception)
            {
                objTransMsgModule.Rollback();
                MessageBox1.Show("MORG06: " + CITAD.Common.clsCommon.fcnGetMessage("MORG06"), CITAD.Common.MessageBoxType.Warning);
            }
            return true;
        }
        #endregion

        #region Other Function and Sub
        /// <summary>
        /// Loads the record by MSG_KEY through a query in which single quotes are doubled. If no
        /// row matches, the key is dropped from the session list, a warning is shown, and the form
        /// switches to input mode. Otherwise the first match is shown.
        /// </summary>
        private void subShowRecord(string i_strMSG_KEY)
        {
            i_strMSG_KEY = i_strMSG_KEY.Trim();
            Data.TBLTRANSACTIONMSG_ORGModule objTBLTRANSACTIONMSG_ORGModule = new Data.TBLTRANSACTIONMSG_ORGModule();
            System.Collections.Generic.List<Core.Domain.TBLTRANSACTIONMSG_ORG> e = objTBLTRANSACTIONMSG_ORGModule.GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + i_strMSG_KEY.Replace("'", "''") + "' ");
            if (e.Count == 0)
            {
                objCITADSession.Remove(i_strMSG_KEY);
                MessageBox1.Show("TRXMSG4: " + CITAD.Common.clsCommon.fcnGetMessage("Trxmsg4"), CITAD.Common.MessageBoxType.Warning);
                subUpdateUI(CitadDBAction.INPUT);
                return;
            }
            subShowRecord(e[0]);
        }

        /// <summary>
        /// Hàm thay đổi giữa lệ phí bộ ngành và lệ phí khác bộ ngành
        /// </summary>
        private void CBOLTH_SelectedChanged()
        {
            // For the ministry fee type, grid columns 3 and 4 are hidden and headers 0 to 2 take
            // their labels from local resources. Otherwise columns 3 and 4 are shown again, and
            // the headers are not reset here.
            bool isBONGANH = string.Compare(cboLTH.SelectedValue, PHI_LEPHI_BO_NGANH) == 0;
            hidLTHCode.Value = cboLTH.SelectedValue;
            if (isBONGANH)
            {
                dgvMLNS.Columns[3].Visible = false;
                dgvMLNS.Columns[4].Visible = false;
                dgvMLNS.HeaderRow.Cells[0].Text = (string)GetLocalResourceObject("lblTitleSoHoSoResource1.Text");
                dgvMLNS.HeaderRow.Cells[1].Text = (string)GetLocalResourceObject("lblTitleNgayHoSoResource1.Text");
                dgvMLNS.HeaderRow.Cells[2].Text = (string)GetLocalResourceObject("lblTitlePhiResource1.Text");
            }
            else
            {
                dgvMLNS.Columns[3].Visible = true;
                dgvMLNS.Columns[4].Visible = true;
            }
        }
        #endregion
    }
}
