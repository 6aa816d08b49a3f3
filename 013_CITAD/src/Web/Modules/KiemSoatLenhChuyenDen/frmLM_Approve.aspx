<%@ Page Title="Kiểm soát tra soát đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemSoatLenhChuyenDen.Web.frmLM_Approve" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <br />
            <asp:Label ID="lblO_CI_ID" runat="server" Text="Ngân hàng gửi lệnh"></asp:Label>
            <asp:TextBox ID="txtO_CI_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblO_CI_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblSerial_No" runat="server" Text="Số hiệu"></asp:Label>
            <asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblR_CI_ID" runat="server" Text="Ngân hàng nhận lệnh"></asp:Label>
            <asp:TextBox ID="txtR_CI_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblR_CI_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblUser_ID" runat="server" Text="Người lập"></asp:Label>
            <asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_Time" runat="server" Text="Thời điểm gửi"></asp:Label>
            <asp:TextBox ID="txtSD_Time" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblTrxDate" runat="server" Text="Ngày giao dịch"></asp:Label>
            <asp:TextBox ID="txtTrxDate" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblTrx_Staus" runat="server" Text="Trạng thái"></asp:Label>
            <asp:TextBox ID="txtTrxStatusName" runat="server"></asp:TextBox>
            <fieldset id="fdsInterbankMarket" runat="server" visible="false">
                <br />
                <asp:Label ID="lblLNH" runat="server" Text="Thông tin thị trường liên ngân hàng"></asp:Label>
                <br />
                <asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label>
                <asp:TextBox ID="dtpTRX_Date" runat="server"></asp:TextBox>
                <br />
                <asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label>
                <asp:TextBox ID="txtTrxType" runat="server"></asp:TextBox>
                <asp:Label ID="lblTrxType" runat="server"></asp:Label>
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
            <asp:Label ID="Label1" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblTrx_Date_Org" runat="server" Text="Ngày lệnh gốc"></asp:Label>
            <asp:TextBox ID="txtTrx_Date_Org" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblTrx_Type" runat="server" Text="Loại lệnh"></asp:Label>
            <asp:RadioButton ID="rdbLV" runat="server" Checked="true" GroupName="grprdbLV" Text="Giá trị thấp" />
            <asp:RadioButton ID="rdbHV" runat="server" GroupName="grprdbLV" Text="Giá trị cao" />
            <br />
            <asp:Label ID="lblSerial_No_Org" runat="server" Text="Số hiệu lệnh gốc"></asp:Label>
            <asp:TextBox ID="txtSerial_No_Org" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblO_Indirect_ID" runat="server" Text="Ngân hàng người chuyển"></asp:Label>
            <asp:TextBox ID="txtO_Indirect_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblR_Indirect_ID" runat="server" Text="Ngân hàng người nhận"></asp:Label>
            <asp:TextBox ID="txtR_Indirect_Code" runat="server"></asp:TextBox>
            <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblLetter_Content" runat="server" Text="Nội dung tra soát"></asp:Label>
            <asp:TextBox ID="txtLetter_Content" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRCI_Time" runat="server" Text="Thời điểm nhận"></asp:Label>
            <asp:TextBox ID="txtRCI_Time" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblLetter_ContentX" runat="server" Text="Nội dung trả lời"></asp:Label>
            <asp:TextBox ID="txtLetter_ContentX" runat="server"></asp:TextBox>
            <asp:Button ID="btnApprove" runat="server" Text="Kiểm soát" OnClick="btnApprove_Click" />
            <asp:Button ID="btnPrevious" runat="server" CausesValidation="false" Text="Trước" OnClick="btnPrevious_Click" />
            <asp:Button ID="btnNext" runat="server" CausesValidation="false" Text="Sau" OnClick="btnNext_Click" />
            <asp:Button ID="btnPrint" runat="server" CausesValidation="false" Text="In" OnClick="btnPrint_Click" />
            <asp:Button ID="btnClose" runat="server" CausesValidation="false" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="Label30" runat="server" Text="/"></asp:Label>
            <asp:Label ID="lblTotalRecord" runat="server"></asp:Label>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidMsg_Reason" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidUSER_CERT_APPR" runat="server" />
            <asp:HiddenField ID="hidESIGN_CONTENT" runat="server" />
            <asp:HiddenField ID="hidESIGN_MESSAGE" runat="server" />
            <asp:HiddenField ID="hidRESULT_VALID_ESIGN" runat="server" Value="1" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
