<%@ Page Title="Trang chủ" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" CodeBehind="Default.aspx.cs" Inherits="CITAD.Web.Default" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Label ID="lblGiaoDichDi" runat="server" Text="Giao dịch đi" Font-Bold="true"></asp:Label>
            <asp:Table ID="tblGiaoDichDi" runat="server" GridLines="Both" Width="100%">
                <asp:TableRow ID="TableRow1" runat="server" CssClass="main-header">
                    <asp:TableCell ID="tblDiH1" runat="server">Loại giao dịch</asp:TableCell>
                    <asp:TableCell ID="tblDiH2" runat="server">Tổng số</asp:TableCell>
                    <asp:TableCell ID="tblDiH3" runat="server">Đã xử lý</asp:TableCell>
                    <asp:TableCell ID="tblDiH4" runat="server">Bị từ chối</asp:TableCell>
                    <asp:TableCell ID="tblDiH5" runat="server">Lỗi</asp:TableCell>
                    <asp:TableCell ID="tblDiH6" runat="server">Chờ gửi</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow2" runat="server">
                    <asp:TableCell ID="tblDiR011" runat="server">Lệnh chuyển Có (LF, HF, HN)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow3" runat="server">
                    <asp:TableCell ID="tblDiR021" runat="server">Lệnh chuyển Nợ (PA, HP, PN)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow4" runat="server">
                    <asp:TableCell ID="tblDiR031" runat="server">Lệnh chuyển Nợ có ủy quyền (LA, LU, HA, HU)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow5" runat="server">
                    <asp:TableCell ID="tblDiR041" runat="server">Yêu cầu hủy (LC, HC)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow6" runat="server">
                    <asp:TableCell ID="tblDiR051" runat="server">Tra soát (LM, HM)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow7" runat="server">
                    <asp:TableCell ID="tblDiR061" runat="server">Trả lời tra soát (LS, HS)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow8" runat="server">
                    <asp:TableCell ID="tblDiR071" runat="server">Yêu cầu hoàn chuyển (LR, HR)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow9" runat="server">
                    <asp:TableCell ID="tblDiR081" runat="server">Trả lời hoàn chuyển (LE, HE, LT, HT)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow10" runat="server">
                    <asp:TableCell ID="tblDiR091" runat="server">Vấn tin giao dịch (LI, HI)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow11" runat="server">
                    <asp:TableCell ID="tblDiR101" runat="server">Vấn tin số dư (BI)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow12" runat="server">
                    <asp:TableCell ID="tblDiR111" runat="server">Vấn tin hạn mức (OI)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow13" runat="server">
                    <asp:TableCell ID="tblDiF1" runat="server" CssClass="main-td1">Tổng cộng</asp:TableCell>
                </asp:TableRow>
            </asp:Table>
            <br />
            <asp:Label ID="lblGiaoDichDen" runat="server" Text="Giao dịch đến" Font-Bold="true"></asp:Label>
            <asp:Table ID="tblGiaoDichDen" runat="server" GridLines="Both" Width="100%">
                <asp:TableRow ID="TableRow14" runat="server" CssClass="main-header">
                    <asp:TableCell ID="TableCell1" runat="server">Loại giao dịch</asp:TableCell>
                    <asp:TableCell ID="TableCell2" runat="server">Tổng số</asp:TableCell>
                    <asp:TableCell ID="TableCell3" runat="server">Chưa kiểm soát</asp:TableCell>
                    <asp:TableCell ID="TableCell4" runat="server">Chưa tạo trả lời</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow15" runat="server">
                    <asp:TableCell ID="TableCell7" runat="server">Lệnh chuyển Có (LF, HF, HN)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow16" runat="server">
                    <asp:TableCell ID="TableCell8" runat="server">Lệnh chuyển Nợ (PA, HP, PN)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow17" runat="server">
                    <asp:TableCell ID="TableCell9" runat="server">Lệnh chuyển Nợ có ủy quyền (LA, LU, HA, HU)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow19" runat="server">
                    <asp:TableCell ID="TableCell11" runat="server">Tra soát (LM, HM)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow20" runat="server">
                    <asp:TableCell ID="TableCell12" runat="server">Trả lời tra soát (LS, HS)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow21" runat="server">
                    <asp:TableCell ID="TableCell13" runat="server">Yêu cầu hoàn chuyển (LR, HR)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow22" runat="server">
                    <asp:TableCell ID="TableCell14" runat="server">Trả lời hoàn chuyển (LE, HE, LT, HT)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow23" runat="server">
                    <asp:TableCell ID="TableCell15" runat="server">Cảnh báo số dư (WN)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow24" runat="server">
                    <asp:TableCell ID="TableCell16" runat="server">Cảnh báo hạn mức (OI)</asp:TableCell>
                </asp:TableRow>
                <asp:TableRow ID="TableRow26" runat="server">
                    <asp:TableCell ID="TableCell18" runat="server" CssClass="main-td1">Tổng cộng</asp:TableCell>
                </asp:TableRow>
            </asp:Table>
            <br />
            <asp:Label ID="lblFILENHAN" runat="server" Text="Tệp nhận trong ngày" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblFileTongSo" runat="server" Text="Tổng số"></asp:Label></td>
                    <td><asp:TextBox ID="txtFileTongSo" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblFileHoanThanh" runat="server" Text="Hoàn thành"></asp:Label></td>
                    <td><asp:TextBox ID="txtFileHoanThanh" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblFileChuaXuLy" runat="server" Text="Chưa xử lý"></asp:Label></td>
                    <td><asp:TextBox ID="txtFileChuaXuLy" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblFileLoi" runat="server" Text="Lỗi"></asp:Label></td>
                    <td><asp:TextBox ID="txtFileLoi" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
            </table>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
