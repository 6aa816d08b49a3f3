<%@ Page Title="Danh sách máy tham gia hệ thống" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.PCList" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
        // The menu's delete item (Items(2)) links here: asks, then posts the item back.
        function fcnMenuConfirmDelete2(i_strTitle, i_strMessage) {
            if (confirm(i_strMessage)) { <%= Page.ClientScript.GetPostBackEventReference(New PostBackOptions(Menu1, "2"), True) %>; }
        }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Mở" Value="mnuOpen"></asp:MenuItem>
                    <asp:MenuItem Text="Xóa" Value="mnuDelete"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuIquiry"></asp:MenuItem>
                    <asp:MenuItem Text="Đăng ký máy" Value="mnuRegister"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblMaySuDung" runat="server" Text="Tên máy"></asp:Label></td>
                    <td><asp:TextBox ID="txtCOMPUTER_NAME" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTinhTrang" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbDangSuDung" runat="server" GroupName="TinhTrang" Text="Đang sử dụng" />
                        <asp:RadioButton ID="rdbKhongSuDung" runat="server" GroupName="TinhTrang" Text="Không sử dụng" />
                        <asp:RadioButton ID="rdbTatCa" runat="server" GroupName="TinhTrang" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="dgvComputer" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="HDD_ID" Width="100%"
                OnSelectedIndexChanged="dgvComputer_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                    <asp:TemplateField HeaderText="Tên máy">
                        <ItemTemplate><asp:LinkButton ID="lbtComputerName" runat="server" CommandName="Select" Text='<%# Eval("COMPUTER_NAME") %>'></asp:LinkButton></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="Số hiệu ổ đĩa" DataField="HDD_SERIAL" />
                    <asp:BoundField HeaderText="Tình trạng" DataField="tinhtrang" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
