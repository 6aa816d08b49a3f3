<%@ Control Language="C#" AutoEventWireup="true" CodeBehind="MessageBox.ascx.cs" Inherits="CITAD.Controls.MessageBox" %>
<asp:Label ID="Messages" runat="server"></asp:Label>
<!-- ModalPopup -->
<asp:Panel ID="Panel1" runat="server" CssClass="cls-panel-alert alert" align="center">
    <asp:Table ID="Table1" runat="server">
        <asp:TableRow>
            <asp:TableCell BackColor="Transparent" colspan="2">
                <table align="center" style="width: 98%; height: 98%; text-align: center; overflow: auto;">
                    <tr>
                        <td style="height: 100%; background-color: #FFFFFF;padding-top:10px">
                            <table align="center">
                                <tr>
                                    <td>
                                        <asp:Image ID="MBoxImage" runat="server" />
                                        <asp:Label ID="MBoxTitle" runat="server" Font-Bold="True"></asp:Label>
                                    </td>
                                </tr>
                                <tr>
                                    <td>
                                        <asp:Label ID="MBoxMessage" runat="server"></asp:Label>
                                    </td>
                                </tr>
                                <tr>
                                    <td>
                                        <p style="width: 100%; text-align: center">
                                            <asp:Button id="MBoxOK" 
                                                class="btn btn-primary"
                                                runat="server" Text="OK" 
                                                Cssclass="btn btn-default"
                                                CausesValidation="false"/>

                                        </p>
                                    </td>
                                </tr>
                            </table>
                        </td>
                    </tr> 
                </table>
            </asp:TableCell>
        </asp:TableRow>
    </asp:Table>
</asp:Panel>
<asp:HiddenField ID="hidModalPopup" runat="server" />
<ajaxToolkit:ModalPopupExtender ID="ModalPopupExtender1" DynamicServicePath=""
    runat="server" TargetControlID="hidModalPopup" PopupControlID="Panel1" BackgroundCssClass="modalBackground"
    DropShadow="False" OkControlID="MBoxOK" />
