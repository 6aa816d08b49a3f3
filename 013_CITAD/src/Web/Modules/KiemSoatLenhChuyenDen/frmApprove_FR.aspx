<%@ Page Title="Kiểm soát yêu cầu hoàn chuyển đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemSoatLenhChuyenDen.Web.frmApprove_FR" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <br />
            <asp:Label ID="lblTrxType" runat="server" Text="Loại giao dịch"></asp:Label>
            <asp:TextBox ID="txtTrx_Type" runat="server"></asp:TextBox>
            <asp:Label ID="lblTrx_TypeName" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblSerial_NO" runat="server" Text="Số hiệu"></asp:Label>
            <asp:TextBox ID="txtSerial_NO" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblO_CI_ID" runat="server" Text="Ngân hàng gửi lệnh"></asp:Label>
            <asp:TextBox ID="txtO_CI_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblO_CI_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giao dịch"></asp:Label>
            <asp:TextBox ID="txtTrx_Date" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblR_CI_ID" runat="server" Text="Ngân hàng nhận lệnh"></asp:Label>
            <asp:TextBox ID="txtR_CI_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblR_CI_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblTrx_DateX" runat="server" Text="Ngày giao dịch"></asp:Label>
            <asp:TextBox ID="txtTrx_DateX" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_TIMEX" runat="server" Text="Thời điểm gửi"></asp:Label>
            <asp:TextBox ID="txtSD_TIMEX" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblUser_ID" runat="server" Text="Người lập"></asp:Label>
            <asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblTrxStatus" runat="server" Text="Trạng thái"></asp:Label>
            <asp:TextBox ID="txtTrxStatus" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblOrgTrxInfo" runat="server" Text="Thông tin lệnh gốc"></asp:Label>
            <br />
            <asp:Label ID="lblSD_CI_ID_ORG" runat="server" Text="Ngân hàng gửi lệnh gốc"></asp:Label>
            <asp:TextBox ID="txtSD_CI_CODE_ORG" runat="server"></asp:TextBox>
            <asp:Label ID="lblSD_CI_ORG_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblSerial_No_ORG" runat="server" Text="Số hiệu lệnh gốc"></asp:Label>
            <asp:TextBox ID="txtSerial_No_ORG" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRV_CI_ID_ORG" runat="server" Text="Ngân hàng nhận lệnh gốc"></asp:Label>
            <asp:TextBox ID="txtRV_CI_Code_ORG" runat="server"></asp:TextBox>
            <asp:Label ID="lblRV_CI_ORG_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblSD_TIME_ORG" runat="server" Text="Thời điểm gửi lệnh gốc"></asp:Label>
            <asp:TextBox ID="txtSD_TIME_ORG" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label>
            <asp:TextBox ID="txtAmount" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_Time" runat="server" Text="Thời điểm gửi"></asp:Label>
            <asp:TextBox ID="txtSendingTime" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblReturn_Reason" runat="server" Text="Lý do hoàn chuyển"></asp:Label>
            <asp:TextBox ID="txtReturn_Reason" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="GroupBox1" runat="server" Text="Thông tin người chuyển"></asp:Label>
            <br />
            <asp:Label ID="lblSD_Name" runat="server" Text="Tên"></asp:Label>
            <asp:TextBox ID="txtSD_Name" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_Code" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:TextBox ID="txtSD_Code" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_Accnt" runat="server" Text="Tài khoản"></asp:Label>
            <asp:TextBox ID="txtSD_Accnt" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblO_Indirect_Id" runat="server" Text="Ngân hàng người chuyển"></asp:Label>
            <asp:TextBox ID="txtO_Indirect_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblReceiverInfor" runat="server" Text="Thông tin người nhận"></asp:Label>
            <br />
            <asp:Label ID="lblRV_Name" runat="server" Text="Tên"></asp:Label>
            <asp:TextBox ID="txtRV_Name" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRV_Code" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:TextBox ID="txtRV_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblRV_Code_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblRV_Accnt" runat="server" Text="Tài khoản"></asp:Label>
            <asp:TextBox ID="txtRV_Accnt" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblR_Indirect_Id" runat="server" Text="Ngân hàng người nhận"></asp:Label>
            <asp:TextBox ID="txtR_Indirect_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label>
            <fieldset id="fdsInterbankMarket" runat="server" visible="false">
                <br />
                <asp:Label ID="lblLNH" runat="server" Text="Thông tin thị trường liên ngân hàng"></asp:Label>
                <br />
                <asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label>
                <asp:TextBox ID="dtpTRX_Date" runat="server"></asp:TextBox>
                <br />
                <asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label>
                <asp:TextBox ID="txtTrxType" runat="server"></asp:TextBox>
                <asp:Label ID="lblTrxTypeName" runat="server"></asp:Label>
                <br />
                <asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label>
                <asp:TextBox ID="txtLaiSuat" runat="server"></asp:TextBox>
                <asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label>
                <br />
                <asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label>
                <asp:TextBox ID="txtKyHan" runat="server"></asp:TextBox>
                <asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label>
                <br />
                <asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label>
                <asp:TextBox ID="txtCurrency2" runat="server"></asp:TextBox>
                <asp:Label ID="lblCurrency" runat="server"></asp:Label>
                <br />
                <asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label>
                <asp:TextBox ID="txtValuablePapers" runat="server"></asp:TextBox>
                <asp:Label ID="lblValuablePapers" runat="server"></asp:Label>
            </fieldset>
            <asp:Button ID="btnApprove" runat="server" Text="Kiểm soát" OnClick="btnApprove_Click" />
            <asp:Button ID="btnPrevious" runat="server" CausesValidation="false" Text="Trước" OnClick="btnPrevious_Click" />
            <asp:Button ID="btnNext" runat="server" CausesValidation="false" Text="Sau" OnClick="btnNext_Click" />
            <asp:Button ID="btnClose" runat="server" CausesValidation="false" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="lblIndexOf" runat="server" Text="/"></asp:Label>
            <asp:Label ID="lblTotal" runat="server"></asp:Label>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
            <asp:HiddenField ID="hidUSER_CERT_APPR" runat="server" />
            <asp:HiddenField ID="hidESIGN_CONTENT" runat="server" />
            <asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" />
            <asp:HiddenField ID="hidRESULT_VALID_ESIGN" runat="server" Value="1" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
