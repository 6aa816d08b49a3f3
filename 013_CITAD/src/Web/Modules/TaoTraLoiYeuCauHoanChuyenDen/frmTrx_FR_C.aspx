<%@ Page Title="Tạo trả lời yêu cầu hoàn chuyển đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoTraLoiYeuCauHoanChuyenDen.Web.frmTrx_FR_C" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <%-- Items[1] is Open: the code enables it by index. --%>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuIquiry"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuOpen"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblSendingBank" runat="server" Text="Ngân hàng gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtSendingBank" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:CheckBox ID="chTRX_Date" runat="server" Text="Ngày giao dịch" AutoPostBack="true" OnCheckedChanged="chTRX_Date_CheckedChanged" /></td>
                    <td>
                        <asp:TextBox ID="txtTRX_Date" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <asp:Label ID="Label1" runat="server" Text="(dd/MM/yyyy)"></asp:Label>
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTRX_Date" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtTRX_Date" />
                    </td>
                    <td><asp:Label ID="grbTrxType" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbLV" runat="server" GroupName="TrxType" Text="Giá trị thấp" />
                        <asp:RadioButton ID="rdbHV" runat="server" GroupName="TrxType" Text="Giá trị cao" />
                        <asp:RadioButton ID="rdbAll" runat="server" GroupName="TrxType" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrxStatus" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:DropDownList ID="cboTrx_Status" runat="server"></asp:DropDownList></td>
                    <td><asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label></td>
                    <td><asp:Label ID="lblCount" runat="server"></asp:Label></td>
                </tr>
            </table>
            <asp:GridView ID="grvListTrx" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" Width="100%"
                DataKeyNames="MSG_KEY"
                OnRowDataBound="grvListTrx_RowDataBound" OnSelectedIndexChanged="grvListTrx_SelectedIndexChanged"
                OnPageIndexChanging="grvListTrx_PageIndexChanging" OnSorting="grvListTrx_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="No" HeaderText="STT" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số bút toán" SortExpression="SERIAL_NO" />
                    <asp:BoundField DataField="CI_CODE" HeaderText="Ngân hàng gửi" SortExpression="CI_CODE" />
                    <asp:BoundField DataField="LOAIGIAODICH" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="AMOUNT_ORG" HeaderText="Số tiền" SortExpression="AMOUNT_ORG" />
                    <asp:BoundField DataField="TINHTRANG" HeaderText="Tình trạng" />
                    <asp:CommandField ShowSelectButton="true" SelectText="Xem" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
