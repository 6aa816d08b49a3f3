<%@ Page Title="Thông tin máy tham gia hệ thống" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.PCDetail" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblTenMay" runat="server" Text="Tên máy"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtCOMPUTER_NAME" runat="server" MaxLength="50"></asp:TextBox>
                        <ajaxToolkit:FilteredTextBoxExtender ID="ftbRelation_No" runat="server" TargetControlID="txtCOMPUTER_NAME" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Địa chỉ vật lý"></asp:Label></td>
                    <td><asp:TextBox ID="txtNICInfo" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td></td>
                    <td>
                        <asp:RadioButton ID="rdbDangSuDung" runat="server" GroupName="TinhTrang" Text="Đang sử dụng" />
                        <asp:RadioButton ID="rdbKhongSuDung" runat="server" GroupName="TinhTrang" Text="Không sử dụng" />
                    </td>
                </tr>
                <tr>
                    <td></td>
                    <td>
                        <asp:Button ID="btnSave" runat="server" Text="Ghi" />
                        <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" />
                    </td>
                </tr>
            </table>
            <asp:Panel ID="Panel1" runat="server">
                <asp:Label ID="lblMessage" runat="server"></asp:Label>
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtenderPCDetail" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
