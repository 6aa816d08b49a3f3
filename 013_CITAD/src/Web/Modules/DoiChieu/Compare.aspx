<%@ Page Title="Đối chiếu" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.DoiChieu.Web.DoiChieu" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch (dd/MM/yyyy)"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtNgayGiaoDich" runat="server" MaxLength="10" AutoPostBack="true" OnTextChanged="txtNgayGiaoDich_TextChanged"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/Calendar.png" CausesValidation="false" OnClientClick="return false;" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label13" runat="server" Text="Chiều giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbdi" runat="server" GroupName="Way" Text="Đi" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbdi_CheckedChanged" />
                        <asp:RadioButton ID="rdbDen" runat="server" GroupName="Way" Text="Đến" AutoPostBack="true" OnCheckedChanged="rdbDen_CheckedChanged" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label12" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td>
                        <asp:RadioButton ID="rdbgiatrithap" runat="server" GroupName="Value" Text="Giá trị thấp" AutoPostBack="true" OnCheckedChanged="rdbgiatrithap_CheckedChanged" />
                        <asp:RadioButton ID="rdbgiatricao" runat="server" GroupName="Value" Text="Giá trị cao" AutoPostBack="true" OnCheckedChanged="rdbgiatricao_CheckedChanged" />
                        <asp:RadioButton ID="rdbtatca" runat="server" GroupName="Value" Text="Tất cả" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbtatca_CheckedChanged" />
                    </td>
                </tr>
            </table>
            <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtNgayGiaoDich" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtNgayGiaoDich" />
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="grvDoiChieu" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                OnPageIndexChanging="grvDoiChieu_PageIndexChanging" OnRowDataBound="grvDoiChieu_RowDataBound">
                <Columns>
                    <asp:BoundField HeaderText="TT" DataField="STT" />
                    <asp:BoundField HeaderText="Ngân hàng" DataField="CI_CODE" />
                    <asp:BoundField HeaderText="Số giao dịch" DataField="Serial_no" />
                    <asp:BoundField HeaderText="Chú thích" DataField="ChuThichVN" />
                </Columns>
            </asp:GridView>
            <table>
                <tr>
                    <td colspan="2"><asp:Label ID="Label1" runat="server" Text="Kết quả đối chiếu" Font-Bold="true"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="Có tại CI, không có tại RPC:"></asp:Label></td>
                    <td><asp:Label ID="lbliCI" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label2" runat="server" Text="Có tại RPC, không có tại CI:"></asp:Label></td>
                    <td><asp:Label ID="lbliRPC" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label4" runat="server" Text="Chênh lệch:"></asp:Label></td>
                    <td><asp:Label ID="lbliCmp" runat="server"></asp:Label></td>
                </tr>
            </table>
            <table>
                <tr>
                    <td colspan="2"><asp:Label ID="Label11" runat="server" Text="Tổng hợp" Font-Bold="true"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label5" runat="server" Text="Tổng số giao dịch tại CI:"></asp:Label></td>
                    <td><asp:Label ID="lblTotalCI" runat="server"></asp:Label></td>
                    <td><asp:Label ID="Label6" runat="server" Text="Tổng số giao dịch tại RPC:"></asp:Label></td>
                    <td><asp:Label ID="lblTotalRPC" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label7" runat="server" Text="Tổng tiền Nợ tại CI:"></asp:Label></td>
                    <td><asp:Label ID="lblDebitCI" runat="server"></asp:Label></td>
                    <td><asp:Label ID="Label8" runat="server" Text="Tổng tiền Nợ tại RPC:"></asp:Label></td>
                    <td><asp:Label ID="lblDebitRPC" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label9" runat="server" Text="Tổng tiền Có tại CI:"></asp:Label></td>
                    <td><asp:Label ID="lblCreditCI" runat="server"></asp:Label></td>
                    <td><asp:Label ID="Label10" runat="server" Text="Tổng tiền Có tại RPC:"></asp:Label></td>
                    <td><asp:Label ID="lblCreditRPC" runat="server"></asp:Label></td>
                </tr>
            </table>
            <asp:Button ID="btnIn" runat="server" Text="In" Enabled="false" OnClick="btnIn_Click" />
            <asp:Button ID="btnDoiChieu" runat="server" Text="Đối chiếu" OnClick="btnDoiChieu_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
