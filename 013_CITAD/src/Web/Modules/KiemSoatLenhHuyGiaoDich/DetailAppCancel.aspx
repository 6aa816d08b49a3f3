<%@ Page Title="Kiểm soát yêu cầu hủy giao dịch" Language="VB" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.WEB.VB.DetailAppCancel" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel5" runat="server">
        <ContentTemplate>
            <table>
                <tr><td><asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label></td><td><asp:TextBox ID="txtRelation_No" runat="server" AutoPostBack="true" OnTextChanged="txtRelation_No_TextChanged"></asp:TextBox></td><td><asp:Label ID="lblServ_Code" runat="server" Text="Loại dịch vụ"></asp:Label></td><td><asp:TextBox ID="txtServ_Code" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblO_CI_ID" runat="server" Text="NH gửi lệnh"></asp:Label></td><td><asp:TextBox ID="txtOCI_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblOCI_Name" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblDate" runat="server" Text="Ngày giao dịch"></asp:Label></td><td><asp:TextBox ID="txtDate" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblRCI_ID" runat="server" Text="NH nhận lệnh"></asp:Label></td><td><asp:TextBox ID="txtRCI_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblRCI_Name" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblUser_ID" runat="server" Text="Người tạo"></asp:Label></td><td><asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label></td><td><asp:TextBox ID="txtAmount" runat="server"></asp:TextBox></td><td><asp:TextBox ID="txtCurrency" runat="server"></asp:TextBox></td><td><asp:Label ID="lblSerial_No" runat="server" Text="Số hiệu giao dịch"></asp:Label></td><td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblSD_Time" runat="server" Text="Thời gian gửi"></asp:Label></td><td><asp:TextBox ID="txtDisplaySDTime" runat="server"></asp:TextBox></td><td><asp:Label ID="lblTrx_Status" runat="server" Text="Tình trạng"></asp:Label></td><td><asp:TextBox ID="txtStatus" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblCancel_Reasion" runat="server" Text="Lý do hủy"></asp:Label></td><td><asp:TextBox ID="txtCancel_Reasion" runat="server" TextMode="MultiLine"></asp:TextBox></td></tr>
                <tr><td colspan="6"><b><asp:Label ID="gbSD_Info" runat="server" Text="Thông tin người chuyển"></asp:Label></b></td></tr>
                <tr><td><asp:Label ID="lblSD_Name" runat="server" Text="Tên"></asp:Label></td><td><asp:TextBox ID="txtSD_Name" runat="server"></asp:TextBox></td><td><asp:Label ID="lblSD_ADDR" runat="server" Text="Địa chỉ"></asp:Label></td><td><asp:TextBox ID="txtSD_ADDR" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblSD_ACCNT" runat="server" Text="Tài khoản"></asp:Label></td><td><asp:TextBox ID="txtSD_ACCNT" runat="server"></asp:TextBox></td><td><asp:Label ID="lblSD_Code" runat="server" Text="Tại NH"></asp:Label></td><td><asp:TextBox ID="txtSD_Code" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblO_Indirect" runat="server" Text="NH gián tiếp gửi"></asp:Label></td><td><asp:TextBox ID="txtO_Indirect_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblO_Indirect_Name" runat="server" Text=""></asp:Label></td></tr>
                <tr><td colspan="6"><b><asp:Label ID="gbRV_Info" runat="server" Text="Thông tin người nhận"></asp:Label></b></td></tr>
                <tr><td><asp:Label ID="lblRV_Name" runat="server" Text="Tên"></asp:Label></td><td><asp:TextBox ID="txtRV_Name" runat="server"></asp:TextBox></td><td><asp:Label ID="lblRV_ADDR" runat="server" Text="Địa chỉ"></asp:Label></td><td><asp:TextBox ID="txtRV_ADDR" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblRV_ACCNT" runat="server" Text="Tài khoản"></asp:Label></td><td><asp:TextBox ID="txtRV_ACCNT" runat="server"></asp:TextBox></td><td><asp:Label ID="lblRV_Code" runat="server" Text="Tại NH"></asp:Label></td><td><asp:TextBox ID="txtRV_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblRV_Code_Name" runat="server" Text=""></asp:Label></td></tr>
                <tr><td><asp:Label ID="lblR_Indirect_ID" runat="server" Text="NH gián tiếp nhận"></asp:Label></td><td><asp:TextBox ID="txtR_Indirect_Code" runat="server"></asp:TextBox></td><td><asp:Label ID="lblR_Indirect_Name" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblReference" runat="server" Text="Tham chiếu"></asp:Label></td><td><asp:TextBox ID="txtReference" runat="server"></asp:TextBox></td></tr>
            </table>
            <fieldset id="fdsInterbankMarket" runat="server">
            <table>
                <tr><td><asp:Label ID="lblLNH" runat="server" Text="Thị trường liên ngân hàng"></asp:Label></td><td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label></td><td><asp:TextBox ID="dtpTRX_Date" runat="server"></asp:TextBox></td><td><asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label></td><td><asp:TextBox ID="txtTrxType" runat="server"></asp:TextBox></td><td><asp:Label ID="lblTrxType" runat="server" Text=""></asp:Label></td></tr>
                <tr><td><asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label></td><td><asp:TextBox ID="txtLaiSuat" runat="server"></asp:TextBox></td><td><asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label></td><td><asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label></td><td><asp:TextBox ID="txtKyHan" runat="server"></asp:TextBox></td><td><asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label></td></tr>
                <tr><td><asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label></td><td><asp:TextBox ID="txtCurrency2" runat="server"></asp:TextBox></td><td><asp:Label ID="lblCurrency" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label></td><td><asp:TextBox ID="txtValuablePapers" runat="server"></asp:TextBox></td><td><asp:Label ID="lblValuablePapers" runat="server" Text=""></asp:Label></td></tr>
            </table>
            </fieldset>
            <table>
                <tr><td><asp:Label ID="lblContent" runat="server" Text="Nội dung"></asp:Label></td><td><asp:TextBox ID="txtContent" runat="server" TextMode="MultiLine"></asp:TextBox></td><td><asp:Label ID="lblOPRT1" runat="server" Text="Nghiệp vụ 1"></asp:Label></td><td><asp:TextBox ID="txtOPRT1" runat="server"></asp:TextBox></td><td><asp:Label ID="lblDisplay_OP1" runat="server" Text=""></asp:Label></td></tr>
                <tr><td><asp:Label ID="lblOPRT2" runat="server" Text="Nghiệp vụ 2"></asp:Label></td><td><asp:TextBox ID="txtOPRT2" runat="server"></asp:TextBox></td><td><asp:Label ID="lblDisplay_OP2" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblFee_Flag" runat="server" Text="Phí"></asp:Label></td><td><asp:TextBox ID="txtFee_Flag" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblFeeCI" runat="server" Text="NH thu phí"></asp:Label></td><td><asp:TextBox ID="txtFeeCICode" runat="server"></asp:TextBox></td><td><asp:Label ID="lblFeeCIName" runat="server" Text=""></asp:Label></td><td><asp:TextBox ID="txtSD_Indentify" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblSD_Indentify" runat="server" Text="Giấy tờ tùy thân người chuyển"></asp:Label></td><td><asp:Label ID="lblServ_Name" runat="server" Text=""></asp:Label></td><td><asp:Label ID="lblTax_Code" runat="server" Text="Mã số thuế"></asp:Label></td><td><asp:TextBox ID="txtTax_Code" runat="server"></asp:TextBox></td></tr>
                <tr><td><asp:Label ID="lblRV_Indentify" runat="server" Text="Giấy tờ tùy thân người nhận"></asp:Label></td><td><asp:TextBox ID="txtRV_Indentify" runat="server"></asp:TextBox></td></tr>
            </table>
            <div>
                <asp:Button ID="btnApprove" runat="server" Text="Duyệt" OnClick="btnApprove_Click" />
                <asp:Button ID="btnReturn" runat="server" Text="Trả lại" CausesValidation="false" OnClick="btnReturn_Click" />
                <asp:Button ID="btnReject" runat="server" Text="Từ chối" CausesValidation="false" OnClick="btnReject_Click" />
                <asp:Button ID="btnPrevios" runat="server" Text="&lt;&lt;" CausesValidation="false" OnClick="btnPrevios_Click" />
                <asp:Button ID="btnNext" runat="server" Text="&gt;&gt;" CausesValidation="false" OnClick="btnNext_Click" />
                <asp:Button ID="btnPrint" runat="server" Text="In" CausesValidation="false" OnClick="btnPrint_Click" />
                <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
                <asp:Label ID="lblCount" runat="server" Text="Bản ghi:"></asp:Label> <asp:Label ID="lblTongSo" runat="server" Text=""></asp:Label>
            </div>
            <asp:HiddenField ID="hidTrx_Type" runat="server" />
            <asp:HiddenField ID="hidO_CI_ID" runat="server" />
            <asp:HiddenField ID="hidTrx_Date" runat="server" />
            <asp:HiddenField ID="hidR_CI_ID" runat="server" />
            <asp:HiddenField ID="hidSD_Time" runat="server" />
            <asp:HiddenField ID="hidTrx_Status" runat="server" />
            <asp:HiddenField ID="hidO_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidR_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidFeeCI_ID" runat="server" />
            <asp:HiddenField ID="hidMsg_Key_TBLTRANSACTIONMSG_ORG" runat="server" />
            <asp:HiddenField ID="hidMsg_Key_TBLCANCEL_TRX" runat="server" />
            <asp:HiddenField ID="hidTAD_ID" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidMsg_Type" runat="server" />
            <asp:HiddenField ID="hidInput_Type" runat="server" />
            <asp:HiddenField ID="hidE_Sign" runat="server" />
            <asp:HiddenField ID="hidProcess" runat="server" />
            <asp:HiddenField ID="hidAPPR_ID" runat="server" />
            <asp:HiddenField ID="hidWaitReason" runat="server" />
            <asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" />
            <asp:HiddenField ID="hidESIGN_CONTENT" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
