<%@ Page Title="Thay đổi mật khẩu" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.ChangePass" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblPassword" runat="server" Text="Mật khẩu cũ"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtPassword" runat="server" TextMode="Password"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvTextPass" runat="server" ControlToValidate="txtPassword" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                        <asp:CustomValidator ID="ctvPassword" runat="server" Display="Dynamic"></asp:CustomValidator>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblPassNew" runat="server" Text="Mật khẩu mới"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtPassNew" runat="server" TextMode="Password"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvTextPassNew" runat="server" ControlToValidate="txtPassNew" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                        <asp:CustomValidator ID="ctvPassNew" runat="server" Display="Dynamic"></asp:CustomValidator>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblPassNewReInput" runat="server" Text="Nhập lại mật khẩu mới"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtPassNewReInput" runat="server" TextMode="Password"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvTextPassNewReInput" runat="server" ControlToValidate="txtPassNewReInput" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                        <asp:CompareValidator ID="cpvPassNew" runat="server" ControlToValidate="txtPassNewReInput" ControlToCompare="txtPassNew" Display="Dynamic" ErrorMessage="Mật khẩu nhập lại không khớp."></asp:CompareValidator>
                        <asp:CustomValidator ID="ctvPassNewReInput" runat="server" Display="Dynamic"></asp:CustomValidator>
                    </td>
                </tr>
                <tr>
                    <td></td>
                    <td>
                        <asp:Button ID="btnSave" runat="server" Text="Ghi" />
                        <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" />
                    </td>
                </tr>
            </table>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
