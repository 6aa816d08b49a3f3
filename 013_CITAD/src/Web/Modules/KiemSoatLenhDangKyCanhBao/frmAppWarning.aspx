<%@ Page Title="Kiểm soát lệnh đăng ký cảnh báo" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemSoatLenhDangKyCanhBao.Web.frmAppWarning" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        // Return and reject need a reason; the server reads it from hidMsg_Reason.
        function fcnGetReason() {
            var strReason = prompt('Lý do từ chối', '');
            if (strReason == null || strReason == '') return false;
            document.getElementById('<%= hidMsg_Reason.ClientID %>').value = strReason;
            return true;
        }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Label ID="lblError" runat="server" ForeColor="Red"></asp:Label>
            <fieldset>
                <legend><asp:Label ID="Groupbox1" runat="server" Text="Lệnh đăng ký cảnh báo số dư"></asp:Label></legend>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giờ giao dịch"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtDate" runat="server" ReadOnly="true" Width="90px"></asp:TextBox>
                        <asp:TextBox ID="txtTime" runat="server" ReadOnly="true" Width="70px"></asp:TextBox>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người tạo"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:TextBox ID="txtStatus" runat="server" ReadOnly="true" Width="300px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblFinish_Reg_Time" runat="server" Text="Thời điểm hoàn thành đăng ký"></asp:Label></td>
                    <td><asp:TextBox ID="txtFinish_Reg_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarn_AMT_1" runat="server" Text="Mức cảnh báo 1"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarn_AMT_1" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarn_AMT_2" runat="server" Text="Mức cảnh báo 2"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarn_AMT_2" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarn_AMT_3" runat="server" Text="Mức cảnh báo 3"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarn_AMT_3" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
            </table>
            </fieldset>
            <fieldset>
                <legend><asp:Label ID="GroupBox2" runat="server" Text="Mức cảnh báo đang áp dụng"></asp:Label></legend>
            <table>
                <tr>
                    <td><asp:Label ID="lblOldWarn_AMT_1" runat="server" Text="Mức cảnh báo 1"></asp:Label></td>
                    <td><asp:TextBox ID="txtOldWarn_AMT_1" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOldWarn_AMT_2" runat="server" Text="Mức cảnh báo 2"></asp:Label></td>
                    <td><asp:TextBox ID="txtOldWarn_AMT_2" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOldWarn_AMT_3" runat="server" Text="Mức cảnh báo 3"></asp:Label></td>
                    <td><asp:TextBox ID="txtOldWarn_AMT_3" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
            </table>
            </fieldset>
            <asp:Button ID="btnApprove" runat="server" Text="Duyệt" OnClick="btnApprove_Click" />
            <asp:Button ID="btnReturn" runat="server" Text="Trả lại" OnClientClick="return fcnGetReason();" OnClick="btnReturn_Click" />
            <asp:Button ID="btnReject" runat="server" Text="Từ chối" OnClientClick="return fcnGetReason();" OnClick="btnReject_Click" />
            <asp:Button ID="btnPrev" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrev_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext_Click" />
            <asp:Button ID="btnQuery" runat="server" Text="Tìm kiếm" OnClick="btnQuery_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="lblTotal" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblcount" runat="server"></asp:Label>
            <input type="hidden" id="txtMsg_key" runat="server" />
            <input type="hidden" id="txtMsg_key1" runat="server" />
            <input type="hidden" id="txtOCI_Code" runat="server" />
            <input type="hidden" id="txtO_CI_ID" runat="server" />
            <input type="hidden" id="txtTrx_Date" runat="server" />
            <input type="hidden" id="txtTrx_Status" runat="server" />
            <input type="hidden" id="txtProcess" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidMsg_Reason" runat="server" />
            <asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" />
            <asp:HiddenField ID="hidESIGN_CONTENT" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
