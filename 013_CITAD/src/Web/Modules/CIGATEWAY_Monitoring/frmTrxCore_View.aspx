<%@ Page Title="Chi tiết giao dịch qua CIGATEWAY" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.CIGATEWAY_Monitoring.Web.frmTrxCore_View" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel5" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblRelation_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtRelation_No" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblServ_Code" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTRX_TYPE" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblTrxTypeName" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_CI_ID" runat="server" Text="Ngân hàng gửi lệnh"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_CI_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblO_CI_Name" runat="server"></asp:Label></td>
                    <td><asp:Label ID="lblDate" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date" runat="server" ReadOnly="true"></asp:TextBox> <asp:TextBox ID="txtTime" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRCI_ID" runat="server" Text="Ngân hàng nhận lệnh"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_CI_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblR_CI_NAME" runat="server"></asp:Label></td>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người thực hiện"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label></td>
                    <td><asp:TextBox ID="txtAmount" runat="server" ReadOnly="true"></asp:TextBox> <asp:TextBox ID="txtCurrency" runat="server" ReadOnly="true" Width="50px"></asp:TextBox></td>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số hiệu"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Time" runat="server" Text="Thời gian gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Time" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Trạng thái"></asp:Label></td>
                    <td><asp:TextBox ID="txtStatus" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
            </table>
            <asp:Label ID="GroupBox1" runat="server" Text="Người chuyển" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblSD_Name" runat="server" Text="Tên"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Name" runat="server" ReadOnly="true" Width="400px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_ADDR" runat="server" Text="Địa chỉ"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Addr" runat="server" ReadOnly="true" Width="400px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_ACCNT" runat="server" Text="Tài khoản"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Accnt" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Code" runat="server" Text="Số CMND"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Code" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_Indirect" runat="server" Text="Ngân hàng gián tiếp gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_Indirect_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label></td>
                </tr>
            </table>
            <asp:Label ID="GroupBox2" runat="server" Text="Người nhận" Font-Bold="true"></asp:Label>
            <table>
                <tr>
                    <td><asp:Label ID="lblRV_Name" runat="server" Text="Tên"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Name" runat="server" ReadOnly="true" Width="400px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_ADDR" runat="server" Text="Địa chỉ"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Addr" runat="server" ReadOnly="true" Width="400px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_ACCNT" runat="server" Text="Tài khoản"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Accnt" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_Code" runat="server" Text="Số CMND"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblRV_Code_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_Indirect_ID" runat="server" Text="Ngân hàng gián tiếp nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_Indirect_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label></td>
                </tr>
            </table>
            <table>
                <tr>
                    <td><asp:Label ID="lblTax_Code" runat="server" Text="Mã số thuế"></asp:Label></td>
                    <td><asp:TextBox ID="txtTax_Code" runat="server" ReadOnly="true"></asp:TextBox></td>
                    <td><asp:Label ID="lblReference" runat="server" Text="Tham chiếu"></asp:Label></td>
                    <td><asp:TextBox ID="txtReference" runat="server" ReadOnly="true"></asp:TextBox></td>
                </tr>
            </table>
            <fieldset id="fdsInterbankMarket" runat="server">
                <legend><asp:Label ID="lblLNH" runat="server" Text="Thị trường liên ngân hàng"></asp:Label></legend>
                <table>
                    <tr>
                        <td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                        <td><asp:TextBox ID="dtpTRX_Date" runat="server" ReadOnly="true"></asp:TextBox></td>
                        <td><asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label></td>
                        <td><asp:TextBox ID="txtTrxType" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblTrxType" runat="server"></asp:Label></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label></td>
                        <td><asp:TextBox ID="txtLaiSuat" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label></td>
                        <td><asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label></td>
                        <td><asp:TextBox ID="txtKyHan" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label></td>
                        <td><asp:TextBox ID="txtCurrency2" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblCurrency" runat="server"></asp:Label></td>
                        <td><asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label></td>
                        <td><asp:TextBox ID="txtValuablePapers" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblValuablePapers" runat="server"></asp:Label></td>
                    </tr>
                </table>
            </fieldset>
            <table>
                <tr>
                    <td><asp:Label ID="lblContent" runat="server" Text="Nội dung"></asp:Label></td>
                    <td colspan="3"><asp:TextBox ID="txtContent" runat="server" ReadOnly="true" TextMode="MultiLine" Rows="3" Width="500px"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblOPRT1" runat="server" Text="Nghiệp vụ 1"></asp:Label></td>
                    <td><asp:TextBox ID="txtEIS_OP1" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblEIS_OP1Name" runat="server"></asp:Label></td>
                    <td><asp:Label ID="lblOPRT2" runat="server" Text="Nghiệp vụ 2"></asp:Label></td>
                    <td><asp:TextBox ID="txtEIS_OP2" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblEIS_OP2Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblFee_Flag" runat="server" Text="Phí"></asp:Label></td>
                    <td><asp:DropDownList ID="cboFee_Flag" runat="server" Enabled="false"></asp:DropDownList></td>
                    <td><asp:Label ID="lblFeeCI" runat="server" Text="Ngân hàng thu phí"></asp:Label></td>
                    <td><asp:TextBox ID="txtFee_CI_Code" runat="server" ReadOnly="true"></asp:TextBox> <asp:Label ID="lblFee_CI_Name" runat="server"></asp:Label></td>
                </tr>
            </table>
            <asp:Button ID="btnPrevious" runat="server" Text="Trước" CausesValidation="false" OnClick="btnPrevious_Click" />
            <asp:Button ID="btnNext" runat="server" Text="Sau" CausesValidation="false" OnClick="btnNext_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <asp:Label ID="lblCount" runat="server" Text="Bản ghi:"></asp:Label>
            <asp:Label ID="lblTongSo" runat="server"></asp:Label>
            <asp:HiddenField ID="hidO_CI_ID" runat="server" />
            <asp:HiddenField ID="hidR_Indirect_Id" runat="server" />
            <asp:HiddenField ID="hidFee_CI_ID" runat="server" />
            <asp:HiddenField ID="hidR_CI_ID" runat="server" />
            <asp:HiddenField ID="hidO_Indirect_Id" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
