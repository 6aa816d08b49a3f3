<%@ Page Title="Hiển thị nội dung yêu cầu hoàn chuyển" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.HienThiNoiDungYeuCauHoanChuyen.frmFundReturn_View" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblTrx_Type_Org" runat="server" Text="Loại giao dịch gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtServ_Code" runat="server"></asp:TextBox> <asp:Label ID="lblSERV_NAME" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date_Org_Day" runat="server" Text="Ngày giao dịch gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date_Org_Day" runat="server"></asp:TextBox>
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTrx_Date_Org_Day" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtTrx_Date_Org_Day" />
                        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlToValidate="txtTrx_Date_Org_Day" ControlExtender="MaskedEditExtender1" Display="Dynamic" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_CI_CODE" runat="server" Text="NH gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_CI_CODE" runat="server"></asp:TextBox> <asp:Label ID="lblO_CI_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRelation_No_Org" runat="server" Text="Số tham chiếu gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtRelation_No_Org" runat="server"></asp:TextBox>
                        <ajaxToolkit:FilteredTextBoxExtender ID="ftbRelation_no" runat="server" TargetControlID="txtRelation_No_Org" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_CI_CODE" runat="server" Text="NH nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_CI_CODE" runat="server"></asp:TextBox> <asp:Label ID="lblR_CI_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date_Org" runat="server" Text="Ngày giao dịch gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người sử dụng"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Time_Org" runat="server" Text="Thời gian gửi lệnh gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Time_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Status" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblReturn_Reason" runat="server" Text="Lý do hoàn chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtReturn_Reason" runat="server" TextMode="MultiLine" Rows="3" Columns="60"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblReply" runat="server" Text="Trả lời"></asp:Label></td>
                    <td><asp:RadioButton ID="rdbAccept" runat="server" GroupName="Reply" Text="Chấp nhận" Checked="true" Enabled="false" /> <asp:RadioButton ID="rdbReject" runat="server" GroupName="Reply" Text="Từ chối" Enabled="false" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblReject_Reason" runat="server" Text="Lý do từ chối"></asp:Label></td>
                    <td><asp:TextBox ID="txtReject_Reason" runat="server" TextMode="MultiLine" Rows="3" Columns="60"></asp:TextBox></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="lblTransactionInforOrg" runat="server" Text="Thông tin lệnh gốc"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblAmount_Org" runat="server" Text="Số tiền gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtAmount_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_No_R" runat="server" Text="Số bút toán trả lời"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="GroupBox1" runat="server" Text="Thông tin người chuyển"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblSD_Name" runat="server" Text="Tên người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Name" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_SD_Code" runat="server" Text="Mã người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Code_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_ACCNT_Org" runat="server" Text="Tài khoản người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_ACCNT_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_Indirect_Bank" runat="server" Text="NH gửi gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_InDirect_CODE_Org" runat="server"></asp:TextBox> <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="lblReceiverInfor" runat="server" Text="Thông tin người nhận"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblRV_Name_Org" runat="server" Text="Tên người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Name_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_Code_Org" runat="server" Text="Mã người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Code_Org" runat="server"></asp:TextBox> <asp:Label ID="lblRV_Code_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_ACCNT_Org" runat="server" Text="Tài khoản người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_ACCNT_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_InDirect_Bank" runat="server" Text="NH nhận gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_InDirect_CODE_Org" runat="server"></asp:TextBox> <asp:Label ID="lblR_InDirect_NAME_Org" runat="server"></asp:Label></td>
                </tr>
            </table>
            <fieldset id="fdsInterbankMarket" runat="server">
            <table>
                <tr><td colspan="2"><b><asp:Label ID="lblLNH" runat="server" Text="Thị trường liên ngân hàng"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="dtpTRX_Date" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrxType" runat="server"></asp:TextBox> <asp:Label ID="lblTrxTypeName" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label></td>
                    <td><asp:TextBox ID="txtLaiSuat" runat="server"></asp:TextBox> <asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label></td>
                    <td><asp:TextBox ID="txtKyHan" runat="server"></asp:TextBox> <asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label></td>
                    <td><asp:TextBox ID="txtCurrency2" runat="server"></asp:TextBox> <asp:Label ID="lblCurrency" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label></td>
                    <td><asp:TextBox ID="txtValuablePapers" runat="server"></asp:TextBox> <asp:Label ID="lblValuablePapers" runat="server"></asp:Label></td>
                </tr>
            </table>
            </fieldset>
            <div>
                <asp:Button ID="btnPrevios" runat="server" Text="Trước" OnClick="btnPrevios_Click" />
                <asp:Button ID="btnNext" runat="server" Text="Sau" OnClick="btnNext_Click" />
                <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
                <asp:Label ID="lblTongSo" runat="server" Text="Bản ghi:"></asp:Label>
                <asp:Label ID="lblcount" runat="server"></asp:Label>
            </div>
            <asp:HiddenField ID="hidTRX_TYPE" runat="server" />
            <asp:HiddenField ID="hidFocusControlName" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidO_CI_ID" runat="server" />
            <asp:HiddenField ID="hidR_CI_ID" runat="server" />
            <asp:HiddenField ID="hidTRX_TYPE_ORG" runat="server" />
            <asp:HiddenField ID="hidO_INDIRECT_ORG" runat="server" />
            <asp:HiddenField ID="hidR_INDIRECT_ORG" runat="server" />
            <asp:HiddenField ID="hidTRX_DATE_ORG" runat="server" />
            <asp:HiddenField ID="hidO_CI_ID_ORG" runat="server" />
            <asp:HiddenField ID="hidR_CI_ID_ORG" runat="server" />
            <input type="hidden" id="hidIndex" runat="server" />
            <input type="hidden" id="hidUser_ID" runat="server" />
            <input type="hidden" id="hidDate" runat="server" />
            <asp:HiddenField ID="hidID" runat="server" />
            <asp:HiddenField ID="hidSD_TIME_ORG" runat="server" />
            <asp:HiddenField ID="hidSD_CODE_ORG" runat="server" />
            <asp:HiddenField ID="hidRV_CODE_ORG" runat="server" />
            <asp:HiddenField ID="hidTAX_CODE_ORG" runat="server" />
            <asp:HiddenField ID="hidRV_IDENTIFY_ORG" runat="server" />
            <asp:HiddenField ID="hidSD_IDENTIFY_ORG" runat="server" />
            <asp:HiddenField ID="hidMasterForm" runat="server" />
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
