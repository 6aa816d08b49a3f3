<%@ Page Language="C#" AutoEventWireup="true" Inherits="CITAD.Modules.CIGATEWAY_Monitoring.Web.ViewReports" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=edge" />
    <title>Báo cáo theo dõi giao dịch qua CIGATEWAY</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Button ID="btnClose" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose_Click" />
        <CR:CrystalReportViewer ID="crvBaoCao" runat="server" OnViewZoom="crvBaoCao_ViewZoom" />
        <asp:HiddenField ID="hidBack_URL" runat="server" />
        <asp:Button ID="btnClose1" runat="server" Text="Đóng" CausesValidation="false" OnClick="btnClose1_Click" />
    </form>
</body>
</html>
