<%@ Page Title="Tạo yêu cầu khôi phục dữ liệu từ RPC" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="BRIVANEX.Modules.TaoYeuCauKhoiPhucDuLieuTuRPC.Web.frmRestoreFromRPCCreate" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
        // The header box ticks or clears every enabled file box of the grid.
        function fcnCheckAll(chkAll) {
            var inputs = document.getElementById('<%= grvDataRequire.ClientID %>').getElementsByTagName('input');
            for (var i = 0; i < inputs.length; i++) {
                if (inputs[i].type == 'checkbox' && inputs[i] != chkAll && !inputs[i].disabled) inputs[i].checked = chkAll.checked;
            }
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
                        <HeaderTemplate><asp:CheckBox ID="chkCheckAll" runat="server" onclick="fcnCheckAll(this);" /></HeaderTemplate>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" />
                    <asp:BoundField HeaderText="Dữ liệu yêu cầu" DataField="DESCRIPTION" />
                    <asp:BoundField HeaderText="Trạng thái" />
                    <asp:BoundField HeaderText="Tệp" DataField="FILE_NAME" />
                </Columns>
            </asp:GridView>
            <asp:Button ID="btnNew" runat="server" Text="Tạo mới" OnClick="btnNew_Click" />
            <asp:Button ID="btnSave" runat="server" Text="Ghi" OnClick="btnSave_Click" />
            <asp:Button ID="btnDelete" runat="server" Text="Xóa" OnClick="btnDelete_Click" />
            <asp:Button ID="btnPrevios" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrevios_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="lblCount" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblTongSo" runat="server"></asp:Label>
            <asp:HiddenField ID="hidMSG_KEY" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
