<%@ Page Title="Kiểm soát yêu cầu khôi phục dữ liệu từ RPC" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemSoatYeuCauKhoiPhucDuLieuTuRPC.Web.frmRestoreFromRPCApprove" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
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
            <table>
                <tr>
                    <td><asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblCreate_Time" runat="server" Text="Thời điểm tạo"></asp:Label></td>
                    <td><asp:TextBox ID="txtCreate_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="Label5" runat="server" Text="Người xử lý"></asp:Label></td>
                    <td><asp:TextBox ID="txtTellerID" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Time" runat="server" Text="Thời điểm gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Status" runat="server" ReadOnly="true" Width="300px"></asp:TextBox></td>
                </tr>
            </table>
            <asp:GridView ID="grvDataRequire" runat="server" AutoGenerateColumns="false" ShowHeaderWhenEmpty="true" DataKeyNames="FILE_NAME" Width="100%"
                OnRowDataBound="grvDataRequire_RowDataBound">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" />
                    <asp:BoundField HeaderText="Dữ liệu yêu cầu" DataField="DESCRIPTION" />
                    <asp:BoundField HeaderText="Trạng thái" />
                    <asp:BoundField HeaderText="Tệp" DataField="FILE_NAME" />
                </Columns>
            </asp:GridView>
            <asp:Button ID="btnApprove" runat="server" Text="Duyệt" OnClick="btnApprove_Click" />
            <asp:Button ID="btnReturn" runat="server" Text="Trả lại" OnClientClick="return fcnGetReason();" OnClick="btnReturn_Click" />
            <asp:Button ID="btnReject" runat="server" Text="Từ chối" OnClientClick="return fcnGetReason();" OnClick="btnReject_Click" />
            <asp:Button ID="btnPrevios" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrevios_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="lblCount" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblTongSo" runat="server"></asp:Label>
            <asp:HiddenField ID="hidMSG_KEY" runat="server" />
            <asp:HiddenField ID="hidMsg_Reason" runat="server" />
            <asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" />
            <asp:HiddenField ID="hidESIGN_CONTENT" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
