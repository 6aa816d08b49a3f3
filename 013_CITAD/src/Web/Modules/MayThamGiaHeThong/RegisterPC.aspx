<%@ Page Title="Đăng ký máy tham gia hệ thống" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.RegisterPC" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <ajaxToolkit:TabContainer ID="TabContainer1" runat="server" ActiveTabIndex="0">
        <ajaxToolkit:TabPanel ID="TabPanel1" runat="server" HeaderText="Nhập tay">
            <ContentTemplate>
                <table>
                    <tr>
                        <td><asp:Label ID="lblManualCOMPUTER_NAME" runat="server" Text="Tên máy"></asp:Label></td>
                        <td>
                            <asp:TextBox ID="txtManualCOMPUTER_NAME" runat="server" MaxLength="50"></asp:TextBox>
                            <asp:RequiredFieldValidator ID="rfvManualCOMPUTER_NAME" runat="server" ControlToValidate="txtManualCOMPUTER_NAME" ValidationGroup="Manual" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                        </td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblManualHDD_SERIAL" runat="server" Text="Địa chỉ vật lý"></asp:Label></td>
                        <td>
                            <asp:TextBox ID="txtManualHDD_SERIAL" runat="server" MaxLength="50"></asp:TextBox>
                            <asp:RequiredFieldValidator ID="rfvManualHDD_SERIAL" runat="server" ControlToValidate="txtManualHDD_SERIAL" ValidationGroup="Manual" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                        </td>
                    </tr>
                    <tr>
                        <td></td>
                        <td>
                            <asp:RadioButton ID="rdbManualUse" runat="server" GroupName="ManualUse" Text="Đang sử dụng" Checked="true" />
                            <asp:RadioButton ID="rdbManualNotUse" runat="server" GroupName="ManualUse" Text="Không sử dụng" />
                        </td>
                    </tr>
                    <tr>
                        <td></td>
                        <td>
                            <asp:Button ID="btnManualOk" runat="server" Text="Đăng ký" ValidationGroup="Manual" />
                            <asp:Button ID="btnManualCancel" runat="server" Text="Đóng" CausesValidation="false" />
                        </td>
                    </tr>
                </table>
            </ContentTemplate>
        </ajaxToolkit:TabPanel>
        <ajaxToolkit:TabPanel ID="TabPanel2" runat="server" HeaderText="Máy này">
            <ContentTemplate>
                <asp:Table ID="tblMAC" runat="server">
                    <asp:TableRow ID="TableRow1" runat="server">
                        <asp:TableCell ID="TableCell3" runat="server">Máy này:</asp:TableCell>
                        <asp:TableCell ID="TableCell1" runat="server"></asp:TableCell>
                        <asp:TableCell ID="TableCell2" runat="server"></asp:TableCell>
                    </asp:TableRow>
                </asp:Table>
                <asp:HiddenField ID="hidMAC" runat="server" />
                <asp:HiddenField ID="hidComputerName" runat="server" />
                <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                    <ContentTemplate>
                        <asp:Button ID="btnOK" runat="server" Text="Đăng ký" CausesValidation="false" />
                        <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" />
                        <br />
                        <asp:Label ID="lblResult" runat="server"></asp:Label>
                    </ContentTemplate>
                </asp:UpdatePanel>
            </ContentTemplate>
        </ajaxToolkit:TabPanel>
    </ajaxToolkit:TabContainer>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <ContentTemplate>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
    <script type="text/javascript">
        // Name and physical address of this PC for the registration (Internet Explorer with
        // ActiveX, as the log-in page reads the address); left blank where the browser can't read them.
        (function () {
            try {
                var objWMI = GetObject("winmgmts:{impersonationLevel=impersonate}");
                var objAdapters = new Enumerator(objWMI.ExecQuery("SELECT DNSHostName, MACAddress FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True"));
                if (!objAdapters.atEnd()) {
                    document.getElementById('<%= hidComputerName.ClientID %>').value = objAdapters.item().DNSHostName;
                    document.getElementById('<%= hidMAC.ClientID %>').value = objAdapters.item().MACAddress;
                    document.getElementById('<%= TableCell1.ClientID %>').innerText = objAdapters.item().DNSHostName;
                    document.getElementById('<%= TableCell2.ClientID %>').innerText = objAdapters.item().MACAddress;
                }
            } catch (e) {
            }
        })();
    </script>
</asp:Content>
