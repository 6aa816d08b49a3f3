<%@ Page Title="Chuyển đổi lệnh giá trị thấp sang giá trị cao" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.ChuyenDoiTuLVSangHV.Web.frmConvertLVtoHV" %>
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
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Chuyển đổi" Value="mnuConvert"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuDetail"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="In" Value="mnuPrint"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtRelation_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:DropDownList ID="cboTrx_Status" runat="server"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRCI" runat="server" Text="Ngân hàng nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRCICode" runat="server" MaxLength="8"></asp:TextBox></td>
                    <td><asp:Label ID="grbTrxDate" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td>
                        <asp:CheckBox ID="chkTuNgay" runat="server" Text="Từ ngày" AutoPostBack="true" OnCheckedChanged="chkTuNgay_CheckedChanged" />
                        <asp:TextBox ID="dtpTuNgay" runat="server" MaxLength="10" Width="90px"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                        <asp:CheckBox ID="chkDenNgay" runat="server" Text="Đến ngày" AutoPostBack="true" OnCheckedChanged="chkDenNgay_CheckedChanged" />
                        <asp:TextBox ID="dtpDenNgay" runat="server" MaxLength="10" Width="90px"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendarDenNgay" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="dtpTuNgay" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="dtpTuNgay" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="dtpDenNgay" />
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="dtpDenNgay" />
                    </td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <ajaxToolkit:TabContainer ID="TabContainer1" runat="server" ActiveTabIndex="0" OnActiveTabChanged="TabContainer1_ActiveTabChanged1">
                <ajaxToolkit:TabPanel ID="tpgLV2HV" runat="server" HeaderText="Chờ chuyển đổi">
                    <ContentTemplate>
                        <asp:GridView ID="grvListTrx" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" DataKeyNames="ID" Width="100%"
                            OnPageIndexChanging="grvListTrx_PageIndexChanging" OnRowDataBound="grvListTrx_RowDataBound" OnSelectedIndexChanged="grvListTrx_SelectedIndexChanged" OnSorting="grvListTrx_Sorting">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="TT" />
                                <asp:ButtonField HeaderText="Số bút toán" DataTextField="RELATION_NO" CommandName="Select" SortExpression="RELATION_NO" />
                                <asp:BoundField HeaderText="Số giao dịch" DataField="SERIAL_NO" SortExpression="SERIAL_NO" />
                                <asp:BoundField HeaderText="Loại giao dịch" />
                                <asp:BoundField HeaderText="Nợ/Có" />
                                <asp:BoundField HeaderText="Số tiền" DataField="AMOUNT" SortExpression="AMOUNT" ItemStyle-HorizontalAlign="Right" />
                                <asp:BoundField HeaderText="Trạng thái" />
                                <asp:BoundField HeaderText="Ngân hàng nhận" DataField="CI_CODE" SortExpression="CI_CODE" />
                                <asp:BoundField HeaderText="Ngày giao dịch" DataField="TRX_DATE" SortExpression="TRX_DATE" />
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgLV2HV_Error" runat="server" HeaderText="Chuyển đổi lỗi">
                    <ContentTemplate>
                        <asp:GridView ID="grvListTrxError" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" DataKeyNames="ID" Width="100%"
                            OnPageIndexChanging="dgvListTrxError_PageIndexChanging" OnRowDataBound="dgvListTrxError_RowDataBound" OnSelectedIndexChanged="dgvListTrxError_SelectedIndexChanged" OnSorting="dgvListTrxError_Sorting">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="TT" />
                                <asp:ButtonField HeaderText="Số bút toán" DataTextField="RELATION_NO" CommandName="Select" SortExpression="RELATION_NO" />
                                <asp:BoundField HeaderText="Số giao dịch" DataField="SERIAL_NO" SortExpression="SERIAL_NO" />
                                <asp:BoundField HeaderText="Loại giao dịch" />
                                <asp:BoundField HeaderText="Nợ/Có" />
                                <asp:BoundField HeaderText="Số tiền" DataField="AMOUNT" SortExpression="AMOUNT" ItemStyle-HorizontalAlign="Right" />
                                <asp:BoundField HeaderText="Trạng thái" />
                                <asp:BoundField HeaderText="Ngân hàng nhận" DataField="CI_CODE" SortExpression="CI_CODE" />
                                <asp:BoundField HeaderText="Ngày giao dịch" DataField="TRX_DATE" SortExpression="TRX_DATE" />
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgLV2HV_Success" runat="server" HeaderText="Đã chuyển đổi">
                    <ContentTemplate>
                        <asp:GridView ID="grvListTrxSuccess" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" DataKeyNames="ID" Width="100%"
                            OnPageIndexChanging="grvListTrxSuccess_PageIndexChanging" OnRowDataBound="grvListTrxSuccess_RowDataBound" OnSelectedIndexChanged="grvListTrxSuccess_SelectedIndexChanged" OnSorting="grvListTrxSuccess_Sorting">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="TT" />
                                <asp:ButtonField HeaderText="Số bút toán" DataTextField="RELATION_NO" CommandName="Select" SortExpression="RELATION_NO" />
                                <asp:BoundField HeaderText="Số giao dịch" DataField="SERIAL_NO" SortExpression="SERIAL_NO" />
                                <asp:BoundField HeaderText="Loại giao dịch" />
                                <asp:BoundField HeaderText="Nợ/Có" />
                                <asp:BoundField HeaderText="Số tiền" DataField="AMOUNT" SortExpression="AMOUNT" ItemStyle-HorizontalAlign="Right" />
                                <asp:BoundField HeaderText="Trạng thái" />
                                <asp:BoundField HeaderText="Ngân hàng nhận" DataField="CI_CODE" SortExpression="CI_CODE" />
                                <asp:BoundField HeaderText="Ngày giao dịch" DataField="TRX_DATE" SortExpression="TRX_DATE" />
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
            </ajaxToolkit:TabContainer>
            <asp:HiddenField ID="txtRCIID" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
