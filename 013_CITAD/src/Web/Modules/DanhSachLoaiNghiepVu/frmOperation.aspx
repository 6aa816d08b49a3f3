<%@ Page Language="C#" AutoEventWireup="true" Inherits="CITAD.Modules.DanhSachLoaiNghiepVu.Web.frmOperation1" Title="Danh sách loại nghiệp vụ" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>Danh sách loại nghiệp vụ</title>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
        // A double click hands the row's code back to the page that opened the list.
        function row_ondblclick(row) { window.returnValue = row.cells[0].innerText; window.close(); return false; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:GridView ID="grdList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="15" Width="100%"
                    OnPageIndexChanging="grdList_PageIndexChanging" OnRowDataBound="grdList_RowDataBound">
                    <Columns>
                        <asp:BoundField DataField="ID" HeaderText="Mã" />
                        <asp:BoundField DataField="NAME" HeaderText="Tên loại nghiệp vụ" />
                    </Columns>
                </asp:GridView>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
