<%@ Page Title="Danh sách nhóm người sử dụng" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.GroupList" %>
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
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Thêm" Value="mnuAdd"></asp:MenuItem>
                    <asp:MenuItem Text="Sửa" Value="mnuEdit"></asp:MenuItem>
                    <asp:MenuItem Text="Xóa" Value="mnuDelete"></asp:MenuItem>
                    <asp:MenuItem Text="Phân quyền" Value="mnuPermission"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuIquiry"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="Tên nhóm"></asp:Label></td>
                    <td><asp:TextBox ID="txtGroupName" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label2" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbDangSuDung" runat="server" GroupName="TinhTrang" Text="Đang sử dụng" />
                        <asp:RadioButton ID="rdbKhongSuDung" runat="server" GroupName="TinhTrang" Text="Không sử dụng" />
                        <asp:RadioButton ID="rdbTatCa" runat="server" GroupName="TinhTrang" Text="Tất cả" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="dgvGroup" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="GROUP_ID" Width="100%"
                OnRowDataBound="dgvGroup_RowDataBound" OnPageIndexChanging="dgvGroup_PageIndexChanging" OnSelectedIndexChanged="dgvGroup_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                    <asp:TemplateField HeaderText="Tên nhóm">
                        <ItemTemplate><asp:LinkButton ID="lbtGroupName" runat="server" CommandName="Select" Text='<%# Eval("GROUP_NAME") %>'></asp:LinkButton></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="Tình trạng" DataField="TINHTRANG" />
                </Columns>
            </asp:GridView>
            <asp:Panel ID="Panel1" runat="server">
                <asp:Label ID="lblTieuDeThongBao" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label>
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
            <asp:HiddenField ID="hidConfirmDelete" runat="server" />
            <asp:Panel ID="Panel2" runat="server">
                <asp:Label ID="lblConfirmDelete" runat="server"></asp:Label>
                <asp:Button ID="btnOKDelete" runat="server" Text="Đồng ý" OnClick="btnOKDelete_Click" />
                <asp:Button ID="btnCancelDelete" runat="server" Text="Hủy" CausesValidation="false" />
            </asp:Panel>
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtenderConfirm" runat="server" TargetControlID="hidConfirmDelete" PopupControlID="Panel2" CancelControlID="btnCancelDelete" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
