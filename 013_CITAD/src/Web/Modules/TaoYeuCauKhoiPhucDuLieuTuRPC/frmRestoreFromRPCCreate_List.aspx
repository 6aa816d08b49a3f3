<%@ Page Title="Yêu cầu khôi phục dữ liệu từ RPC" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoYeuCauKhoiPhucDuLieuTuRPC.Web.frmRestoreFromRPCCreate_List" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tạo mới" Value="mnuNew"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuDetail"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:DropDownList ID="cboTrx_Status" runat="server"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td>
                        <asp:CheckBox ID="chkTRX_DATE" runat="server" AutoPostBack="true" OnCheckedChanged="chkTRX_DATE_CheckedChanged" />
                        <asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giao dịch"></asp:Label>
                    </td>
                    <td colspan="3">
                        <asp:TextBox ID="txtTrx_Date" runat="server" MaxLength="10"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTrx_Date" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtTrx_Date" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="grvRestore" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="MSG_KEY" Width="100%"
                OnPageIndexChanging="grvRestore_PageIndexChanging" OnRowDataBound="grvRestore_RowDataBound" OnSelectedIndexChanged="grvRestore_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" />
                    <asp:ButtonField HeaderText="Số giao dịch" DataTextField="SERIAL_NO" CommandName="Select" />
                    <asp:BoundField HeaderText="Ngày giao dịch" DataField="TRX_DATE" />
                    <asp:BoundField HeaderText="Người xử lý" />
                    <asp:BoundField HeaderText="Trạng thái" />
                </Columns>
            </asp:GridView>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
