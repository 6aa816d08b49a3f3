<%@ Page Title="Xuất lại giao dịch đến qua CIGATEWAY" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Web.Modules.CIGATEWAY_Monitoring.frmExport" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="tsbQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Xem" Value="tsbView"></asp:MenuItem>
                    <asp:MenuItem Text="Export" Value="tsbExport"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="tsbClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="lblDate" runat="server" Text="Ngày giao dịch"></asp:Label>
            <asp:TextBox ID="txtDate" runat="server" MaxLength="10" AutoPostBack="true" OnTextChanged="txtDate_TextChanged"></asp:TextBox>
            <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
            <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlExtender="MaskedEditExtender1" ControlToValidate="txtDate" Display="Dynamic" />
            <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtDate" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtDate" />
            <br />
            <asp:RadioButton ID="rdbGDChuyentien" runat="server" GroupName="InKind" Text="Giao dịch chuyển tiền" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbGDChuyentien_CheckedChanged" />
            <asp:RadioButton ID="rdbDLDoiChieuDi" runat="server" GroupName="InKind" Text="Dữ liệu đối chiếu đi" AutoPostBack="true" OnCheckedChanged="rdbDLDoiChieuDi_CheckedChanged" />
            <asp:RadioButton ID="rdbDLDoiChieuDen" runat="server" GroupName="InKind" Text="Dữ liệu đối chiếu đến" AutoPostBack="true" OnCheckedChanged="rdbDLDoiChieuDen_CheckedChanged" />
            <br />
            <asp:RadioButton ID="rdbGTCDenBangDB" runat="server" GroupName="InByDB" Text="Giá trị cao" AutoPostBack="true" OnCheckedChanged="rdbGTCDenBangDB_CheckedChanged" />
            <asp:RadioButton ID="rdbGTTDenBangDB" runat="server" GroupName="InByDB" Text="Giá trị thấp" AutoPostBack="true" OnCheckedChanged="rdbGTTDenBangDB_CheckedChanged" />
            <asp:RadioButton ID="rdbTCDenBangDB" runat="server" GroupName="InByDB" Text="Tất cả" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbTCDenBangDB_CheckedChanged" />
            <asp:Label ID="Label4" runat="server" Text="Tổng số giao dịch:"></asp:Label>
            <asp:Label ID="lblTotalInTrx" runat="server"></asp:Label>
            <asp:GridView ID="grvIncomingProcessByDB" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,RELATION_NO" Width="100%"
                OnRowDataBound="grvIncomingProcessByDB_RowDataBound" OnPageIndexChanging="grvIncomingProcessByDB_PageIndexChanging" OnSelectedIndexChanged="grvIncomingProcessByDB_SelectedIndexChanged">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" id="chkOneInTrans" runat="server" /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField HeaderText="STT" />
                    <asp:TemplateField HeaderText="Loại giao dịch">
                        <ItemTemplate><asp:Label ID="lblTRX_TYPE" runat="server" Text='<%# Eval("TRX_TYPE") %>'></asp:Label></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <HeaderTemplate>Số hiệu<br /><asp:TextBox ID="txtSerianNo" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                        <ItemTemplate><%# Eval("SERIAL_NO") %></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <HeaderTemplate>Số bút toán<br /><asp:TextBox ID="txtInRelationNo" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                        <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <HeaderTemplate>Ngân hàng gửi<br /><asp:TextBox ID="txtOCICode" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                        <ItemTemplate><%# Eval("O_CI_CODE") %></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField>
                        <HeaderTemplate>Số tiền<br /><asp:TextBox ID="txtInAMT" runat="server" AutoPostBack="true" OnTextChanged="IncomingProcessByDB_TextChanged"></asp:TextBox></HeaderTemplate>
                        <ItemTemplate><%# Eval("AMOUNT") %></ItemTemplate>
                    </asp:TemplateField>
                    <asp:TemplateField HeaderText="Trạng thái">
                        <ItemTemplate><asp:Label ID="lblCHECK_CODE" runat="server" Text='<%# Eval("CHECK_CODE") %>'></asp:Label></ItemTemplate>
                    </asp:TemplateField>
                </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
