<%@ Page Title="Cấu hình cơ sở dữ liệu" Language="C#" MasterPageFile="~/ConfigDB.Master" AutoEventWireup="true" CodeBehind="Config.aspx.cs" Inherits="CITAD.Web.Modules.Config.Config" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <ajaxToolkit:TabContainer ID="TabContainer1" runat="server" ActiveTabIndex="0">
                <ajaxToolkit:TabPanel ID="TabPanel1" runat="server" HeaderText="CITAD">
                    <ContentTemplate>
                        <table>
                            <tr>
                                <td><asp:Label ID="lblDBType" runat="server" Text="Loại cơ sở dữ liệu"></asp:Label></td>
                                <td><asp:DropDownList ID="cboDbType" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboDbType_SelectedIndexChanged"></asp:DropDownList></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblServer" runat="server" Text="Máy chủ"></asp:Label></td>
                                <td><asp:TextBox ID="txtServer" runat="server"></asp:TextBox></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblDB" runat="server" Text="Cơ sở dữ liệu"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtDataBase" runat="server"></asp:TextBox>
                                    <asp:RequiredFieldValidator ID="rfvDataBase" runat="server" ControlToValidate="txtDataBase" ValidationGroup="DB" Display="None" ErrorMessage="Chưa nhập cơ sở dữ liệu."></asp:RequiredFieldValidator>
                                    <ajaxToolkit:ValidatorCalloutExtender ID="vceDataBase" runat="server" TargetControlID="rfvDataBase" />
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblUserID" runat="server" Text="Người sử dụng"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtUserID" runat="server"></asp:TextBox>
                                    <asp:RequiredFieldValidator ID="rfvUserID" runat="server" ControlToValidate="txtUserID" ValidationGroup="DB" Display="None" ErrorMessage="Chưa nhập người sử dụng."></asp:RequiredFieldValidator>
                                    <ajaxToolkit:ValidatorCalloutExtender ID="vceUserID" runat="server" TargetControlID="rfvUserID" />
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblPassword" runat="server" Text="Mật khẩu"></asp:Label></td>
                                <td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password"></asp:TextBox></td>
                            </tr>
                            <tr>
                                <td></td>
                                <td>
                                    <asp:Button ID="btnSave" runat="server" Text="Ghi" ValidationGroup="DB" OnClick="btnSave_Click" />
                                    <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
                                </td>
                            </tr>
                        </table>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="TabPanel2" runat="server" HeaderText="CITAD GATEWAY">
                    <ContentTemplate>
                        <table>
                            <tr>
                                <td><asp:Label ID="lblDBType_GW" runat="server" Text="Loại cơ sở dữ liệu"></asp:Label></td>
                                <td><asp:DropDownList ID="cboDbTypeGTW" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboDbTypeGTW_SelectedIndexChanged"></asp:DropDownList></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblServer_GW" runat="server" Text="Máy chủ"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtServerGTW" runat="server"></asp:TextBox>
                                    <%-- The server is required for SQL Server only; btnSaveGTW_Click checks it, so the validator stays off. --%>
                                    <asp:RequiredFieldValidator ID="rqfServerGTW" runat="server" ControlToValidate="txtServerGTW" ValidationGroup="GTW" Display="None" Enabled="false" ErrorMessage="Chưa nhập máy chủ."></asp:RequiredFieldValidator>
                                    <ajaxToolkit:ValidatorCalloutExtender ID="vceServerGTW" runat="server" TargetControlID="rqfServerGTW" />
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblDatabase_GW" runat="server" Text="Cơ sở dữ liệu"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtDatabaseGTW" runat="server"></asp:TextBox>
                                    <asp:RequiredFieldValidator ID="rfvDatabaseGTW" runat="server" ControlToValidate="txtDatabaseGTW" ValidationGroup="GTW" Display="None" ErrorMessage="Chưa nhập cơ sở dữ liệu."></asp:RequiredFieldValidator>
                                    <ajaxToolkit:ValidatorCalloutExtender ID="vceDatabaseGTW" runat="server" TargetControlID="rfvDatabaseGTW" />
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblUserID_GW" runat="server" Text="Người sử dụng"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtUserIDGTW" runat="server" OnTextChanged="txtUserIDGTW_TextChanged"></asp:TextBox>
                                    <asp:RequiredFieldValidator ID="rfvUserIDGTW" runat="server" ControlToValidate="txtUserIDGTW" ValidationGroup="GTW" Display="None" ErrorMessage="Chưa nhập người sử dụng."></asp:RequiredFieldValidator>
                                    <ajaxToolkit:ValidatorCalloutExtender ID="vceUserIDGTW" runat="server" TargetControlID="rfvUserIDGTW" />
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblPass_GW" runat="server" Text="Mật khẩu"></asp:Label></td>
                                <td><asp:TextBox ID="txtPasswordGTW" runat="server" TextMode="Password"></asp:TextBox></td>
                            </tr>
                            <tr>
                                <td></td>
                                <td>
                                    <asp:Button ID="btnSaveGTW" runat="server" Text="Ghi" ValidationGroup="GTW" OnClick="btnSaveGTW_Click" />
                                    <asp:Button ID="btnCloseGTW" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnCloseGTW_Click" />
                                </td>
                            </tr>
                        </table>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
            </ajaxToolkit:TabContainer>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
        <ProgressTemplate>Đang xử lý...</ProgressTemplate>
    </asp:UpdateProgress>
</asp:Content>
