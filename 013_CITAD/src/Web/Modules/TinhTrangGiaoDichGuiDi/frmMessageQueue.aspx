<%@ Page Title="Tình trạng giao dịch gửi đi" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.TinhTrangGiaoDichGuiDi.frmMessageQueue" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="Label4" runat="server" Text="Điều kiện tìm kiếm" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số hiệu"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                    <td><asp:CheckBox ID="chkTRX_Date" runat="server" Text="Ngày giao dịch" AutoPostBack="true" OnCheckedChanged="chkTRX_Date_CheckedChanged" /></td>
                    <td>
                        <asp:TextBox ID="txtTrx_Date" runat="server" MaxLength="10"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTrx_Date" />
                        <ajaxToolkit:MaskedEditExtender ID="mee" runat="server" TargetControlID="txtTrx_Date" />
                        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlExtender="mee" ControlToValidate="txtTrx_Date" Display="Dynamic" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Type" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td colspan="3">
                        <asp:DropDownList ID="cboTrx_Type" runat="server">
                            <asp:ListItem Text="Lệnh chuyển tiền" Value="TBLTRANSACTIONMSG_ORG"></asp:ListItem>
                            <asp:ListItem Text="Tra soát" Value="TBLLETTER_MSG"></asp:ListItem>
                            <asp:ListItem Text="Hoàn chuyển" Value="TBLFUND_RETURN"></asp:ListItem>
                            <asp:ListItem Text="Yêu cầu hủy" Value="TBLCANCEL_TRX"></asp:ListItem>
                            <asp:ListItem Text="Vấn tin" Value="TBLINQ_TRX"></asp:ListItem>
                        </asp:DropDownList>
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="grvDanhSachGD" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnPageIndexChanging="grvDanhSachGD_PageIndexChanging" OnRowDataBound="grvDanhSachGD_RowDataBound">
                <Columns>
                    <asp:BoundField HeaderText="STT" />
                    <asp:BoundField DataField="MSG_KEY" HeaderText="Mã tin điện" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số hiệu" />
                    <asp:BoundField DataField="TRX_DATE" HeaderText="Ngày giao dịch" />
                    <asp:BoundField DataField="SQ" HeaderText="Thời gian vào hàng đợi" />
                    <asp:BoundField DataField="SD_TIME" HeaderText="Thời gian gửi" />
                    <asp:BoundField DataField="TRX_TYPE" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="R_CI_ID" HeaderText="Ngân hàng nhận" />
                    <asp:BoundField DataField="RESPONSE_CODE" HeaderText="Trả lời" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
