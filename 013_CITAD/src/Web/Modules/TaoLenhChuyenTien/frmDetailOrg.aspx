<%@ Page Title="Tạo lệnh chuyển tiền" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoLenhChuyenTien.Web.frmDetailOrg" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel5" runat="server">
        <ContentTemplate>
            <asp:CheckBox ID="chkInterbankMarket" runat="server" Text="Thị trường liên ngân hàng" OnCheckedChanged="chkInterbankMarket_CheckedChanged" AutoPostBack="true" />
            <asp:CheckBox ID="chkKBNN" runat="server" Text="Nộp ngân sách nhà nước" OnCheckedChanged="chkKBNN_CheckedChanged" AutoPostBack="true" />
            <asp:CheckBox ID="chkTPCP" runat="server" Text="Trái phiếu chính phủ" OnCheckedChanged="chkTPCP_CheckedChanged" AutoPostBack="true" />
            <br />
            <asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label>
            <asp:TextBox ID="txtRelation_No" runat="server" OnTextChanged="txtRelation_No_TextChanged" AutoPostBack="true"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRelation_No" runat="server" TargetControlID="txtRelation_No" />
            <asp:RequiredFieldValidator ID="rfvRelation_No" runat="server" ControlToValidate="txtRelation_No" Display="None" ErrorMessage="Chưa nhập số bút toán."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceRelation_No" runat="server" TargetControlID="rfvRelation_No" />
            <asp:Label ID="Label1" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblServ_Code" runat="server" Text="Loại dịch vụ"></asp:Label>
            <asp:DropDownList ID="cboServ_Code" runat="server" OnSelectedIndexChanged="cboServ_Code_SelectedIndexChanged" AutoPostBack="true"></asp:DropDownList>
            <asp:RequiredFieldValidator ID="rfvServ_Code" runat="server" ControlToValidate="cboServ_Code" Display="None" ErrorMessage="Chưa chọn loại dịch vụ."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceServ_Code" runat="server" TargetControlID="rfvServ_Code" />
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
            <asp:TextBox ID="txtRCI_Code" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRCI_Code" runat="server" TargetControlID="txtRCI_Code" />
            <asp:RequiredFieldValidator ID="rfvRCI_Code" runat="server" ControlToValidate="txtRCI_Code" Display="None" ErrorMessage="Chưa nhập ngân hàng nhận lệnh."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceRCI_Code" runat="server" TargetControlID="rfvRCI_Code" />
            <asp:Label ID="Label3" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblRCI_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblUser_ID" runat="server" Text="Người lập"></asp:Label>
            <asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox>
            <br />
            <asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label>
            <asp:TextBox ID="txtAmount" runat="server"></asp:TextBox>
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="txtAmount" />
            <asp:RequiredFieldValidator ID="rfvAmount" runat="server" ControlToValidate="txtAmount" Display="None" ErrorMessage="Chưa nhập số tiền."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceAmount" runat="server" TargetControlID="rfvAmount" />
            <asp:Label ID="Label4" runat="server" Text="*"></asp:Label>
            <asp:TextBox ID="txtCurrency" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbCurrency" runat="server" TargetControlID="txtCurrency" />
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
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbSD_Name" runat="server" TargetControlID="txtSD_Name" />
            <asp:RequiredFieldValidator ID="rfvSD_Name" runat="server" ControlToValidate="txtSD_Name" Display="None" ErrorMessage="Chưa nhập tên người chuyển."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceSD_Name" runat="server" TargetControlID="rfvSD_Name" />
            <asp:Label ID="Label5" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblSD_ADDR" runat="server" Text="Địa chỉ"></asp:Label>
            <asp:TextBox ID="txtSD_ADDR" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbSD_ADDR" runat="server" TargetControlID="txtSD_ADDR" />
            <br />
            <asp:Label ID="lblSD_ACCNT" runat="server" Text="Tài khoản"></asp:Label>
            <asp:TextBox ID="txtSD_ACCNT" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbSD_ACCNT" runat="server" TargetControlID="txtSD_ACCNT" />
            <asp:RequiredFieldValidator ID="rfvSD_ACCNT" runat="server" ControlToValidate="txtSD_ACCNT" Display="None" ErrorMessage="Chưa nhập tài khoản người chuyển."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceSD_ACCNT" runat="server" TargetControlID="rfvSD_ACCNT" />
            <asp:Label ID="Label7" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblSD_Code" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:TextBox ID="txtSD_Code" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbSD_Code" runat="server" TargetControlID="txtSD_Code" />
            <br />
            <asp:Label ID="lblO_Indirect" runat="server" Text="Ngân hàng người chuyển"></asp:Label>
            <asp:TextBox ID="txtO_Indirect_Code" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbO_Indirect_Code" runat="server" TargetControlID="txtO_Indirect_Code" />
            <asp:RequiredFieldValidator ID="rfvO_Indirect_Code" runat="server" ControlToValidate="txtO_Indirect_Code" Display="None" ErrorMessage="Chưa nhập ngân hàng người chuyển."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceO_Indirect_Code" runat="server" TargetControlID="rfvO_Indirect_Code" />
            <asp:Label ID="Label15" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label>
            <fieldset id="fdsTPCP" runat="server" visible="false">
                <br />
                <asp:Label ID="lblGovBonds_Code" runat="server" Text="Mã trái phiếu"></asp:Label>
                <asp:TextBox ID="txtGovBonds_Code" runat="server"></asp:TextBox>
                <asp:Label ID="Label18" runat="server" Text="*"></asp:Label>
            </fieldset>
            <br />
            <asp:Label ID="GroupBox2" runat="server" Text="Thông tin người nhận"></asp:Label>
            <br />
            <asp:Label ID="lblRV_Name" runat="server" Text="Tên"></asp:Label>
            <asp:TextBox ID="txtRV_Name" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRV_Name" runat="server" TargetControlID="txtRV_Name" />
            <asp:RequiredFieldValidator ID="rfvRV_Name" runat="server" ControlToValidate="txtRV_Name" Display="None" ErrorMessage="Chưa nhập tên người nhận."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceRV_Name" runat="server" TargetControlID="rfvRV_Name" />
            <asp:Label ID="Label6" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblRV_ADDR" runat="server" Text="Địa chỉ"></asp:Label>
            <asp:TextBox ID="txtRV_ADDR" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRV_ADDR" runat="server" TargetControlID="txtRV_ADDR" />
            <br />
            <asp:Label ID="lblRV_ACCNT" runat="server" Text="Tài khoản"></asp:Label>
            <asp:TextBox ID="txtRV_ACCNT" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRV_ACCNT" runat="server" TargetControlID="txtRV_ACCNT" />
            <asp:RequiredFieldValidator ID="rfvRV_ACCNT" runat="server" ControlToValidate="txtRV_ACCNT" Display="None" ErrorMessage="Chưa nhập tài khoản người nhận."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceRV_ACCNT" runat="server" TargetControlID="rfvRV_ACCNT" />
            <asp:Label ID="Label8" runat="server" Text="*"></asp:Label>
            <br />
            <asp:Label ID="lblRV_Code" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:TextBox ID="txtRV_Code" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRV_Code" runat="server" TargetControlID="txtRV_Code" />
            <br />
            <asp:Label ID="lblMaKH" runat="server" Text="Mã khách hàng"></asp:Label>
            <asp:Label ID="lblRV_Code_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblR_Indirect_ID" runat="server" Text="Ngân hàng người nhận"></asp:Label>
            <asp:TextBox ID="txtR_Indirect_Code" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbR_Indirect_Code" runat="server" TargetControlID="txtR_Indirect_Code" />
            <asp:RequiredFieldValidator ID="rfvR_Indirect_Code" runat="server" ControlToValidate="txtR_Indirect_Code" Display="None" ErrorMessage="Chưa nhập ngân hàng người nhận."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceR_Indirect_Code" runat="server" TargetControlID="rfvR_Indirect_Code" />
            <asp:Label ID="Label14" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblTax_Code" runat="server" Text="Mã số thuế"></asp:Label>
            <asp:TextBox ID="txtTax_Code" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbTax_Code" runat="server" TargetControlID="txtTax_Code" />
            <br />
            <asp:Label ID="lblReference" runat="server" Text="Số tham chiếu"></asp:Label>
            <asp:TextBox ID="txtReference" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbReference" runat="server" TargetControlID="txtReference" />
            <br />
            <asp:Label ID="lblContent" runat="server" Text="Nội dung"></asp:Label>
            <asp:TextBox ID="txtContent" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbContent" runat="server" TargetControlID="txtContent" />
            <asp:RequiredFieldValidator ID="rfvContent" runat="server" ControlToValidate="txtContent" Display="None" ErrorMessage="Chưa nhập nội dung."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceContent" runat="server" TargetControlID="rfvContent" />
            <asp:Label ID="Label9" runat="server" Text="*"></asp:Label>
            <fieldset id="fdsInterbankMarket" runat="server" visible="false">
                <br />
                <asp:Label ID="lblLNH" runat="server" Text="Thông tin thị trường liên ngân hàng"></asp:Label>
                <br />
                <asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label>
                <asp:TextBox ID="dtpTRX_Date" runat="server"></asp:TextBox>
                <ajaxToolkit:MaskedEditExtender ID="mee" runat="server" TargetControlID="dtpTRX_Date" />
                <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator5" runat="server" ControlToValidate="dtpTRX_Date" ControlExtender="mee" Display="None"></ajaxToolkit:MaskedEditValidator>
                <br />
                <asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label>
                <asp:TextBox ID="txtTrxType" runat="server"></asp:TextBox>
                <ajaxToolkit:FilteredTextBoxExtender ID="ftbTrxType" runat="server" TargetControlID="txtTrxType" />
                <asp:Label ID="lblTrxType" runat="server"></asp:Label>
                <br />
                <asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label>
                <asp:TextBox ID="txtLaiSuat" runat="server"></asp:TextBox>
                <ajaxToolkit:MaskedEditExtender ID="meeLaiSuat" runat="server" TargetControlID="txtLaiSuat" />
                <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlToValidate="txtLaiSuat" ControlExtender="meeLaiSuat" Display="None"></ajaxToolkit:MaskedEditValidator>
                <asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label>
                <br />
                <asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label>
                <asp:TextBox ID="txtKyHan" runat="server"></asp:TextBox>
                <ajaxToolkit:FilteredTextBoxExtender ID="ftbKyHan" runat="server" TargetControlID="txtKyHan" />
                <asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label>
                <br />
                <asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label>
                <asp:TextBox ID="txtCurrency2" runat="server"></asp:TextBox>
                <asp:Label ID="lblCurrency" runat="server"></asp:Label>
                <br />
                <asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label>
                <asp:TextBox ID="txtValuablePapers" runat="server"></asp:TextBox>
                <ajaxToolkit:FilteredTextBoxExtender ID="ftbValuablePapers" runat="server" TargetControlID="txtValuablePapers" />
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
                <asp:Label ID="Label17" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="lblSD_TaxCode" runat="server" Text="Mã số thuế"></asp:Label>
                <asp:TextBox ID="txtSD_TaxCode" runat="server"></asp:TextBox>
                <asp:Label ID="lblValidSD_TaxCode" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="lblDBHC" runat="server" Text="Mã địa bàn hành chính"></asp:Label>
                <asp:TextBox ID="txtMaDBHC" runat="server"></asp:TextBox>
                <asp:Label ID="Label22" runat="server" Text="*"></asp:Label>
                <asp:Label ID="lblErrDBHC" runat="server"></asp:Label>
                <br />
                <asp:Label ID="lblTitleCQT" runat="server" Text="Mã cơ quan thu"></asp:Label>
                <asp:TextBox ID="txtCQT" runat="server"></asp:TextBox>
                <ajaxToolkit:FilteredTextBoxExtender ID="ftbCQT" runat="server" TargetControlID="txtCQT" />
                <asp:RequiredFieldValidator ID="rfvValidCQT" runat="server" ControlToValidate="txtCQT" Display="None" ErrorMessage="Chưa nhập mã cơ quan thu."></asp:RequiredFieldValidator>
                <asp:Label ID="lblValidCQT" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="lblTenCQT" runat="server" Text="Tên cơ quan thu"></asp:Label>
                <asp:TextBox ID="txtTenCQT" runat="server" OnTextChanged="txtTenCQT_TextChanged" AutoPostBack="true"></asp:TextBox>
                <asp:RequiredFieldValidator ID="rfvValidTenCQT" runat="server" ControlToValidate="txtTenCQT" Display="None" ErrorMessage="Chưa nhập tên cơ quan thu."></asp:RequiredFieldValidator>
                <asp:Label ID="lblValidTenCQT" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="lblNNT" runat="server" Text="Ngày nộp thuế"></asp:Label>
                <asp:TextBox ID="txtNNT" runat="server"></asp:TextBox>
                <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtNNT" />
                <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator2" runat="server" ControlToValidate="txtNNT" ControlExtender="MaskedEditExtender1" Display="None"></ajaxToolkit:MaskedEditValidator>
                <asp:Label ID="lb" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="lblLTH" runat="server" Text="Loại thu"></asp:Label>
                <asp:DropDownList ID="cboLTH" runat="server" OnSelectedIndexChanged="cboLTH_SelectedIndexChanged" AutoPostBack="true"></asp:DropDownList>
                <asp:Label ID="Label19" runat="server" Text="*"></asp:Label>
                <br />
                <asp:Label ID="lblDichThu" runat="server" Text="Đích thu"></asp:Label>
                <asp:RadioButton ID="rboNopNSNN" runat="server" Checked="true" GroupName="grprboNopNSNN" Text="Nộp NSNN" OnCheckedChanged="rboNopNSNN_CheckedChanged" AutoPostBack="true" />
                <asp:RadioButton ID="rboTKTamThu" runat="server" GroupName="grprboNopNSNN" Text="Tài khoản tạm thu" OnCheckedChanged="rboTKTamThu_CheckedChanged" AutoPostBack="true" />
                <asp:RadioButton ID="rboTKThuHoi" runat="server" GroupName="grprboNopNSNN" Text="Tài khoản thu hồi" OnCheckedChanged="rboTKThuHoi_CheckedChanged" AutoPostBack="true" />
                <br />
                <asp:Label ID="lblTheoQD" runat="server" Text="Theo quyết định"></asp:Label>
                <asp:CheckBox ID="chkKiemToanNN" runat="server" Text="Kiểm toán nhà nước" OnCheckedChanged="chkKiemToanNN_CheckedChanged" AutoPostBack="true" />
                <asp:CheckBox ID="chkThanhTraTC" runat="server" Text="Thanh tra tài chính" OnCheckedChanged="chkThanhTraTC_CheckedChanged" AutoPostBack="true" />
                <asp:CheckBox ID="chkThanhTraCP" runat="server" Text="Thanh tra chính phủ" OnCheckedChanged="chkThanhTraCP_CheckedChanged" AutoPostBack="true" />
                <asp:CheckBox ID="chkCQKhac" runat="server" Text="Cơ quan khác" OnCheckedChanged="chkCQKhac_CheckedChanged" AutoPostBack="true" />
                <asp:GridView ID="dgvMLNS" runat="server" AutoGenerateColumns="false" OnPageIndexChanging="dgvMLNS_PageIndexChanging" OnRowDeleting="dgvMLNS_RowDeleting" OnRowCommand="dgvMLNS_RowCommand" OnRowDataBound="dgvMLNS_RowDataBound">
                  <Columns>
                    <asp:TemplateField HeaderText="Số tờ khai"><ItemTemplate><asp:TextBox ID="txtSoThongBao" runat="server"></asp:TextBox></ItemTemplate></asp:TemplateField>
                    <asp:TemplateField HeaderText="Ngày tờ khai"><ItemTemplate><asp:TextBox ID="txtNgayThongBao" runat="server"></asp:TextBox></ItemTemplate></asp:TemplateField>
                    <asp:TemplateField HeaderText="Nội dung"><ItemTemplate><asp:TextBox ID="txtNoiDungVST" runat="server"></asp:TextBox></ItemTemplate></asp:TemplateField>
                    <asp:TemplateField HeaderText="Số tiền"><ItemTemplate><asp:TextBox ID="txtSTN" runat="server"></asp:TextBox></ItemTemplate></asp:TemplateField>
                    <asp:TemplateField HeaderText="Mã nội dung kinh tế"><ItemTemplate><asp:TextBox ID="txtNDKCode" runat="server"></asp:TextBox></ItemTemplate></asp:TemplateField>
                    <asp:TemplateField HeaderText="Mã chương"><ItemTemplate><asp:TextBox ID="txtMCHCode" runat="server"></asp:TextBox></ItemTemplate></asp:TemplateField>
                    <asp:ButtonField CommandName="Delete" Text="Xóa" />
                  </Columns>
                </asp:GridView>
                <asp:Button ID="btnAddRow" runat="server" CausesValidation="false" Text="Thêm dòng" OnClick="btnAddRow_Click" />
            </fieldset>
            <br />
            <asp:Label ID="lblOPRT1" runat="server" Text="Loại nghiệp vụ"></asp:Label>
            <asp:TextBox ID="txtOPRT1" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbOPRT1" runat="server" TargetControlID="txtOPRT1" />
            <asp:RequiredFieldValidator ID="rfvOPRT1" runat="server" ControlToValidate="txtOPRT1" Display="None" ErrorMessage="Chưa nhập loại nghiệp vụ."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceOPRT1" runat="server" TargetControlID="rfvOPRT1" />
            <asp:Label ID="lblDisplay_OP1" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblOPRT2" runat="server" Text="Nội dung thanh toán"></asp:Label>
            <asp:TextBox ID="txtOPRT2" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbOPRT2" runat="server" TargetControlID="txtOPRT2" />
            <asp:RequiredFieldValidator ID="rfvOPRT2" runat="server" ControlToValidate="txtOPRT2" Display="None" ErrorMessage="Chưa nhập nội dung thanh toán."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceOPRT2" runat="server" TargetControlID="rfvOPRT2" />
            <asp:Label ID="Label11" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblDisplay_OP2" runat="server"></asp:Label>
            <br />
            <asp:Label ID="lblFee_Flag" runat="server" Text="Phí"></asp:Label>
            <asp:DropDownList ID="cboFee_Flag" runat="server"></asp:DropDownList>
            <asp:RequiredFieldValidator ID="rfvFee_Flag" runat="server" ControlToValidate="cboFee_Flag" Display="None" ErrorMessage="Chưa chọn phí."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="vceFee_Flag" runat="server" TargetControlID="rfvFee_Flag" />
            <br />
            <asp:Label ID="lblFeeCI" runat="server" Text="Ngân hàng thu phí"></asp:Label>
            <asp:TextBox ID="txtFeeCICode" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbFeeCICode" runat="server" TargetControlID="txtFeeCICode" />
            <asp:RequiredFieldValidator ID="rfvFeeCICode" runat="server" ControlToValidate="txtFeeCICode" Display="None" ErrorMessage="Chưa nhập ngân hàng thu phí."></asp:RequiredFieldValidator>
            <ajaxToolkit:ValidatorCalloutExtender ID="cveFeeCICode" runat="server" TargetControlID="rfvFeeCICode" />
            <asp:Label ID="Label13" runat="server" Text="*"></asp:Label>
            <asp:Label ID="lblFeeCIName" runat="server"></asp:Label>
            <fieldset id="fdsDebit" runat="server" visible="false">
                <br />
                <asp:Label ID="lblDebit" runat="server" Text="Trả lời lệnh chuyển nợ"></asp:Label>
                <asp:RadioButton ID="rdbAccept" runat="server" Checked="true" GroupName="grprdbAccept" Text="Chấp nhận" />
                <asp:RadioButton ID="rdbReject" runat="server" GroupName="grprdbAccept" Text="Từ chối" />
                <asp:TextBox ID="txtReject_Reason" runat="server"></asp:TextBox>
            </fieldset>
            <br />
            <asp:Label ID="lblReqField" runat="server" Text="(*) Thông tin bắt buộc"></asp:Label>
            <asp:Button ID="btnNew" runat="server" CausesValidation="false" Text="Tạo mới" OnClick="btnNew_Click" />
            <asp:Button ID="btnSave" runat="server" Text="Ghi" OnClick="btnSave_Click" />
            <asp:Button ID="btnDelete" runat="server" CausesValidation="false" Text="Xóa" OnClick="btnDelete_Click" />
            <asp:Button ID="btnPrevios" runat="server" CausesValidation="false" Text="Trước" OnClick="btnPrevios_Click" />
            <asp:Button ID="btnNext" runat="server" CausesValidation="false" Text="Sau" OnClick="btnNext_Click" />
            <asp:Button ID="btnClose" runat="server" CausesValidation="false" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Label ID="lblCount" runat="server"></asp:Label>
            <asp:Label ID="lblTongSo" runat="server"></asp:Label>
            <asp:Button ID="btnImport" runat="server" CausesValidation="false" Text="Nhập tệp" />
            <br />
            <asp:Label ID="lblRV_Indentify" runat="server" Text="Số CMND"></asp:Label>
            <asp:TextBox ID="txtRV_Indentify" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRV_Indentify" runat="server" TargetControlID="txtRV_Indentify" />
            <br />
            <asp:Label ID="lblSD_Indentify" runat="server" Text="Số CMND"></asp:Label>
            <asp:TextBox ID="txtSD_Indentify" runat="server"></asp:TextBox>
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbSD_Indentify" runat="server" TargetControlID="txtSD_Indentify" />
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidO_CI_ID" runat="server" />
            <asp:HiddenField ID="hidR_CI_ID" runat="server" />
            <asp:HiddenField ID="hidO_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidRV_Code_ID" runat="server" />
            <asp:HiddenField ID="hidR_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidFeeCI_ID" runat="server" />
            <asp:HiddenField ID="hidlblRCI_Name" runat="server" />
            <asp:HiddenField ID="hidlblO_Indirect_Name" runat="server" />
            <asp:HiddenField ID="hidlblRV_Code_Name" runat="server" />
            <asp:HiddenField ID="hidlblR_Indirect_Name" runat="server" />
            <asp:HiddenField ID="hidlblFeeCIName" runat="server" />
            <asp:HiddenField ID="hidlblDisplay_OP1" runat="server" />
            <asp:HiddenField ID="hidlblDisplay_OP2" runat="server" />
            <asp:HiddenField ID="hidlblTrxType" runat="server" />
            <asp:HiddenField ID="hidlblValuablePapers" runat="server" />
            <asp:HiddenField ID="hidlblCurrency" runat="server" />
            <asp:HiddenField ID="hidFocusControlName" runat="server" />
            <asp:HiddenField ID="hidlblCQT" runat="server" />
            <asp:HiddenField ID="hidlblMCH" runat="server" />
            <asp:HiddenField ID="hidlblXNK" runat="server" />
            <asp:HiddenField ID="hidCIDate" runat="server" />
            <asp:HiddenField ID="hidVersionDate" runat="server" />
            <asp:HiddenField ID="hidLTHCode" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
            <asp:HiddenField ID="hidButtonName" runat="server" />
            <asp:HiddenField ID="F_cboServ_Code" runat="server" />
            <asp:HiddenField ID="F_txtRCI_Code" runat="server" />
            <asp:HiddenField ID="F_txtAmount" runat="server" />
            <asp:HiddenField ID="F_txtSD_Name" runat="server" />
            <asp:HiddenField ID="F_txtSD_ADDR" runat="server" />
            <asp:HiddenField ID="F_txtSD_ACCNT" runat="server" />
            <asp:HiddenField ID="F_txtO_Indirect_Code" runat="server" />
            <asp:HiddenField ID="F_txtSD_Indentify" runat="server" />
            <asp:HiddenField ID="F_txtSD_Code" runat="server" />
            <asp:HiddenField ID="F_txtRV_Name" runat="server" />
            <asp:HiddenField ID="F_txtRV_ADDR" runat="server" />
            <asp:HiddenField ID="F_txtRV_ACCNT" runat="server" />
            <asp:HiddenField ID="F_txtR_Indirect_Code" runat="server" />
            <asp:HiddenField ID="F_txtRV_Indentify" runat="server" />
            <asp:HiddenField ID="F_txtRV_Code" runat="server" />
            <asp:HiddenField ID="F_txtTax_Code" runat="server" />
            <asp:HiddenField ID="F_txtReference" runat="server" />
            <asp:HiddenField ID="F_txtContent" runat="server" />
            <asp:HiddenField ID="F_txtOPRT1" runat="server" />
            <asp:HiddenField ID="F_txtOPRT2" runat="server" />
            <asp:HiddenField ID="F_cboFee_Flag" runat="server" />
            <asp:HiddenField ID="F_txtFeeCICode" runat="server" />
            <asp:HiddenField ID="F_Old_txtOPRT2" runat="server" />
            <asp:HiddenField ID="F_Old_lblOPRT2" runat="server" />
            <asp:HiddenField ID="hdf_txtReference" runat="server" />
            <asp:HiddenField ID="hdf_dtpTRX_Date" runat="server" />
            <asp:HiddenField ID="hdf_txtTrxType" runat="server" />
            <asp:HiddenField ID="hdf_lblTrxType" runat="server" />
            <asp:HiddenField ID="hdf_txtLaiSuat" runat="server" />
            <asp:HiddenField ID="hdf_txtKyHan" runat="server" />
            <asp:HiddenField ID="hdf_txtCurrency2" runat="server" />
            <asp:HiddenField ID="hdf_lblCurrency" runat="server" />
            <asp:HiddenField ID="hdf_txtValuablePapers" runat="server" />
            <asp:HiddenField ID="hdf_lblValuablePapers" runat="server" />
            <asp:HiddenField ID="hdf_txtCQT" runat="server" />
            <asp:HiddenField ID="F_txtCQT" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
