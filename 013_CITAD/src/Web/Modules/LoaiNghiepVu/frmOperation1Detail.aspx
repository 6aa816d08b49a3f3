<%@ Page Title="Loại nghiệp vụ 1" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.LoaiNghiepVu.Web.frmOperation1Detail" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblEIS_OP1" runat="server" Text="Mã loại nghiệp vụ"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtEIS_OP1" runat="server" MaxLength="2"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvTextEIS_OP1" runat="server" ControlToValidate="txtEIS_OP1" Display="Dynamic" ErrorMessage="Chưa nhập mã loại nghiệp vụ." ValidationGroup="Save"></asp:RequiredFieldValidator>
                        <ajaxToolkit:FilteredTextBoxExtender ID="ftbOPRT1" runat="server" TargetControlID="txtEIS_OP1" ValidChars="0123456789" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblName" runat="server" Text="Tên loại nghiệp vụ"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtName" runat="server" MaxLength="255" Width="400px"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvTextName" runat="server" ControlToValidate="txtName" Display="Dynamic" ErrorMessage="Chưa nhập tên loại nghiệp vụ." ValidationGroup="Save"></asp:RequiredFieldValidator>
                    </td>
                </tr>
            </table>
            <asp:Button ID="btnSave" runat="server" Text="Ghi" ValidationGroup="Save" OnClick="btnSave_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <asp:HiddenField ID="hidOperationID" runat="server" />
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <asp:Panel ID="Panel1" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblMessageTitle" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label><br />
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
