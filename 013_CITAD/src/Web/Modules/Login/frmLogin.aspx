<%@ Page Language="C#" AutoEventWireup="true" CodeBehind="frmLogin.aspx.cs" Inherits="CITAD.Web.frmLogin" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>CITAD - Đăng nhập</title>
    <script type="text/javascript">
        // The physical address of this PC, as the PC registration page reads it (Internet
        // Explorer with ActiveX); left blank where the browser can't read it.
        function fcnGetMAC() {
            try {
                var objWMI = GetObject("winmgmts:{impersonationLevel=impersonate}");
                var objAdapters = new Enumerator(objWMI.ExecQuery("SELECT MACAddress FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True"));
                if (!objAdapters.atEnd()) {
                    document.getElementById('<%= hidMAC.ClientID %>').value = objAdapters.item().MACAddress;
                }
            } catch (e) {
            }
        }
    </script>
</head>
<body onload="fcnGetMAC();">
    <form id="form1" runat="server" defaultbutton="btnLogin">
        <table align="center">
            <tr>
                <td colspan="2"><b>CITAD</b></td>
            </tr>
            <tr>
                <td><asp:Label ID="lblUserID" runat="server" Text="Tên đăng nhập" AssociatedControlID="txtUserID"></asp:Label></td>
                <td><asp:TextBox ID="txtUserID" runat="server" MaxLength="100"></asp:TextBox></td>
            </tr>
            <tr>
                <td><asp:Label ID="lblPassword" runat="server" Text="Mật khẩu" AssociatedControlID="txtPassword"></asp:Label></td>
                <td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password"></asp:TextBox></td>
            </tr>
            <tr>
                <td></td>
                <td><asp:Button ID="btnLogin" runat="server" Text="Đăng nhập" OnClick="btnLogin_Click" /></td>
            </tr>
            <tr>
                <td colspan="2"><asp:Label ID="lblMessage" runat="server" ForeColor="Red" EnableViewState="false"></asp:Label></td>
            </tr>
        </table>
        <asp:HiddenField ID="hidMAC" runat="server" />
    </form>
</body>
</html>
