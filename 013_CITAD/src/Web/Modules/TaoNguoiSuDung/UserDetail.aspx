<%@ Page Title="Thông tin người sử dụng" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.UserDetail" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Label ID="Label1" runat="server" Text="Thông tin người sử dụng" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblHoTen" runat="server" Text="Họ tên"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtFullName" runat="server" MaxLength="100"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvTextFullName" runat="server" ControlToValidate="txtFullName" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                    </td>
                    <td><asp:Label ID="lblHanMatKhau" runat="server" Text="Hạn mật khẩu"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtPERIOD" runat="server" Width="50px" AutoPostBack="true" OnTextChanged="txtPERIOD_TextChanged"></asp:TextBox>
                        <asp:Label ID="Label8" runat="server" Text="ngày"></asp:Label>
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblNgayHetHan" runat="server" Text="Ngày hết hạn"></asp:Label></td>
                    <td><asp:TextBox ID="txtExpriteDate" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblCHANGEPASSWORDATNEXTLOGIN" runat="server" Text="Đổi mật khẩu ở lần đăng nhập sau"></asp:Label></td>
                    <td><asp:CheckBox ID="chkCHANGEPASSWORDATNEXTLOGIN" runat="server" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label5" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td colspan="3">
                        <asp:RadioButton ID="rdbDangSuDung" runat="server" GroupName="TinhTrang" Text="Đang sử dụng" Checked="true" />
                        <asp:RadioButton ID="rdbKhongSuDung" runat="server" GroupName="TinhTrang" Text="Không sử dụng" AutoPostBack="true" OnCheckedChanged="rdbKhongSuDung_CheckedChanged" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTenDangNhap" runat="server" Text="Tên đăng nhập"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtUserID" runat="server" MaxLength="16" OnTextChanged="txtUserID_TextChanged"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvUserID" runat="server" ControlToValidate="txtUserID" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                        <ajaxToolkit:FilteredTextBoxExtender ID="ftbRV_Code" runat="server" TargetControlID="txtUserID" />
                    </td>
                    <td colspan="2"><asp:CheckBox ID="chkMULTI_APP" runat="server" Text="Dùng trên nhiều ứng dụng" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblMatKhau" runat="server" Text="Mật khẩu"></asp:Label></td>
                    <td><asp:TextBox ID="txtPassWords" runat="server" TextMode="Password"></asp:TextBox></td>
                    <td><asp:Label ID="lblNhapLaiMatKhau" runat="server" Text="Nhập lại mật khẩu"></asp:Label></td>
                    <td><asp:TextBox ID="txtReTypePassWords" runat="server" TextMode="Password"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblGioiTinh" runat="server" Text="Giới tính"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="RadioNam" runat="server" GroupName="GioiTinh" Text="Nam" Checked="true" />
                        <asp:RadioButton ID="RadioNu" runat="server" GroupName="GioiTinh" Text="Nữ" />
                    </td>
                    <td><asp:Label ID="lblNgaySinh" runat="server" Text="Ngày sinh"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="dtpDateOfBirth" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar2" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="dtpDateOfBirth" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="dtpDateOfBirth" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblGhiChu" runat="server" Text="Ghi chú"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtDESCRIPTION" runat="server" Width="400px"></asp:TextBox></td>
                </tr>
            </table>
            <table>
                <tr>
                    <td valign="top">
                        <asp:Label ID="Label4" runat="server" Text="Nhóm đã chọn"></asp:Label>
                        <asp:GridView ID="dgvGroup" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="GROUP_ID" OnRowDataBound="dgvGroup_RowDataBound">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkUsed1" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                                <asp:BoundField HeaderText="Tên nhóm" DataField="GROUP_NAME" />
                            </Columns>
                        </asp:GridView>
                    </td>
                    <td valign="middle">
                        <asp:ImageButton ID="btnSelect" runat="server" ImageUrl="~/Images/select.gif" AlternateText="&lt;&lt;" CausesValidation="false" /><br />
                        <asp:ImageButton ID="btnDeselect" runat="server" ImageUrl="~/Images/deselect.gif" AlternateText="&gt;&gt;" CausesValidation="false" />
                    </td>
                    <td valign="top">
                        <asp:Label ID="lblDeselectedGroup" runat="server" Text="Nhóm chưa chọn"></asp:Label>
                        <asp:GridView ID="dgvDeselectedGroup" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="GROUP_ID"
                            OnRowDataBound="dgvDeselectedGroup_RowDataBound" OnPageIndexChanging="dgvDeselectedGroup_PageIndexChanging">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkUsed2" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                                <asp:BoundField HeaderText="Tên nhóm" DataField="GROUP_NAME" />
                            </Columns>
                        </asp:GridView>
                    </td>
                    <td valign="top">
                        <asp:Label ID="lblListPermission" runat="server" Text="Quyền sử dụng"></asp:Label>
                        <asp:TreeView ID="tvwPermission" runat="server" OnSelectedNodeChanged="tvwPermission_SelectedNodeChanged"></asp:TreeView>
                    </td>
                </tr>
            </table>
            <asp:Button ID="btnSave" runat="server" Text="Ghi" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <asp:HiddenField ID="hidUserID" runat="server" />
            <asp:HiddenField ID="hidRePwd" runat="server" />
            <asp:HiddenField ID="hidPwd" runat="server" />
            <asp:HiddenField ID="hidClearPass" runat="server" />
            <asp:HiddenField ID="hidExpiredDate" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
