<%@ Page Title="Kiểm soát trả lời lệnh chuyển nợ đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemSoatLenhChuyenDen.Web.frmAppIncom_PAD" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel5" runat="server">
        <ContentTemplate>
            <br />
            <asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label>
            <asp:TextBox ID="txtRelation_No" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblServ_Code" runat="server" Text="Loại dịch vụ"></asp:Label>
            <asp:TextBox ID="txtServ_Code" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblO_CI_ID" runat="server" Text="Ngân hàng gửi lệnh"></asp:Label>
            <asp:TextBox ID="txtOCI_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblOCI_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblDate" runat="server" Text="Ngày giờ"></asp:Label>
            <asp:TextBox ID="txtDate" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtTime" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRCI_ID" runat="server" Text="Ngân hàng nhận lệnh"></asp:Label>
            <asp:TextBox ID="txtRCI_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblRCI_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblUser_ID" runat="server" Text="Người lập"></asp:Label>
            <asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label>
            <asp:TextBox ID="txtAmount" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtCurrency" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSerial_No" runat="server" Text="Số hiệu"></asp:Label>
            <asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_Time" runat="server" Text="Thời điểm gửi"></asp:Label>
            <asp:TextBox ID="txtDisplaySDTime" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label>
            <asp:TextBox ID="txtStatus" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="GroupBox1" runat="server" Text="Thông tin người chuyển"></asp:Label>
            <br />
            <asp:Label ID="lblSD_Name" runat="server" Text="Tên"></asp:Label>
            <asp:TextBox ID="txtSD_Name" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_ADDR" runat="server" Text="Địa chỉ"></asp:Label>
            <asp:TextBox ID="txtSD_ADDR" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_ACCNT" runat="server" Text="Tài khoản"></asp:Label>
            <asp:TextBox ID="txtSD_ACCNT" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_Code" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:TextBox ID="txtSD_Code" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblO_Indirect" runat="server" Text="Ngân hàng người chuyển"></asp:Label>
            <asp:TextBox ID="txtO_Indirect_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="GroupBox2" runat="server" Text="Thông tin người nhận"></asp:Label>
            <br />
            <asp:Label ID="lblRV_Name" runat="server" Text="Tên"></asp:Label>
            <asp:TextBox ID="txtRV_Name" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRV_ADDR" runat="server" Text="Địa chỉ"></asp:Label>
            <asp:TextBox ID="txtRV_ADDR" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRV_ACCNT" runat="server" Text="Tài khoản"></asp:Label>
            <asp:TextBox ID="txtRV_ACCNT" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRV_Code" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:TextBox ID="txtRV_Code" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblR_Indirect_ID" runat="server" Text="Ngân hàng người nhận"></asp:Label>
            <asp:TextBox ID="txtR_Indirect_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblReference" runat="server" Text="Số tham chiếu"></asp:Label>
            <asp:TextBox ID="txtReference" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblContent" runat="server" Text="Nội dung"></asp:Label>
            <asp:TextBox ID="txtContent" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblOPRT1" runat="server" Text="Loại nghiệp vụ"></asp:Label>
            <asp:TextBox ID="txtOPRT1" runat="server"></asp:TextBox>
            <asp:Label ID="lblDisplay_OP1" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblOPRT2" runat="server" Text="Nội dung thanh toán"></asp:Label>
            <asp:TextBox ID="txtOPRT2" runat="server"></asp:TextBox>
            <asp:Label ID="lblDisplay_OP2" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblFee_Flag" runat="server" Text="Phí"></asp:Label>
            <asp:TextBox ID="txtFeeFlag" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblFeeCI" runat="server" Text="Ngân hàng thu phí"></asp:Label>
            <asp:TextBox ID="txtFeeCICode" runat="server"></asp:TextBox>
            <asp:Label ID="lblFeeCIName" runat="server"></asp:Label>
            <fieldset id="fdsDebit" runat="server">
                <br />
                <asp:Label ID="lblDebit" runat="server" Text="Trả lời lệnh chuyển nợ"></asp:Label>
                <asp:RadioButton ID="rdbAccept" runat="server" Checked="true" GroupName="grprdbAccept" Text="Chấp nhận" />
                <asp:RadioButton ID="rdbReject" runat="server" GroupName="grprdbAccept" Text="Từ chối" />
                <asp:TextBox ID="txtReject_Reason" runat="server"></asp:TextBox>
            </fieldset>
            <asp:Button ID="btnApprove" runat="server" Text="Kiểm soát" OnClick="btnApprove_Click" />
            <asp:Button ID="btnPrevious" runat="server" CausesValidation="false" Text="Trước" OnClick="btnPrevious_Click" />
            <asp:Button ID="btnNext" runat="server" CausesValidation="false" Text="Sau" OnClick="btnNext_Click" />
            <asp:Button ID="btnClose" runat="server" CausesValidation="false" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:Label ID="lblTotal" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblSD_Indentify" runat="server" Text="Số CMND"></asp:Label>
            <asp:TextBox ID="txtSD_Indentify" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRV_Indentify" runat="server" Text="Số CMND"></asp:Label>
            <asp:TextBox ID="txtRV_Indentify" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtTax_Code" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblTax_Code" runat="server" Text="Mã số thuế"></asp:Label>
            <asp:HiddenField ID="hidO_CI_ID" runat="server" />
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidR_CI_ID" runat="server" />
            <asp:HiddenField ID="hidO_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidR_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidFeeCI_ID" runat="server" />
            <asp:HiddenField ID="hidlblO_Indirect_Name" runat="server" />
            <asp:HiddenField ID="hidlblR_Indirect_Name" runat="server" />
            <asp:HiddenField ID="hidlblFeeCIName" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
            <asp:HiddenField ID="hidUSER_CERT_APPR" runat="server" />
            <asp:HiddenField ID="hidESIGN_CONTENT" runat="server" />
            <asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" />
            <asp:HiddenField ID="hidRESULT_VALID_ESIGN" runat="server" Value="1" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
