<%@ Page Title="In yêu cầu tra soát" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.InYeuCauTraSoat.Web.InYeuCauTraSoat" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <%-- Items[1] is Print, Items[2] is Reprint: the code enables them by index. --%>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuIquiry"></asp:MenuItem>
                    <asp:MenuItem Text="In" Value="mnuPrint"></asp:MenuItem>
                    <asp:MenuItem Text="In lại" Value="mnuReprint"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="lblInYeuCauTraSoat" runat="server" Text="In yêu cầu tra soát" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblNgaygiaodich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td>
                        <asp:CheckBox ID="chkTuNgay" runat="server" Text="Từ ngày" AutoPostBack="true" OnCheckedChanged="chkTuNgay_CheckedChanged" />
                        <asp:TextBox ID="dtpTuNgay" runat="server" AutoPostBack="true" OnTextChanged="dtpNgayGD_TextChanged"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="dtpTuNgay" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="dtpTuNgay" />
                    </td>
                    <td>
                        <asp:CheckBox ID="chkDenNgay" runat="server" Text="Đến ngày" AutoPostBack="true" OnCheckedChanged="chkDenNgay_CheckedChanged" />
                        <asp:TextBox ID="dtpDenNgay" runat="server" AutoPostBack="true" OnTextChanged="dtpNgayGD_TextChanged"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendarDenNgay" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="dtpDenNgay" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="dtpDenNgay" />
                    </td>
                </tr>
                <tr>
                    <td colspan="3"><asp:Label ID="lblGD" runat="server" Text="Thông tin giao dịch" Font-Bold="true"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOR_CI_ID" runat="server" Text="Ngân hàng gửi/nhận"></asp:Label></td>
                    <td colspan="2"><asp:TextBox ID="txtOCI_Code" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSohieu" runat="server" Text="Số hiệu giao dịch"></asp:Label></td>
                    <td colspan="2"><asp:TextBox ID="txtSoHieuGD" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSobuttoan" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td colspan="2"><asp:TextBox ID="txtSoButtoan" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblChieuGD" runat="server" Text="Chiều giao dịch"></asp:Label></td>
                    <td colspan="2">
                        <asp:RadioButton ID="rdbTraSoatDi" runat="server" GroupName="Chieu" Text="Tra soát đi" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbTraSoatDi_CheckedChanged" />
                        <asp:RadioButton ID="rdbTraLoiTraSoat" runat="server" GroupName="Chieu" Text="Trả lời tra soát" AutoPostBack="true" OnCheckedChanged="rdbTraLoiTraSoat_CheckedChanged" />
                        <asp:RadioButton ID="rdbTraSoatDen" runat="server" GroupName="Chieu" Text="Tra soát đến" AutoPostBack="true" OnCheckedChanged="rdbTraSoatDen_CheckedChanged" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblPrint" runat="server" Text="Trạng thái in"></asp:Label></td>
                    <td colspan="2">
                        <asp:RadioButton ID="rdbNoPrint" runat="server" GroupName="Print" Text="Chưa in" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbNoPrint_CheckedChanged" />
                        <asp:RadioButton ID="rdbPrinted" runat="server" GroupName="Print" Text="Đã in" AutoPostBack="true" OnCheckedChanged="rdbPrinted_CheckedChanged" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTong" runat="server"></asp:Label>
            <asp:GridView ID="grvInYeuCauTraSoat" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" Width="100%"
                DataKeyNames="ID"
                OnPageIndexChanging="grvInYeuCauTraSoat_PageIndexChanging" OnRowDataBound="grvInYeuCauTraSoat_RowDataBound"
                OnSorting="grvInYeuCauTraSoat_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="No" HeaderText="STT" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số hiệu giao dịch" SortExpression="SERIAL_NO" />
                    <asp:BoundField DataField="RELATION_NO" HeaderText="Số bút toán" SortExpression="RELATION_NO" />
                    <asp:BoundField DataField="LOAIGIAODICH" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="CI_CODE" HeaderText="Mã ngân hàng" SortExpression="CI_CODE" />
                    <asp:BoundField DataField="CI_NAME" HeaderText="Tên ngân hàng" />
                    <asp:BoundField DataField="TRX_DATE" HeaderText="Ngày giao dịch" SortExpression="TRX_DATE" />
                </Columns>
            </asp:GridView>
            <asp:HiddenField ID="hidID" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
