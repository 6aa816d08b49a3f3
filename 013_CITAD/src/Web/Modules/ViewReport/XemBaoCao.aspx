<%@ Page Title="Xem báo cáo" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.ViewReport.XemBaoCao" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
    <CR:CrystalReportViewer ID="crvBaoCao" runat="server" />
    <asp:Button ID="btnClose1" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
    <asp:HiddenField ID="hidBack_URL" runat="server" />
</asp:Content>
