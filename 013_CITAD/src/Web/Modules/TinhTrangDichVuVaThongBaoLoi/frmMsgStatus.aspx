<%@ Page Title="Bảng danh sách trạng thái tin điện" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web.frmMsgStatus" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
        <Items>
            <asp:MenuItem Text="Sửa" Value="mnuEdit"></asp:MenuItem>
            <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
        </Items>
    </asp:Menu>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:GridView ID="dgvList" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="ID" Width="100%"
                OnPageIndexChanging="dgvList_PageIndexChanging" OnRowDataBound="dgvList_RowDataBound" OnSelectedIndexChanged="dgvList_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="STT" />
                    <asp:ButtonField CommandName="Select" DataTextField="ID" HeaderText="Mã trạng thái" />
                    <asp:BoundField DataField="NAME_V" HeaderText="Tên tiếng Việt" />
                    <asp:BoundField DataField="NAME_E" HeaderText="Tên tiếng Anh" />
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
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
