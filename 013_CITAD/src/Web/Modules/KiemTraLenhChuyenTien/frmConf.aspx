<%@ Page Title="Kiểm tra lệnh chuyển tiền" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemTraLenhChuyenTien.Web.frmConf" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Kiểm tra" Value="mnuConf"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuDetail"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtRelation_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:DropDownList ID="cboTrx_Status" runat="server"></asp:DropDownList></td>
                    <td><asp:CheckBox ID="chkTimChinhXac" runat="server" Text="Tìm chính xác" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="grbTrxType" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td colspan="4">
                        <asp:RadioButton ID="rdbLV" runat="server" GroupName="TrxType" Text="Giá trị thấp" />
                        <asp:RadioButton ID="rdbHV" runat="server" GroupName="TrxType" Text="Giá trị cao" />
                        <asp:RadioButton ID="rdbAll" runat="server" GroupName="TrxType" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRCI" runat="server" Text="Ngân hàng nhận lệnh"></asp:Label></td>
                    <td><asp:TextBox ID="txtRCICode" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số hiệu"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblTongSo" runat="server" Text="Tổng số"></asp:Label> <asp:Label ID="lblCount" runat="server"></asp:Label></td>
                </tr>
            </table>
            <asp:GridView ID="grvListTrx" runat="server" AutoGenerateColumns="false" DataKeyNames="ID,MAC,SERIAL_NO,RV_ACCNT,R_INDIRECT_ID,REFERENCE" AllowPaging="true" AllowSorting="true" Width="100%"
                OnPageIndexChanging="grvListTrx_PageIndexChanging" OnRowDataBound="grvListTrx_RowDataBound" OnSelectedIndexChanged="grvListTrx_SelectedIndexChanged" OnSorting="grvListTrx_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="STT" />
                    <asp:ButtonField CommandName="Select" DataTextField="RELATION_NO" HeaderText="Số bút toán" SortExpression="RELATION_NO" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số hiệu" SortExpression="SERIAL_NO" />
                    <asp:BoundField HeaderText="Loại lệnh" />
                    <asp:BoundField HeaderText="Ghi Có/Nợ" />
                    <asp:BoundField DataField="AMOUNT" HeaderText="Số tiền" SortExpression="AMOUNT" />
                    <asp:BoundField DataField="TRX_STATUS" HeaderText="Trạng thái" SortExpression="TRX_STATUS" />
                    <asp:BoundField DataField="CI_CODE" HeaderText="Ngân hàng nhận" SortExpression="CI_CODE" />
                </Columns>
            </asp:GridView>
            <asp:HiddenField ID="txtRCIID" runat="server" />
            <asp:HiddenField ID="hidValue" runat="server" />
            <asp:HiddenField ID="hidListSerialNo" runat="server" />
            <asp:HiddenField ID="hidCIDate" runat="server" />
            <asp:HiddenField ID="hidVersionDate" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
