<%@ Page Title="Lệnh chuyển tiền đi chờ xử lý" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.NoResponse" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal">
                <Items>
                    <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
                    <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Chi tiết" Value="mnuDetail"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:RadioButton ID="rdbResend" runat="server" GroupName="TrxList" Text="Được gửi lại" Checked="true" AutoPostBack="true" />
            <asp:RadioButton ID="rdbNotResend" runat="server" GroupName="TrxList" Text="Không được gửi lại" AutoPostBack="true" />
            <asp:RadioButton ID="rdbReturn" runat="server" GroupName="TrxList" Text="Bị trả lại" AutoPostBack="true" />
            <br />
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số:"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="grvListTrx" runat="server" AutoGenerateColumns="false" AllowPaging="true" Width="100%" DataKeyNames="MSG_KEY">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="TT" DataField="STT_FAKE" />
                    <asp:TemplateField HeaderText="Số bút toán">
                        <ItemTemplate><asp:LinkButton ID="lbtRelation_No" runat="server" CommandName="Select" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="Số hiệu giao dịch" DataField="SERIAL_NO" />
                    <asp:BoundField HeaderText="Loại giao dịch" DataField="TYPETRANS_FAKE" />
                    <asp:BoundField HeaderText="Nợ/Có" DataField="DEBATE_FAKE" />
                    <asp:BoundField HeaderText="Ngân hàng nhận" DataField="R_CI_CODE" />
                    <asp:BoundField HeaderText="Số tiền" DataField="AMOUNT" />
                    <asp:BoundField HeaderText="Tình trạng" DataField="STATUS_FAKE" />
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
