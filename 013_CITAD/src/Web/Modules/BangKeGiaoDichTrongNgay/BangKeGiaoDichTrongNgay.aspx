<%@ Page Title="Bảng kê giao dịch trong ngày" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.BangKeGiaoDichTrongNgay.Web.BangKeGiaoDichTrongNgay" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tra cứu" Value="mnuIquiry"></asp:MenuItem>
                    <asp:MenuItem Text="In bảng kê" Value="mnuPrint"></asp:MenuItem>
                    <asp:MenuItem Text="Tra cứu danh sách" Value="mnuIquiryList"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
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
                <tr>
                    <td><asp:Label ID="Label6" runat="server" Text="Chiều giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbDi" runat="server" GroupName="DiDen" Text="Đi" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbDi_CheckedChanged" />
                        <asp:RadioButton ID="rdbDen" runat="server" GroupName="DiDen" Text="Đến" AutoPostBack="true" OnCheckedChanged="rdbDen_CheckedChanged" />
                    </td>
                    <td colspan="2">
                        <asp:RadioButton ID="rdbInBank" runat="server" GroupName="DataPos" Text="Dữ liệu tại ngân hàng" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbInBank_CheckedChanged" />
                        <asp:RadioButton ID="rdbInRPC" runat="server" GroupName="DataPos" Text="Dữ liệu tại RPC" AutoPostBack="true" OnCheckedChanged="rdbInRPC_CheckedChanged" />
                        <asp:RadioButton ID="rdbReport" runat="server" GroupName="DataPos" Text="Kết quả đối chiếu" AutoPostBack="true" OnCheckedChanged="rdbReport_CheckedChanged" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label7" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtRelation" runat="server"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Label ID="lblTongSoTrang" runat="server" Text="Số trang:"></asp:Label>
            <asp:Label ID="lblCountTrang" runat="server"></asp:Label>
            <asp:GridView ID="grvListTrans" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnRowDataBound="grvListTrans_RowDataBound" OnPageIndexChanging="grvListTrans_PageIndexChanging">
                <Columns>
                    <asp:BoundField DataField="TT" HeaderText="STT" />
                    <asp:BoundField DataField="SoHieu" HeaderText="Số hiệu" />
                    <asp:BoundField DataField="MaNganHang" HeaderText="Mã ngân hàng" />
                    <asp:BoundField DataField="TenNganHang" HeaderText="Tên ngân hàng" />
                    <asp:BoundField DataField="No" HeaderText="Nợ" />
                    <asp:BoundField DataField="Co" HeaderText="Có" />
                    <asp:BoundField DataField="DichVu" HeaderText="Dịch vụ" />
                </Columns>
            </asp:GridView>
            <asp:Label ID="Label2" runat="server" Text="Tổng số giao dịch:"></asp:Label>
            <asp:Label ID="lblCountTran" runat="server"></asp:Label>
            <asp:Label ID="Label3" runat="server" Text="Tổng Nợ:"></asp:Label>
            <asp:Label ID="lblSumDebit" runat="server"></asp:Label>
            <asp:Label ID="Label4" runat="server" Text="Tổng Có:"></asp:Label>
            <asp:Label ID="lblSumCredit" runat="server"></asp:Label>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
