<%@ Page Title="Khóa/mở khóa giao dịch" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KhoaMoKhoaGiaoDich._Default" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
        function row_ondblclick(row) { return false; }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose" NavigateUrl="~/Default.aspx"></asp:MenuItem>
                    <asp:MenuItem Text="Khóa" Value="mnuLock"></asp:MenuItem>
                    <asp:MenuItem Text="Mở khóa" Value="mnuUnLock"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblStatus" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbUser" runat="server" GroupName="Status" Text="Bị khóa bởi người dùng" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbUser_CheckedChanged" />
                        <asp:Label ID="lblNguoiDung" runat="server" Text="Người dùng"></asp:Label>
                        <asp:DropDownList ID="cboNguoiDung" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboNguoiDung_SelectedIndexChanged1"></asp:DropDownList>
                    </td>
                </tr>
                <tr>
                    <td></td>
                    <td><asp:RadioButton ID="rdbErrProcess" runat="server" GroupName="Status" Text="Lỗi xử lý" AutoPostBack="true" OnCheckedChanged="rdbErrProcess_CheckedChanged" /></td>
                </tr>
                <tr>
                    <td></td>
                    <td><asp:RadioButton ID="rdbUnLock" runat="server" GroupName="Status" Text="Không khóa" AutoPostBack="true" OnCheckedChanged="rdbUnLock_CheckedChanged" /></td>
                </tr>
            </table>
            <asp:GridView ID="dgvList" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="KHOA" Width="100%"
                OnPageIndexChanging="dgvList_PageIndexChanging" OnRowDataBound="dgvList_RowDataBound">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chk" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" DataField="No" />
                    <asp:BoundField HeaderText="Số bút toán" DataField="RELATION_NO" />
                    <asp:BoundField HeaderText="Số giao dịch" DataField="SERIAL_NO" />
                    <asp:BoundField HeaderText="Loại giao dịch" DataField="LOAIGIAODICH" />
                    <asp:BoundField HeaderText="Nợ/Có" DataField="NOCO" />
                    <asp:BoundField HeaderText="Người khóa" DataField="USER_NAME" />
                    <asp:BoundField HeaderText="Thời điểm khóa" DataField="TIME_LOCK" />
                </Columns>
            </asp:GridView>
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
