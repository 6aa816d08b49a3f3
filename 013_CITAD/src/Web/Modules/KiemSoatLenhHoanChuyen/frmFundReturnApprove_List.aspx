<%@ Page Title="Kiểm soát lệnh hoàn chuyển" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemSoatLenhHoanChuyen.Web.frmFundReturnApprove_List" %>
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
                    <td>Số tham chiếu</td>
                    <td><asp:TextBox ID="txtRelation_No" runat="server"></asp:TextBox></td>
                    <td>Ngân hàng nhận</td>
                    <td><asp:TextBox ID="txtReceivingBank" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:CheckBox ID="chTRX_Date" runat="server" Text="Ngày giao dịch" AutoPostBack="true" OnCheckedChanged="chTRX_Date_CheckedChanged" /></td>
                    <td>
                        <asp:TextBox ID="txtTRX_Date" runat="server"></asp:TextBox> (dd/MM/yyyy)
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTRX_Date" />
                    </td>
                    <td>Loại giao dịch</td>
                    <td>
                        <asp:RadioButton ID="rdbLV" runat="server" GroupName="TrxType" Text="Giá trị thấp" />
                        <asp:RadioButton ID="rdbHV" runat="server" GroupName="TrxType" Text="Giá trị cao" />
                        <asp:RadioButton ID="rdbAll" runat="server" GroupName="TrxType" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td>Tổng số:</td>
                    <td><asp:Label ID="lblCount" runat="server"></asp:Label></td>
                </tr>
            </table>
            <%-- Cells[1] is the row number that RowDataBound writes. --%>
            <asp:GridView ID="grvListTrx" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" Width="100%"
                DataKeyNames="MSG_KEY"
                OnPageIndexChanging="grvListTrx_PageIndexChanging" OnRowDataBound="grvListTrx_RowDataBound"
                OnSelectedIndexChanged="grvListTrx_SelectedIndexChanged" OnSorting="grvListTrx_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="STT"></asp:TemplateField>
                    <asp:BoundField DataField="RELATION_NO" HeaderText="Số tham chiếu" SortExpression="RELATION_NO" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số bút toán" SortExpression="SERIAL_NO" />
                    <asp:BoundField DataField="R_CI_CODE" HeaderText="Ngân hàng nhận" SortExpression="R_CI_CODE" />
                    <asp:BoundField DataField="LOAIGIAODICH" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="NOCO" HeaderText="Nợ/Có" />
                    <asp:BoundField DataField="AMOUNT_ORG" HeaderText="Số tiền" SortExpression="AMOUNT_ORG" />
                    <asp:BoundField DataField="TINHTRANG" HeaderText="Tình trạng" />
                    <asp:CommandField ShowSelectButton="true" SelectText="Xem" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
