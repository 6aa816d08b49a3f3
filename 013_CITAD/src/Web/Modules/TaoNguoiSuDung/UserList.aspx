<%@ Page Title="Danh sách người sử dụng" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.UserList" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
        // The menu's delete item (Items(3)) links here: asks, then posts the item back.
        function fcnMenuConfirmDelete2(i_strTitle, i_strMessage) {
            if (confirm(i_strMessage)) { <%= Page.ClientScript.GetPostBackEventReference(New PostBackOptions(Menu1, "3"), True) %>; }
        }
    </script>
    <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
        <Items>
            <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
            <asp:MenuItem Text="Thêm" Value="mnuAdd"></asp:MenuItem>
            <asp:MenuItem Text="Sửa" Value="mnuEdit"></asp:MenuItem>
            <asp:MenuItem Text="Xóa" Value="mnuDelete"></asp:MenuItem>
            <asp:MenuItem Text="Tìm kiếm" Value="mnuIquiry"></asp:MenuItem>
        </Items>
    </asp:Menu>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="Label2" runat="server" Text="Tên đăng nhập"></asp:Label></td>
                    <td><asp:TextBox ID="txtUserID" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbDangSuDung" runat="server" GroupName="TinhTrang" Text="Đang sử dụng" AutoPostBack="true" />
                        <asp:RadioButton ID="rdbKhongSuDung" runat="server" GroupName="TinhTrang" Text="Không sử dụng" AutoPostBack="true" />
                        <asp:RadioButton ID="rdbTatCa" runat="server" GroupName="TinhTrang" Text="Tất cả" AutoPostBack="true" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="dgvUser" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="USER_ID" Width="100%"
                OnPageIndexChanging="dgvUser_PageIndexChanging" OnRowDataBound="dgvUser_RowDataBound" OnSelectedIndexChanged="dgvUser_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                    <asp:TemplateField HeaderText="Tên đăng nhập">
                        <ItemTemplate><asp:LinkButton ID="lbtUserID" runat="server" CommandName="Select" Text='<%# Eval("USER_ID") %>'></asp:LinkButton></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="Họ tên" DataField="USER_NAME" />
                    <asp:BoundField HeaderText="Tình trạng" DataField="TINHTRANG" />
                    <asp:TemplateField HeaderText="Ngày hết hạn mật khẩu"></asp:TemplateField>
                </Columns>
            </asp:GridView>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <asp:Panel ID="Panel1" runat="server">
                <asp:Label ID="lblMessage" runat="server"></asp:Label>
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtenderUList" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
            <asp:HiddenField ID="hidConfirmDelete" runat="server" />
            <asp:Panel ID="Panel2" runat="server">
                <asp:Label ID="lblConfirmDelete" runat="server"></asp:Label>
                <asp:Button ID="btnOKDelete" runat="server" Text="Đồng ý" OnClick="btnOKDelete_Click" />
                <asp:Button ID="btnCancelDelete" runat="server" Text="Hủy" CausesValidation="false" />
            </asp:Panel>
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtenderConfirm" runat="server" TargetControlID="hidConfirmDelete" PopupControlID="Panel2" CancelControlID="btnCancelDelete" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
