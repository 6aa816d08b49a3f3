<%@ Page Title="Thông tin nhóm người sử dụng" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.GroupDetail" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Label ID="Label1" runat="server" Text="Thông tin nhóm" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblTenNhom" runat="server" Text="Tên nhóm"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtGroupName" runat="server" MaxLength="16"></asp:TextBox>
                        <asp:RequiredFieldValidator ID="rfvGroupName" runat="server" ControlToValidate="txtGroupName" Display="Dynamic" ErrorMessage="*"></asp:RequiredFieldValidator>
                    </td>
                    <td><asp:Label ID="lblNgayThanhLap" runat="server" Text="Ngày thành lập"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="dtpDateCreated" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar2" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="dtpDateCreated" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="dtpDateCreated" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTinhTrang" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td colspan="3">
                        <asp:RadioButton ID="rdbDangSuDung" runat="server" GroupName="TinhTrang" Text="Đang sử dụng" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbDangSuDung_CheckedChanged" />
                        <asp:RadioButton ID="rdbKhongSuDung" runat="server" GroupName="TinhTrang" Text="Không sử dụng" AutoPostBack="true" OnCheckedChanged="rdbKhongSuDung_CheckedChanged" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label10" runat="server" Text="Mô tả"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtDescription" runat="server" Width="400px"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Label ID="Label2" runat="server" Text="Người sử dụng của nhóm" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td valign="top">
                        <asp:Label ID="Label4" runat="server" Text="Đã chọn"></asp:Label>
                        <asp:GridView ID="dgvUser" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="USER_ID"
                            OnRowDataBound="dgvUser_RowDataBound1" OnPageIndexChanging="dgvUser_PageIndexChanging1">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkUsed1" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                                <asp:BoundField HeaderText="Tên đăng nhập" DataField="USER_ID" />
                                <asp:BoundField HeaderText="Họ tên" DataField="USER_NAME" />
                            </Columns>
                        </asp:GridView>
                    </td>
                    <td valign="middle">
                        <asp:ImageButton ID="btnSelect" runat="server" ImageUrl="~/Images/select.gif" AlternateText="&lt;&lt;" CausesValidation="false" OnClick="btnSelect_Click" /><br />
                        <asp:ImageButton ID="btnDeselect" runat="server" ImageUrl="~/Images/deselect.gif" AlternateText="&gt;&gt;" CausesValidation="false" OnClick="btnDeselect_Click" />
                    </td>
                    <td valign="top">
                        <asp:Label ID="lblDeselectedGroup" runat="server" Text="Chưa chọn"></asp:Label>
                        <asp:GridView ID="dgvDeselectedUser" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="USER_ID"
                            OnRowDataBound="dgvDeselectedUser_RowDataBound" OnPageIndexChanging="dgvDeselectedUser_PageIndexChanging">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkUsed2" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                                <asp:BoundField HeaderText="Tên đăng nhập" DataField="USER_ID" />
                                <asp:BoundField HeaderText="Họ tên" DataField="USER_NAME" />
                            </Columns>
                        </asp:GridView>
                    </td>
                </tr>
            </table>
            <asp:Button ID="btnSave" runat="server" Text="Ghi" />
            <asp:Button ID="BtnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="BtnClose_Click" />
            <asp:HiddenField ID="hidGroupID" runat="server" />
            <asp:Panel ID="Panel1" runat="server">
                <asp:Label ID="lblTieuDeThongBao" runat="server" Text="Thông báo" Font-Bold="true"></asp:Label><br />
                <asp:Label ID="lblMessage" runat="server"></asp:Label>
                <asp:Button ID="OkButton" runat="server" Text="OK" CausesValidation="false" />
            </asp:Panel>
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" CancelControlID="OkButton" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
