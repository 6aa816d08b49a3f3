<%@ Page Language="C#" AutoEventWireup="true" Inherits="CITAD.Web.Popup.frmCurrency" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>Danh sách loại tiền</title>
    <script type="text/javascript">
        // Hands the chosen code back to the page that opened this list, then closes it.
        function fcnGetObject() {
            var lsb = document.getElementById('lsb');
            if (lsb == null || lsb.selectedIndex < 0) return;
            var value = lsb.options[lsb.selectedIndex].value;
            window.returnValue = value;
            window.close();
        }
        function fcnOnKeyPress() {
            if (window.event && window.event.keyCode == 13) fcnGetObject();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblCode" runat="server" Text="Mã"></asp:Label> - <asp:Label ID="lblName" runat="server" Text="Tên"></asp:Label>
        <br />
        <asp:ListBox ID="lsb" runat="server" Rows="15" Width="100%"></asp:ListBox>
        <asp:Button ID="btnChon" runat="server" Text="Chọn" UseSubmitBehavior="false" OnClientClick="fcnGetObject(); return false;" />
        <asp:Button ID="btnDong" runat="server" Text="Đóng" UseSubmitBehavior="false" OnClientClick="window.close(); return false;" />
    </form>
</body>
</html>
