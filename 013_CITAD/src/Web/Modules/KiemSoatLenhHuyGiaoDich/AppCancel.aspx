<%@ Page Title="Kiểm soát yêu cầu hủy giao dịch" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.AppCancel" %>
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
                    <asp:MenuItem Text="Đóng" Value="tsbHome"></asp:MenuItem>
                    <asp:MenuItem Text="Duyệt" Value="mnuApprove"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="btnDetail"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="btnQuerry"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <table>
                <tr>
                    <td><asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtRelation_No" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:DropDownList ID="cboTrx_Status" runat="server"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="grbTrxType" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td colspan="3">
                        <asp:RadioButton ID="rdbLV" runat="server" GroupName="TrxType" Text="Giá trị thấp" />
                        <asp:RadioButton ID="rdbHV" runat="server" GroupName="TrxType" Text="Giá trị cao" />
                        <asp:RadioButton ID="rdbAll" runat="server" GroupName="TrxType" Text="Tất cả" Checked="true" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRCI" runat="server" Text="Ngân hàng nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRCICode" runat="server"></asp:TextBox></td>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số hiệu giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <%-- Columns 8 and 9 hold the e-signature fields that the signing script reads by cell index. --%>
            <asp:GridView ID="grvListTrx" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%"
                DataKeyNames="MSG_KEY_TBLCANCEL_TRX,TRX_STATUS,MAC,MSG_KEY_TBLTRANSACTIONMSG_ORG"
                OnPageIndexChanging="grvListTrx_PageIndexChanging" OnSelectedIndexChanged="grvListTrx_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" DataField="STT_FAKE" />
                    <asp:TemplateField HeaderText="Số bút toán">
                        <ItemTemplate><asp:LinkButton ID="lbtRelation_No" runat="server" CommandName="Select" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="Số hiệu giao dịch" DataField="SERIAL_NO" />
                    <asp:BoundField HeaderText="Loại giao dịch" DataField="TRX_TYPE_FAKE" />
                    <asp:BoundField HeaderText="Nợ/Có" DataField="NO_CO_FAKE" />
                    <asp:BoundField HeaderText="Ngân hàng nhận" DataField="R_CI_CODE" />
                    <asp:BoundField HeaderText="Số tiền" DataField="AMOUNT" />
                    <asp:TemplateField>
                        <ItemTemplate><asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <ItemTemplate><asp:HiddenField ID="hidESIGN_CONTENT" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="Tình trạng" DataField="STATUS_FAKE" />
                </Columns>
            </asp:GridView>
            <asp:TextBox ID="txtMessage" runat="server" TextMode="MultiLine"></asp:TextBox>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
