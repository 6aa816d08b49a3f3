<%@ Page Language="C#" AutoEventWireup="true" Inherits="CITAD.Web.Modules.DanhSachMaChuong.ChaperList" Title="Danh sách mã chương" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>Danh sách mã chương</title>
    <script type="text/javascript">
        // The chosen code (the text before " - ") goes back to the page that opened the list.
        function fcnGetCI() {
            var lsb = document.getElementById('<%= lsbCI.ClientID %>');
            if (lsb.selectedIndex < 0) return false;
            var text = lsb.options[lsb.selectedIndex].text;
            window.returnValue = text.split(' - ')[0].replace(/^[\s\u00a0]+|[\s\u00a0]+$/g, '');
            window.close();
            return false;
        }
        function fcnOnKeyPress() { if (window.event && window.event.keyCode == 13) fcnGetCI(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <table id="tblSearch" runat="server">
                    <tr>
                        <td><asp:Label ID="lblTieuChiLoc" runat="server" Text="Mã"></asp:Label></td>
                        <td><asp:TextBox ID="txtTieuChiLoc" runat="server" AutoPostBack="true" OnTextChanged="txtTieuChiLoc_TextChanged"></asp:TextBox></td>
                        <td><asp:Label ID="lblTenChuong" runat="server" Text="Tên chương"></asp:Label></td>
                        <td><asp:TextBox ID="txtTenChuong" runat="server" AutoPostBack="true" OnTextChanged="txtTenChuong_TextChanged"></asp:TextBox></td>
                        <td><asp:Button ID="btnSearch" runat="server" Text="Tìm kiếm" OnClick="btnSearch_Click" /></td>
                    </tr>
                </table>
                <asp:Label ID="lblTotal" runat="server" Text="Tổng số:"></asp:Label>
                <asp:Label ID="lblCount" runat="server"></asp:Label>
                <table>
                    <tr>
                        <td><asp:Label ID="lblCode" runat="server" Text="Mã"></asp:Label></td>
                        <td><asp:Label ID="lblName" runat="server" Text="Tên"></asp:Label></td>
                    </tr>
                    <tr>
                        <td colspan="2"><asp:ListBox ID="lsbCI" runat="server" Rows="15" Width="500px"></asp:ListBox></td>
                    </tr>
                </table>
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:Button ID="btnChon" runat="server" Text="Chọn" UseSubmitBehavior="false" OnClientClick="return fcnGetCI();" />
        <asp:Button ID="btnDong" runat="server" Text="Đóng" UseSubmitBehavior="false" OnClientClick="window.close(); return false;" />
    </form>
</body>
</html>
