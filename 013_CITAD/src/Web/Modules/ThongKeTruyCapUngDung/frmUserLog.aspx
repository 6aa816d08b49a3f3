<%@ Page Title="Thống kê truy cập ứng dụng" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.ThongKeTruyCapUngDung.Web.frmUserLog" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="mnToolBar" runat="server" Orientation="Horizontal" OnMenuItemClick="mnToolBar_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="tsbClose"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="tsbQuery"></asp:MenuItem>
                    <asp:MenuItem Text="In" Value="tsbPrint"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <fieldset>
                <legend><asp:Label ID="grbQueryInfo" runat="server" Text="Điều kiện tìm kiếm"></asp:Label></legend>
                <table>
                    <tr>
                        <td><asp:Label ID="lblTenDangNhap" runat="server" Text="Tên đăng nhập"></asp:Label></td>
                        <td><asp:TextBox ID="txtUserID" runat="server"></asp:TextBox></td>
                        <td><asp:Label ID="Label1" runat="server" Text="Tên máy"></asp:Label></td>
                        <td><asp:TextBox ID="txtCOMPUTER_NAME" runat="server"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblThoiGianTu" runat="server" Text="Từ ngày (dd/MM/yyyy)"></asp:Label></td>
                        <td>
                            <asp:TextBox ID="txtDateFrom" runat="server" MaxLength="10"></asp:TextBox>
                            <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                            <asp:TextBox ID="txtTimeFrom" runat="server" MaxLength="8" Width="70px"></asp:TextBox>
                        </td>
                        <td><asp:Label ID="lblThoiGianDen" runat="server" Text="Đến ngày (dd/MM/yyyy)"></asp:Label></td>
                        <td>
                            <asp:TextBox ID="txtDateTo" runat="server" MaxLength="10"></asp:TextBox>
                            <asp:ImageButton ID="imgCalendar2" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                            <asp:TextBox ID="txtTimeTo" runat="server" MaxLength="8" Width="70px"></asp:TextBox>
                        </td>
                    </tr>
                </table>
            </fieldset>
            <ajaxToolkit:CalendarExtender ID="ceDateFrom" runat="server" TargetControlID="txtDateFrom" />
            <ajaxToolkit:CalendarExtender ID="ceDateTo" runat="server" TargetControlID="txtDateTo" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtDateFrom" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtTimeFrom" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender3" runat="server" TargetControlID="txtDateTo" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender4" runat="server" TargetControlID="txtTimeTo" />
            <asp:Label ID="lblError" runat="server" ForeColor="Red"></asp:Label>
            <asp:GridView ID="dgvUserLog" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnPageIndexChanging="dgvUserLog_PageIndexChanging">
                <Columns>
                    <asp:BoundField HeaderText="TT" DataField="STT" />
                    <asp:BoundField HeaderText="Họ và tên" DataField="USER_NAME" />
                    <asp:BoundField HeaderText="Tên đăng nhập" DataField="USER_ID" />
                    <asp:BoundField HeaderText="Quyền sử dụng" DataField="DESCRIPTION" />
                    <asp:BoundField HeaderText="Thời gian" DataField="THOIGIAN" />
                    <asp:BoundField HeaderText="Máy sử dụng" DataField="COMPUTER_NAME" />
                    <asp:BoundField HeaderText="Chức năng sử dụng" DataField="TENCHUCNANG" />
                </Columns>
            </asp:GridView>
            <asp:Panel ID="Panel1" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblTieuDeThongBao" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label><br />
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
