<%@ Page Title="Xác lập yếu tố kiểm tra" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.XacPelroroYeuToKiemTra.Web.TransactionCofirmDefine" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <fieldset>
                <legend><asp:Label ID="grbStep" runat="server" Text="Quy trình xử lý"></asp:Label></legend>
                <asp:RadioButton ID="rdb2Step" runat="server" GroupName="Step" Text="2 bước" AutoPostBack="true" OnCheckedChanged="rdb2Step_CheckedChanged" />
                <asp:RadioButton ID="rdb3Step" runat="server" GroupName="Step" Text="3 bước" AutoPostBack="true" OnCheckedChanged="rdb3Step_CheckedChanged" />
            </fieldset>
            <fieldset>
                <legend><asp:Label ID="grbConfirm" runat="server" Text="Yếu tố nhập lại khi kiểm tra"></asp:Label></legend>
                <asp:CheckBox ID="chkTrx_Type_CHK" runat="server" Text="Loại giao dịch" AutoPostBack="true" OnCheckedChanged="chkTrx_Type_CHK_CheckedChanged" /><br />
                <asp:CheckBox ID="chkR_Bank_CHK" runat="server" Text="Ngân hàng nhận" AutoPostBack="true" OnCheckedChanged="chkR_Bank_CHK_CheckedChanged" /><br />
                <asp:CheckBox ID="chkAmount_CHK" runat="server" Text="Số tiền" AutoPostBack="true" OnCheckedChanged="chkAmount_CHK_CheckedChanged" /><br />
                <asp:CheckBox ID="chkO_Indireck_Bank_CHK" runat="server" Text="Ngân hàng gửi gián tiếp" AutoPostBack="true" OnCheckedChanged="chkO_Indireck_Bank_CHK_CheckedChanged" /><br />
                <asp:CheckBox ID="chkR_Indireck_Bank_CHK" runat="server" Text="Ngân hàng nhận gián tiếp" AutoPostBack="true" OnCheckedChanged="chkR_Indireck_Bank_CHK_CheckedChanged" />
            </fieldset>
            <fieldset>
                <legend><asp:Label ID="grbAction" runat="server" Text="Xử lý nhiều giao dịch"></asp:Label></legend>
                <asp:CheckBox ID="chkImport" runat="server" Text="Nhập nhiều giao dịch" AutoPostBack="true" OnCheckedChanged="chkImport_CheckedChanged" /><br />
                <asp:CheckBox ID="chkComfirm" runat="server" Text="Kiểm tra nhiều giao dịch" AutoPostBack="true" OnCheckedChanged="chkComfirm_CheckedChanged" /><br />
                <asp:CheckBox ID="chkApprove" runat="server" Text="Kiểm soát nhiều giao dịch" AutoPostBack="true" OnCheckedChanged="chkApprove_CheckedChanged" />
            </fieldset>
            <asp:Button ID="btnSave" runat="server" Text="Ghi" OnClick="btnSave_Click" />
            <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
