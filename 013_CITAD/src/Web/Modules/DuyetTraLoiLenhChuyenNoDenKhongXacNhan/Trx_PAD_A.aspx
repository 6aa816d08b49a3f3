<%@ Page Title="Duyệt trả lời lệnh chuyển Nợ đến không xác nhận" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.Trx_PAD_A" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        function row_ChangeBackColor(row, over) { row.style.backgroundColor = over ? '#FFE7A1' : ''; return true; }
    </script>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Duyệt" Value="mnuApprove"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuOpen"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="lblQueryInfo" runat="server" Text="Điều kiện tìm kiếm" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Số hiệu giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblBankB" runat="server" Text="Ngân hàng gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtBankB" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrxStatus" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td colspan="3"><asp:DropDownList ID="cboTrxStatus" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboTrxStatus_SelectedIndexChanged"></asp:DropDownList></td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <%-- Columns 8 and 9 hold the e-signature fields that the signing script reads by cell index. --%>
            <asp:GridView ID="grvTrxList" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                DataKeyNames="MSG_KEY,AUTH_KEY,MAC"
                OnPageIndexChanging="grvTrxList_PageIndexChanging" OnSelectedIndexChanged="grvTrxList_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" DataField="ORDER_FAKE" />
                    <asp:TemplateField HeaderText="Số bút toán">
                        <ItemTemplate><asp:LinkButton ID="lbtRelation_No" runat="server" CommandName="Select" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="Số hiệu giao dịch" DataField="SERIAL_NO" />
                    <asp:BoundField HeaderText="Loại giao dịch" DataField="TRX_TYPE_FAKE" />
                    <asp:BoundField HeaderText="Nợ/Có" DataField="NO_CO_FAKE" />
                    <asp:BoundField HeaderText="Ngân hàng gửi" DataField="R_CI_CODE" />
                    <asp:BoundField HeaderText="Số tiền" DataField="AMOUNT" />
                    <asp:TemplateField>
                        <ItemTemplate><asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <ItemTemplate><asp:HiddenField ID="hidESIGN_CONTENT" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="Tình trạng" DataField="MSG_TYPE_FAKE" />
                </Columns>
            </asp:GridView>
            <asp:TextBox ID="txtMessage" runat="server" TextMode="MultiLine" Visible="false"></asp:TextBox>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
