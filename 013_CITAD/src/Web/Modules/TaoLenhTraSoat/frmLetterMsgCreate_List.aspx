<%@ Page Title="Tạo lệnh tra soát" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoLenhTraSoat.Web.frmLetterMsgCreate_List" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <%-- Items[3] is Open: the code enables it by index. --%>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Thêm mới" Value="mnuAdd"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuOpen"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerialNo" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerialNo" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblReceiveBank" runat="server" Text="Ngân hàng nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtBankB" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrxStatus" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:DropDownList ID="cboTrxStatus" runat="server"></asp:DropDownList></td>
                    <td><asp:Label ID="lblTrxType" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbLV" runat="server" GroupName="TrxType" Text="Giá trị thấp" />
                        <asp:RadioButton ID="rdbHV" runat="server" GroupName="TrxType" Text="Giá trị cao" />
                        <asp:RadioButton ID="rdbAll" runat="server" GroupName="TrxType" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td><asp:CheckBox ID="chkTRX_Date" runat="server" Text="Ngày giao dịch" AutoPostBack="true" OnCheckedChanged="chkTRX_Date_CheckedChanged" /></td>
                    <td>
                        <asp:TextBox ID="dtpTRX_Date" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:MaskedEditExtender ID="mee" runat="server" TargetControlID="dtpTRX_Date" />
                        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator5" runat="server" ControlToValidate="dtpTRX_Date" ControlExtender="mee" Display="Dynamic" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="dtpTRX_Date" />
                    </td>
                    <td><asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label></td>
                    <td><asp:Label ID="lblCount" runat="server"></asp:Label></td>
                </tr>
            </table>
            <%-- Columns in the order of the code's eColGridLM; RowDataBound fills 1, 4, 5, 6 and 7. --%>
            <asp:GridView ID="grvTrxList" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" Width="100%"
                DataKeyNames="ID"
                OnPageIndexChanging="grvTrxList_PageIndexChanging" OnRowDataBound="grvTrxList_RowDataBound"
                OnSelectedIndexChanged="grvTrxList_SelectedIndexChanged" OnSorting="grvTrxList_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="STT"></asp:TemplateField>
                    <asp:BoundField DataField="RELATION_NO" HeaderText="Số bút toán" SortExpression="RELATION_NO" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số điện tra soát" SortExpression="SERIAL_NO" />
                    <asp:TemplateField HeaderText="Loại dịch vụ"></asp:TemplateField>
                    <asp:TemplateField HeaderText="Nợ/Có"></asp:TemplateField>
                    <asp:TemplateField HeaderText="Số tiền" SortExpression="AMOUNT"></asp:TemplateField>
                    <asp:TemplateField HeaderText="Tình trạng"></asp:TemplateField>
                    <asp:BoundField DataField="CI_CODE" HeaderText="Ngân hàng nhận" SortExpression="CI_CODE" />
                    <asp:CommandField ShowSelectButton="true" SelectText="Xem" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
