<%@ Page Title="Tạo lệnh đăng ký cảnh báo" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoLenhDangKyCanhBao.Web.frmRegWarning" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <fieldset>
                <legend><asp:Label ID="Gropbox1" runat="server" Text="Đăng ký mức cảnh báo số dư"></asp:Label></legend>
            <table>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giờ giao dịch"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtDate" runat="server" ReadOnly="true" Width="90px"></asp:TextBox>
                        <asp:TextBox ID="txtTime" runat="server" ReadOnly="true" Width="70px"></asp:TextBox>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người tạo"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:TextBox ID="txtStatus" runat="server" ReadOnly="true" Width="300px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblFinish_Reg_Time" runat="server" Text="Thời điểm hoàn thành đăng ký"></asp:Label></td>
                    <td><asp:TextBox ID="txtFinish_Reg_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarn_AMT_1" runat="server" Text="Mức cảnh báo 1"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtWarn_AMT_1" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvWarn_AMT_1" runat="server" ControlToValidate="txtWarn_AMT_1" Display="None" ErrorMessage="Chưa nhập mức cảnh báo 1." ValidationGroup="Save"></asp:RequiredFieldValidator>
                        <ajaxToolkit:ValidatorCalloutExtender ID="vceWarn_AMT_1" runat="server" TargetControlID="rfvWarn_AMT_1" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtWarn_AMT_1" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarn_AMT_2" runat="server" Text="Mức cảnh báo 2"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtWarn_AMT_2" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvWarn_AMT_2" runat="server" ControlToValidate="txtWarn_AMT_2" Display="None" ErrorMessage="Chưa nhập mức cảnh báo 2." ValidationGroup="Save"></asp:RequiredFieldValidator>
                        <ajaxToolkit:ValidatorCalloutExtender ID="vceWarn_AMT_2" runat="server" TargetControlID="rfvWarn_AMT_2" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtWarn_AMT_2" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblWarn_AMT_3" runat="server" Text="Mức cảnh báo 3"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtWarn_AMT_3" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvWarn_AMT_3" runat="server" ControlToValidate="txtWarn_AMT_3" Display="None" ErrorMessage="Chưa nhập mức cảnh báo 3." ValidationGroup="Save"></asp:RequiredFieldValidator>
                        <ajaxToolkit:ValidatorCalloutExtender ID="vceWarn_AMT_3" runat="server" TargetControlID="rfvWarn_AMT_3" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender3" runat="server" TargetControlID="txtWarn_AMT_3" />
                    </td>
                </tr>
            </table>
            </fieldset>
            <fieldset>
                <legend><asp:Label ID="GroupBox2" runat="server" Text="Mức cảnh báo đang áp dụng"></asp:Label></legend>
            <table>
                <tr>
                    <td><asp:Label ID="lblOldWarn_AMT_1" runat="server" Text="Mức cảnh báo 1"></asp:Label></td>
                    <td><asp:TextBox ID="txtOldWarn_AMT_1" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOldWarn_AMT_2" runat="server" Text="Mức cảnh báo 2"></asp:Label></td>
                    <td><asp:TextBox ID="txtOldWarn_AMT_2" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOldWarn_AMT_3" runat="server" Text="Mức cảnh báo 3"></asp:Label></td>
                    <td><asp:TextBox ID="txtOldWarn_AMT_3" runat="server" ReadOnly="true" style="text-align: right"></asp:TextBox></td>
                </tr>
            </table>
            </fieldset>
            <asp:Button ID="btnNew" runat="server" Text="Tạo mới" CausesValidation="false" OnClick="btnNew_Click" />
            <asp:Button ID="btnSave" runat="server" Text="Ghi" ValidationGroup="Save" OnClick="btnSave_Click" />
            <asp:Button ID="btnDelete" runat="server" Text="Xóa" CausesValidation="false" OnClick="btnDelete_Click" />
            <asp:Button ID="btnPrev" runat="server" Text="&lt;&lt; Trước" CausesValidation="false" OnClick="btnPrev_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" CausesValidation="false" OnClick="btnNext_Click" />
            <asp:Button ID="btnQuery" runat="server" Text="Tìm kiếm" CausesValidation="false" OnClick="btnQuery_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <asp:Label ID="lblTotal" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblcount" runat="server"></asp:Label>
            <input type="hidden" id="txtMsg_key" runat="server" />
            <input type="hidden" id="txtMsg_key1" runat="server" />
            <input type="hidden" id="txtOCI_Code" runat="server" />
            <input type="hidden" id="txtO_CI_ID" runat="server" />
            <input type="hidden" id="txtTrx_Date" runat="server" />
            <input type="hidden" id="txtTrx_Status" runat="server" />
            <input type="hidden" id="txtProcess" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
