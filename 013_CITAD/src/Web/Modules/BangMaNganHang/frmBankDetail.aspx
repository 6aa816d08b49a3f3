<%@ Page Title="Thông tin ngân hàng" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.BangMaNganHang.Web.frmBankDetail" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
        <Items>
            <asp:MenuItem Text="Ghi" Value="mnuSave"></asp:MenuItem>
            <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
        </Items>
    </asp:Menu>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblCI_ID" runat="server" Text="Mã số"></asp:Label></td>
                    <td><asp:TextBox ID="txtCi_ID" runat="server" MaxLength="18"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblCI_SYSTEM_ID" runat="server" Text="Hệ thống"></asp:Label></td>
                    <td><asp:DropDownList ID="cboCI_SYSTEM_ID" runat="server"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblCI_CODE" runat="server" Text="Mã ngân hàng"></asp:Label></td>
                    <td><asp:TextBox ID="txtCi_Code" runat="server" MaxLength="12"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblBank_Name" runat="server" Text="Tên ngân hàng"></asp:Label></td>
                    <td><asp:TextBox ID="txtBank_Name" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblBRANCH_NAME" runat="server" Text="Tên chi nhánh"></asp:Label></td>
                    <td><asp:TextBox ID="txtBRANCH_NAME" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblCI_Class" runat="server" Text="Loại ngân hàng"></asp:Label></td>
                    <td>
                        <asp:DropDownList ID="cboCI_Class" runat="server"></asp:DropDownList>
                        <asp:CheckBox ID="chkCI_TYPE" runat="server" Text="Hội sở" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLoaiTV" runat="server" Text="Loại thành viên"></asp:Label></td>
                    <td><asp:TextBox ID="txtLoaiTV" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSERVER_ID" runat="server" Text="Máy chủ"></asp:Label></td>
                    <td><asp:DropDownList ID="cboSERVER_ID" runat="server"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblStatus" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbUsing" runat="server" GroupName="Status" Text="Đang hoạt động" Checked="true" />
                        <asp:RadioButton ID="rdbNotUse" runat="server" GroupName="Status" Text="Không hoạt động" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblPROVINCE_ID" runat="server" Text="Tỉnh/thành phố"></asp:Label></td>
                    <td><asp:DropDownList ID="cboPROVINCE_ID" runat="server"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblADDRESS" runat="server" Text="Địa chỉ"></asp:Label></td>
                    <td><asp:TextBox ID="txtADDRESS" runat="server" MaxLength="255" Width="400px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblPHONE_NUMBER" runat="server" Text="Điện thoại"></asp:Label></td>
                    <td><asp:TextBox ID="txtPHONE_NUMBER" runat="server" MaxLength="50"></asp:TextBox></td>
                </tr>
            </table>
            <asp:HiddenField ID="hidCIID" runat="server" />
            <asp:Button ID="OkButton" runat="server" Text="Về danh sách" CausesValidation="false" OnClick="OkButton_Click" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
