<%@ Page Title="Nhập lũy kế" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.NhapLuyKe.Web.NhapLuyKe" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <ajaxToolkit:TabContainer ID="TabContainer1" runat="server" ActiveTabIndex="0">
                <ajaxToolkit:TabPanel ID="TabPanel1" runat="server" HeaderText="Nhập lũy kế">
                    <ContentTemplate>
                        <table>
                            <tr>
                                <td><asp:Label ID="Label1" runat="server" Text="Ngày (dd/MM/yyyy)"></asp:Label></td>
                                <td colspan="3">
                                    <asp:TextBox ID="dtpDate" runat="server" MaxLength="10" AutoPostBack="true" OnTextChanged="dtpDate_TextChanged"></asp:TextBox>
                                    <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                                    <asp:RadioButton ID="rdbDay" runat="server" GroupName="Kind" Text="Ngày" AutoPostBack="true" OnCheckedChanged="rdbDay_CheckedChanged" />
                                    <asp:RadioButton ID="rdbMonth" runat="server" GroupName="Kind" Text="Tháng" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbMonth_CheckedChanged" />
                                    <asp:RadioButton ID="rdbYear" runat="server" GroupName="Kind" Text="Năm" AutoPostBack="true" OnCheckedChanged="rdbYear_CheckedChanged" />
                                </td>
                            </tr>
                            <tr>
                                <td colspan="4"><asp:Label ID="lblThongBao" runat="server" ForeColor="Blue"></asp:Label></td>
                            </tr>
                            <tr>
                                <td colspan="4"><asp:Label ID="lblHF" runat="server" Text="Giá trị cao" Font-Bold="true"></asp:Label></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblNoDi_HF" runat="server" Text="Nợ đi"></asp:Label></td>
                                <td><asp:TextBox ID="txtDR_Out_HF" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox></td>
                                <td><asp:Label ID="lblNoDen_HF" runat="server" Text="Nợ đến"></asp:Label></td>
                                <td><asp:TextBox ID="txtDR_In_HF" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblCoDi_HF" runat="server" Text="Có đi"></asp:Label></td>
                                <td><asp:TextBox ID="txtCR_Out_HF" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox></td>
                                <td><asp:Label ID="lblCoDen_HF" runat="server" Text="Có đến"></asp:Label></td>
                                <td><asp:TextBox ID="txtCr_In_HF" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox></td>
                            </tr>
                            <tr>
                                <td colspan="4"><asp:Label ID="lblLF" runat="server" Text="Giá trị thấp" Font-Bold="true"></asp:Label></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblNoDi_LF" runat="server" Text="Nợ đi"></asp:Label></td>
                                <td><asp:TextBox ID="txtDR_Out_LF" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox></td>
                                <td><asp:Label ID="lblNoDen_LF" runat="server" Text="Nợ đến"></asp:Label></td>
                                <td><asp:TextBox ID="txtDR_In_LF" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblCoDi_LF" runat="server" Text="Có đi"></asp:Label></td>
                                <td><asp:TextBox ID="txtCR_Out_LF" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox></td>
                                <td><asp:Label ID="lblCoDen_LF" runat="server" Text="Có đến"></asp:Label></td>
                                <td><asp:TextBox ID="txtCr_In_LF" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox></td>
                            </tr>
                        </table>
                        <asp:Button ID="btnSave" runat="server" Text="Ghi" OnClick="btnSave_Click" />
                        <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
                        <ajaxToolkit:CalendarExtender ID="defaultCalendarExtender" runat="server" TargetControlID="dtpDate" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="dtpDate" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtDR_Out_HF" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender3" runat="server" TargetControlID="txtDR_In_HF" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender4" runat="server" TargetControlID="txtCR_Out_HF" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender5" runat="server" TargetControlID="txtCr_In_HF" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender6" runat="server" TargetControlID="txtDR_Out_LF" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender7" runat="server" TargetControlID="txtDR_In_LF" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender8" runat="server" TargetControlID="txtCR_Out_LF" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender9" runat="server" TargetControlID="txtCr_In_LF" />
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="TabPanel2" runat="server" HeaderText="Tính lại lũy kế">
                    <ContentTemplate>
                        <table>
                            <tr>
                                <td><asp:Label ID="lblFromDate" runat="server" Text="Từ ngày (dd/MM/yyyy)"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtFromDate" runat="server" MaxLength="10"></asp:TextBox>
                                    <asp:ImageButton ID="imgFromDate" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                                </td>
                                <td><asp:Label ID="lblToDate" runat="server" Text="Đến ngày (dd/MM/yyyy)"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtToDate" runat="server" MaxLength="10"></asp:TextBox>
                                    <asp:ImageButton ID="imgToDate" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                                </td>
                            </tr>
                        </table>
                        <asp:Button ID="btnSave2" runat="server" Text="Tính lại" OnClick="btnSave2_Click" />
                        <asp:Button ID="btnClose2" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose2_Click" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtFromDate" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtToDate" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender10" runat="server" TargetControlID="txtFromDate" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender11" runat="server" TargetControlID="txtToDate" />
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
            </ajaxToolkit:TabContainer>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
