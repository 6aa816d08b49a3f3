<%@ Page Title="Chi tiết mã dịch vụ" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web.frmDetailService" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <table>
        <tr>
            <td><asp:Label ID="Label1" runat="server" Text="Mã dịch vụ"></asp:Label></td>
            <td><asp:TextBox ID="txtSERVCODE" runat="server" MaxLength="100"></asp:TextBox></td>
        </tr>
        <tr>
            <td><asp:Label ID="lblNhomDV" runat="server" Text="Nhóm dịch vụ"></asp:Label></td>
            <td><asp:DropDownList ID="cboTypeService" runat="server"></asp:DropDownList></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label2" runat="server" Text="Tên tiếng Anh"></asp:Label></td>
            <td><asp:TextBox ID="txtNameE" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label3" runat="server" Text="Tên tiếng Việt"></asp:Label></td>
            <td><asp:TextBox ID="txtNameV" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
        </tr>
        <tr>
            <td></td>
            <td>
                <asp:Button ID="btnDongY" runat="server" Text="Đồng ý" OnClick="btnDongY_Click" />
                <asp:Button ID="btnBoQua" runat="server" Text="Bỏ qua" CausesValidation="false" OnClick="btnBoQua_Click" />
            </td>
        </tr>
    </table>
</asp:Content>
