<%@ Page Title="Thông tin hệ thống ngân hàng" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.ThongTinHeThongNganHang.Web.frmCIInformation" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <ajaxToolkit:TabContainer ID="TabContainer1" runat="server" ActiveTabIndex="0">
                <ajaxToolkit:TabPanel ID="TabPanel1" runat="server" HeaderText="Thông tin chung">
                    <ContentTemplate>
                        <table>
                            <tr>
                                <td><asp:Label ID="lblSetupCode" runat="server" Text="Mã cài đặt"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtSetupCode" runat="server" MaxLength="8"></asp:TextBox>
                                    <asp:Label ID="Label1" runat="server" Text="*" ForeColor="Red"></asp:Label>
                                    <asp:RequiredFieldValidator ID="rfvTextSetupCode" runat="server" ControlToValidate="txtSetupCode" Display="Dynamic" ErrorMessage="Chưa nhập mã cài đặt." ValidationGroup="Save"></asp:RequiredFieldValidator>
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblO_CI_Code" runat="server" Text="Mã ngân hàng"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtO_CI_Code" runat="server" MaxLength="8"></asp:TextBox>
                                    <asp:Label ID="Label3" runat="server" Text="*" ForeColor="Red"></asp:Label>
                                    <asp:RequiredFieldValidator ID="rfvTextO_CI_Code" runat="server" ControlToValidate="txtO_CI_Code" Display="Dynamic" ErrorMessage="Chưa nhập mã ngân hàng." ValidationGroup="Save"></asp:RequiredFieldValidator>
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="Label2" runat="server" Text="Mã RPC"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtO_RPC_ID" runat="server" MaxLength="8"></asp:TextBox>
                                    <asp:Label ID="Label6" runat="server" Text="*" ForeColor="Red"></asp:Label>
                                    <asp:RequiredFieldValidator ID="rfvtxtO_RPC_ID" runat="server" ControlToValidate="txtO_RPC_ID" Display="Dynamic" ErrorMessage="Chưa nhập mã RPC." ValidationGroup="Save"></asp:RequiredFieldValidator>
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblTAD_ID" runat="server" Text="Mã TTTT (TAD)"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtTAD_ID" runat="server" MaxLength="8"></asp:TextBox>
                                    <asp:Label ID="Label4" runat="server" Text="*" ForeColor="Red"></asp:Label>
                                    <asp:RequiredFieldValidator ID="rfvTextTAD_ID" runat="server" ControlToValidate="txtTAD_ID" Display="Dynamic" ErrorMessage="Chưa nhập mã TAD." ValidationGroup="Save"></asp:RequiredFieldValidator>
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblPeriod_LogOff" runat="server" Text="Thời gian tự thoát"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtPeriod_LogOff" runat="server" MaxLength="4"></asp:TextBox>
                                    <asp:Label ID="lblMinute" runat="server" Text="phút"></asp:Label>
                                    <asp:Label ID="Label5" runat="server" Text=""></asp:Label>
                                    <ajaxToolkit:FilteredTextBoxExtender ID="ftbOPRT1" runat="server" TargetControlID="txtPeriod_LogOff" ValidChars="0123456789" />
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblTrx_Serial" runat="server" Text="Số thứ tự giao dịch"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtTrx_Serial" runat="server" MaxLength="10"></asp:TextBox>
                                    <asp:Label ID="lblSerial_No_des" runat="server" Text="(số bắt đầu của giao dịch trong ngày)"></asp:Label>
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblGridSize" runat="server" Text="Số dòng trên lưới"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtGridSize" runat="server" MaxLength="2"></asp:TextBox>
                                    <asp:RangeValidator ID="RangeValidator2" runat="server" ControlToValidate="txtGridSize" Type="Integer" MinimumValue="1" MaximumValue="99" Display="Dynamic" ErrorMessage="Số dòng từ 1 đến 99." ValidationGroup="Save"></asp:RangeValidator>
                                </td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblAutoApproveTimeout" runat="server" Text="Thời gian tự động duyệt"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtAutoApproveTimeout" runat="server" MaxLength="5"></asp:TextBox>
                                    <asp:Label ID="lblSecond" runat="server" Text="giây"></asp:Label>
                                    <asp:RangeValidator ID="RangeValidator1" runat="server" ControlToValidate="txtAutoApproveTimeout" Type="Integer" MinimumValue="1" MaximumValue="99999" Display="Dynamic" ErrorMessage="Thời gian không hợp lệ." ValidationGroup="Save"></asp:RangeValidator>
                                    <ajaxToolkit:FilteredTextBoxExtender ID="ftbtxtAutoApproveTimeout" runat="server" TargetControlID="txtAutoApproveTimeout" ValidChars="0123456789" />
                                </td>
                            </tr>
                            <tr>
                                <td colspan="2">
                                    <asp:CheckBox ID="chkORG_READONLY" runat="server" Text="Cho phép sửa thông tin người chuyển" /><br />
                                    <asp:CheckBox ID="chkUSE_PALMVEIN" runat="server" Text="Sử dụng xác thực tĩnh mạch" /><br />
                                    <asp:CheckBox ID="chkR_No_Format" runat="server" Text="Số bút toán chỉ gồm chữ số" /><br />
                                    <asp:CheckBox ID="chkWRITE_LOG" runat="server" Text="Ghi nhật ký" /><br />
                                    <asp:CheckBox ID="chkUseCigtw" runat="server" Text="Sử dụng cổng giao tiếp CITAD GATEWAY" /><br />
                                    <asp:CheckBox ID="chkImpLetter" runat="server" Text="Nhận tra soát từ tệp" /><br />
                                    <asp:CheckBox ID="chkAutoAppr" runat="server" Text="Tự động duyệt giao dịch" AutoPostBack="true" OnCheckedChanged="chkAutoAppr_CheckedChanged" />
                                </td>
                            </tr>
                            <tr>
                                <td colspan="2"><asp:Label ID="lblWarning" runat="server" ForeColor="Red"></asp:Label></td>
                            </tr>
                        </table>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="TabPanel2" runat="server" HeaderText="In giấy báo">
                    <ContentTemplate>
                        <asp:Label ID="Label9" runat="server" Text="Số liên in giấy báo" Font-Bold="true"></asp:Label>
                        <table>
                            <tr>
                                <td></td>
                                <td><asp:Label ID="lblInGiayBaoHeaderDi" runat="server" Text="Giao dịch đi"></asp:Label></td>
                                <td><asp:Label ID="lblInGiayBaoHeaderDen" runat="server" Text="Giao dịch đến"></asp:Label></td>
                                <td><asp:Label ID="lblInGiayBaoHeaderDescription" runat="server" Text="Ghi chú"></asp:Label></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblSoLienBanChinh" runat="server" Text="Số liên bản chính"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtSoLienBanChinhDi" runat="server" MaxLength="1" Width="40px"></asp:TextBox>
                                    <ajaxToolkit:FilteredTextBoxExtender ID="FilteredTextBoxExtender1" runat="server" TargetControlID="txtSoLienBanChinhDi" ValidChars="0123456789" />
                                    <ajaxToolkit:NumericUpDownExtender ID="NumericUpDownExtender2" runat="server" TargetControlID="txtSoLienBanChinhDi" />
                                </td>
                                <td>
                                    <asp:TextBox ID="txtSoLienBanChinhDen" runat="server" MaxLength="1" Width="40px"></asp:TextBox>
                                    <ajaxToolkit:FilteredTextBoxExtender ID="FilteredTextBoxExtender2" runat="server" TargetControlID="txtSoLienBanChinhDen" ValidChars="0123456789" />
                                    <ajaxToolkit:NumericUpDownExtender ID="NumericUpDownExtender3" runat="server" TargetControlID="txtSoLienBanChinhDen" />
                                </td>
                                <td><asp:Label ID="lblInLienBanChinhComment" runat="server" Text="Số liên in bản chính"></asp:Label></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblSoLienBanSao" runat="server" Text="Số liên bản sao"></asp:Label></td>
                                <td>
                                    <asp:TextBox ID="txtSoLienBanSaoDi" runat="server" MaxLength="1" Width="40px"></asp:TextBox>
                                    <ajaxToolkit:FilteredTextBoxExtender ID="FilteredTextBoxExtender3" runat="server" TargetControlID="txtSoLienBanSaoDi" ValidChars="0123456789" />
                                    <ajaxToolkit:NumericUpDownExtender ID="NumericUpDownExtender4" runat="server" TargetControlID="txtSoLienBanSaoDi" />
                                </td>
                                <td>
                                    <asp:TextBox ID="txtSoLienBanSaoDen" runat="server" MaxLength="1" Width="40px"></asp:TextBox>
                                    <ajaxToolkit:FilteredTextBoxExtender ID="FilteredTextBoxExtender4" runat="server" TargetControlID="txtSoLienBanSaoDen" ValidChars="0123456789" />
                                    <ajaxToolkit:NumericUpDownExtender ID="NumericUpDownExtender5" runat="server" TargetControlID="txtSoLienBanSaoDen" />
                                </td>
                                <td><asp:Label ID="lblInLienBanSaoComment" runat="server" Text="Số liên in bản sao"></asp:Label></td>
                            </tr>
                            <tr>
                                <td><asp:Label ID="lblInTren1Trang" runat="server" Text="In trên 1 trang"></asp:Label></td>
                                <td><asp:CheckBox ID="chkIn1BanDi" runat="server" /></td>
                                <td><asp:CheckBox ID="chkIn1BanDen" runat="server" /></td>
                                <td><asp:Label ID="lblIn1BanComment" runat="server" Text="In các liên trên cùng một trang"></asp:Label></td>
                            </tr>
                        </table>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
            </ajaxToolkit:TabContainer>
            <asp:Button ID="btnSave" runat="server" Text="Ghi" ValidationGroup="Save" OnClick="btnSave_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
