<%@ Page Title="Bảng mã ngân hàng" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.BangMaNganHang.Web.frmCIList" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Thêm mới" Value="mnuNew"></asp:MenuItem>
                    <asp:MenuItem Text="Sửa" Value="mnuEdit"></asp:MenuItem>
                    <asp:MenuItem Text="Xóa" Value="mnuDelete"></asp:MenuItem>
                    <asp:MenuItem Text="Kết xuất" Value="mnuExport"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblMaNganHang" runat="server" Text="Mã/tên ngân hàng"></asp:Label></td>
                    <td><asp:TextBox ID="txtCICode" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTinhTrang" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rbtDangHoatDong" runat="server" GroupName="TinhTrang" Text="Đang hoạt động" />
                        <asp:RadioButton ID="rbtKhongHoatDong" runat="server" GroupName="TinhTrang" Text="Không hoạt động" />
                        <asp:RadioButton ID="rbtTatCa1" runat="server" GroupName="TinhTrang" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblCI_CLASS" runat="server" Text="Loại ngân hàng"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdoCI_S" runat="server" GroupName="CIClass" Text="S-SBVBr" />
                        <asp:RadioButton ID="rdoCI_C" runat="server" GroupName="CIClass" Text="C" />
                        <asp:RadioButton ID="rdoAll_SC" runat="server" GroupName="CIClass" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblCI_TYPE" runat="server" Text="Hội sở/chi nhánh"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdoHO" runat="server" GroupName="CIType" Text="Hội sở" />
                        <asp:RadioButton ID="rdoBranch" runat="server" GroupName="CIType" Text="Chi nhánh" />
                        <asp:RadioButton ID="rdoAllHB" runat="server" GroupName="CIType" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblCI_DIRECT" runat="server" Text="Loại thành viên"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdoDirect" runat="server" GroupName="CIDirect" Text="Trực tiếp" />
                        <asp:RadioButton ID="rdoInDirect" runat="server" GroupName="CIDirect" Text="Gián tiếp" />
                        <asp:RadioButton ID="rdoAllDirect" runat="server" GroupName="CIDirect" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Phông chữ kết xuất"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdoTCVN3" runat="server" GroupName="Font" Text="TCVN3" />
                        <asp:RadioButton ID="rdoUnicode" runat="server" GroupName="Font" Text="Unicode" Checked="true" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTotal" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="grvCIList" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="ID" Width="100%"
                OnPageIndexChanging="grvCIList_PageIndexChanging" OnRowDataBound="grvCIList_RowDataBound" OnSelectedIndexChanged="grvCIList_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" />
                    <asp:ButtonField HeaderText="Mã ngân hàng" DataTextField="CI_CODE" CommandName="Select" />
                    <asp:BoundField HeaderText="Tên ngân hàng" DataField="CI_NAME" />
                    <asp:BoundField HeaderText="Tên chi nhánh" DataField="BRANCH_NAME" />
                    <asp:BoundField HeaderText="Tình trạng" DataField="USED" />
                    <asp:BoundField HeaderText="Loại" DataField="CI_CLASS" />
                    <asp:BoundField HeaderText="Loại thành viên" DataField="DIRECT_TYPE" />
                    <asp:TemplateField HeaderText="Hội sở">
                        <ItemTemplate><asp:CheckBox ID="cboCI_TYPE" runat="server" Enabled="false" /></ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
            <asp:Button ID="btnDelete" runat="server" Text="Xóa các dòng đã chọn" CausesValidation="false" />
            <asp:Panel ID="pnlConfirmDelete" runat="server" BackColor="White" BorderStyle="Solid" BorderWidth="1px">
                <asp:Label ID="lblConfirmDelete" runat="server" Text="Xóa các ngân hàng đã chọn?"></asp:Label>
                <asp:Button ID="btnOKDelete" runat="server" Text="Đồng ý" CausesValidation="false" OnClick="btnOKDelete_Click" />
                <asp:Button ID="btnCancelDelete" runat="server" Text="Hủy" CausesValidation="false" OnClick="btnCancelDelete_Click" />
            </asp:Panel>
            <ajaxToolkit:ModalPopupExtender ID="mpeConfirmDelete" runat="server" TargetControlID="btnDelete" PopupControlID="pnlConfirmDelete" CancelControlID="btnCancelDelete" />
            <asp:HiddenField ID="hidSQL" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
        <Triggers>
            <asp:PostBackTrigger ControlID="Menu1" />
        </Triggers>
    </asp:UpdatePanel>
</asp:Content>
