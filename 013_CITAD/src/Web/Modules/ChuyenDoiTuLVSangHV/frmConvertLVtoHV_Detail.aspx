<%@ Page Title="Chuyển đổi lệnh giá trị thấp sang giá trị cao" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.ChuyenDoiTuLVSangHV.Web.frmConvertLVtoHV_Detail" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel5" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtRelation_No" runat="server" AutoPostBack="true" OnTextChanged="txtRelation_No_TextChanged" MaxLength="20"></asp:TextBox> <asp:Label ID="Label1" runat="server" Text="*" ForeColor="Red"></asp:Label></td>
                    <td><asp:Label ID="lblServ_Code" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td><asp:DropDownList ID="cboServ_Code" runat="server"></asp:DropDownList> <asp:Label ID="Label2" runat="server" Text="*" ForeColor="Red"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_CI_ID" runat="server" Text="Ngân hàng gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtOCI_Code" runat="server" ReadOnly="true" Width="90px"></asp:TextBox> <asp:Label ID="lblOCI_Name" runat="server" Text=""></asp:Label></td>
                    <td><asp:Label ID="lblDate" runat="server" Text="Ngày giờ giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtDate" runat="server" ReadOnly="true" Width="90px"></asp:TextBox> <asp:TextBox ID="txtTime" runat="server" ReadOnly="true" Width="70px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRCI_ID" runat="server" Text="Ngân hàng nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRCI_Code" runat="server" AutoPostBack="true" OnTextChanged="txtRCI_Code_TextChanged" MaxLength="8" Width="90px"></asp:TextBox> <asp:Label ID="Label3" runat="server" Text="*" ForeColor="Red"></asp:Label> <asp:Label ID="lblRCI_Name" runat="server" Text=""></asp:Label></td>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người tạo"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label></td>
                    <td><asp:TextBox ID="txtAmount" runat="server" MaxLength="25" style="text-align: right"></asp:TextBox> <asp:Label ID="Label4" runat="server" Text="*" ForeColor="Red"></asp:Label></td>
                    <td>Loại tiền</td>
                    <td><asp:TextBox ID="txtCurrency" runat="server" ReadOnly="true" Width="50px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblSD_Time" runat="server" Text="Thời điểm gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtDisplaySDTime" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:TextBox ID="txtStatus" runat="server" ReadOnly="true" Width="300px"></asp:TextBox></td>
                    <td></td>
                    <td></td>
                </tr>
            </table>
            <fieldset>
                <legend><asp:Label ID="GroupBox1" runat="server" Text="Người chuyển"></asp:Label></legend>
                <table>
                <tr>
                    <td><asp:Label ID="lblSD_Name" runat="server" Text="Tên"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Name" runat="server" MaxLength="70" Width="350px"></asp:TextBox> <asp:Label ID="Label5" runat="server" Text="*" ForeColor="Red"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_ADDR" runat="server" Text="Địa chỉ"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_ADDR" runat="server" MaxLength="70" Width="350px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_ACCNT" runat="server" Text="Tài khoản"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_ACCNT" runat="server" MaxLength="25"></asp:TextBox> <asp:Label ID="Label6" runat="server" Text="*" ForeColor="Red"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Indentify" runat="server" Text="Số giấy tờ tùy thân"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Indentify" runat="server" MaxLength="50"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Code" runat="server" Text="Mã khách hàng"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Code" runat="server" MaxLength="20"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_Indirect" runat="server" Text="Ngân hàng gửi gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_Indirect_Code" runat="server" AutoPostBack="true" OnTextChanged="txtO_Indirect_Code_TextChanged" MaxLength="8" Width="90px"></asp:TextBox> <asp:Label ID="Label14" runat="server" Text=""></asp:Label> <asp:Label ID="lblO_Indirect_Name" runat="server" Text=""></asp:Label></td>
                </tr>
                </table>
            </fieldset>
            <fieldset>
                <legend><asp:Label ID="GroupBox2" runat="server" Text="Người nhận"></asp:Label></legend>
                <table>
                <tr>
                    <td><asp:Label ID="lblRV_Name" runat="server" Text="Tên"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Name" runat="server" MaxLength="70" Width="350px"></asp:TextBox> <asp:Label ID="Label7" runat="server" Text="*" ForeColor="Red"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_ADDR" runat="server" Text="Địa chỉ"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_ADDR" runat="server" MaxLength="70" Width="350px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_ACCNT" runat="server" Text="Tài khoản"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_ACCNT" runat="server" MaxLength="25"></asp:TextBox> <asp:Label ID="Label8" runat="server" Text="*" ForeColor="Red"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_Indentify" runat="server" Text="Số giấy tờ tùy thân"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Indentify" runat="server" MaxLength="50"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_Code" runat="server" Text="Mã khách hàng"></asp:Label> <asp:Label ID="lblMaKH" runat="server" Text=""></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Code" runat="server" MaxLength="20"></asp:TextBox> <asp:Label ID="lblRV_Code_Name" runat="server" Text=""></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_Indirect_ID" runat="server" Text="Ngân hàng nhận gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_Indirect_Code" runat="server" AutoPostBack="true" OnTextChanged="txtR_Indirect_Code_TextChanged" MaxLength="8" Width="90px"></asp:TextBox> <asp:Label ID="Label15" runat="server" Text=""></asp:Label> <asp:Label ID="lblR_Indirect_Name" runat="server" Text=""></asp:Label></td>
                </tr>
                </table>
            </fieldset>
            <table>
                <tr>
                    <td><asp:Label ID="lblTax_Code" runat="server" Text="Mã số thuế"></asp:Label></td>
                    <td><asp:TextBox ID="txtTax_Code" runat="server" MaxLength="20"></asp:TextBox></td>
                    <td><asp:Label ID="lblReference" runat="server" Text="Số tham chiếu"></asp:Label></td>
                    <td><asp:TextBox ID="txtReference" runat="server" MaxLength="35"></asp:TextBox></td>
                </tr>
            </table>
            <fieldset id="fdsInterbankMarket" runat="server">
                <legend><asp:Label ID="lblLNH" runat="server" Text="Thị trường liên ngân hàng"></asp:Label></legend>
                <table>
                <tr>
                    <td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="dtpTRX_Date" runat="server" MaxLength="10"></asp:TextBox>
                        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="dtpTRX_Date" /></td>
                    <td><asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrxType" runat="server" MaxLength="3" Width="50px"></asp:TextBox> <asp:Label ID="lblTrxType" runat="server" Text=""></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label></td>
                    <td><asp:TextBox ID="txtLaiSuat" runat="server" MaxLength="10" Width="70px"></asp:TextBox> <asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label></td>
                    <td><asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label></td>
                    <td><asp:TextBox ID="txtKyHan" runat="server" MaxLength="5" Width="50px"></asp:TextBox> <asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label></td>
                    <td><asp:TextBox ID="txtCurrency2" runat="server" MaxLength="3" Width="50px"></asp:TextBox> <asp:Label ID="lblCurrency" runat="server" Text=""></asp:Label></td>
                    <td><asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label></td>
                    <td><asp:TextBox ID="txtValuablePapers" runat="server" MaxLength="3" Width="50px"></asp:TextBox> <asp:Label ID="lblValuablePapers" runat="server" Text=""></asp:Label></td>
                </tr>
                </table>
            </fieldset>
            <table>
                <tr>
                    <td><asp:Label ID="lblContent" runat="server" Text="Nội dung"></asp:Label></td>
                    <td><asp:TextBox ID="txtContent" runat="server" TextMode="MultiLine" Rows="3" Width="500px"></asp:TextBox> <asp:Label ID="Label9" runat="server" Text=""></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOPRT1" runat="server" Text="Loại nghiệp vụ 1"></asp:Label></td>
                    <td><asp:TextBox ID="txtOPRT1" runat="server" MaxLength="2" Width="40px"></asp:TextBox> <asp:Label ID="lblDisplay_OP1" runat="server" Text=""></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOPRT2" runat="server" Text="Loại nghiệp vụ 2"></asp:Label></td>
                    <td><asp:TextBox ID="txtOPRT2" runat="server" MaxLength="3" Width="40px"></asp:TextBox> <asp:Label ID="Label11" runat="server" Text=""></asp:Label> <asp:Label ID="lblDisplay_OP2" runat="server" Text=""></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblFee_Flag" runat="server" Text="Phí"></asp:Label></td>
                    <td><asp:DropDownList ID="cboFee_Flag" runat="server"></asp:DropDownList></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblFeeCI" runat="server" Text="Ngân hàng hưởng phí"></asp:Label></td>
                    <td><asp:TextBox ID="txtFeeCICode" runat="server" ReadOnly="true" Width="90px"></asp:TextBox> <asp:Label ID="lblFeeCIName" runat="server" Text=""></asp:Label></td>
                </tr>
            </table>
            <fieldset id="fdsDebit" runat="server">
                <legend><asp:Label ID="lblDebit" runat="server" Text="Trả lời lệnh chuyển Nợ"></asp:Label></legend>
                <asp:RadioButton ID="rdbAccept" runat="server" GroupName="Debit" Text="Chấp nhận" Enabled="false" />
                <asp:RadioButton ID="rdbReject" runat="server" GroupName="Debit" Text="Từ chối" Enabled="false" />
                <asp:TextBox ID="txtReject_Reason" runat="server" ReadOnly="true" Width="350px"></asp:TextBox>
            </fieldset>
            <asp:Button ID="btnConvert" runat="server" Text="Chuyển đổi" OnClick="btnConvert_Click" />
            <asp:Button ID="btnPrevios" runat="server" Text="&lt;&lt; Trước" OnClick="btnPrevios_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau &gt;&gt;" OnClick="btnNext_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
            <asp:Button ID="btnImport" runat="server" Text="Nhập từ tệp" Visible="false" />
            <asp:Label ID="lblCount" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblTongSo" runat="server"></asp:Label>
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
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRelation_No" runat="server" TargetControlID="txtRelation_No" />
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbRCI_Code" runat="server" TargetControlID="txtRCI_Code" ValidChars="0123456789" />
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbO_Indirect_Code" runat="server" TargetControlID="txtO_Indirect_Code" ValidChars="0123456789" />
            <ajaxToolkit:FilteredTextBoxExtender ID="ftbR_Indirect_Code" runat="server" TargetControlID="txtR_Indirect_Code" ValidChars="0123456789" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
