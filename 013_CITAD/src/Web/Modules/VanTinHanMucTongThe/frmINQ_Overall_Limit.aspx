<%@ Page Title="Vấn tin hạn mức tổng thể" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.VanTinHanMucTongThe.Web.frmINQ_Overall_Limit" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Ngân hàng"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtCi_CODE" runat="server" ReadOnly="true"></asp:TextBox>
                        <asp:Label ID="lblCI_Name" runat="server"></asp:Label>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label2" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerialNo" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label4" runat="server" Text="Người tạo"></asp:Label></td>
                    <td><asp:TextBox ID="txtUserID" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label5" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:TextBox ID="txtStatus" runat="server" ReadOnly="true" Width="300px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label6" runat="server" Text="Hạn mức tổng thể"></asp:Label></td>
                    <td><asp:TextBox ID="txtOverall_Limit" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label7" runat="server" Text="Hạn mức hiện tại"></asp:Label></td>
                    <td><asp:TextBox ID="txtCurrent_Limit" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
            </table>
            <asp:TextBox ID="txtMsg_Key" runat="server" style="display: none"></asp:TextBox>
            <asp:Button ID="btnInquiry" runat="server" Text="Vấn tin" OnClick="btnInquiry_Click" />
            <asp:Button ID="btnDelete" runat="server" Text="Xóa" OnClick="btnDelete_Click" />
            <asp:Button ID="btnPrevious" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrevious_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext_Click" />
            <asp:Button ID="btnQuery" runat="server" Text="Tìm kiếm" OnClick="btnQuery_Click" />
            <asp:Button ID="cmdClose" runat="server" Text="Đóng" OnClick="cmdClose_Click" />
            <asp:Label ID="Label9" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblTotal" runat="server"></asp:Label>
            <asp:Panel ID="Panel1" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblTieuDeThongBao" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label><br />
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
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
