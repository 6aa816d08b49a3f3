<%@ Page Title="Bảng danh sách mã dịch vụ" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web.frmService" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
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
            <asp:Label ID="lblTongSoTrang" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCountRecord" runat="server"></asp:Label>
            <asp:GridView ID="dgvList" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_TYPE" Width="100%"
                OnPageIndexChanging="dgvList_PageIndexChanging" OnRowDataBound="dgvList_RowDataBound" OnSelectedIndexChanged="dgvList_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="STT" />
                    <asp:ButtonField CommandName="Select" DataTextField="SERV_CODE" HeaderText="Mã dịch vụ" />
                    <asp:BoundField DataField="TRX_TYPE" HeaderText="Loại giao dịch" />
                    <asp:BoundField DataField="NAME_V" HeaderText="Tên tiếng Việt" />
                    <asp:BoundField DataField="NAME_E" HeaderText="Tên tiếng Anh" />
                    <asp:BoundField DataField="TUX_SERV" HeaderText="Dịch vụ Tuxedo" />
                    <asp:BoundField DataField="TypeSer_V" HeaderText="Nhóm dịch vụ" />
                </Columns>
            </asp:GridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <uc1:MessageBox ID="MessageBox1" runat="server" />
</asp:Content>
