<%@ Page Title="Chi tiết mã tin điện trả lời về từ RPC" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TinhTrangDichVuVaThongBaoLoi.Web.frmDetailMsgStatusRPC" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <table>
        <tr>
            <td><asp:Label ID="lblMaThongBao" runat="server" Text="Mã thông báo"></asp:Label></td>
            <td>
                <asp:TextBox ID="txtResponseCode" runat="server" MaxLength="100"></asp:TextBox>
                <asp:CheckBox ID="chkResend" runat="server" Text="Gửi lại" />
                <asp:CheckBox ID="chkAuto_IQ" runat="server" Text="Tự động vấn tin" />
            </td>
        </tr>
        <tr>
            <td><asp:Label ID="Label2" runat="server" Text="Mô tả tiếng Anh"></asp:Label></td>
            <td><asp:TextBox ID="txtDescriptionEnglish" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
        </tr>
        <tr>
            <td><asp:Label ID="Label3" runat="server" Text="Mô tả tiếng Việt"></asp:Label></td>
            <td><asp:TextBox ID="txtDescriptionVietNam" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
        </tr>
        <tr>
            <td></td>
            <td>
                <asp:Button ID="btnDongY" runat="server" Text="Đồng ý" OnClick="btnDongY_Click" />
                <asp:Button ID="btnBoQua" runat="server" Text="Bỏ qua" CausesValidation="false" OnClick="btnBoQua_Click" />
            </td>
        </tr>
    </table>
    <uc1:MessageBox ID="MessageBox1" runat="server" />
</asp:Content>
