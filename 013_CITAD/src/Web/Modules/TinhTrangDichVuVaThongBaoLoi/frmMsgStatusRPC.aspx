<%@ Page Title="Bảng danh sách mã tin điện trả lời về từ RPC" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.frmMsgStatusRPC" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Thêm mới" Value="mnuAdd"></asp:MenuItem>
                    <asp:MenuItem Text="Sửa" Value="mnuEdit"></asp:MenuItem>
                    <asp:MenuItem Text="Xóa" Value="mnuDelete"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="Label1" runat="server" Text="Mã thông báo"></asp:Label>
            <asp:TextBox ID="txtMSGNO_QUERY" runat="server"></asp:TextBox>
            <asp:Label ID="lblTongSoTrang" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCountTrang" runat="server"></asp:Label>
            <asp:GridView ID="dgvList" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="RESPONSE_CODE" Width="100%"
                OnPageIndexChanging="dgvList_PageIndexChanging" OnRowDataBound="dgvList_RowDataBound" OnSelectedIndexChanged="dgvList_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="STT" />
                    <asp:ButtonField CommandName="Select" DataTextField="RESPONSE_CODE" HeaderText="Mã thông báo" />
                    <asp:BoundField DataField="DESCRIPTION_V" HeaderText="Mô tả tiếng Việt" />
                    <asp:BoundField DataField="DESCRIPTION_E" HeaderText="Mô tả tiếng Anh" />
                    <asp:BoundField DataField="RESEND" HeaderText="Gửi lại" />
                    <asp:BoundField DataField="AUTO_IQ" HeaderText="Tự động vấn tin" />
                </Columns>
            </asp:GridView>
            <%-- Deletes the checked rows; the Delete menu item only checks that a row is checked. --%>
            <asp:Button ID="btnOKDelete" runat="server" Text="Xóa các dòng đã chọn" OnClick="btnOKDelete_Click" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
