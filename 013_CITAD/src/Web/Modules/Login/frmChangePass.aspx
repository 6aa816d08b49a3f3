<%@ Page Language="VB" AutoEventWireup="true" Inherits="CITAD.WEB.VB.PASSWORD_CHANGE" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>CITAD - Thay đổi mật khẩu</title>
</head>
<body>
    <form id="frmChangePass" runat="server" defaultbutton="btnSave">
        <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <table align="center">
                    <tr>
                        <td colspan="2"><asp:Label ID="lblThayDoiMatKhau" runat="server" Text="Thay đổi mật khẩu" Font-Bold="true"></asp:Label></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblUserID" runat="server" Text="Tên đăng nhập"></asp:Label></td>
                        <td><asp:TextBox ID="txtUserID" runat="server" ReadOnly="true"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblPasswords" runat="server" Text="Mật khẩu cũ"></asp:Label></td>
                        <td>
                            <asp:TextBox ID="txtPasswords" runat="server" TextMode="Password"></asp:TextBox>
                            <asp:RequiredFieldValidator ID="rfvTextPass" runat="server" ControlToValidate="txtPasswords" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                            <asp:CustomValidator ID="ctvPassword" runat="server" Display="Dynamic"></asp:CustomValidator>
                        </td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblNewPass" runat="server" Text="Mật khẩu mới"></asp:Label></td>
                        <td>
                            <asp:TextBox ID="txtNewPass" runat="server" TextMode="Password"></asp:TextBox>
                            <asp:RequiredFieldValidator ID="rfvTextPassNew" runat="server" ControlToValidate="txtNewPass" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                            <asp:CustomValidator ID="ctvPassNew" runat="server" Display="Dynamic"></asp:CustomValidator>
                        </td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblRetypeNewPass" runat="server" Text="Nhập lại mật khẩu mới"></asp:Label></td>
                        <td>
                            <asp:TextBox ID="txtRetypeNewPass" runat="server" TextMode="Password"></asp:TextBox>
                            <asp:RequiredFieldValidator ID="rfvTextPassNewReInput" runat="server" ControlToValidate="txtRetypeNewPass" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                            <asp:CompareValidator ID="cpvPassNew" runat="server" ControlToValidate="txtRetypeNewPass" ControlToCompare="txtNewPass" Display="Dynamic" ErrorMessage="Mật khẩu nhập lại không khớp."></asp:CompareValidator>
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
    </form>
</body>
</html>
