<%@ Page Title="Duyệt trả lời tra soát đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.DuyetTraLoiTraSoatDen.Web.frmLM_Approve" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript">
        // btnReturn asks for the reason of the refusal; the server reads it from hidMsg_Reason.
        function fcnApproveReturnReject() {
            var strReason = prompt('Lý do từ chối', '');
            if (strReason == null || strReason == '') return false;
            document.getElementById('<%= hidMsg_Reason.ClientID %>').value = strReason;
            return true;
        }
    </script>
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblO_CI_ID" runat="server" Text="NH gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_CI_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblO_CI_Name" runat="server"></asp:Label></td>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_CI_ID" runat="server" Text="NH nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_CI_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblR_CI_Name" runat="server"></asp:Label></td>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người sử dụng"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Time" runat="server" Text="Thời gian gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblTrxDate" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrxDate" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Staus" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtTrxStatusName" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
            </table>
            <fieldset id="fdsInterbankMarket" runat="server" visible="false">
                <legend><asp:Label ID="lblLNH" runat="server" Text="Thị trường liên ngân hàng"></asp:Label></legend>
                <table>
                    <tr>
                        <td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                        <td><asp:TextBox ID="dtpTRX_Date" runat="server" ReadOnly="true"></asp:TextBox></td>
                        <td><asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label></td>
                        <td><asp:TextBox ID="txtTrxType" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblTrxType" runat="server"></asp:Label></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label></td>
                        <td><asp:TextBox ID="txtLaiSuat" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label></td>
                        <td><asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label></td>
                        <td><asp:TextBox ID="txtKyHan" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label></td>
                        <td><asp:TextBox ID="txtCurrency2" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblCurrency" runat="server"></asp:Label></td>
                        <td><asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label></td>
                        <td><asp:TextBox ID="txtValuablePapers" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblValuablePapers" runat="server"></asp:Label></td>
                    </tr>
                </table>
            </fieldset>
            <asp:Label ID="Label1" runat="server" Text="Thông tin lệnh tra soát" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblTrx_Date_Org" runat="server" Text="Ngày giao dịch gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date_Org" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblTrx_Type" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbLV" runat="server" GroupName="TrxType" Text="Giá trị thấp" Checked="true" Enabled="false" />
                        <asp:RadioButton ID="rdbHV" runat="server" GroupName="TrxType" Text="Giá trị cao" Enabled="false" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_No_Org" runat="server" Text="Số bút toán gốc"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtSerial_No_Org" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_Indirect_ID" runat="server" Text="NH gửi gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_Indirect_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label></td>
                    <td><asp:Label ID="lblR_Indirect_ID" runat="server" Text="NH nhận gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_Indirect_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLetter_Content" runat="server" Text="Nội dung tra soát"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtLetter_Content" runat="server" TextMode="MultiLine" Rows="4" Columns="80" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRCI_Time" runat="server" Text="Thời gian nhận"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtRCI_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLetter_ContentX" runat="server" Text="Nội dung trả lời"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtLetter_ContentX" runat="server" TextMode="MultiLine" Rows="4" Columns="80" ReadOnly="true"></asp:TextBox></td>
                </tr>
            </table>
            <div>
                <asp:Button ID="btnApprove" runat="server" Text="Duyệt" OnClick="btnApprove_Click" />
                <asp:Button ID="btnReturn" runat="server" Text="Từ chối" OnClick="btnReturn_Click" />
                <asp:Button ID="btnPrevious" runat="server" Text="Trước" OnClick="btnPrevious_Click" />
                <asp:Button ID="btnNext" runat="server" Text="Sau" OnClick="btnNext_Click" />
                <asp:Button ID="btnPrint" runat="server" Text="In" OnClick="btnPrint_Click" />
                <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
                <asp:Label ID="Label30" runat="server" Text="Bản ghi:"></asp:Label>
                <asp:Label ID="lblTotalRecord" runat="server"></asp:Label>
            </div>
            <asp:Label ID="lblError" runat="server" ForeColor="Red"></asp:Label>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidMsg_KeyX" runat="server" />
            <asp:HiddenField ID="hidMsg_Reason" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidMACX" runat="server" />
            <asp:HiddenField ID="hidUSER_CERT_APPR" runat="server" />
            <asp:HiddenField ID="hidESIGN_CONTENT" runat="server" />
            <asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" />
            <asp:HiddenField ID="hidRESULT_VALID_ESIGN" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
