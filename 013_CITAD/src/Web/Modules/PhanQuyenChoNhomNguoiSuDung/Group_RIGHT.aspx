<%@ Page Title="Phân quyền cho nhóm người sử dụng" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.Group_RIGHT" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
        <Items>
            <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
            <asp:MenuItem Text="Ghi" Value="mnuSave"></asp:MenuItem>
        </Items>
    </asp:Menu>
    <asp:Label ID="lblGroup" runat="server" Text="Nhóm:"></asp:Label>
    <asp:Label ID="txtGroupName" runat="server" Font-Bold="true"></asp:Label>
    <table>
        <tr>
            <td valign="top">
                <asp:TreeView ID="tvwPermission" runat="server" OnSelectedNodeChanged="tvwPermission_SelectedNodeChanged"></asp:TreeView>
            </td>
            <td valign="top">
                <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                    <ContentTemplate>
                        <asp:Label ID="lblRight" runat="server" Font-Bold="true"></asp:Label>
                        <asp:GridView ID="dgvUse" runat="server" AutoGenerateColumns="false" DataKeyNames="ACTION_ID,RIGHT_ID">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkUsed" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField HeaderText="TT"></asp:TemplateField>
                                <%-- The code hides this column for the action list, which has no SERV_CODE; Mono binds hidden columns too. --%>
                                <asp:TemplateField HeaderText="Mã dịch vụ">
                                    <ItemTemplate><%# If(CType(Container.DataItem, System.Data.DataRowView).DataView.Table.Columns.Contains("SERV_CODE"), Eval("SERV_CODE"), "") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="Tên" DataField="NAME" />
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </asp:UpdatePanel>
            </td>
        </tr>
    </table>
    <asp:HiddenField ID="hidGroupID" runat="server" />
    <asp:HiddenField ID="hidMenuID" runat="server" />
    <asp:HiddenField ID="hidMenuType" runat="server" />
    <uc1:MessageBox ID="MessageBox1" runat="server" />
</asp:Content>
