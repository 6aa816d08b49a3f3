<%@ Page Title="Kiểm soát lệnh chuyển đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemSoatLenhChuyenDen.Web.frmApprove_TrxIncom" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
            <Items>
              <asp:MenuItem Text="Tìm kiếm" Value="mnuQuery"></asp:MenuItem>
              <asp:MenuItem Text="Kiểm soát" Value="mnuApprove"></asp:MenuItem>
              <asp:MenuItem Text="Chi tiết" Value="mnuDetail"></asp:MenuItem>
              <asp:MenuItem Text="Xóa" Value="mnuDelete"></asp:MenuItem>
              <asp:MenuItem Text="Thoái" Value="mnuReject"></asp:MenuItem>
              <asp:MenuItem Text="Đóng" Value="mnuClose"></asp:MenuItem>
            </Items>
            </asp:Menu>
            <br />
            <asp:Label ID="lblServiceType" runat="server" Text="Loại dịch vụ"></asp:Label>
            <asp:RadioButton ID="rdbPayment" runat="server" Checked="true" GroupName="grprdbPayment" Text="Lệnh thanh toán" OnCheckedChanged="rdbPayment_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbLM" runat="server" GroupName="grprdbPayment" Text="Tra soát" OnCheckedChanged="rdbLM_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbFR" runat="server" GroupName="grprdbPayment" Text="Hoàn chuyển" OnCheckedChanged="rdbFR_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbPADX" runat="server" GroupName="grprdbPayment" Text="Trả lời lệnh chuyển nợ" OnCheckedChanged="rdbPADX_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbFRX" runat="server" GroupName="grprdbPayment" Text="Trả lời hoàn chuyển" OnCheckedChanged="rdbFRX_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbLMX" runat="server" GroupName="grprdbPayment" Text="Trả lời tra soát" OnCheckedChanged="rdbLMX_CheckedChanged" AutoPostBack="true" />
            <br />
            <asp:Label ID="Label1" runat="server" Text="Ngày giao dịch"></asp:Label>
            <asp:CheckBox ID="chkTuNgay" runat="server" Text="Từ ngày" OnCheckedChanged="chkTuNgay_CheckedChanged" AutoPostBack="true" />
            <asp:TextBox ID="txtTrxDate_Start" runat="server"></asp:TextBox>
            <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTrxDate_Start" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtTrxDate_Start" />
            <asp:ImageButton ID="imgCalendarStart" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
            <asp:CheckBox ID="chkDenNgay" runat="server" Text="Đến ngày" OnCheckedChanged="chkDenNgay_CheckedChanged" AutoPostBack="true" />
            <asp:TextBox ID="txtTrxDate_End" runat="server"></asp:TextBox>
            <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtTrxDate_End" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtTrxDate_End" />
            <asp:ImageButton ID="imgCalendarEnd" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
            <br />
            <asp:Label ID="lblTrxType" runat="server" Text="Loại giao dịch"></asp:Label>
            <asp:RadioButton ID="rdbLV" runat="server" GroupName="grprdbLV" Text="Giá trị thấp" OnCheckedChanged="rdbLV_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbAll" runat="server" Checked="true" GroupName="grprdbLV" Text="Tất cả" OnCheckedChanged="rdbAll_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbHV" runat="server" GroupName="grprdbLV" Text="Giá trị cao" OnCheckedChanged="rdbHV_CheckedChanged" AutoPostBack="true" />
            <br />
            <asp:Label ID="lblTrxStatus" runat="server" Text="Trạng thái"></asp:Label>
            <asp:RadioButton ID="rdbNotApprove" runat="server" Checked="true" GroupName="grprdbNotApprove" Text="Chưa kiểm soát" OnCheckedChanged="rdbNotApprove_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbAllTrxStatus" runat="server" GroupName="grprdbNotApprove" Text="Tất cả" OnCheckedChanged="rdbAllTrxStatus_CheckedChanged" AutoPostBack="true" />
            <asp:RadioButton ID="rdbApprove" runat="server" GroupName="grprdbNotApprove" Text="Đã kiểm soát" OnCheckedChanged="rdbApprove_CheckedChanged" AutoPostBack="true" />
            <asp:CheckBox ID="chkAutoApprove" runat="server" Text="Tự động kiểm soát" OnCheckedChanged="chkAutoApprove_CheckedChanged" AutoPostBack="true" />
            <br />
            <asp:Label ID="lblTongSo" runat="server" Text="Tổng số"></asp:Label>
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:GridView ID="grvListTrx" runat="server" AutoGenerateColumns="false" DataKeyNames="MSG_KEY,SERIAL_NO,MAC,E_SIGN" AllowPaging="true" AllowSorting="true" Width="100%"
                OnPageIndexChanging="grvListTrx_PageIndexChanging" OnRowDataBound="grvListTrx_RowDataBound" OnSelectedIndexChanged="grvListTrx_SelectedIndexChanged" OnSorting="grvListTrx_Sorting">
              <Columns>
                <asp:TemplateField><ItemTemplate><asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" /></ItemTemplate></asp:TemplateField>
                <asp:TemplateField><ItemTemplate><asp:HiddenField ID="hidESIGN_CONTENT" runat="server" /></ItemTemplate></asp:TemplateField>
                <asp:TemplateField><ItemTemplate><asp:HiddenField ID="hidUSER_CERT_APPR" runat="server" /></ItemTemplate></asp:TemplateField>
                <asp:TemplateField><ItemTemplate><asp:HiddenField ID="hidRESULT_VALID_ESIGN" runat="server" /></ItemTemplate></asp:TemplateField>
                <asp:TemplateField><ItemTemplate><input type="checkbox" id="chkOne" runat="server" /></ItemTemplate></asp:TemplateField>
                <asp:BoundField DataField="STT" HeaderText="STT" />
                <asp:BoundField HeaderText="Số bút toán" SortExpression="RELATION_NO" />
                <asp:ButtonField CommandName="Select" DataTextField="SERIAL_NO" HeaderText="Số hiệu" SortExpression="SERIAL_NO" />
                <asp:BoundField HeaderText="Ngày giao dịch" SortExpression="TRX_DATE" />
                <asp:BoundField HeaderText="Loại giao dịch" SortExpression="CAT_ID" />
                <asp:BoundField HeaderText="Trạng thái" SortExpression="TRX_STATUS" />
                <asp:BoundField HeaderText="Ngân hàng gửi" SortExpression="CI_CODE" />
                <asp:BoundField HeaderText="Số tiền" SortExpression="AMOUNT" />
                <asp:BoundField HeaderText="Người chuyển" SortExpression="SD_NAME" />
                <asp:BoundField HeaderText="Người nhận" SortExpression="RV_NAME" />
                <asp:BoundField HeaderText="Tài khoản chuyển" SortExpression="SD_ACCNT" />
                <asp:BoundField HeaderText="Tài khoản nhận" SortExpression="RV_ACCNT" />
                <asp:BoundField HeaderText="Tệp" SortExpression="TRX_FILE_NAME" />
              </Columns>
            </asp:GridView>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
            <asp:Timer ID="Timer1" runat="server" Enabled="false" Interval="60000" OnTick="Timer1_Tick"></asp:Timer>
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
