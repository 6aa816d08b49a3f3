<%@ Page Title="Kiểm tra lệnh chuyển tiền" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.KiemTraLenhChuyenTien.Web.frmDetailConf" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <script type="text/javascript">
        // Return and reject need a reason; the server reads it from hidMsg_Reason.
        function fcnGetReason() {
            var strReason = prompt('Lý do từ chối', '');
            if (strReason == null || strReason == '') return false;
            document.getElementById('<%= hidMsg_Reason.ClientID %>').value = strReason;
            return true;
        }
    </script>
    <asp:UpdatePanel ID="UpdatePanel5" runat="server">
        <ContentTemplate>
            <br />
            <asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label>
            <asp:TextBox ID="txtRelation_No" runat="server" OnTextChanged="txtRelation_No_TextChanged" AutoPostBack="true"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRelation_No" runat="server" TargetControlID="txtRelation_No" />
            <asp:Label ID="Label1" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblServ_Code" runat="server" Text="Loại dịch vụ"></asp:Label>
            <asp:DropDownList ID="cboServ_Code" runat="server"></asp:DropDownList>
            <asp:Label ID="Label2" runat="server" Text="*"></asp:Label>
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
            <asp:TextBox ID="txtRCI_Code" runat="server" OnTextChanged="txtRCI_Code_TextChanged" AutoPostBack="true"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRCI_Code" runat="server" TargetControlID="txtRCI_Code" />
            <asp:Label ID="Label3" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblRCI_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblUser_ID" runat="server" Text="Người lập"></asp:Label>
            <asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label>
            <asp:TextBox ID="txtAmount" runat="server"></asp:TextBox>
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtAmount" />
            <asp:Label ID="Label4" runat="server" Text="*"></asp:Label>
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
            <asp:Label ID="Label5" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblSD_ADDR" runat="server" Text="Địa chỉ"></asp:Label>
            <asp:TextBox ID="txtSD_ADDR" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblSD_ACCNT" runat="server" Text="Tài khoản"></asp:Label>
            <asp:TextBox ID="txtSD_ACCNT" runat="server"></asp:TextBox>
            <asp:Label ID="Label6" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblSD_Code" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:TextBox ID="txtSD_Code" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblO_Indirect" runat="server" Text="Ngân hàng người chuyển"></asp:Label>
            <asp:TextBox ID="txtO_Indirect_Code" runat="server" OnTextChanged="txtO_Indirect_Code_TextChanged" AutoPostBack="true"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbO_Indirect_Code" runat="server" TargetControlID="txtO_Indirect_Code" />
            <asp:Label ID="Label14" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label>
            <fieldset id="fdsTPCP" runat="server" visible="false">
                <br />
                <asp:Label ID="lblGovBonds_Code" runat="server" Text="Mã trái phiếu"></asp:Label>
                <asp:TextBox ID="txtGovBonds_Code" runat="server"></asp:TextBox>
            </fieldset>
            <br />
            <asp:Label ID="GroupBox2" runat="server" Text="Thông tin người nhận"></asp:Label>
            <br />
            <asp:Label ID="lblRV_Name" runat="server" Text="Tên"></asp:Label>
            <asp:TextBox ID="txtRV_Name" runat="server"></asp:TextBox>
            <asp:Label ID="Label7" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblRV_ADDR" runat="server" Text="Địa chỉ"></asp:Label>
            <asp:TextBox ID="txtRV_ADDR" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRV_ACCNT" runat="server" Text="Tài khoản"></asp:Label>
            <asp:TextBox ID="txtRV_ACCNT" runat="server"></asp:TextBox>
            <asp:Label ID="Label8" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblRV_Code" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:TextBox ID="txtRV_Code" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblR_Indirect_ID" runat="server" Text="Ngân hàng người nhận"></asp:Label>
            <asp:TextBox ID="txtR_Indirect_Code" runat="server" OnTextChanged="txtR_Indirect_Code_TextChanged" AutoPostBack="true"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbR_Indirect_Code" runat="server" TargetControlID="txtR_Indirect_Code" />
            <asp:Label ID="Label15" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblTax_Code" runat="server" Text="Mã số thuế"></asp:Label>
            <asp:TextBox ID="txtTax_Code" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblReference" runat="server" Text="Số tham chiếu"></asp:Label>
            <asp:TextBox ID="txtReference" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblContent" runat="server" Text="Nội dung"></asp:Label>
            <asp:TextBox ID="txtContent" runat="server"></asp:TextBox>
            <asp:Label ID="Label9" runat="server" Text="*"></asp:Label>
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
            <fieldset id="fdsKBNN" runat="server" visible="false">
                <br />
                <asp:Label ID="lblThongTinDanhChoKBNN" runat="server" Text="Thông tin dành cho kho bạc nhà nước"></asp:Label>
                <br />
                <asp:Label ID="lblSoThamChieu" runat="server" Text="Số tham chiếu"></asp:Label>
                <asp:TextBox ID="txtSoThamCHieu" runat="server"></asp:TextBox>
                <br />
                <asp:Label ID="lblSoCT" runat="server" Text="Số chứng từ"></asp:Label>
                <asp:TextBox ID="txtSoCT" runat="server"></asp:TextBox>
                <asp:Label ID="Label21" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="lblKyHieuCT" runat="server" Text="Ký hiệu chứng từ"></asp:Label>
                <asp:TextBox ID="txtKyHieuCT" runat="server"></asp:TextBox>
                <asp:Label ID="Label20" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="Label10" runat="server" Text="Tên người nộp thuế"></asp:Label>
                <asp:TextBox ID="txtTNT" runat="server"></asp:TextBox>
                <asp:Label ID="Label12" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="Label16" runat="server" Text="Địa chỉ người nộp thuế"></asp:Label>
                <asp:TextBox ID="txtDNT" runat="server"></asp:TextBox>
                <br />
                <asp:Label ID="lblSD_TaxCode" runat="server" Text="Mã số thuế"></asp:Label>
                <asp:TextBox ID="txtSD_TaxCode" runat="server"></asp:TextBox>
                <br />
                <asp:Label ID="lblDBHC" runat="server" Text="Mã địa bàn hành chính"></asp:Label>
                <asp:TextBox ID="txtMaDBHC" runat="server"></asp:TextBox>
                <asp:Label ID="Label22" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="lblTitleCQT" runat="server" Text="Mã cơ quan thu"></asp:Label>
                <asp:TextBox ID="txtCQT" runat="server"></asp:TextBox>
                <br />
                <asp:Label ID="lblTenCQT" runat="server" Text="Tên cơ quan thu"></asp:Label>
                <asp:TextBox ID="txtTenCQT" runat="server"></asp:TextBox>
                <br />
                <asp:Label ID="lblNNT" runat="server" Text="Ngày nộp thuế"></asp:Label>
                <asp:TextBox ID="txtNNT" runat="server"></asp:TextBox>
                <br />
                <asp:Label ID="lblLTH" runat="server" Text="Loại thu"></asp:Label>
                <asp:DropDownList ID="cboLTH" runat="server"></asp:DropDownList>
                <br />
                <asp:Label ID="lblDichThu" runat="server" Text="Đích thu"></asp:Label>
                <asp:RadioButton ID="rboNopNSNN" runat="server" Checked="true" GroupName="grprboNopNSNN" Text="Nộp NSNN" />
                <asp:RadioButton ID="rboTKTamThu" runat="server" GroupName="grprboNopNSNN" Text="Tài khoản tạm thu" />
                <asp:RadioButton ID="rboTKThuHoi" runat="server" GroupName="grprboNopNSNN" Text="Tài khoản thu hồi" />
                <br />
                <asp:Label ID="lblTheoQD" runat="server" Text="Theo quyết định"></asp:Label>
                <asp:CheckBox ID="chkKiemToanNN" runat="server" Text="Kiểm toán nhà nước" />
                <asp:CheckBox ID="chkThanhTraTC" runat="server" Text="Thanh tra tài chính" />
                <asp:CheckBox ID="chkThanhTraCP" runat="server" Text="Thanh tra chính phủ" />
                <asp:CheckBox ID="chkCQKhac" runat="server" Text="Cơ quan khác" />
                <asp:GridView ID="dgvMLNS" runat="server" AutoGenerateColumns="false" OnPageIndexChanging="dgvMLNS_PageIndexChanging">
                  <Columns>
                    <asp:BoundField DataField="txtSoThongBao" HeaderText="Số tờ khai" />
                    <asp:BoundField DataField="txtNgayThongBao" HeaderText="Ngày tờ khai" />
                    <asp:BoundField DataField="txtNoiDungVST" HeaderText="Nội dung" />
                    <asp:BoundField DataField="txtSTN" HeaderText="Số tiền" />
                    <asp:BoundField DataField="txtNDKCode" HeaderText="Mã nội dung kinh tế" />
                    <asp:BoundField DataField="txtMCHCode" HeaderText="Mã chương" />
                  </Columns>
                </asp:GridView>
            </fieldset>
            <br />
            <asp:Label ID="lblOPRT1" runat="server" Text="Loại nghiệp vụ"></asp:Label>
            <asp:TextBox ID="txtOPRT1" runat="server"></asp:TextBox>
            <asp:Label ID="lblDisplay_OP1" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblOPRT2" runat="server" Text="Nội dung thanh toán"></asp:Label>
            <asp:TextBox ID="txtOPRT2" runat="server"></asp:TextBox>
            <asp:Label ID="Label11" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblDisplay_OP2" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblFee_Flag" runat="server" Text="Phí"></asp:Label>
            <asp:DropDownList ID="cboFee_Flag" runat="server"></asp:DropDownList>
            <br />
            <asp:Label ID="lblFeeCI" runat="server" Text="Ngân hàng thu phí"></asp:Label>
            <asp:TextBox ID="txtFeeCICode" runat="server"></asp:TextBox>
            <asp:Label ID="lblFeeCIName" runat="server"></asp:Label>
            <fieldset id="fdsDebit" runat="server" visible="false">
                <br />
                <asp:Label ID="lblDebit" runat="server" Text="Trả lời lệnh chuyển nợ"></asp:Label>
                <asp:RadioButton ID="rdbAccept" runat="server" Checked="true" GroupName="grprdbAccept" Text="Chấp nhận" />
                <asp:RadioButton ID="rdbReject" runat="server" GroupName="grprdbAccept" Text="Từ chối" />
                <asp:TextBox ID="txtReject_Reason" runat="server"></asp:TextBox>
            </fieldset>
            <asp:Button ID="btnConfirm" runat="server" Text="Kiểm tra" OnClick="btnConfirm_Click" />
            <asp:Button ID="btnReturn" runat="server" CausesValidation="false" Text="Trả lại" OnClientClick="return fcnGetReason();" OnClick="btnReturn_Click" />
            <asp:Button ID="btnReject" runat="server" CausesValidation="false" Text="Từ chối" OnClientClick="return fcnGetReason();" OnClick="btnReject_Click" />
            <asp:Button ID="btnPrevios" runat="server" CausesValidation="false" Text="Trước" OnClick="btnPrevios_Click" />
            <asp:Button ID="btnNext" runat="server" CausesValidation="false" Text="Sau" OnClick="btnNext_Click" />
            <asp:Button ID="btnClose" runat="server" CausesValidation="false" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:Label ID="lblTongSo" runat="server"></asp:Label>
            <asp:Button ID="btnImport" runat="server" CausesValidation="false" Text="Nhập tệp" />
            <br />
            <asp:Label ID="lblSD_Indentify" runat="server" Text="Số CMND"></asp:Label>
            <asp:TextBox ID="txtSD_Indentify" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblRV_Indentify" runat="server" Text="Số CMND"></asp:Label>
            <asp:TextBox ID="txtRV_Indentify" runat="server"></asp:TextBox>
            <asp:HiddenField ID="hidTrx_Type" runat="server" />
            <asp:HiddenField ID="hidO_CI_ID" runat="server" />
            <asp:HiddenField ID="hidTrx_Date" runat="server" />
            <asp:HiddenField ID="hidR_CI_ID" runat="server" />
            <asp:HiddenField ID="hidSD_Time" runat="server" />
            <asp:HiddenField ID="hidTrx_Status" runat="server" />
            <asp:HiddenField ID="hidO_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidR_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidFeeCI_ID" runat="server" />
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidTAD_ID" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidMsg_Type" runat="server" />
            <asp:HiddenField ID="hidInput_Type" runat="server" />
            <asp:HiddenField ID="hidE_Sign" runat="server" />
            <asp:HiddenField ID="hidProcess" runat="server" />
            <asp:HiddenField ID="hidMsg_Reason" runat="server" />
            <asp:HiddenField ID="hidFocusControlName" runat="server" />
            <asp:HiddenField ID="hidlblRCI_Name" runat="server" />
            <asp:HiddenField ID="hidlblO_Indirect_Name" runat="server" />
            <asp:HiddenField ID="hidlblR_Indirect_Name" runat="server" />
            <asp:HiddenField ID="hidReference" runat="server" />
            <asp:HiddenField ID="hidCIDate" runat="server" />
            <asp:HiddenField ID="hidVersionDate" runat="server" />
            <asp:HiddenField ID="hidLTHCode" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
