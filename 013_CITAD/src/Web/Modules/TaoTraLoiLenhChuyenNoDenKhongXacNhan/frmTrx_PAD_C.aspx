<%@ Page Title="Tạo trả lời lệnh chuyển Nợ đến không xác nhận" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoTraLoiLenhChuyenNoDenKhongXacNhan.Web.TaoTraLoiLenhChuyenNoDenKhongXacNhan" %>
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
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="Label4" runat="server" Text="Điều kiện tìm kiếm" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="Label2" runat="server" Text="Ngân hàng gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtBankB" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:DropDownList ID="cboTrxStatus" runat="server"></asp:DropDownList></td>
                    <td><asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label></td>
                    <td><asp:Label ID="lblCount" runat="server"></asp:Label></td>
                </tr>
            </table>
            <%-- RowDataBound fills Cells[1] (row number), Cells[3] (kind), Cells[4] (amount), Cells[5] (status). --%>
            <asp:GridView ID="grvTrxList" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                DataKeyNames="MSG_KEY"
                OnPageIndexChanging="grvTrxList_PageIndexChanging" OnRowDataBound="grvTrxList_RowDataBound"
                OnSelectedIndexChanged="grvTrxList_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="STT"></asp:TemplateField>
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số bút toán" />
                    <asp:TemplateField HeaderText="Loại giao dịch"></asp:TemplateField>
                    <asp:TemplateField HeaderText="Số tiền"></asp:TemplateField>
                    <asp:TemplateField HeaderText="Tình trạng"></asp:TemplateField>
                    <asp:BoundField DataField="RELATION_NO" HeaderText="Số tham chiếu" />
                    <asp:BoundField DataField="CI_CODE" HeaderText="Ngân hàng gửi" />
                    <asp:CommandField ShowSelectButton="true" SelectText="Xem" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
