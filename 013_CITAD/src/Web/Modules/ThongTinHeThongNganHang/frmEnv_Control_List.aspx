<%@ Page Title="Thiết lập tham số môi trường" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.ThongTinHeThongNganHang.frmEnv_Control_List" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
        <Items>
            <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
            <asp:MenuItem Text="Sửa" Value="mnuEdit"></asp:MenuItem>
            <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
        </Items>
    </asp:Menu>
    <asp:Label ID="lblTenThamSo" runat="server" Text="Tên tham số"></asp:Label>
    <asp:TextBox ID="txtTenThamSo" runat="server" OnTextChanged="txtTenThamSo_TextChanged"></asp:TextBox>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:GridView ID="grvEnvControlList" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TYPE" Width="100%"
                OnPageIndexChanging="grvEnvControlList_PageIndexChanging" OnRowDataBound="grvEnvControlList_RowDataBound" OnSelectedIndexChanged="grvEnvControlList_SelectedIndexChanged">
                <Columns>
                    <asp:BoundField HeaderText="TT" />
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:ButtonField HeaderText="Tên tham số" DataTextField="TYPE" CommandName="Select" />
                    <asp:BoundField HeaderText="Giá trị" DataField="VALUE" />
                    <asp:BoundField HeaderText="Mô tả" DataField="DESCRIPTION" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
