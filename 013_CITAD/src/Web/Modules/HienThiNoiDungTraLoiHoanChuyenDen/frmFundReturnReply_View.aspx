<%@ Page Title="Hiển thị nội dung trả lời hoàn chuyển đến" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="BRIVANEX.Web.Modules.HienThiNoiDungTraLoiHoanChuyenDen.frmFundReturnReply_View" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblTrxType" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Type" runat="server"></asp:TextBox> <asp:Label ID="lblTrx_TypeName" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_NO" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_NO" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_CI_ID" runat="server" Text="NH gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_CI_Code" runat="server"></asp:TextBox> <asp:Label ID="lblO_CI_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_CI_ID" runat="server" Text="NH nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_CI_Code" runat="server"></asp:TextBox> <asp:Label ID="lblR_CI_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_DateX" runat="server" Text="Ngày trả lời"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_DateX" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_TIMEX" runat="server" Text="Thời gian gửi trả lời"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_TIMEX" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người sử dụng"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrxStatus" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrxStatus" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblReply" runat="server" Text="Trả lời"></asp:Label></td>
                    <td><asp:RadioButton ID="rdbAccept" runat="server" GroupName="Reply" Text="Chấp nhận" Checked="true" Enabled="false" /> <asp:RadioButton ID="rdbReject" runat="server" GroupName="Reply" Text="Từ chối" Enabled="false" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblReject_Reason" runat="server" Text="Lý do từ chối"></asp:Label></td>
                    <td><asp:TextBox ID="txtReject_Reason" runat="server" TextMode="MultiLine" Rows="3" Columns="60"></asp:TextBox></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="lblOrgTrxInfo" runat="server" Text="Thông tin lệnh gốc"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblSD_CI_ID_ORG" runat="server" Text="NH gửi lệnh gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_CI_CODE_ORG" runat="server"></asp:TextBox> <asp:Label ID="lblSD_CI_ORG_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_No_ORG" runat="server" Text="Số bút toán gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No_ORG" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_CI_ID_ORG" runat="server" Text="NH nhận lệnh gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_CI_Code_ORG" runat="server"></asp:TextBox> <asp:Label ID="lblRV_CI_ORG_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_TIME_ORG" runat="server" Text="Thời gian gửi lệnh gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_TIME_ORG" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label></td>
                    <td><asp:TextBox ID="txtAmount" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Time" runat="server" Text="Thời gian gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtSendingTime" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblReturn_Reason" runat="server" Text="Lý do hoàn chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtReturn_Reason" runat="server" TextMode="MultiLine" Rows="3" Columns="60"></asp:TextBox></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="GroupBox1" runat="server" Text="Thông tin người chuyển"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblSD_Name" runat="server" Text="Tên người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Name" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Code" runat="server" Text="Mã người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Code" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Accnt" runat="server" Text="Tài khoản người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Accnt" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_Indirect_Id" runat="server" Text="NH gửi gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_Indirect_Code" runat="server"></asp:TextBox> <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="lblReceiverInfor" runat="server" Text="Thông tin người nhận"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblRV_Name" runat="server" Text="Tên người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Name" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_Code" runat="server" Text="Mã người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Code" runat="server"></asp:TextBox> <asp:Label ID="lblRV_Code_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRV_Accnt" runat="server" Text="Tài khoản người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Accnt" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_Indirect_Id" runat="server" Text="NH nhận gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_Indirect_Code" runat="server"></asp:TextBox> <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label></td>
                </tr>
            </table>
            <fieldset id="fdsInterbankMarket" runat="server">
            <table>
                <tr><td colspan="2"><b><asp:Label ID="lblLNH" runat="server" Text="Thị trường liên ngân hàng"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblNgayGiaoDich" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="dtpTRX_Date" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLoaiGiaoDich" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrxType" runat="server"></asp:TextBox> <asp:Label ID="lblTrxTypeName" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLaiSuat" runat="server" Text="Lãi suất"></asp:Label></td>
                    <td><asp:TextBox ID="txtLaiSuat" runat="server"></asp:TextBox> <asp:Label ID="lblNam" runat="server" Text="%/năm"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblKyHan" runat="server" Text="Kỳ hạn"></asp:Label></td>
                    <td><asp:TextBox ID="txtKyHan" runat="server"></asp:TextBox> <asp:Label ID="lblNgay" runat="server" Text="ngày"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLoaiTien" runat="server" Text="Loại tiền"></asp:Label></td>
                    <td><asp:TextBox ID="txtCurrency2" runat="server"></asp:TextBox> <asp:Label ID="lblCurrency" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLoaiGTCG" runat="server" Text="Loại giấy tờ có giá"></asp:Label></td>
                    <td><asp:TextBox ID="txtValuablePapers" runat="server"></asp:TextBox> <asp:Label ID="lblValuablePapers" runat="server"></asp:Label></td>
                </tr>
            </table>
            </fieldset>
            <div>
                <asp:Button ID="btnPrevious" runat="server" Text="Trước" OnClick="btnPrevious_Click" />
                <asp:Button ID="btnNext" runat="server" Text="Sau" OnClick="btnNext_Click" />
                <asp:Button ID="btnReturnList" runat="server" Text="Quay lại" OnClick="btnReturnList_Click" />
                <asp:Label ID="lblIndexOf" runat="server"></asp:Label>
                <asp:Label ID="lblCount" runat="server"></asp:Label>
            </div>
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidTrx_Type" runat="server" />
            <asp:HiddenField ID="hidFocusControlName" runat="server" />
            <asp:HiddenField ID="hidO_CI_ID" runat="server" />
            <asp:HiddenField ID="hidIndex" runat="server" />
            <asp:HiddenField ID="hidUser_ID" runat="server" />
            <asp:HiddenField ID="hidFRX_ID" runat="server" />
            <asp:HiddenField ID="hidFR_ID" runat="server" />
            <asp:HiddenField ID="hidR_CI_ID" runat="server" />
            <asp:HiddenField ID="hidTrx_Status" runat="server" />
            <asp:HiddenField ID="hidO_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidR_Indirect_ID" runat="server" />
            <asp:HiddenField ID="hidMasterForm" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
