<%@ Page Title="Tạo trả lời lệnh chuyển Nợ đến không xác nhận" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.TaoTraLoiLenhChuyenNoDenKhongXacNhan.Web.frmPAD_Create" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <ContentTemplate>
            <table>
                <tr>
                    <td><asp:Label ID="Label1" runat="server" Text="Loại giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtServ_code" runat="server"></asp:TextBox> <asp:Label ID="lblTrxTypeName" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label17" runat="server" Text="Số bút toán"></asp:Label></td>
                    <td><asp:TextBox ID="txtSerial_No" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label2" runat="server" Text="NH gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_CI_Code" runat="server"></asp:TextBox> <asp:Label ID="lblO_CI_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label15" runat="server" Text="Ngày giao dịch"></asp:Label></td>
                    <td><asp:TextBox ID="txtTrx_Date" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label3" runat="server" Text="NH nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_CI_Code" runat="server"></asp:TextBox> <asp:Label ID="lblReceivingBank" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label16" runat="server" Text="Người sử dụng"></asp:Label></td>
                    <td><asp:TextBox ID="txtUser_ID" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label4" runat="server" Text="Số tiền"></asp:Label></td>
                    <td><asp:TextBox ID="txtAmount" runat="server"></asp:TextBox> <asp:TextBox ID="txtCurrency" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label32" runat="server" Text="Trả lời"></asp:Label></td>
                    <td><asp:RadioButton ID="rdbAccept" runat="server" GroupName="Reply" Text="Chấp nhận" Checked="true" AutoPostBack="true" OnCheckedChanged="rdbAccept_CheckedChanged" /> <asp:RadioButton ID="rdbReject" runat="server" GroupName="Reply" Text="Từ chối" AutoPostBack="true" OnCheckedChanged="rdbReject_CheckedChanged" /></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label18" runat="server" Text="Thời gian gửi"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Time" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td>Lý do từ chối</td>
                    <td><asp:TextBox ID="txtREJECT_REASON" runat="server" TextMode="MultiLine" Rows="3" Columns="60" MaxLength="255"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="lblTrx_Status" runat="server" Text="Tình trạng"></asp:Label></td>
                    <td><asp:TextBox ID="txtStatus" runat="server"></asp:TextBox></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="Label31" runat="server" Text="Thông tin người chuyển"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="Label6" runat="server" Text="Tên người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Name" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label7" runat="server" Text="Địa chỉ người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Addr" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label8" runat="server" Text="Tài khoản người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Accnt" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label22" runat="server" Text="Mã người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Code" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label19" runat="server" Text="NH gửi gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtO_Indirect_Code" runat="server"></asp:TextBox> <asp:Label ID="lblO_Indirect_Name" runat="server"></asp:Label></td>
                </tr>
                <tr><td colspan="2"><b><asp:Label ID="Label33" runat="server" Text="Thông tin người nhận"></asp:Label></b></td></tr>
                <tr>
                    <td><asp:Label ID="Label10" runat="server" Text="Tên người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Name" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label11" runat="server" Text="Địa chỉ người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Addr" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label12" runat="server" Text="Tài khoản người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Accnt" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label23" runat="server" Text="Mã người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Code" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label20" runat="server" Text="NH nhận gián tiếp"></asp:Label></td>
                    <td><asp:TextBox ID="txtR_Indirect_Code" runat="server"></asp:TextBox> <asp:Label ID="lblR_Indirect_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label24" runat="server" Text="Số tham chiếu"></asp:Label></td>
                    <td><asp:TextBox ID="txtReference" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label25" runat="server" Text="Nội dung"></asp:Label></td>
                    <td><asp:TextBox ID="txtContent" runat="server" TextMode="MultiLine" Rows="3" Columns="60"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label26" runat="server" Text="Mã nghiệp vụ 1"></asp:Label></td>
                    <td><asp:TextBox ID="txtEIS_OP1" runat="server"></asp:TextBox> <asp:Label ID="lblEIS_OP1Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label27" runat="server" Text="Mã nghiệp vụ 2"></asp:Label></td>
                    <td><asp:TextBox ID="txtEIS_OP2" runat="server"></asp:TextBox> <asp:Label ID="lblEIS_OP2Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label29" runat="server" Text="Phí"></asp:Label></td>
                    <td><asp:TextBox ID="txtFee_Flag" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label28" runat="server" Text="NH thu phí"></asp:Label></td>
                    <td><asp:TextBox ID="txtFee_CI_Code" runat="server"></asp:TextBox> <asp:Label ID="lblFee_CI_Name" runat="server"></asp:Label></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label30" runat="server" Text="Thông tin khác"></asp:Label></td>
                    <td></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label9" runat="server" Text="CMND người chuyển"></asp:Label></td>
                    <td><asp:TextBox ID="txtSD_Identify" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label13" runat="server" Text="CMND người nhận"></asp:Label></td>
                    <td><asp:TextBox ID="txtRV_Identify" runat="server"></asp:TextBox></td>
                </tr>
                <tr>
                    <td><asp:Label ID="Label21" runat="server" Text="Mã số thuế"></asp:Label></td>
                    <td><asp:TextBox ID="txtTax_Code" runat="server"></asp:TextBox></td>
                </tr>
            </table>
            <div>
                <asp:Button ID="btnTaoTraLoi" runat="server" Text="Tạo trả lời" OnClick="btnTaoTraLoi_Click" />
                <asp:Button ID="btnPrevious" runat="server" Text="Trước" OnClick="btnPrevious_Click" />
                <asp:Button ID="btnNext" runat="server" Text="Sau" OnClick="btnNext_Click" />
                <asp:Button ID="btnClose" runat="server" Text="Đóng" OnClick="btnClose_Click" />
                <asp:Label ID="lblTotal" runat="server"></asp:Label>
            </div>
            <asp:HiddenField ID="hidMSG_KEY_ORG" runat="server" />
            <asp:HiddenField ID="hidMSG_KEY_AUTH" runat="server" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
