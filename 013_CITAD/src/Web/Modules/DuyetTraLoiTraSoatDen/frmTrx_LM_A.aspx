<%@ Page Title="Duyệt trả lời tra soát đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.DuyetTraLoiTraSoatDen.Web.frmTrx_LM_A" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <%-- Items[1] is Approve, Items[2] is Open: the code enables them by index. --%>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="tsbQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Duyệt" Value="mnuApprove"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="tsbOpen"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="tsbClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblBankB" runat="server" Text="Ngân hàng gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtBankB" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:CheckBox ID="chkRV_Date" runat="server" Text="Ngày trả lời" AutoPostBack="true" OnCheckedChanged="chkRV_Date_CheckedChanged" /></td>
                    <td>
                        <asp:TextBox ID="txtRV_Date" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtRV_Date" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtRV_Date" />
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
            <%-- Cells[1] = row number; columns 6 and 7 hold the e-sign message and content. --%>
            <asp:GridView ID="dgvTrxList" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" Width="100%"
                DataKeyNames="MSG_KEY,MSG_KEYX,MACX,MAC"
                OnPageIndexChanging="dgvTrxList_PageIndexChanging" OnRowDataBound="dgvTrxList_RowDataBound"
                OnSelectedIndexChanged="dgvTrxList_SelectedIndexChanged" OnSorting="dgvTrxList_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="No" HeaderText="STT" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số bút toán" SortExpression="SERIAL_NO" />
                    <asp:BoundField DataField="O_CI_CODE" HeaderText="Ngân hàng gửi" SortExpression="O_CI_CODE" />
                    <asp:BoundField DataField="LOAIGIAODICH" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="TINHTRANG" HeaderText="Tình trạng" />
                    <asp:TemplateField>
                        <ItemTemplate><asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <ItemTemplate><asp:HiddenField ID="hidESIGN_CONTENT" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:CommandField ShowSelectButton="true" SelectText="Xem" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
