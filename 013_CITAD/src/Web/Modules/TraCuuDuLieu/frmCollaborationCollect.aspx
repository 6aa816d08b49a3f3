<%@ Page Title="Tra cứu hệ thống hợp tác thu" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.TraCuuDuLieu.frmCollaborationCollect" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mniQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mniClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblCI_CODE" runat="server" Text="Mã ngân hàng"></asp:Label></td>
                    <td><asp:TextBox ID="txtCI_CODE" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblCI_SYSTEM_NAME" runat="server" Text="Tên hệ thống"></asp:Label></td>
                    <td><asp:TextBox ID="txtCI_SYSTEM_NAME" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblUsed" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td colspan="3">
                        <asp:RadioButton ID="rbUsed" runat="server" GroupName="Used" Text="Đang sử dụng" Checked="true" />
                        <asp:RadioButton ID="rbNotUsed" runat="server" GroupName="Used" Text="Không sử dụng" />
                    </td>
                </tr>
            </table>
            <asp:GridView ID="grvCollaborationCollect" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnPageIndexChanging="grvCollaborationCollect_PageIndexChanging" OnRowDataBound="grvCollaborationCollect_RowDataBound">
                <Columns>
                    <asp:BoundField HeaderText="STT" />
                    <asp:BoundField DataField="CI_SYSTEM_ID" HeaderText="Mã hệ thống" />
                    <asp:BoundField DataField="CI_SYSTEM_NAME" HeaderText="Tên hệ thống" />
                    <asp:BoundField DataField="CI_CODE" HeaderText="Mã ngân hàng" />
                    <asp:BoundField DataField="USED" HeaderText="Tình trạng" />
                </Columns>
            </asp:GridView>
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
