<%@ Page Title="Cảnh báo số dư" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoLenhDangKyCanhBao.Web.frmWarning" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <ContentTemplate>
            <asp:Label ID="lblError1" runat="server" ForeColor="Red"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerial_No1" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No1" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarningTime" runat="server" Text="Thời điểm cảnh báo"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarning_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarning_AMT" runat="server" Text="Số tiền cảnh báo"></asp:Label></td>
                    <td><asp:TextBox ID="txtWarning_AMT" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarning_Rate" runat="server" Text="Mức cảnh báo"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtWarning_Rate" runat="server" ReadOnly="true"></asp:TextBox>
                        <asp:Label ID="Label28" runat="server" Text="%"></asp:Label>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblBalance_AMT" runat="server" Text="Số dư"></asp:Label></td>
                    <td><asp:TextBox ID="txtBalance_AMT" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Button ID="btnPrev1" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrev1_Click" />
            <asp:Button ID="btnNext1" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext1_Click" />
            <asp:Button ID="btnQuery1" runat="server" Text="Tìm kiếm" OnClick="btnQuery1_Click" />
            <asp:Button ID="btnClose1" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose1_Click" />
            <asp:Button ID="hiddenTargetControlForModalPopup" runat="server" style="display: none" />
            <asp:Panel ID="programmaticPopup" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblTitle" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblThongBao" runat="server"></asp:Label><br />
                <asp:Button ID="btnMsgBoxOK" runat="server" Text="OK" CausesValidation="false" OnClick="btnMsgBoxOK_Click" />
            </asp:Panel>
            <ajaxToolkit:ModalPopupExtender ID="programmaticModalPopup" runat="server" TargetControlID="hiddenTargetControlForModalPopup" PopupControlID="programmaticPopup" />
            <input type="hidden" id="txtMsg_key" runat="server" />
            <input type="hidden" id="txtMsg_key1" runat="server" />
            <input type="hidden" id="txtOCI_Code" runat="server" />
            <input type="hidden" id="txtO_CI_ID" runat="server" />
            <input type="hidden" id="txtTrx_Date" runat="server" />
            <input type="hidden" id="txtTrx_Status" runat="server" />
            <input type="hidden" id="txtProcess" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
