<%@ Page Title="Thống kê thông tin sử dụng chương trình" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.Audit" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="In" Value="mnuPrint"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblUserName" runat="server" Text="Tên đăng nhập"></asp:Label></td>
                    <td><asp:TextBox ID="txtUserID" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtngaygd" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtngaygd" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtngaygd" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td colspan="3">
                        <asp:CheckBox ID="chkLV" runat="server" Text="Giá trị thấp" />
                        <asp:CheckBox ID="chkHV" runat="server" Text="Giá trị cao" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Thao tác"></asp:Label></td>
                    <td colspan="3">
                        <asp:CheckBox ID="chkInput" runat="server" Text="Nhập" />
                        <asp:CheckBox ID="chkDelete" runat="server" Text="Xóa" />
                        <asp:CheckBox ID="chkReject" runat="server" Text="Từ chối" />
                        <asp:CheckBox ID="chkInQuery" runat="server" Text="Tra cứu" />
                        <asp:CheckBox ID="chkCofirm" runat="server" Text="Xác nhận" />
                        <asp:CheckBox ID="ChkApprove" runat="server" Text="Duyệt" />
                        <asp:CheckBox ID="chkEdit" runat="server" Text="Sửa" />
                        <asp:CheckBox ID="chkCancel" runat="server" Text="Hủy" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="dgvUser" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%" OnPageIndexChanging="dgvUser_PageIndexChanging">
                <Columns>
                    <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                    <asp:BoundField HeaderText="Tên đăng nhập" DataField="USER_ID" />
                    <asp:BoundField HeaderText="Thao tác" DataField="thaotac" />
                    <asp:BoundField HeaderText="Thời điểm" DataField="ACTION_TIME" />
                    <asp:BoundField HeaderText="Số hiệu giao dịch" DataField="SERIAL_NO" />
                    <asp:BoundField HeaderText="Loại giao dịch" DataField="SERV_CODE" />
                    <asp:BoundField HeaderText="Tình trạng" DataField="NAME_V" />
                    <asp:BoundField HeaderText="Đã xóa" DataField="MSG_DELETE" />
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
