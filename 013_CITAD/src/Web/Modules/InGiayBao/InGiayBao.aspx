<%@ Page Title="In giấy báo" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="BRIVANEX.Modules.InGiayBao.Web.InGiayBao1" %>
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
            <asp:Label ID="lblInGiayBao" runat="server" Text="In giấy báo" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblNgaygiaodich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="dtpNgayGD" runat="server" AutoPostBack="true" OnTextChanged="dtpNgayGD_TextChanged"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="dtpNgayGD" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="dtpNgayGD" />
                    </td>
                    <td><asp:Label ID="lblSohieu" runat="server" Text="Số hiệu giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSoHieuGD" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblChieuGD" runat="server" Text="Chiều giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbDi" runat="server" GroupName="Chieu" Text="Đi" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbDi_CheckedChanged" />
                        <asp:RadioButton ID="rdbDen" runat="server" GroupName="Chieu" Text="Đến" AutoPostBack="true" OnCheckedChanged="rdbDen_CheckedChanged" />
                    </td>
                    <td><asp:Label ID="lblPrint" runat="server" Text="Trạng thái in"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbNoPrint" runat="server" GroupName="Print" Text="Chưa in" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbNoPrint_CheckedChanged" />
                        <asp:RadioButton ID="rdbPrinted" runat="server" GroupName="Print" Text="Đã in" AutoPostBack="true" OnCheckedChanged="rdbPrinted_CheckedChanged" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOR_CI_ID" runat="server" Text="Ngân hàng gửi/nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtOCI_Code" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblSobuttoan" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSoButtoan" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblThongtinNS" runat="server" Text="Thông tin ngân sách"></asp:Label></td>
                    <td colspan="3">
                        <asp:RadioButton ID="rbTatCaGiaoDich" runat="server" GroupName="NganSach" Text="Tất cả giao dịch" Checked="true" />
                        <asp:RadioButton ID="rbCoTTNS" runat="server" GroupName="NganSach" Text="Có thông tin ngân sách" />
                        <asp:RadioButton ID="rbKhongCoTTNS" runat="server" GroupName="NganSach" Text="Không có thông tin ngân sách" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTong" runat="server"></asp:Label>
            <asp:GridView ID="grvInGiayBao" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" Width="100%"
                DataKeyNames="MSG_KEY"
                OnPageIndexChanging="grvInGiayBao_PageIndexChanging" OnRowDataBound="grvInGiayBao_RowDataBound"
                OnSorting="grvInGiayBao_Sorting">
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
                    <asp:BoundField DataField="AMOUNT" HeaderText="Số tiền" SortExpression="AMOUNT" />
                    <asp:BoundField DataField="SD_TIME" HeaderText="Thời gian gửi" SortExpression="SD_TIME" />
                </Columns>
            </asp:GridView>
            <asp:HiddenField ID="hidID" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
