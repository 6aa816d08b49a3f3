<%@ Page Title="Tạo trả lời tra soát đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoTraLoiTraSoatDen.Web.DanhSachLenhTraSoatDen" %>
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
                    <td><asp:TextBox ID="txtSerian_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblBankB" runat="server" Text="Ngân hàng gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtBankB" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:CheckBox ID="chkRV_Date" runat="server" Text="Ngày giao dịch" AutoPostBack="true" OnCheckedChanged="chkRV_Date_CheckedChanged" /></td>
                    <td>
                        <asp:TextBox ID="txtTrx_Date" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTrx_Date" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtTrx_Date" />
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
                    <td><asp:DropDownList ID="cboTrxStatus" runat="server"></asp:DropDownList></td>
                    <td><asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label></td>
                    <td><asp:Label ID="lblCount" runat="server"></asp:Label></td>
                </tr>
            </table>
            <asp:GridView ID="grvTrxList" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" Width="100%"
                DataKeyNames="MSG_KEY"
                OnPageIndexChanging="grvTrxList_PageIndexChanging" OnSelectedIndexChanged="grvTrxList_SelectedIndexChanged"
                OnSorting="grvTrxList_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="TT" HeaderText="STT" />
                    <asp:BoundField DataField="SO_HIEU_GIAO_DICH" HeaderText="Số bút toán" SortExpression="SO_HIEU_GIAO_DICH" />
                    <asp:BoundField DataField="MA_NGAN_HANG_GUI" HeaderText="Ngân hàng gửi" />
                    <asp:BoundField DataField="LOAI_GIAO_DICH" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="TINH_TRANG" HeaderText="Tình trạng" />
                    <asp:CommandField ShowSelectButton="true" SelectText="Xem" />
                </Columns>
            </asp:GridView>
            <asp:Button ID="hiddenTargetControlForModalPopup" runat="server" Style="display: none" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
