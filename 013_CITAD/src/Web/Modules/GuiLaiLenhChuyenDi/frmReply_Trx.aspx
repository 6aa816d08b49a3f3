<%@ Page Title="Gửi lại lệnh chuyển đi" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.GuiLaiLenhChuyenDi.Web.frmReply_Trx" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ToolkitScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="mnuItem" runat="server" Orientation="Horizontal" OnMenuItemClick="mnuItem_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Gửi lại" Value="mnuReply"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Số hiệu"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="Label2" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td>
                        <asp:DropDownList ID="cboTrx_Type" runat="server">
                            <asp:ListItem Text="Lệnh chuyển tiền" Value="TBLTRANSACTIONMSG_ORG"></asp:ListItem>
                            <asp:ListItem Text="Tra soát" Value="TBLLETTER_MSG"></asp:ListItem>
                            <asp:ListItem Text="Trả lời tra soát" Value="TBLLETTER_MSGX"></asp:ListItem>
                            <asp:ListItem Text="Yêu cầu hoàn chuyển" Value="TBLFUND_RETURN"></asp:ListItem>
                            <asp:ListItem Text="Trả lời hoàn chuyển" Value="TBLFUND_RETURNX"></asp:ListItem>
                            <asp:ListItem Text="Trả lời lệnh chuyển nợ" Value="TBLPRE_AUTH_DEBITX"></asp:ListItem>
                            <asp:ListItem Text="Yêu cầu hủy" Value="TBLCANCEL_TRX"></asp:ListItem>
                            <asp:ListItem Text="Vấn tin giao dịch" Value="TBLINQ_TRX"></asp:ListItem>
                        </asp:DropDownList>
                    </td>
                </tr>
            </table>
            <asp:GridView ID="grvDanhSachGD" runat="server" AutoGenerateColumns="false" DataKeyNames="ID,TRX_TYPE" AllowPaging="true" Width="100%"
                OnPageIndexChanging="grvDanhSachGD_PageIndexChanging" OnRowDataBound="grvDanhSachGD_RowDataBound">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="STT" />
                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số hiệu" />
                    <asp:BoundField HeaderText="Loại giao dịch" />
                    <asp:BoundField HeaderText="Trạng thái" />
                    <asp:BoundField DataField="R_CI_ID" HeaderText="Ngân hàng nhận" />
                    <asp:BoundField HeaderText="Thời điểm gửi" />
                    <asp:BoundField DataField="RESPONSE_CODE" HeaderText="Mã trả lời" />
                </Columns>
            </asp:GridView>
            <asp:Panel ID="Panel1" runat="server">
                <asp:Label ID="lblTieuDeThongBao" runat="server" Text="Thông báo"></asp:Label>
                <br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label>
                <br />
                <asp:Button ID="OkButton" runat="server" Text="Đồng ý" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" OkControlID="OkButton" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
