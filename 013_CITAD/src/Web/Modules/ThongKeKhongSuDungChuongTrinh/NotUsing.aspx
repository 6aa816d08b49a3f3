<%@ Page Title="Thống kê không sử dụng chương trình" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.NotUsing" %>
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
            <asp:Label ID="Label1" runat="server" Text="Người sử dụng không sử dụng chương trình" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblThoiGianTu" runat="server" Text="Từ ngày"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtDateFrom" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar1" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                    </td>
                    <td><asp:Label ID="lblThoiGianDen" runat="server" Text="Đến ngày"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtDateTo" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar2" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                    </td>
                </tr>
            </table>
            <asp:GridView ID="dgvUser" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%">
                <Columns>
                    <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                    <asp:BoundField HeaderText="Tên đăng nhập" DataField="USER_ID" />
                    <asp:BoundField HeaderText="Họ tên" DataField="USER_NAME" />
                    <asp:BoundField HeaderText="Mô tả" DataField="DESCRIPTION" />
                </Columns>
            </asp:GridView>
            <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtDateFrom" />
            <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtDateTo" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtDateFrom" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtDateTo" />
            <asp:Panel ID="Panel1" runat="server">
                <asp:Label ID="lblMesMsg" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label>
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
