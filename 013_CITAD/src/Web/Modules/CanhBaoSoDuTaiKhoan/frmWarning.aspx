<%@ Page Title="Cảnh báo số dư tài khoản quyết toán" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.CanhBaoSoDuTaiKhoan.Web.frmWarning" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerialNo" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerialNo" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarning_Time" runat="server" Text="Thời điểm cảnh báo"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarning_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarning_AMT" runat="server" Text="Số tiền cảnh báo"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarning_AMT" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarning_Level" runat="server" Text="Mức cảnh báo"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarning_Level" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblBalance_AMT" runat="server" Text="Số dư"></asp:Label></td>
                    <td><asp:TextBox ID="txtBalance_AMT" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Button ID="btnPrevious" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrevious_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext_Click" />
            <asp:Button ID="btnQuery" runat="server" Text="Tìm kiếm" OnClick="btnQuery_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <asp:Label ID="Label6" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblTotal" runat="server"></asp:Label>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
