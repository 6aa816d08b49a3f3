<%@ Page Title="Tra cứu giao dịch" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TraCuuDuLieu.Web.frmFilter" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="mnuItem" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tra cứu" Value="mnuInquiry"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuDetails"></asp:MenuItem>
                    <asp:MenuItem Text="In bảng kê" Value="mnuPrint"></asp:MenuItem>
                    <asp:MenuItem Text="Kiểm tra MAC" Value="mnuVerifyMAC"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblTransactionDate" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td>
                        <asp:CheckBox ID="cbFromDate" runat="server" AutoPostBack="true" OnCheckedChanged="cbFromDate_CheckedChanged" />
                        <asp:Label ID="Label1" runat="server" Text="Từ ngày"></asp:Label>
                        <asp:TextBox ID="txtTrx_Date" runat="server" MaxLength="10"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTrx_Date" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtTrx_Date" />
                    </td>
                    <td>
                        <asp:CheckBox ID="cbToDate" runat="server" AutoPostBack="true" OnCheckedChanged="cbToDate_CheckedChanged" />
                        <asp:Label ID="Label2" runat="server" Text="Đến ngày"></asp:Label>
                        <asp:TextBox ID="txtTrx_FromDate" runat="server" MaxLength="10"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar1" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtTrx_FromDate" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtTrx_FromDate" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label7" runat="server" Text="Chiều giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbDi" runat="server" GroupName="DiDen" Text="Đi" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbDi_CheckedChanged" />
                        <asp:RadioButton ID="rdbDen" runat="server" GroupName="DiDen" Text="Đến" AutoPostBack="true" OnCheckedChanged="rdbDen_CheckedChanged" />
                    </td>
                    <td>
                        <asp:RadioButton ID="rdbDuLieuCI" runat="server" GroupName="DataCenter" Text="Dữ liệu tại CI" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbDuLieuCI_CheckedChanged" />
                        <asp:RadioButton ID="rdbDuLieuRPC" runat="server" GroupName="DataCenter" Text="Dữ liệu tại RPC" AutoPostBack="true" OnCheckedChanged="rdbDuLieuRPC_CheckedChanged" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label14" runat="server" Text="Ngân hàng gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_CI_CODE" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="Label9" runat="server" Text="Loại dịch vụ"></asp:Label>
                        <asp:DropDownList ID="cboDichVu" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboDichVu_SelectedIndexChanged"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label15" runat="server" Text="Ngân hàng nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_CI_CODE" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="Label10" runat="server" Text="Tình trạng"></asp:Label>
                        <asp:DropDownList ID="cboTinhTrang" runat="server" OnSelectedIndexChanged="cbTinhTrang_SelectedIndexChanged"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblAmout" runat="server" Text="Số tiền"></asp:Label></td>
                    <td>
                        <asp:DropDownList ID="cboDieuKien" runat="server">
                            <asp:ListItem Text="=" Value="="></asp:ListItem>
                            <asp:ListItem Text="&gt;=" Value="&gt;="></asp:ListItem>
                            <asp:ListItem Text="&lt;=" Value="&lt;="></asp:ListItem>
                        </asp:DropDownList>
                        <asp:TextBox ID="txtAmount" runat="server"></asp:TextBox>
                    </td>
                    <td><asp:Label ID="Label11" runat="server" Text="Số hiệu giao dịch"></asp:Label>
                        <asp:TextBox ID="txtSoHieuGD" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:CheckBox ID="chkHoiSo" runat="server" Text="Hội sở" AutoPostBack="true" OnCheckedChanged="chkHoiSo_CheckedChanged" /></td>
                    <td><asp:DropDownList ID="cboBranchList" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboBranchList_SelectedIndexChanged"></asp:DropDownList></td>
                    <td><asp:Label ID="lblSoButToan" runat="server" Text="Số bút toán"></asp:Label>
                        <asp:TextBox ID="txtSoButToan" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td colspan="3"><asp:CheckBox ID="chkPrintAll" runat="server" Text="In tất cả" /></td>
                </tr>
            </table>
            <asp:Label ID="lblTongSoTrang" runat="server" Text="Số trang:"></asp:Label>
            <asp:Label ID="lblCountTrang" runat="server"></asp:Label>
            <asp:Label ID="lblTotal" runat="server" Text="Tổng số giao dịch:"></asp:Label>
            <asp:Label ID="lblNumTotal" runat="server"></asp:Label>
            <asp:Label ID="lblMoney" runat="server" Text="Tổng số tiền:"></asp:Label>
            <asp:Label ID="lblTotalAmount" runat="server"></asp:Label>
            <asp:GridView ID="grvDanhSachGD" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" DataKeyNames="ID,SERIAL_NO" Width="100%"
                OnPageIndexChanging="grvDanhSachGD_PageIndexChanging" OnRowDataBound="grvDanhSachGD_RowDataBound"
                OnSelectedIndexChanged="grvDanhSachGD_SelectedIndexChanged" OnSorting="grvDanhSachGD_Sorting">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="STT" />
                    <asp:TemplateField HeaderText="Số hiệu" SortExpression="SERIAL_NO">
                        <ItemTemplate><asp:LinkButton ID="lbtSerialNo" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("SERIAL_NO") %>'></asp:LinkButton></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="RELATION_NO" HeaderText="Số bút toán" SortExpression="RELATION_NO" />
                    <asp:BoundField DataField="CI_CODE" HeaderText="Mã ngân hàng" SortExpression="CI_CODE" />
                    <asp:BoundField DataField="CI_NAME" HeaderText="Tên ngân hàng" SortExpression="CI_NAME" />
                    <asp:BoundField HeaderText="Số tiền" SortExpression="AMOUNT" />
                    <asp:BoundField HeaderText="Tình trạng" />
                    <asp:BoundField DataField="ID" HeaderText="Mã tin điện" />
                    <asp:BoundField HeaderText="Ngày giao dịch" SortExpression="TRX_DATE" />
                </Columns>
            </asp:GridView>
            <asp:Panel ID="Panel1" runat="server" CssClass="cls-panel-alert alert">
                <asp:Label ID="lblTieuDeThongBao" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label><br />
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1"
                OkControlID="OkButton" BackgroundCssClass="modalBackground" DropShadow="false" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
