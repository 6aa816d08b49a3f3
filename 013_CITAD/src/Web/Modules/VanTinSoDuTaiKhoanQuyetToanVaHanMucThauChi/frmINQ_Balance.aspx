<%@ Page Title="Vấn tin số dư tài khoản quyết toán và hạn mức thấu chi" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi.Web.frmINQ_Balance" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblO_CI_ID" runat="server" Text="Ngân hàng"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtCI_CODE" runat="server" ReadOnly="true"></asp:TextBox>
                        <asp:Label ID="lblCI_Name" runat="server"></asp:Label>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người tạo"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_StatusName" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_StatusName" runat="server" ReadOnly="true" Width="300px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblBalance_AMT" runat="server" Text="Số dư tài khoản quyết toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtBalance_AMT" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblCR_SUM" runat="server" Text="Tổng Có"></asp:Label></td>
                    <td><asp:TextBox ID="txtCR_SUM" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblDR_SUM" runat="server" Text="Tổng Nợ"></asp:Label></td>
                    <td><asp:TextBox ID="txtDR_SUM" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWAIT_CR_SUM" runat="server" Text="Tổng Có chờ xử lý"></asp:Label></td>
                    <td><asp:TextBox ID="txtWAIT_CR_SUM" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWAIT_DR_SUM" runat="server" Text="Tổng Nợ chờ xử lý"></asp:Label></td>
                    <td><asp:TextBox ID="txtWAIT_DR_SUM" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOverDraf_AMT" runat="server" Text="Hạn mức thấu chi"></asp:Label></td>
                    <td><asp:TextBox ID="txtOverDraf_AMT" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
            </table>
            <asp:TextBox ID="txtMsg_Key" runat="server" style="display: none"></asp:TextBox>
            <asp:TextBox ID="txtO_CI_ID" runat="server" style="display: none"></asp:TextBox>
            <asp:Button ID="btnTrxINQ" runat="server" Text="Vấn tin" OnClick="btnTrxINQ_Click" />
            <asp:Button ID="btnDelete" runat="server" Text="Xóa" OnClick="btnDelete_Click" />
            <asp:Button ID="btnPrevious" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrevious_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext_Click" />
            <asp:Button ID="btnQuery" runat="server" Text="Tìm kiếm" OnClick="btnQuery_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="lblShow" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblTotal" runat="server"></asp:Label>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidConfirmDelete" runat="server" />
            <asp:Panel ID="Panel2" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblConfirmDelete" runat="server" Text="Xóa lệnh vấn tin này?"></asp:Label><br />
                <asp:Button ID="btnOKDelete" runat="server" Text="Đồng ý" CausesValidation="false" OnClick="btnOKDelete_Click" />
                <asp:Button ID="btnCancelDelete" runat="server" Text="Hủy" CausesValidation="false" OnClick="btnCancelDelete_Click" />
            </asp:Panel>
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtenderConfirm" runat="server" TargetControlID="hidConfirmDelete" PopupControlID="Panel2" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
