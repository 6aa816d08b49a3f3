<%@ Page Title="Giám sát truy cập ứng dụng" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.GiamSatTruyCapUngDung.Web.frmUsing" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
        // The delete item of the menu (its NavigateUrl is set by the page): asks, then posts the
        // item back as a click on it (Mono's menu names an item by its index, here 1).
        function fcnMenuConfirmDelete(i_strMessage) {
            if (confirm(i_strMessage)) { <%= Page.ClientScript.GetPostBackEventReference(Menu1, "1", true) %>; }
        }
    </script>
    <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
        <Items>
            <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
            <asp:MenuItem Text="Xóa" Value="mnuDelete"></asp:MenuItem>
            <asp:MenuItem Text="Tìm kiếm" Value="mnuInquiry"></asp:MenuItem>
        </Items>
    </asp:Menu>
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:GridView ID="grvUsing" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="ID" Width="100%"
                OnPageIndexChanging="grvUsing_PageIndexChanging" OnRowDataBound="grvUsing_RowDataBound">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" />
                    <asp:BoundField HeaderText="Người sử dụng" DataField="USER_ID" />
                    <asp:BoundField HeaderText="Tên máy" DataField="COMPUTER_NAME" />
                    <asp:BoundField HeaderText="Thời điểm đăng nhập" DataField="LOGIN_AT" />
                </Columns>
            </asp:GridView>
            <asp:Panel ID="Panel1" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblTieuDeThongBao" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label><br />
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
            <asp:HiddenField ID="hidConfirmDelete" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
            <asp:Panel ID="Panel2" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblConfirmDelete" runat="server"></asp:Label><br />
                <asp:Button ID="btnOKDelete" runat="server" Text="Đồng ý" CausesValidation="false" OnClick="btnOKDelete_Click" />
                <asp:Button ID="btnCancelDelete" runat="server" Text="Hủy" CausesValidation="false" />
            </asp:Panel>
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtenderConfirm" runat="server" TargetControlID="hidConfirmDelete" PopupControlID="Panel2" CancelControlID="btnCancelDelete" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
