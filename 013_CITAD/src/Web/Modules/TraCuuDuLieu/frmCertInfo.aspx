<%@ Page Title="Tra cứu thông tin chứng thư" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.TraCuuDuLieu.frmCertInfo" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mniQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mniClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblCI_CODE" runat="server" Text="Mã ngân hàng"></asp:Label></td>
                    <td><asp:TextBox ID="txtCI_CODE" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblAPPROVER_ID" runat="server" Text="Người yêu cầu cấp"></asp:Label></td>
                    <td><asp:TextBox ID="txtAPPROVER_ID" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSERIAL_NUMBER" runat="server" Text="Số serial"></asp:Label></td>
                    <td><asp:TextBox ID="txtSERIAL_NUMBER" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblCERT_STATUS" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:TextBox ID="txtCERT_STATUS" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTIME_EXPIRY" runat="server" Text="Ngày hết hạn"></asp:Label></td>
                    <td colspan="3">
                        <asp:TextBox ID="txtTIME_EXPIRY" runat="server" MaxLength="10"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTIME_EXPIRY" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtTIME_EXPIRY" />
                    </td>
                </tr>
            </table>
            <asp:GridView ID="grvCertInfo" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnPageIndexChanging="grvCertInfo_PageIndexChanging" OnRowDataBound="grvCertInfo_RowDataBound">
                <Columns>
                    <asp:BoundField HeaderText="STT" />
                    <asp:BoundField DataField="CI_CODE" HeaderText="Mã ngân hàng" />
                    <asp:BoundField DataField="APPROVER_ID" HeaderText="Người yêu cầu cấp" />
                    <asp:BoundField DataField="SERIAL_NUMBER" HeaderText="Số serial" />
                    <asp:BoundField DataField="CERT_STATUS" HeaderText="Tình trạng" />
                    <asp:BoundField DataField="TIME_EXPIRY" HeaderText="Ngày hết hạn" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
