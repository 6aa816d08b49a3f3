<%@ Page Title="Danh sách lỗi của file" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.CIGATEWAY_Monitoring.frmErrorList" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:GridView ID="dgvErrorList" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnPageIndexChanging="dgvErrorList_PageIndexChanging" OnRowDataBound="dgvErrorList_RowDataBound">
                <Columns>
                    <asp:BoundField HeaderText="STT" />
                    <asp:BoundField DataField="File_Name" HeaderText="Tên file" />
                    <asp:BoundField HeaderText="Ngày giao dịch" />
                    <asp:BoundField HeaderText="Thời gian xử lý" />
                    <asp:BoundField DataField="ErrorMsg" HeaderText="Lỗi" />
                    <asp:BoundField DataField="MsgContent" HeaderText="Nội dung" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
