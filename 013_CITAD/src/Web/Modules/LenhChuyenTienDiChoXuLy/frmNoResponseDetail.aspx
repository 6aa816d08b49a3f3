<%@ Page Title="Chi tiết lệnh chuyển tiền đi chờ xử lý" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.frmNoResponseDetail" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr><td><asp:Label ID="lblTRX_TYPE" runat="server" Text="Loại dịch vụ"></asp:Label></td><td><asp:TextBox ID="txtServ_code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblTrxTypeName" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label></td><td><asp:TextBox ID="txtRelation_No" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblO_CI_ID" runat="server" Text="NH gửi lệnh"></asp:Label></td><td><asp:TextBox ID="txtO_CI_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblO_CI_Name" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giao dịch"></asp:Label></td><td><asp:TextBox ID="txtTrx_Date" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblR_CI_ID" runat="server" Text="NH nhận lệnh"></asp:Label></td><td><asp:TextBox ID="txtR_CI_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblReceivingBank" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblTellerID" runat="server" Text="Người tạo"></asp:Label></td><td><asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label></td><td><asp:TextBox ID="txtAmount" runat="server"></asp:TextBox></td><td><asp:Label ID="lblSerialNo" runat="server" Text="Số hiệu giao dịch"></asp:Label></td><td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblCurrency1" runat="server" Text="Loại tiền"></asp:Label></td><td><asp:TextBox ID="txtCurrency" runat="server"></asp:TextBox></td><td><asp:Label ID="lblSD_Time" runat="server" Text="Thời gian gửi"></asp:Label></td><td><asp:TextBox ID="txtSD_Time" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblStatus" runat="server" Text="Tình trạng"></asp:Label></td><td><asp:TextBox ID="txtStatus" runat="server"></asp:TextBox></td></tr>
                <tr><td colspan="6"><b><asp:Label ID="grbSendingInfo" runat="server" Text="Thông tin người chuyển"></asp:Label></b></td></tr>
                <tr><td><asp:Label ID="lblSD_Name" runat="server" Text="Tên"></asp:Label></td><td><asp:TextBox ID="txtSD_Name" runat="server"></asp:TextBox></td><td><asp:Label ID="lblSD_Addr" runat="server" Text="Địa chỉ"></asp:Label></td><td><asp:TextBox ID="txtSD_Addr" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblSD_Accnt" runat="server" Text="Tài khoản"></asp:Label></td><td><asp:TextBox ID="txtSD_Accnt" runat="server"></asp:TextBox></td><td><asp:Label ID="lblSD_Code" runat="server" Text="Tại NH"></asp:Label></td><td><asp:TextBox ID="txtSD_Code" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblO_Indirect_Id" runat="server" Text="NH gián tiếp gửi"></asp:Label></td><td><asp:TextBox ID="txtO_Indirect_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblO_Indirect_Name" runat="server" Text=""></asp:Label></td></tr>
            </table>
            <fieldset id="Fieldset3" runat="server">
            <table>
                <tr><td colspan="6"><b><asp:Label ID="grbReceivingInfo" runat="server" Text="Thông tin người nhận"></asp:Label></b></td></tr>
                <tr><td><asp:Label ID="lblRV_Name" runat="server" Text="Tên"></asp:Label></td><td><asp:TextBox ID="txtRV_Name" runat="server"></asp:TextBox></td><td><asp:Label ID="lblRV_Addr" runat="server" Text="Địa chỉ"></asp:Label></td><td><asp:TextBox ID="txtRV_Addr" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblRV_Accnt" runat="server" Text="Tài khoản"></asp:Label></td><td><asp:TextBox ID="txtRV_Accnt" runat="server"></asp:TextBox></td><td><asp:Label ID="lblRV_Code" runat="server" Text="Tại NH"></asp:Label></td><td><asp:TextBox ID="txtRV_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblRV_Code_Name" runat="server" Text=""></asp:Label></td></tr>
                <tr><td><asp:Label ID="lblRV_At" runat="server" Text="NH gián tiếp nhận"></asp:Label></td><td><asp:TextBox ID="txtR_Indirect_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblR_Indirect_Name" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblReference" runat="server" Text="Tham chiếu"></asp:Label></td></tr>
            </table>
            </fieldset>
            <table>
                <tr><td><asp:TextBox ID="txtReference" runat="server"></asp:TextBox></td></tr>
            </table>
            <fieldset id="fdsInterbankMarket" runat="server">
            <table>
                <tr><td><asp:Label ID="lblLNH" runat="server" Text="Thị trường liên ngân hàng"></asp:Label></td><td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label></td><td><asp:TextBox ID="dtpTRX_Date" runat="server"></asp:TextBox></td><td><asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label></td><td><asp:TextBox ID="txtTrxType" runat="server"></asp:TextBox></td><td><asp:Label ID="lblTrxType" runat="server" Text=""></asp:Label></td></tr>
                <tr><td><asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label></td><td><asp:TextBox ID="txtLaiSuat" runat="server"></asp:TextBox></td><td><asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label></td><td><asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label></td><td><asp:TextBox ID="txtKyHan" runat="server"></asp:TextBox></td><td><asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label></td></tr>
                <tr><td><asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label></td><td><asp:TextBox ID="txtCurrency2" runat="server"></asp:TextBox></td><td><asp:Label ID="lblCurrency" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label></td><td><asp:TextBox ID="txtValuablePapers" runat="server"></asp:TextBox></td><td><asp:Label ID="lblValuablePapers" runat="server" Text=""></asp:Label></td></tr>
            </table>
            </fieldset>
            <table>
                <tr><td><asp:Label ID="lblContent" runat="server" Text="Nội dung"></asp:Label></td><td><asp:TextBox ID="txtContent" runat="server" TextMode="MultiLine"></asp:TextBox></td><td><asp:Label ID="lblEIS_OP1" runat="server" Text="Nghiệp vụ 1"></asp:Label></td><td><asp:TextBox ID="txtEIS_OP1" runat="server"></asp:TextBox></td><td><asp:Label ID="lblEIS_OP1Name" runat="server" Text=""></asp:Label></td></tr>
                <tr><td><asp:Label ID="lblEIS_OP2" runat="server" Text="Nghiệp vụ 2"></asp:Label></td><td><asp:TextBox ID="txtEIS_OP2" runat="server"></asp:TextBox></td><td><asp:Label ID="lblEIS_OP2Name" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblFee_Flag" runat="server" Text="Phí"></asp:Label></td><td><asp:TextBox ID="txtFee_Flag" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblFee_CI_ID" runat="server" Text="NH thu phí"></asp:Label></td><td><asp:TextBox ID="txtFee_CI_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblFee_CI_Name" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblSD_Identify" runat="server" Text="Giấy tờ tùy thân người chuyển"></asp:Label></td><td><asp:TextBox ID="txtSD_Identify" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblRV_Identify" runat="server" Text="Giấy tờ tùy thân người nhận"></asp:Label></td><td><asp:TextBox ID="txtRV_Identify" runat="server"></asp:TextBox></td><td><asp:Label ID="lblTax_Code" runat="server" Text="Mã số thuế"></asp:Label></td><td><asp:TextBox ID="txtTax_Code" runat="server"></asp:TextBox></td></tr>
            </table>
            <div>
                <asp:Button ID="btnInquiry" runat="server" Text="Vấn tin" CausesValidation="false" OnClick="btnInquiry_Click" />
                <asp:Button ID="btnReSend" runat="server" Text="Gửi lại" CausesValidation="false" OnClick="btnReSend_Click" />
                <asp:Button ID="btlBlock" runat="server" Text="Phong tỏa" CausesValidation="false" OnClick="btlBlock_Click" />
                <asp:Button ID="btnPrevious" runat="server" Text="&lt;&lt;" CausesValidation="false" OnClick="btnPrevious_Click" />
                <asp:Button ID="btnNext" runat="server" Text="&gt;&gt;" CausesValidation="false" OnClick="btnNext_Click" />
                <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
                <asp:Label ID="Label30" runat="server" Text="Bản ghi:"></asp:Label> <asp:Label ID="lblTotal" runat="server" Text=""></asp:Label>
            </div>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidMasterForm" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
