<%@ Page Title="Tham số môi trường" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.ThongTinHeThongNganHang.frmENV_CONTROL" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblGRID_SIZE" runat="server" Text="Số dòng trên lưới"></asp:Label></td>
                    <td><asp:TextBox ID="txtGRID_SIZE" runat="server" MaxLength="2"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblIKEY_PROVIDER" runat="server" Text="Nhà cung cấp iKey"></asp:Label></td>
                    <td><asp:TextBox ID="txtIKEY_PROVIDER" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLANGUAGE" runat="server" Text="Ngôn ngữ (VN/EN)"></asp:Label></td>
                    <td><asp:TextBox ID="txtLANGUAGE" runat="server" MaxLength="2"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Button ID="btnSave" runat="server" Text="Ghi" OnClick="btnSave_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
