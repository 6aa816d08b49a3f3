<%@ Page Title="Thống kê hết hạn mật khẩu" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.PasswordExpire" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="mnuItem" runat="server" Orientation="Horizontal">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="In" Value="mnuPrint"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="Label4" runat="server" Text="Người sử dụng hết hạn mật khẩu" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblHanSuDung" runat="server" Text="Hết hạn trong vòng"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtngay" runat="server" Width="50px"></asp:TextBox>
                        <ajaxToolkit:NumericUpDownExtender ID="NumericUpDownExtender2" runat="server" TargetControlID="txtngay" />
                        <asp:Label ID="lblngay" runat="server" Text="ngày"></asp:Label>
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="dgvUser" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="USER_ID" Width="100%" OnSelectedIndexChanged="dgvUser_SelectedIndexChanged">
                <Columns>
                    <asp:CommandField ShowSelectButton="true" SelectText="Chọn" />
                    <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                    <asp:BoundField HeaderText="Tên đăng nhập" DataField="USER_ID" />
                    <asp:BoundField HeaderText="Họ tên" DataField="USER_NAME" />
                    <asp:BoundField HeaderText="Mô tả" DataField="DESCRIPTION" />
                    <asp:TemplateField HeaderText="Ngày hết hạn"></asp:TemplateField>
                </Columns>
            </asp:GridView>
            <asp:Panel ID="Panel1" runat="server">
                <asp:Label ID="lblTieuDeThongBao" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label>
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
