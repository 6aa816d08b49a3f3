<%@ Page Title="Cảnh báo hạn mức tổng thể" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.CanhBaoHanMucTongThe.Web.frmWarning_Overall_Limit" %>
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
                    <td><asp:Label ID="Label3" runat="server" Text="Thời điểm cảnh báo"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarning_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label4" runat="server" Text="Hạn mức tổng thể"></asp:Label></td>
                    <td><asp:TextBox ID="txtOverall_Limit" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label5" runat="server" Text="Hạn mức hiện tại"></asp:Label></td>
                    <td><asp:TextBox ID="txtCurrent_Limit" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label6" runat="server" Text="Mức cảnh báo hiện tại"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtCurrent_Warning_Level" runat="server" ReadOnly="true"></asp:TextBox>
                        <asp:Label ID="Label8" runat="server" Text="%"></asp:Label>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label7" runat="server" Text="Số lần cảnh báo"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarning_Count" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Button ID="btnPrevious" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrevious_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext_Click" />
            <asp:Button ID="btnQuery" runat="server" Text="Tìm kiếm" OnClick="btnQuery_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <asp:Label ID="Label9" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblTotal" runat="server"></asp:Label>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
