<%@ Page Title="Bảng danh sách các file giao dịch" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web.frmFileTrx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
        <Items>
            <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
        </Items>
    </asp:Menu>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Label ID="lblTongSoTrang" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCountTrang" runat="server"></asp:Label>
            <asp:GridView ID="dgvList" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnPageIndexChanging="dgvList_PageIndexChanging" OnRowDataBound="dgvList_RowDataBound">
                <Columns>
                    <asp:BoundField HeaderText="STT" />
                    <asp:BoundField DataField="FILE_NAME" HeaderText="Tên file" />
                    <asp:BoundField DataField="DESCRIPTION_V" HeaderText="Mô tả tiếng Việt" />
                    <asp:BoundField DataField="DESCRIPTION_E" HeaderText="Mô tả tiếng Anh" />
                    <asp:BoundField DataField="FILE_TYPE" HeaderText="Loại file" />
                    <asp:BoundField DataField="TRX_TYPE" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="SR" HeaderText="Gửi/Nhận" />
                    <asp:BoundField DataField="TABLE_NAME" HeaderText="Bảng dữ liệu" />
                </Columns>
            </asp:GridView>
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
