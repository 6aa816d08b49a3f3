<%@ Page Language="C#" AutoEventWireup="true" Inherits="CITAD.Modules.DanhSachLoaiDichVu.DanhSachLoaiDichVu" Title="Danh sách loại dịch vụ" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>Danh sách loại dịch vụ</title>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:GridView ID="grvLoaiDichVu" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" Width="100%"
                    DataKeyNames="SERV_CODE" OnPageIndexChanging="grvLoaiDichVu_PageIndexChanging"
                    OnSelectedIndexChanged="grvLoaiDichVu_SelectedIndexChanged" OnRowDataBound="grvLoaiDichVu_RowDataBound">
                    <Columns>
                        <asp:CommandField ShowSelectButton="true" SelectText="Chọn" />
                        <asp:BoundField HeaderText="STT" />
                        <asp:BoundField DataField="SERV_CODE" HeaderText="Mã dịch vụ" />
                        <asp:BoundField DataField="TenDV" HeaderText="Tên dịch vụ" />
                    </Columns>
                </asp:GridView>
            </ContentTemplate>
            <Triggers>
                <asp:PostBackTrigger ControlID="grvLoaiDichVu" />
            </Triggers>
        </asp:UpdatePanel>
    </form>
</body>
</html>
