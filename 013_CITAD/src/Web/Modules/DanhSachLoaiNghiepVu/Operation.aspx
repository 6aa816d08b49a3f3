<%@ Page Language="C#" AutoEventWireup="true" Inherits="CITAD.Web.Modules.DanhSachLoaiNghiepVu.Operation" Title="Loại nghiệp vụ" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>Loại nghiệp vụ</title>
    <script type="text/javascript">
        // The chosen code goes back to the page that opened the list.
        function fcnGetOprt() {
            var lsb = document.getElementById('<%= lsbOperation.ClientID %>');
            if (lsb.selectedIndex < 0) return false;
            window.returnValue = lsb.options[lsb.selectedIndex].value;
            window.close();
            return false;
        }
        function fcnOnKeyPress() { if (window.event && window.event.keyCode == 13) fcnGetOprt(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table>
            <tr>
                <td><asp:Label ID="lblCode" runat="server" Text="Mã"></asp:Label></td>
                <td><asp:Label ID="lblName" runat="server" Text="Tên loại nghiệp vụ"></asp:Label></td>
            </tr>
            <tr>
                <td colspan="2"><asp:ListBox ID="lsbOperation" runat="server" Rows="15" Width="400px"></asp:ListBox></td>
            </tr>
            <tr>
                <td colspan="2">
                    <asp:Button ID="btnChon" runat="server" Text="Chọn" UseSubmitBehavior="false" OnClientClick="return fcnGetOprt();" />
                    <asp:Button ID="btnDong" runat="server" Text="Đóng" UseSubmitBehavior="false" OnClientClick="window.close(); return false;" />
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
