<%@ Page Title="Tra cứu giao dịch mua lại nhân sự" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TraCuuDuLieu.Web.frmLookupTrx_MLNS" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tra cứu" Value="mnuIquiry"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuDetail"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="lblTraCuu" runat="server" Text="Điều kiện tra cứu" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblNgaygiaodich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td>
                        <asp:Label ID="lblFromDate" runat="server" Text="Từ ngày"></asp:Label>
                        <asp:TextBox ID="dtpNgayGD" runat="server" MaxLength="10"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="dtpNgayGD" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="dtpNgayGD" />
                    </td>
                    <td>
                        <asp:Label ID="lblToDate" runat="server" Text="Đến ngày"></asp:Label>
                        <asp:TextBox ID="txtToDate" runat="server" MaxLength="10"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar1" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtToDate" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtToDate" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblChieuGD" runat="server" Text="Chiều giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbDi" runat="server" GroupName="DiDen" Text="Đi" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbDi_CheckedChanged" />
                        <asp:RadioButton ID="rdbDen" runat="server" GroupName="DiDen" Text="Đến" AutoPostBack="true" OnCheckedChanged="rdbDen_CheckedChanged" />
                    </td>
                    <td>
                        <asp:Label ID="lblStatus" runat="server" Text="Tình trạng"></asp:Label>
                        <asp:DropDownList ID="cboStatusList" runat="server"></asp:DropDownList>
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTong" runat="server"></asp:Label>
            <asp:GridView ID="grvTrxList" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" DataKeyNames="MSG_KEY" Width="100%"
                OnPageIndexChanging="grvTrxList_PageIndexChanging" OnRowDataBound="grvTrxList_RowDataBound" OnSorting="grvTrxList_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="No" HeaderText="STT" />
                    <asp:BoundField DataField="LOAIGIAODICH" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số hiệu" SortExpression="SERIAL_NO" />
                    <asp:BoundField DataField="RELATION_NO" HeaderText="Số bút toán" SortExpression="RELATION_NO" />
                    <asp:BoundField DataField="CI_CODE" HeaderText="Mã ngân hàng" SortExpression="CI_CODE" />
                    <asp:BoundField DataField="CI_NAME" HeaderText="Tên ngân hàng" />
                    <asp:BoundField DataField="AMOUNT" HeaderText="Số tiền" SortExpression="AMOUNT" />
                    <asp:BoundField DataField="SD_TIME" HeaderText="Giờ gửi" />
                    <asp:BoundField DataField="TRX_STATUS" HeaderText="Tình trạng" />
                    <asp:BoundField DataField="STATUS_TNS" HeaderText="Tình trạng truyền nhận" />
                </Columns>
            </asp:GridView>
            <asp:HiddenField ID="hidID" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
