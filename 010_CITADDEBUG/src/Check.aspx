<%@ Page Language="C#" AutoEventWireup="true" CodeBehind="Check.aspx.cs" Inherits="CITAD.DEBUG.Check" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>CITAD - Kiểm tra chữ ký</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblMessage" runat="server" ForeColor="Red"></asp:Label>
        <br />
        <asp:Label ID="Label4" runat="server" Text="Thông tin giao dịch" Font-Bold="true"></asp:Label>
        <table>
            <tr>
                <td><asp:Label ID="Label1" runat="server" Text="Số hiệu giao dịch"></asp:Label></td>
                <td><asp:TextBox ID="txtSERIAL_NO" runat="server"></asp:TextBox></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label2" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                <td><asp:TextBox ID="txtTRX_DATE" runat="server"></asp:TextBox>
                    <asp:Label ID="Label12" runat="server" Text="(yyyyMMdd)"></asp:Label></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label3" runat="server" Text="Mã ngân hàng gửi"></asp:Label></td>
                <td><asp:TextBox ID="txtO_CI_CODE" runat="server"></asp:TextBox></td>
            </tr>
            <tr>
                <td></td>
                <td><asp:Button ID="btnCheck" runat="server" Text="Kiểm tra" OnClick="btnCheck_Click" /></td>
            </tr>
        </table>
        <asp:Label ID="Label5" runat="server" Text="Chữ ký điện tử" Font-Bold="true"></asp:Label>
        <table>
            <tr>
                <td><asp:Label ID="Label6" runat="server" Text="Chữ ký"></asp:Label></td>
                <td><asp:TextBox ID="txtE_SIGN" runat="server" TextMode="MultiLine" Rows="3" Columns="80" ReadOnly="true"></asp:TextBox></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label7" runat="server" Text="Nội dung ký"></asp:Label></td>
                <td><asp:TextBox ID="txtESIGN_MESSAGE" runat="server" TextMode="MultiLine" Rows="5" Columns="80" ReadOnly="true"></asp:TextBox></td>
            </tr>
        </table>
        <asp:Label ID="Label8" runat="server" Text="Chứng thư số" Font-Bold="true"></asp:Label>
        <table>
            <tr>
                <td><asp:Label ID="Label9" runat="server" Text="Số serial"></asp:Label></td>
                <td><asp:TextBox ID="txtSERIAL_NUMBER" runat="server" ReadOnly="true"></asp:TextBox></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label10" runat="server" Text="Người duyệt"></asp:Label></td>
                <td><asp:TextBox ID="txtAPPROVER_ID" runat="server" ReadOnly="true"></asp:TextBox></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label11" runat="server" Text="Nội dung chứng thư"></asp:Label></td>
                <td><asp:TextBox ID="txtCERT_CONTENT" runat="server" TextMode="MultiLine" Rows="5" Columns="80" ReadOnly="true"></asp:TextBox></td>
            </tr>
            <tr>
                <td></td>
                <td><asp:Button ID="btnVerify" runat="server" Text="Xác thực" Enabled="false" OnClick="btnVerify_Click" /></td>
            </tr>
        </table>
        <asp:Label ID="Label13" runat="server" Text="Kết quả xác thực" Font-Bold="true"></asp:Label>
        <table>
            <tr>
                <td><asp:Label ID="Label14" runat="server" Text="Kết quả"></asp:Label></td>
                <td><asp:TextBox ID="txtResult" runat="server" ReadOnly="true"></asp:TextBox></td>
            </tr>
        </table>
        <asp:HiddenField ID="hidResult" runat="server" />
    </form>
</body>
</html>
