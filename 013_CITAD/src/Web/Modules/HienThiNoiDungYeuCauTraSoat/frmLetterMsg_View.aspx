<%@ Page Title="Hiển thị nội dung yêu cầu tra soát" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="BRIVANEX.Web.Modules.HienThiNoiDungYeuCauTraSoat.frmLetterMsg_View" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="lblO_CI_CODE" runat="server" Text="NH gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_CI_CODE" runat="server"></asp:TextBox> <asp:Label ID="lblO_CI_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_No" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_CI_CODE" runat="server" Text="NH nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_CI_CODE" runat="server"></asp:TextBox> <asp:Label ID="lblR_CI_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblUser_ID" runat="server" Text="Người sử dụng"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSD_Time" runat="server" Text="Thời gian gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Time" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Status" runat="server"></asp:TextBox></td>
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
                    <td><asp:TextBox ID="txtTrxType" runat="server"></asp:TextBox> <asp:Label ID="lblTrxType" runat="server"></asp:Label></td>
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
            <table>
                <tr><td colspan="2"><b><asp:Label ID="lblLetterContent" runat="server" Text="Thông tin lệnh gốc"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Date_Org" runat="server" Text="Ngày giao dịch gốc"></asp:Label></td>
                    <td>
                        <asp:TextBox ID="txtTrx_Date_Org" runat="server"></asp:TextBox>
                        <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" OnClientClick="return false;" />
                        <ajaxToolkit:MaskedEditExtender ID="M5" runat="server" TargetControlID="txtTrx_Date_Org" />
                        <ajaxToolkit:MaskedEditValidator ID="MEV5" runat="server" ControlToValidate="txtTrx_Date_Org" ControlExtender="M5" Display="Dynamic" />
                        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtTrx_Date_Org" />
                    </td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblAmount" runat="server" Text="Số tiền"></asp:Label></td>
                    <td><asp:TextBox ID="txtAmount" runat="server"></asp:TextBox></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="grbFlow_Lag" runat="server" Text="Chiều giao dịch gốc"></asp:Label></b></td></tr>
                <tr>
                    <td></td>
                    <td><asp:RadioButton ID="rdbSend" runat="server" GroupName="Flow" Text="Đi" Checked="true" Enabled="false" /> <asp:RadioButton ID="rdbReceive" runat="server" GroupName="Flow" Text="Đến" Enabled="false" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblRelation_No_Org" runat="server" Text="Số tham chiếu gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtRelation_No_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="grbTrx_Type_Org" runat="server" Text="Loại giao dịch gốc"></asp:Label></b></td></tr>
                <tr>
                    <td></td>
                    <td><asp:RadioButton ID="rdbHV" runat="server" GroupName="TrxType" Text="Giá trị cao" Checked="true" Enabled="false" /> <asp:RadioButton ID="rdbLV" runat="server" GroupName="TrxType" Text="Giá trị thấp" Enabled="false" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblSerial_No_Org" runat="server" Text="Số bút toán gốc"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No_Org" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblO_InDirect_Org" runat="server" Text="NH gửi gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_InDirect_CODE_Org" runat="server"></asp:TextBox> <asp:Label ID="lblO_InDirect_CODE_Org_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblR_InDirect_Org" runat="server" Text="NH nhận gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_InDirect_CODE_Org" runat="server"></asp:TextBox> <asp:Label ID="lblR_InDirect_CODE_Org_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLetter_Content" runat="server" Text="Nội dung tra soát"></asp:Label></td>
                    <td><asp:TextBox ID="txtLetter_Content" runat="server" TextMode="MultiLine" Rows="3" Columns="60"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_DateX" runat="server" Text="Ngày trả lời"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_DateX" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblLetter_ContentX" runat="server" Text="Nội dung trả lời"></asp:Label></td>
                    <td><asp:TextBox ID="txtLetter_ContentX" runat="server" TextMode="MultiLine" Rows="3" Columns="60"></asp:TextBox></td>
                </tr>
            </table>
            <div>
                <asp:Button ID="btnPrevious" runat="server" Text="Trước" OnClick="btnPrevious_Click" />
                <asp:Button ID="btnNext" runat="server" Text="Sau" OnClick="btnNext_Click" />
                <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
                <asp:Label ID="lblTongSo" runat="server" Text="Bản ghi:"></asp:Label>
                <asp:Label ID="lblTotal" runat="server"></asp:Label>
            </div>
            <asp:HiddenField ID="hidMsg_Key" runat="server" />
            <asp:HiddenField ID="hidID" runat="server" />
            <asp:HiddenField ID="hidMAC" runat="server" />
            <asp:HiddenField ID="hidMasterForm" runat="server" />
            <asp:HiddenField ID="hidModalPopup" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
