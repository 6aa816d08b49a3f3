/*
 * Lets a user look up one sent transaction message by serial number, transaction date and sending
 * bank code, then shows its signature, signed content and signer certificate. The posted-back
 * verification result is then reported. Page_Load registers a client startup script built by
 * clsCommon.fcnGetIKEY_OBJECT on every request. btnCheck runs fcnCheck, which validates the form,
 * resolves the bank code, queries TBLTRANSACTIONMSG_ORG and TBLCERT_INFO, and enables btnVerify
 * only when all lookups succeed. btnVerify_Click reads hidResult, reports the result, and writes a
 * log entry when the result is neither "1" nor blank.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.Configuration;
using CITAD.Data;
using CITAD.Core.Domain;
using CITAD.Common;
using CITAD.Core;

namespace CITAD.DEBUG
{
    public partial class Check : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // Runs on postbacks too, so the script is registered again for each response.
            this.fcnRegisterObjIKEY();
        }

        protected void btnCheck_Click(object sender, EventArgs e)
        {
            this.fcnCheck();
        }

        /// <summary>
        /// Returns the code of the first empty field, checked in the order serial number, date,
        /// bank code, or 0 when all are filled. Input made only of spaces counts as empty because
        /// of Trim.
        /// </summary>
        private int fcnValidForm()
        {
            if (txtSERIAL_NO.Text.Trim() == "")
                return 1;
            if (txtTRX_DATE.Text.Trim() == "")
                return 2;
            if (txtO_CI_CODE.Text.Trim() == "")
                return 3;

            return 0;
        }

        private void fcnCheck()
        {
            int ivValid = fcnValidForm();
            switch (ivValid)
            {
                case 1:
                    lblMessage.Text = "Chưa nhập số hiệu giao dịch";
                    break;

                case 2:
                    lblMessage.Text = "Chưa nhập ngày giao dịch";
                    break;

                case 3:
                    lblMessage.Text = "Chưa nhập mã ngân hàng gửi";
                    break;

                default:
                    // A result of 0 is treated as an unknown bank code, and the check stops before
                    // any query runs.
                    long lvCI_ID = clsCommon.fcnGetCI_ID_ByCICode(txtO_CI_CODE.Text.Trim());
                    if (lvCI_ID == 0)
                    {
                        lblMessage.Text = "Nhập sai mã ngân hàng";
                        return;
                    }

                    //lấy dữ liệu gửi đi
                    String lvQuerryStr = " FROM TBLTRANSACTIONMSG_ORG";
                    // Single quotes are doubled so that a quote typed by the user stays inside the
                    // string literal. The text starts at the FROM clause and is passed to
                    // GetByQueryString.
                    lvQuerryStr = lvQuerryStr + " WHERE SERIAL_NO = '" + txtSERIAL_NO.Text.Trim().Replace("'", "''") + "'";
                    lvQuerryStr = lvQuerryStr + "   AND TRX_DATE = '" + txtTRX_DATE.Text.Trim().Replace("'", "''") + "'";
                    lvQuerryStr = lvQuerryStr + "   AND O_CI_ID = '" + lvCI_ID.ToString() + "'";

                    List<TBLTRANSACTIONMSG_ORG> lvDomainList = new List<TBLTRANSACTIONMSG_ORG>();

                    TBLTRANSACTIONMSG_ORGModule lvModule = new TBLTRANSACTIONMSG_ORGModule();
                    lvDomainList = lvModule.GetByQueryString(lvQuerryStr);

                    if (lvDomainList.Count == 0)
                    {
                        lblMessage.Text = "Không tồn tại giao dịch tương ứng hoặc không lấy được giao dịch(restart service database)";
                        return;
                    }

                    // If several rows match, only the first one returned is used.
                    TBLTRANSACTIONMSG_ORG lvTRANSACTIONMSG_ORG = lvDomainList[0];
                    // Appending "" makes a null signature compare equal to an empty one, so both
                    // give the no-signature message.
                    if (lvTRANSACTIONMSG_ORG.E_SIGN + "" == "")
                    {
                        lblMessage.Text = "Giao dịch này không có chữ ký";
                        return;
                    }
                    //Xử lý hiển thị
                    txtE_SIGN.Text = lvTRANSACTIONMSG_ORG.E_SIGN.Substring(0, 172);
                    txtESIGN_MESSAGE.Text = clsCommon.fcnMakeESIGN_CONTENT(lvTRANSACTIONMSG_ORG.ID);

                    // E_SIGN must hold at least 194 characters: the displayed text is characters
                    // 0–171, and characters 186–193 are used here as the TBLCERT_INFO key.
                    String lvSPARE1 = lvTRANSACTIONMSG_ORG.E_SIGN.Substring(186, 8);
                    TBLCERT_INFOModule lvTBLCERT_INFOModule = new TBLCERT_INFOModule();
                    TBLCERT_INFO lvTBLCERT_INFO = new TBLCERT_INFO();
                    lvTBLCERT_INFO = lvTBLCERT_INFOModule.GetById(lvSPARE1);
                    if (lvTBLCERT_INFO == null)
                    {
                        lblMessage.Text = "Không tồn tại thông tin người ký duyệt giao dịch (gửi yêu cầu nhận lại file chứng thư số) serial_number:" + lvSPARE1;
                        return;
                    }
                    txtAPPROVER_ID.Text = lvTBLCERT_INFO.APPROVER_ID;
                    txtSERIAL_NUMBER.Text = lvTBLCERT_INFO.ID;
                    txtCERT_CONTENT.Text = lvTBLCERT_INFO.CONTENTS;
                    // The verify button is enabled only at this point. Each earlier return leaves
                    // it in its previous state.
                    btnVerify.Enabled = true;
                    break;
            }
        }

        private void fcnRegisterObjIKEY() 
        {
            this.ClientScript.RegisterStartupScript(typeof(Page), "CreatObjIKEY",
                clsCommon.fcnGetIKEY_OBJECT(this.Request));
        }

        protected void btnVerify_Click(object sender, EventArgs e)
        {
            // Only "1" counts as a match, and blank gets its own message. Any other value is
            // treated as a failure, and the inputs and result are logged.
            switch (hidResult.Value.Trim())
            {
                case "1":
                    lblMessage.Text = "Xác thực đúng";
                    break;
                case "":
                    lblMessage.Text = "Xác thực không thành công (kết quả rỗng)";
                    break;
                default:
                    lblMessage.Text = "Xác thực sai";
                    String lvLog = "";
                    lvLog = "SERIAL_NO" + this.txtSERIAL_NO.Text + "\r\n";
                    lvLog += "O_CI_CODE" + this.txtO_CI_CODE.Text + "\r\n";
                    lvLog += "TRX_DATE" + this.txtTRX_DATE.Text + "\r\n";

                    lvLog += "ESIGN" + this.txtE_SIGN.Text + "\r\n";
                    lvLog += "ESIGN_MESSAGE" + this.txtESIGN_MESSAGE.Text + "\r\n";
                    lvLog += "SERIAL_NUMBER" + this.txtSERIAL_NUMBER.Text + "\r\n";
                    lvLog += "RESULT" + this.hidResult.Value + "\r\n";

                    clsCommon.fcnWriteLogFile("CITAD.DEBUG.Check", lvLog);
                    break;
            }
            // The raw hidResult value is shown in every case, including blank.
            this.txtResult.Text = this.hidResult.Value;
        }
    }
}
