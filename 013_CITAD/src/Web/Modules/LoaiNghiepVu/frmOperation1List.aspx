<%@ Page Title="Loại nghiệp vụ 1" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.LoaiNghiepVu.Web.frmOperation1List" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Thêm mới" Value="mnuNew"></asp:MenuItem>
                    <asp:MenuItem Text="Sửa" Value="mnuOpen"></asp:MenuItem>
                    <asp:MenuItem Text="Xóa" Value="mnuDelete"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblEIS_OP1" runat="server" Text="Mã loại nghiệp vụ"></asp:Label></td>
                    <td><asp:TextBox ID="txtEIS_OP1" runat="server" MaxLength="2"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblName" runat="server" Text="Tên loại nghiệp vụ"></asp:Label></td>
                    <td><asp:TextBox ID="txtName" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="grvOperation" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="ID" Width="100%"
                OnPageIndexChanging="grvOperation_PageIndexChanging" OnRowDataBound="grvOperation_RowDataBound" OnSelectedIndexChanged="grvOperation_SelectedIndexChanged">
                <Columns>
                    <asp:BoundField HeaderText="TT" />
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:ButtonField HeaderText="Mã loại nghiệp vụ" DataTextField="ID" CommandName="Select" />
                    <asp:BoundField HeaderText="Tên loại nghiệp vụ" DataField="NAME" />
                </Columns>
            </asp:GridView>
            <asp:Button ID="btnDelete" runat="server" Text="Xóa các dòng đã chọn" CausesValidation="false" />
            <asp:Panel ID="pnlConfirmDelete" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblConfirmDelete" runat="server" Text="Xóa các dòng đã chọn?"></asp:Label>
                <asp:Button ID="btnOKDelete" runat="server" Text="Đồng ý" CausesValidation="false" OnClick="btnOKDelete_Click" />
                <asp:Button ID="btnCancelDelete" runat="server" Text="Hủy" CausesValidation="false" />
            </asp:Panel>
            <ajaxToolkit:ModalPopupExtender ID="mpeConfirmDelete" runat="server" TargetControlID="btnDelete" PopupControlID="pnlConfirmDelete" CancelControlID="btnCancelDelete" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
