<%@ Page Language="C#" AutoEventWireup="true" Inherits="CITAD.Modules.LyDoThoaiDuyet.Web.frmReason" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>Lý do thoái duyệt</title>
    <script type="text/javascript">
        // The reason goes back to the page that opened this dialog; cancelling returns nothing.
        function fcnDongY() {
            window.returnValue = document.getElementById('txtLyDo').value;
            window.close();
        }
        function fcnHuyBo() {
            window.returnValue = null;
            window.close();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblFormTitle" runat="server" Text="Lý do thoái duyệt" Font-Bold="true"></asp:Label>
        <br />
        <asp:TextBox ID="txtLyDo" runat="server" TextMode="MultiLine" Rows="5" Columns="60"></asp:TextBox>
        <br />
        <asp:Button ID="btnDongY" runat="server" Text="Đồng ý" UseSubmitBehavior="false" OnClientClick="fcnDongY(); return false;" />
        <asp:Button ID="btnHuyBo" runat="server" Text="Hủy bỏ" UseSubmitBehavior="false" OnClientClick="fcnHuyBo(); return false;" />
    </form>
</body>
</html>
