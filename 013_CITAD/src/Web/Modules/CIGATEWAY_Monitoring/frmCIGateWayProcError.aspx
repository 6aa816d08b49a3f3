<%@ Page Title="Giao dịch xử lý không thành công qua CIGATEWAY" Language="C#" MasterPageFile="~/CITAD.Master" AutoEventWireup="true" Inherits="CITAD.Modules.CIGATEWAY_Monitoring.Web.frmCIGateWayProcError" %>
<%@ Register Src="~/Controls/MessageBox.ascx" TagName="MessageBox" TagPrefix="uc1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <ajaxToolkit:ToolkitScriptManager ID="ScriptManager1" runat="server"></ajaxToolkit:ToolkitScriptManager>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Menu ID="Menu1" runat="server" Orientation="Horizontal" OnMenuItemClick="Menu1_MenuItemClick">
                <Items>
                    <asp:MenuItem Text="Tìm kiếm" Value="tsbQuery"></asp:MenuItem>
                    <asp:MenuItem Text="Xem" Value="tsbView"></asp:MenuItem>
                    <asp:MenuItem Text="In báo cáo" Value="tsbReport"></asp:MenuItem>
                    <asp:MenuItem Text="Đóng" Value="tsbClose"></asp:MenuItem>
                </Items>
            </asp:Menu>
            <asp:Label ID="lblDate" runat="server" Text="Ngày giao dịch"></asp:Label>
            <asp:TextBox ID="txtDate" runat="server" MaxLength="10" OnTextChanged="txtDate_TextChanged"></asp:TextBox>
            <asp:ImageButton ID="imgCalendar" runat="server" ImageUrl="~/Images/calendar.gif" CausesValidation="false" />
            <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlExtender="MaskedEditExtender1" ControlToValidate="txtDate" Display="Dynamic" />
            <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtDate" />
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="txtDate" />
            <ajaxToolkit:TabContainer ID="TabContainer1" runat="server" ActiveTabIndex="0" OnActiveTabChanged="TabContainer1_ActiveTabChanged1">
                <ajaxToolkit:TabPanel ID="tpgOutgoingProcessError" runat="server" HeaderText="File đi có lỗi">
                    <ContentTemplate>
                        <asp:Panel ID="rgbOutgoingFileError" runat="server" GroupingText="Danh sách file">
                            <asp:RadioButton ID="rdbOutgoingFiles" runat="server" GroupName="OutgoingFile" Text="File giao dịch đi" Checked="true" OnCheckedChanged="rdbOutgoingFiles_CheckedChanged" />
                            <asp:RadioButton ID="rdbOutgoingFilesResult" runat="server" GroupName="OutgoingFile" Text="File kết quả" />
                            <asp:Label ID="Label7" runat="server" Text="Giao dịch thành công:"></asp:Label>
                            <asp:Label ID="lblTotalSucc_Trx" runat="server"></asp:Label>
                            <asp:Label ID="Label5" runat="server" Text="Giao dịch lỗi:"></asp:Label>
                            <asp:Label ID="lblTotalErr_Trx" runat="server"></asp:Label>
                            <asp:Label ID="Label1" runat="server" Text="Tổng số file:"></asp:Label>
                            <asp:Label ID="lblTotalOutFile" runat="server"></asp:Label>
                            <asp:GridView ID="dgvOutgoingFileError" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="FILE_NAME,PROCESSINGTIME" Width="100%"
                                OnRowDataBound="dgvOutgoingFileError_RowDataBound" OnPageIndexChanging="dgvOutgoingFileError_PageIndexChanging"
                                OnSelectedIndexChanging="dgvOutgoingFileError_SelectedIndexChanging" OnSelectedIndexChanged="dgvOutgoingFileError_SelectedIndexChanged">
                                <Columns>
                                    <asp:BoundField HeaderText="STT" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Tên file<br /><asp:TextBox ID="txtOutFile" runat="server"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:LinkButton ID="lblFILE_NAME" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("FILE_NAME") %>'></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField HeaderText="Trạng thái">
                                        <ItemTemplate><asp:Label ID="lblFILE_STATUS" runat="server" Text='<%# Eval("FILE_STATUS") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="TRX_CNT" HeaderText="Tổng số giao dịch" />
                                    <asp:BoundField DataField="SUCC_CNT" HeaderText="Thành công" />
                                    <asp:TemplateField HeaderText="Lỗi">
                                        <ItemTemplate>
                                            <asp:Label ID="lblERR_CNT" runat="server" Text='<%# Eval("ERR_CNT") %>'></asp:Label>
                                            <asp:LinkButton ID="lbtErrorList" runat="server" CommandName="Select" CausesValidation="false" OnClick="lbtErrorList_Click"></asp:LinkButton>
                                        </ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField HeaderText="Thời gian xử lý" />
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                        <asp:Panel ID="rgbOutgoingTrx" runat="server" GroupingText="Danh sách giao dịch của file">
                            <asp:GridView ID="dgvOutgoingTransaction" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_CODE,RELATION_NO" Width="100%"
                                OnRowDataBound="dgvOutgoingTransaction_RowDataBound" OnPageIndexChanging="dgvOutgoingTransaction_PageIndexChanging" OnSelectedIndexChanged="dgvOutgoingTransaction_SelectedIndexChanged">
                                <Columns>
                                    <asp:TemplateField>
                                        <ItemTemplate><input type="checkbox" id="chkOneOutTrans" runat="server" /></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:BoundField DataField="SERIAL_NO" HeaderText="Số hiệu" />
                                    <asp:TemplateField>
                                        <HeaderTemplate>Loại giao dịch<br /><asp:DropDownList ID="cboOutTrxType" runat="server"></asp:DropDownList></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblTRX_TYPE" runat="server" Text='<%# Eval("TRX_TYPE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số bút toán<br /><asp:TextBox ID="txtOutRelationNo" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Ngân hàng nhận<br /><asp:TextBox ID="txtRCICode" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("R_CI_CODE") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Số tiền<br /><asp:TextBox ID="txtOutAMT" runat="server" AutoPostBack="true" OnTextChanged="OutgoingTransaction_TextChanged"></asp:TextBox></HeaderTemplate>
                                        <ItemTemplate><%# Eval("AMOUNT") %></ItemTemplate>
                                    </asp:TemplateField>
                                    <asp:TemplateField>
                                        <HeaderTemplate>Trạng thái<br /><asp:DropDownList ID="cboOutTrxStatus" runat="server"></asp:DropDownList></HeaderTemplate>
                                        <ItemTemplate><asp:Label ID="lblCHECK_CODE" runat="server" Text='<%# Eval("CHECK_CODE") %>'></asp:Label></ItemTemplate>
                                    </asp:TemplateField>
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
                <ajaxToolkit:TabPanel ID="tpgOutgoingProcessByDBNotSuccess" runat="server" HeaderText="Giao dịch đi không thành công">
                    <ContentTemplate>
                        <asp:Label ID="lblTrxType" runat="server" Text="Loại giao dịch"></asp:Label>
                        <asp:RadioButton ID="rdbGTCDiBangDB" runat="server" GroupName="OutByDB" Text="Giá trị cao" />
                        <asp:RadioButton ID="rdbGTTDiBangDB" runat="server" GroupName="OutByDB" Text="Giá trị thấp" />
                        <asp:RadioButton ID="rdbTCDiBangDB" runat="server" GroupName="OutByDB" Text="Tất cả" Checked="true" />
                        <br />
                        <asp:Label ID="lblImportType" runat="server" Text="Cách tạo"></asp:Label>
                        <asp:RadioButton ID="rdbCreatingByFile" runat="server" GroupName="ImportType" Text="Tạo từ file" />
                        <asp:RadioButton ID="rdbCreatingByCITAD" runat="server" GroupName="ImportType" Text="Tạo trên CITAD" />
                        <asp:RadioButton ID="rdbAll" runat="server" GroupName="ImportType" Text="Tất cả" Checked="true" />
                        <asp:Label ID="Label3" runat="server" Text="Tổng số giao dịch:"></asp:Label>
                        <asp:Label ID="lblTotalOutTrx" runat="server"></asp:Label>
                        <asp:GridView ID="grvOutgoingProcessByDBNotSuccess" runat="server" AutoGenerateColumns="false" AllowPaging="true" DataKeyNames="TRX_DATE,O_CI_ID,RELATION_NO" Width="100%"
                            OnRowDataBound="grvOutgoingProcessByDBNotSuccess_RowDataBound" OnPageIndexChanging="grvOutgoingProcessByDBNotSuccess_PageIndexChanging" OnSelectedIndexChanged="grvOutgoingProcessByDBNotSuccess_SelectedIndexChanged">
                            <Columns>
                                <asp:TemplateField>
                                    <ItemTemplate><input type="checkbox" id="chkOneOutTrans" runat="server" /></ItemTemplate>
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="STT" />
                                <asp:TemplateField HeaderText="Loại giao dịch">
                                    <ItemTemplate><asp:Label ID="lblTRX_TYPE" runat="server" Text='<%# Eval("TRX_TYPE") %>'></asp:Label></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số bút toán<br /><asp:TextBox ID="txtOutRelationNo" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDBNotSuccess_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><asp:LinkButton ID="lblRELATION_NO" runat="server" CommandName="Select" CausesValidation="false" Text='<%# Eval("RELATION_NO") %>'></asp:LinkButton></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Ngân hàng nhận<br /><asp:TextBox ID="txtRCICode" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDBNotSuccess_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("R_CI_ID") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Số tiền<br /><asp:TextBox ID="txtOutAMT" runat="server" AutoPostBack="true" OnTextChanged="OutgoingProcessByDBNotSuccess_TextChanged"></asp:TextBox></HeaderTemplate>
                                    <ItemTemplate><%# Eval("AMOUNT") %></ItemTemplate>
                                </asp:TemplateField>
                                <asp:TemplateField>
                                    <HeaderTemplate>Trạng thái<br /><asp:DropDownList ID="cboOutTrxStatus" runat="server"></asp:DropDownList></HeaderTemplate>
                                    <ItemTemplate><asp:Label ID="lblCHECK_CODE" runat="server" Text='<%# Eval("STATUS") %>'></asp:Label></ItemTemplate>
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </ContentTemplate>
                </ajaxToolkit:TabPanel>
            </ajaxToolkit:TabContainer>
            <uc1:MessageBox ID="MessageBox1" runat="server" />
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
