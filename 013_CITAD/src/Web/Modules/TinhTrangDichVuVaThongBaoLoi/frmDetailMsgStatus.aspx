<%@ Page Title="Chi tiết trạng thái tin điện" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web.frmDetailMsgStatus" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <table>
        <tr>
            <td><asp:Label ID="lblStatus" runat="server" Text="Mã trạng thái"></asp:Label></td>
            <td><asp:TextBox ID="txtMaTT" runat="server"></asp:TextBox></td>
        </tr>
        <tr>
            <td><asp:Label ID="lblE" runat="server" Text="Tên tiếng Anh"></asp:Label></td>
            <td><asp:TextBox ID="txtEnglish" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
        </tr>
        <tr>
            <td><asp:Label ID="lblV" runat="server" Text="Tên tiếng Việt"></asp:Label></td>
            <td><asp:TextBox ID="txtVietNam" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
        </tr>
        <tr>
            <td></td>
            <td>
                <asp:Button ID="btnOK" runat="server" Text="Đồng ý" OnClick="btnOK_Click" />
                <asp:Button ID="btnBoQua" runat="server" Text="Bỏ qua" CausesValidation="false" OnClick="btnBoQua_Click" />
            </td>
        </tr>
    </table>
</asp:Content>
