<%@ Page Title="Bảng kết quả giao dịch cuối ngày" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.BangKetQuaGiaoDichCuoiNgay.BangKetQuaGiaoDichCuoiNgay" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="In bảng kê" Value="mnuPrint"></asp:MenuItem>
                    <asp:MenuItem Text="Tra cứu" Value="mnuIquiry"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtTrxDate" runat="server" MaxLength="10" OnTextChanged="txtTrxDate_TextChanged"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTrxDate" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtTrxDate" />
                        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlExtender="MaskedEditExtender1" ControlToValidate="txtTrxDate" Display="Dynamic" />
                    </td>
                    <td><asp:Label ID="Label5" runat="server" Text="Loại dịch vụ"></asp:Label></td>
                    <td><asp:DropDownList ID="cboServiceType" runat="server" OnSelectedIndexChanged="cboServiceType_SelectedIndexChanged"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td colspan="2"><asp:CheckBox ID="chkHoiSoChinh" runat="server" Text="Xem theo thành viên" Enabled="false" AutoPostBack="true" OnCheckedChanged="chkHoiSoChinh_CheckedChanged" /></td>
                    <td colspan="2"><asp:DropDownList ID="cboThanhVien" runat="server" Enabled="false" OnSelectedIndexChanged="cboThanhVien_SelectedIndexChanged"></asp:DropDownList></td>
                </tr>
            </table>
            <asp:Label ID="lblCount" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblTongSo" runat="server"></asp:Label>
            <asp:Label ID="lblTongSoTrang" runat="server" Text="Số trang:"></asp:Label>
            <asp:Label ID="lblCountTrang" runat="server"></asp:Label>
            <asp:GridView ID="grvListTrans" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnRowDataBound="grvListTrans_RowDataBound" OnPageIndexChanging="grvListTrans_PageIndexChanging">
                <Columns>
                    <asp:BoundField DataField="TT" HeaderText="STT" />
                    <asp:BoundField DataField="MaNganHang" HeaderText="Mã ngân hàng" />
                    <asp:BoundField DataField="TenNganHang" HeaderText="Tên ngân hàng" />
                    <asp:BoundField DataField="SoMonNo" HeaderText="Số món Nợ" />
                    <asp:BoundField DataField="DoanhSoNo" HeaderText="Doanh số Nợ" />
                    <asp:BoundField DataField="SoMonCo" HeaderText="Số món Có" />
                    <asp:BoundField DataField="DoanhSoCo" HeaderText="Doanh số Có" />
                    <asp:BoundField DataField="ChenhLechNo" HeaderText="Chênh lệch Nợ" />
                    <asp:BoundField DataField="ChenhLechCo" HeaderText="Chênh lệch Có" />
                </Columns>
            </asp:GridView>
            <asp:Label ID="Label3" runat="server" Text="Tổng doanh số Nợ:"></asp:Label>
            <asp:Label ID="lblSumDebit" runat="server"></asp:Label>
            <asp:Label ID="Label4" runat="server" Text="Tổng doanh số Có:"></asp:Label>
            <asp:Label ID="lblSumCredit" runat="server"></asp:Label>
            <asp:Label ID="Label2" runat="server" Text="Chênh lệch:"></asp:Label>
            <asp:Label ID="lblDifferent" runat="server"></asp:Label>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
