<%@ Page Language="C#" AutoEventWireup="true" Inherits="CITAD.Modules.DanhSachNganHang.Web.frmCiList" Title="Danh sách ngân hàng" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>Danh sách ngân hàng</title>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
        // A double click hands the bank code back to the page that opened the list.
        function row_ondblclick(row) { window.returnValue = row.cells[0].innerText; window.close(); return false; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:Label ID="lblTieuChiLoc" runat="server" Text="Mã ngân hàng"></asp:Label>
                <asp:TextBox ID="txtTieuChiLoc" runat="server" AutoPostBack="true" OnTextChanged="txtTieuChiLoc_TextChanged"></asp:TextBox>
                <asp:GridView ID="grvCIList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="15" Width="100%"
                    OnPageIndexChanging="grvCIList_PageIndexChanging" OnRowDataBound="grvCIList_RowDataBound">
                    <Columns>
                        <asp:BoundField DataField="CI_CODE" HeaderText="Mã ngân hàng" />
                        <asp:BoundField DataField="CI_NAME" HeaderText="Tên ngân hàng" />
                    </Columns>
                </asp:GridView>
                <asp:Label ID="lblTotal" runat="server" Text="Tổng số:"></asp:Label>
                <asp:Label ID="lblCount" runat="server"></asp:Label>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
