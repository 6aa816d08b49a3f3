<%@ Page Language="C#" AutoEventWireup="true" CodeBehind="error.aspx.cs" Inherits="CITAD.Web.error" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>CITAD - Lỗi</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Image ID="imgWarning" runat="server" ImageUrl="~/Images/warning.jpg" AlternateText="" />
        <asp:Label ID="lblMessage" runat="server" Text="Hệ thống không thực hiện được yêu cầu."></asp:Label>
        <br />
        <asp:Label ID="lblListMessage" runat="server"></asp:Label>
        <br />
        <asp:Button ID="btnRetry" runat="server" Text="Thử lại" OnClick="btnRetry_Click" />
    </form>
</body>
</html>
