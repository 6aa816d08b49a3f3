<%@ Page Title="Tham số môi trường" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.ThongTinHeThongNganHang.frmEnv_Control_Detail" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
        <Items>
            <asp:MenuItem Text="Ghi" Value="mnuSave"></asp:MenuItem>
            <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
        </Items>
    </asp:Menu>
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblTenThamSo" runat="server" Text="Tên tham số"></asp:Label></td>
                    <td><asp:TextBox ID="txtTenThamSo" runat="server" MaxLength="50" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblGiaTri" runat="server" Text="Giá trị"></asp:Label></td>
                    <td><asp:TextBox ID="txtGiaTri" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblMoTa" runat="server" Text="Mô tả"></asp:Label></td>
                    <td><asp:TextBox ID="txtMoTa" runat="server" MaxLength="500" Width="400px" TextMode="MultiLine" Rows="3"></asp:TextBox></td>
                </tr>
            </table>
            <asp:HiddenField ID="hidType" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
