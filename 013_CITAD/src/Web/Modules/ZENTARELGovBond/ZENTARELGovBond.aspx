<%@ Page Title="Bảng kê thanh toán trái phiếu Chính phủ" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.ZENTARELGovBond.Web.ZENTARELGovBond" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày thanh toán (dd/MM/yyyy)"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtNgayGiaoDich" runat="server" MaxLength="10"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtNgayGiaoDich" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtNgayGiaoDich" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label13" runat="server" Text="Chiều giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbdi" runat="server" GroupName="Way" Text="Đi" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbdi_CheckedChanged" />
                        <asp:RadioButton ID="rdbDen" runat="server" GroupName="Way" Text="Đến" AutoPostBack="true" OnCheckedChanged="rdbDen_CheckedChanged" />
                    </td>
                </tr>
            </table>
            <asp:Button ID="btnIn" runat="server" Text="In" OnClick="btnIn_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
        <Triggers>
            <asp:PostBackTrigger ControlID="btnIn" />
        </Triggers>
    </asp:UpdatePanel>
</asp:Content>
